Imports Wpf_Dll_Libreria_2026.Util

Public Class UtilUnaUriTests

    <Theory>
    <InlineData("www.ejemplo.com/docs/a.html", "parte2", "http://www.ejemplo.com/docs/a.html#parte2")>
    <InlineData("juan@ejemplo.com", Nothing, "mailto:juan@ejemplo.com")>
    <InlineData("http://juan@www.ejemplo.com/docs/a.html", "parte2", "http://juan@www.ejemplo.com/docs/a.html#parte2")>
    Public Sub MakeAbsoluta_CompletaElEsquemaYElAncla(llegada As String, ancla As String, esperada As String)
        Assert.Equal(esperada, UtilUnaUri.MakeAbsoluta(llegada, ancla))
    End Sub

    <Theory>
    <InlineData("http://www.ejemplo.com/docs/a.html", Nothing, "img/b.png")>
    <InlineData("http://www.ejemplo.com/docs/a.html", "sec", "img/b.png#sec")>
    <InlineData("", Nothing, "http://www.ejemplo.com/docs/img/b.png")>
    Public Sub MakeRelativa_DesdeUnaBase(salida As String, ancla As String, esperada As String)
        ' From docs/a.html the target is relative as "img/b.png", plus "#sec" when an anchor is
        ' given. An empty base returns the absolute target unchanged.
        Assert.Equal(esperada, UtilUnaUri.MakeRelativa(salida, "http://www.ejemplo.com/docs/img/b.png", ancla))
    End Sub

End Class
