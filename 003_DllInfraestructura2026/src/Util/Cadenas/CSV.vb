Namespace Util.Cadenas

  ''' <summary>
  ''' Pasa una lista de textos a una línea CSV y al revés. Un elemento que lleva el separador,
  ''' comillas dobles o un salto de línea va entre comillas, con sus comillas duplicadas, así
  ''' LineaCsvToListOfString devuelve la misma lista que recibió ToLineaCsv.
  ''' </summary>
  Public NotInheritable Class CSV

    Private Const COMILLAS As Char = """"c

    Private Sub New()
    End Sub

    ''' <summary>
    ''' {"Ana", "Luis"} con ";" da "Ana;Luis", sin separador al final. Un elemento Nothing va como
    ''' campo vacío.
    ''' </summary>
    Public Shared Function ToLineaCsv(paramSeparador As Char, paramLista As List(Of String)) As String
      If paramLista Is Nothing Then Return String.Empty
      Dim campos As New List(Of String)
      For Each item As String In paramLista
        Dim campo As String = If(item, String.Empty)
        If campo.IndexOfAny({paramSeparador, COMILLAS, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
          campo = COMILLAS & campo.Replace(COMILLAS, COMILLAS & COMILLAS) & COMILLAS
        End If
        campos.Add(campo)
      Next
      Return String.Join(paramSeparador, campos)
    End Function

    ''' <summary>
    ''' "Ana;Luis" con ";" da {"Ana", "Luis"}. Una línea vacía da una lista vacía; un salto de línea
    ''' al final de la línea no forma parte del último campo.
    ''' </summary>
    Public Shared Function LineaCsvToListOfString(paramSeparador As Char, paramLineaCsv As String) As List(Of String)
      Dim lista As New List(Of String)
      Dim linea As String = If(paramLineaCsv, String.Empty).TrimEnd(ControlChars.Cr, ControlChars.Lf)
      If linea.Length = 0 Then Return lista
      Dim campo As New System.Text.StringBuilder
      Dim entreComillas As Boolean = False
      Dim i As Integer = 0
      Do While i < linea.Length
        Dim c As Char = linea(i)
        If entreComillas AndAlso c = COMILLAS AndAlso i + 1 < linea.Length AndAlso linea(i + 1) = COMILLAS Then
          campo.Append(COMILLAS)
          i += 1
        ElseIf c = COMILLAS Then
          entreComillas = Not entreComillas
        ElseIf c = paramSeparador AndAlso Not entreComillas Then
          lista.Add(campo.ToString())
          campo.Clear()
        Else
          campo.Append(c)
        End If
        i += 1
      Loop
      lista.Add(campo.ToString())
      Return lista
    End Function

  End Class

End Namespace
