Imports Dll_Infraestructura2026.Util.Converter

''' <summary>
''' The jobs of 005's UC_Principal, each through ConvertEntidades as AccionConvertirTexto calls it.
''' Flags: 1 Ampersand, 2 MenorQueMayorQue, 4 ComillasDobles, 8 ComillasSencillas, 64 Todo.
''' </summary>
Public Class ConvertEntidadesTests

    ''' <summary>
    ''' Mirrors UC_Principal: TXT decodes the %-escapes first and then the entities, HTML and XML
    ''' only encode, and any other target decodes and then re-encodes, so text that is already
    ''' escaped is not escaped a second time.
    ''' </summary>
    Private Shared Function ComoUCPrincipal(destino As String, texto As String, opciones As EConvertir) As String
        Select Case destino
            Case "TXT"
                Return ConvertEntidades.EntidadToCaracter(ConvertEntidades.UrlConEscapesToCadena(texto), opciones)
            Case "HTML"
                ' Flag 3 turns "&lt;" into "&amp;lt;", so entities that are already in the text
                ' are encoded again; flag 64 also encodes á as &#225;.
                Return ConvertEntidades.CaracterToEntidad(texto, opciones, EEntidades.HTML)
            Case "XML"
                ' In XML the single quote becomes &apos;, whereas in HTML it becomes &#39;.
                Return ConvertEntidades.CaracterToEntidad(texto, opciones, EEntidades.XML)
            Case Else
                Return ConvertEntidades.CadenaToUrlConEscapes(ConvertEntidades.UrlConEscapesToCadena(texto))
        End Select
    End Function

    <Theory>
    <InlineData("HTML", 15, "a<b & ""c"" 'd'", "a&lt;b &amp; &quot;c&quot; &#39;d&#39;")>
    <InlineData("HTML", 1, "a<b & ""c"" 'd'", "a<b &amp; ""c"" 'd'")>
    <InlineData("HTML", 64, "a<b & ""c"" 'd' á", "a&lt;b &amp; &quot;c&quot; &#39;d&#39; &#225;")>
    <InlineData("HTML", 3, "&lt;", "&amp;lt;")>
    <InlineData("XML", 15, "a<b & ""c"" 'd'", "a&lt;b &amp; &quot;c&quot; &apos;d&apos;")>
    <InlineData("TXT", 11, "a%20b &lt;x&gt; &amp;lt; &apos;&#39; &quot;", "a b <x> &lt; '' &quot;")>
    <InlineData("URL", 0, "a b ñ", "a%20b%20%C3%B1")>
    <InlineData("URL", 0, "a%20b%20%C3%B1", "a%20b%20%C3%B1")>
    <InlineData("HTML", 15, "", "")>
    <InlineData("TXT", 15, "", "")>
    <InlineData("URL", 0, "", "")>
    Public Sub Convertir_ComoUCPrincipal(destino As String, opciones As Integer, texto As String, esperado As String)
        ' In the TXT row, flag 11 is 1 + 2 + 8, so &quot; stays as it is; &apos; and &#39; both
        ' become a quote, and "&amp;lt;" decodes only once, to "&lt;".
        Assert.Equal(esperado, ComoUCPrincipal(destino, texto, CType(opciones, EConvertir)))
    End Sub

End Class
