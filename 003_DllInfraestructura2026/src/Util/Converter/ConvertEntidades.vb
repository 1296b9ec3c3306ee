Namespace Util.Converter

    ''' <summary>
    ''' Convierte caracteres en entidades HTML o XML y al revés, y pone o quita los escapes de una URL.
    ''' Cada carácter se trata una sola vez, así que nada se escapa ni se decodifica dos veces.
    ''' </summary>
    Public NotInheritable Class ConvertEntidades

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Vocales acentuadas (EConvertir.SoloVocalesAcentuadas).
        ''' </summary>
        Private Const VOCALES_ACENTUADAS As String = "áéíóúÁÉÍÓÚüÜ"

        ''' <summary>
        ''' Entidad o referencia numérica (decimal o hexadecimal) terminada en punto y coma.
        ''' </summary>
        Private Shared ReadOnly campoRegexEntidad As New System.Text.RegularExpressions.Regex("&(?:#[0-9]+|#[xX][0-9a-fA-F]+|[A-Za-z][A-Za-z0-9]*);")

        ''' <summary>
        ''' Cambia por su entidad cada carácter de las opciones elegidas.
        ''' </summary>
        ''' <param name="paramTexto">Texto con caracteres</param>
        ''' <param name="paramOpciones">Qué caracteres se convierten (flags; Todo los convierte todos)</param>
        ''' <param name="paramEntidades">Html: el apóstrofo es &amp;#39;. Xml: &amp;apos;. El resto va como referencia numérica &amp;#NNN;</param>
        Public Shared Function CaracterToEntidad(paramTexto As String, paramOpciones As EConvertir, paramEntidades As EEntidades) As String
            If String.IsNullOrEmpty(paramTexto) Then Return String.Empty
            Dim resultado As New System.Text.StringBuilder(paramTexto.Length)
            Dim i As Integer = 0
            While i < paramTexto.Length
                ' Un par suplente es un solo carácter.
                Dim caracter As String = If(Char.IsSurrogatePair(paramTexto, i), paramTexto.Substring(i, 2), paramTexto(i).ToString())
                Dim flag As EConvertir = AuxFlagDelCaracter(caracter)
                If flag <> EConvertir.None AndAlso AuxTieneOpcion(paramOpciones, flag) Then
                    resultado.Append(AuxEntidadDelCaracter(caracter, paramEntidades))
                Else
                    resultado.Append(caracter)
                End If
                i += caracter.Length
            End While
            Return resultado.ToString()
        End Function

        ''' <summary>
        ''' Devuelve a carácter las entidades (con nombre o numéricas, HTML o XML) de las opciones elegidas.
        ''' Las entidades desconocidas y las de opciones no elegidas quedan como están.
        ''' </summary>
        ''' <param name="paramTexto">Texto con entidades</param>
        ''' <param name="paramOpciones">Qué entidades se decodifican (flags; Todo las decodifica todas)</param>
        Public Shared Function EntidadToCaracter(paramTexto As String, paramOpciones As EConvertir) As String
            If String.IsNullOrEmpty(paramTexto) Then Return String.Empty
            Return campoRegexEntidad.Replace(paramTexto,
                Function(m As System.Text.RegularExpressions.Match) As String
                    Dim caracter As String = System.Net.WebUtility.HtmlDecode(m.Value)
                    If caracter = m.Value OrElse Not AuxTieneOpcion(paramOpciones, AuxFlagDelCaracter(caracter)) Then
                        Return m.Value
                    End If
                    Return caracter
                End Function)
        End Function

        ''' <summary>
        ''' Quita los escapes de una URL: "a%20b" da "a b". Un "+" queda como "+".
        ''' </summary>
        Public Shared Function UrlConEscapesToCadena(paramTexto As String) As String
            If String.IsNullOrEmpty(paramTexto) Then Return String.Empty
            Return Uri.UnescapeDataString(paramTexto)
        End Function

        ''' <summary>
        ''' Escapa el texto para una URL: "a b&amp;c" da "a%20b%26c".
        ''' </summary>
        Public Shared Function CadenaToUrlConEscapes(paramTexto As String) As String
            If String.IsNullOrEmpty(paramTexto) Then Return String.Empty
            Return Uri.EscapeDataString(paramTexto)
        End Function

        ''' <summary>
        ''' Prepara el texto para ir dentro del atributo content="…" de un nodo meta de (X)HTML:
        ''' &amp; &lt; &gt; " pasan a entidades. No añade comillas.
        ''' </summary>
        Public Shared Function MontarTextoParaNodoXhtml(paramTexto As String) As String
            Return CaracterToEntidad(paramTexto, EConvertir.SoloAmpersand Or EConvertir.SoloAngulitos Or EConvertir.SoloComilasDobles, EEntidades.Xml)
        End Function

        ''' <summary>
        ''' Todo es un bit propio (64), no la suma de los otros, así que también se mira aquí.
        ''' </summary>
        Private Shared Function AuxTieneOpcion(paramOpciones As EConvertir, paramFlag As EConvertir) As Boolean
            Return (paramOpciones And (paramFlag Or EConvertir.Todo)) <> 0
        End Function

        ''' <summary>
        ''' La opción que gobierna un carácter; None para el resto del ASCII.
        ''' </summary>
        Private Shared Function AuxFlagDelCaracter(paramCaracter As String) As EConvertir
            Select Case paramCaracter
                Case "&"
                    Return EConvertir.SoloAmpersand
                Case "<", ">"
                    Return EConvertir.SoloAngulitos
                Case """"
                    Return EConvertir.SoloComilasDobles
                Case "'"
                    Return EConvertir.SoloComilasSencillas
            End Select
            If paramCaracter.Length = 1 AndAlso VOCALES_ACENTUADAS.Contains(paramCaracter) Then Return EConvertir.SoloVocalesAcentuadas
            If AuxCodigo(paramCaracter) > 127 Then Return EConvertir.SoloCaracteres
            Return EConvertir.None
        End Function

        ''' <summary>
        ''' Punto de código del carácter (un par suplente cuenta como uno).
        ''' </summary>
        Private Shared Function AuxCodigo(paramCaracter As String) As Integer
            Return If(Char.IsSurrogatePair(paramCaracter, 0), Char.ConvertToUtf32(paramCaracter, 0), AscW(paramCaracter(0)))
        End Function

        Private Shared Function AuxEntidadDelCaracter(paramCaracter As String, paramEntidades As EEntidades) As String
            Select Case paramCaracter
                Case "&"
                    Return "&amp;"
                Case "<"
                    Return "&lt;"
                Case ">"
                    Return "&gt;"
                Case """"
                    Return "&quot;"
                Case "'"
                    ' HTML 4 no tiene &apos;.
                    Return If(paramEntidades = EEntidades.Xml, "&apos;", "&#39;")
            End Select
            Return $"&#{AuxCodigo(paramCaracter)};"
        End Function

    End Class

End Namespace
