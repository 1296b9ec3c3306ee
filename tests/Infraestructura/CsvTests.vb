Imports Dll_Infraestructura2026.Util.Cadenas

Public Class CsvTests

    <Theory>
    <InlineData("Ana", "Luis", "Ana;Luis")>
    <InlineData("Pérez; Ana", "dice ""hola""", """Pérez; Ana"";""dice """"hola""""""")>
    Public Sub CSV_DosElementosIdaYVuelta(uno As String, dos As String, linea As String)
        Dim lista As New List(Of String) From {uno, dos}
        Assert.Equal(linea, CSV.ToLineaCsv(";"c, lista))
        ' A field that holds the separator or quotes is wrapped in quotes with each inner quote
        ' doubled, and parsing the line gives back the same two items.
        Assert.Equal(lista, CSV.LineaCsvToListOfString(";"c, linea))
    End Sub

End Class
