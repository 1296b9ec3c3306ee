Imports Dll_Infraestructura2026.Util.NomFic

Public Class FechasModeloFicherosTests

    ''' <summary>
    ''' Como los setters de RutaEntradaFI/RutaSalidaFI de FechasModelo: el primer valor (campo en Nothing) se acepta
    ''' y la misma ruta con otras mayúsculas no cuenta como cambio.
    ''' </summary>
    <Fact>
    Public Sub UtilFicheroFI_Equals_ComoLoUsaFechasModelo()
        Dim campo As FileInfo = Nothing
        Dim ruta As String = Path.Combine(Path.GetTempPath(), "foto.jpg")
        Assert.False(UtilFicheroFI.Equals(campo, New FileInfo(ruta)))
        Assert.True(UtilFicheroFI.Equals(New FileInfo(ruta), New FileInfo(ruta.ToUpperInvariant())))
    End Sub

End Class
