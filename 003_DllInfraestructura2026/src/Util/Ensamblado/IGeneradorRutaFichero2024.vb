Namespace Util.Ensamblado

    ''' <summary>
    ''' Route builder with one property per folder kind; FabricaRutas chooses the folder kind
    ''' through a GeneradorRutaTipoDeRutaE value, and the builder is disposable.
    ''' </summary>
    Public Interface IGeneradorRutaFichero2024
        Inherits IDisposable


        ReadOnly Property GetRutaEnCarpetaAplicacion As String
        ReadOnly Property GetRutaEnCarpetaAplicacionDatosPrograma As String
        ReadOnly Property GetRutaEnCarpetaAplicacionDatosProgramaVersion As String
        ReadOnly Property GetRutaEnCaretaTemporal As String


        Function FabricaRutas(paramTipoDeRutaE As GeneradorRutaTipoDeRutaE) As String
        Function PonerSeparadorFinalRuta(paramRuta As String) As String

    End Interface
End Namespace
