Imports Dll_Infraestructura2026.Util.Net
Imports Dll_Infraestructura2026.Util.Net.Mime
Imports Dll_Infraestructura2026.Util.Net.ValidationRule

Public Class MimeTests

    <Theory>
    <InlineData(".JPG", "image")>
    <InlineData("mp4", "video")>
    Public Sub BuscarTiposMime_ConYSinPunto_EncuentraElTipo(extension As String, tipoPrincipal As String)
        Using mime As New InternetMimeType()
            mime.BuscarTiposMime(extension)
            Assert.Contains(mime.ListaMimeTypesEncontrados, Function(vo) vo.TipoMimePrincipal = tipoPrincipal)
        End Using
    End Sub

    <Theory>
    <InlineData("xxx", MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime)>
    <InlineData("", MimeTypeException.TipoProblemaE.ExtensionConValorNull)>
    Public Sub BuscarTiposMime_ExtensionDesconocidaOVacia_DaSuTipoDeProblema(extension As String, tipo As MimeTypeException.TipoProblemaE)
        Using mime As New InternetMimeType()
            ' The exception's TipoProblema tells an unknown extension ("xxx") apart from an empty
            ' one, which is reported as the null-valued case.
            Assert.Equal(tipo, Assert.Throws(Of MimeTypeException)(Sub() mime.BuscarTiposMime(extension)).TipoProblema)
        End Using
    End Sub

    <Fact>
    Public Sub ReglasImagenYVideo_ClasificanPorLaExtension()
        Using imagen As New MimeTypeEsImagenValidationRule(), video As New MimeTypeEsVideoValidationRule()
            ' None of these files exists, so the rules classify by extension alone. An extension
            ' missing from the list is invalid, with a "no esta registrada" message.
            Assert.True(imagen.Validate(New FileInfo("foto.JPG")).IsValid)
            Assert.False(imagen.Validate(New FileInfo("clip.mp4")).IsValid)
            Assert.True(video.Validate(New FileInfo("clip.mp4")).IsValid)
            Dim desconocida = imagen.Validate(New FileInfo("noRegistrada.xxx"))
            Assert.False(desconocida.IsValid)
            Assert.Contains("no esta registrada", CStr(desconocida.ErrorContent))
        End Using
    End Sub

    <Theory>
    <InlineData("a.jpg", True, False)>
    <InlineData("a.JPEG", True, False)>
    <InlineData("a.cr2", False, True)>
    <InlineData("a.ARW", False, True)>
    <InlineData("a.png", False, False)>
    Public Sub IsJpgIsRaw_SegunLaExtension(nombre As String, esJpg As Boolean, esRaw As Boolean)
        ' Case does not matter, and both .jpg and .JPEG count as JPEG. cr2 and ARW count as raw,
        ' while png is neither.
        Assert.Equal(esJpg, IsImageJpg.IsJpg(New FileInfo(nombre)))
        Assert.Equal(esRaw, IsImageRaw.IsRaw(New FileInfo(nombre)))
    End Sub

End Class
