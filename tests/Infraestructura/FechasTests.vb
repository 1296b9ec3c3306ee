Imports Dll_Infraestructura2026.Util.Fechas

Public Class FechasTests

    <Fact>
    Public Sub Iso8601_FormatosExtendidoYBasico_SeparanYMarcanUtc()
        Using iso As New Iso8601FechasMasHorasCompleta()
            ' The extended form keeps dashes and colons, while the basic form drops them and
            ' appends Z. Both are expected to show the same clock time, 08:05:09, for this value.
            Dim fecha As New DateTime(2024, 7, 23, 8, 5, 9)
            Assert.Equal("2024-07-23T08:05:09", iso.FechaCompletaLocalFormatoExtendido(fecha))
            Assert.Equal("20240723T080509Z", iso.FechaCompletaUtcFormatoBasico(fecha))
        End Using
    End Sub

End Class
