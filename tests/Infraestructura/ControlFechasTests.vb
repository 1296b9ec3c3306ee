Imports Dll_Infraestructura2026.Util.Fechas

Public Class ControlFechasTests

    <Theory>
    <InlineData("2024-02-29", True)>
    <InlineData("2023-02-29", False)>
    <InlineData("20240431", False)>
    <InlineData("2024-07-23T08:25:00Z", True)>
    <InlineData("20240723T250000", False)>
    <InlineData("2024AB23", False)>
    Public Sub LaFechaEsCorrecta_CadenaIso8601(cadena As String, esValida As Boolean)
        ' Both extended and basic forms are accepted; dates that do not exist (29 February in a
        ' non-leap year, 31 April), hour 25 and letters are rejected.
        Assert.Equal(esValida, ControlFechas.LaFechaEsCorrecta(cadena).IsValid)
    End Sub

End Class
