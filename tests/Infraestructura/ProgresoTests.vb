Imports Dll_Infraestructura2026.Util.Numeros

Public Class ProgresoTests

    <Theory>
    <InlineData(25, 200, 12.5, 175)>
    <InlineData(0, 0, 0, 0)>
    Public Sub PorcentajeRealizado_ParcialSobreTotal(parcial As Long, total As Long, porcentaje As Double, restantes As Long)
        ' 25 of 200 is 12.5%, leaving 87.5% and 175 units. A total of 0 is expected to give 0%
        ' rather than a division error, leaving 100%.
        Using p As New PorcentajeRealizadoEventArgs(parcial, total, "")
            ' Attribute arguments cannot be Decimal, so the double from InlineData is converted
            ' with CDec before comparing.
            Assert.Equal(CDec(porcentaje), p.ProcentajeRealizado)
            Assert.Equal(100D - CDec(porcentaje), p.ProcentajeTareaNoRealizada)
            Assert.Equal(restantes, p.ValorParcialNoRealizado)
        End Using
    End Sub

    <Fact>
    Public Sub DiccionarioContadores_CuentaPorClaveYInformaTotales()
        Dim c As DiccionarioContadores = DiccionarioContadores.CreateNew()
        c.ValorEntradaNombreDeEsteContador = "Ficheros"
        c.SumarUnoTotalAceptados()
        ' Each SumarUnoTotalAceptados returns the new count, so the second call gives 2.
        Assert.Equal(2, c.SumarUnoTotalAceptados())
        c.SumarUnoTotalRechazados()
        c.SumarUno("Raros")
        Assert.Equal(2, c.GetValor(c.CONTADOR_TOTAL_ACEPTADOS))
        ' Accepted and rejected have both been counted, yet the treated total is still 0. It is
        ' not computed from the other two here.
        Assert.Equal(0, c.GetValorTotalTratados())
        Dim informe As String = c.ToInforme()
        Assert.Contains("Ficheros", informe)
        Assert.Matches(c.CONTADOR_TOTAL_ACEPTADOS & " +: \[ +2\]", informe)
        Assert.Matches(c.CONTADOR_TOTAL_RECHAZADOS & " +: \[ +1\]", informe)
        ' An arbitrary key such as "Raros" gets its own counter and its own line in the report.
        Assert.Matches("Raros +: \[ +1\]", informe)
    End Sub

End Class
