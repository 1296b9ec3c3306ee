Namespace Util.Numeros

    ''' <summary>
    ''' Interface para implementar la clase PorcentajeRealizado 
    ''' </summary>
    ''' <remarks>
    ''' Creada : 19/07/2022
    ''' Modificada : 06/07/2026
    ''' 01) Se crea la interface
    ''' 02) Se incorpora nueva propiedad [Identificador] (para identificar cada una de las instancias de esta STRUCT)
    ''' </remarks>
    Public Interface IPorcentajeRealizado
        ''' <summary>
        ''' Settable label that tells instances apart, for example when several tasks report
        ''' progress at once.
        ''' </summary>
        Property Identificador As String
        ''' <summary>
        ''' Only Valor100Por100 and ValorParcial are settable; the percentages and the not-done
        ''' amount are read-only, exposed as Decimal, Integer, Long and text.
        ''' </summary>
        ReadOnly Property ProcentajeTareaNoRealizada As Decimal
        ReadOnly Property ProcentajeRealizado As Decimal
        ReadOnly Property ProcentajeRealizadoToString As String
        ReadOnly Property ProcentajeRealizadoValorInt32 As Integer
        ''' <summary>
        ''' Long totals, so counts beyond the Int32 range, such as byte sizes, fit.
        ''' </summary>
        Property Valor100Por100 As Long
        Property ValorParcial As Long
        ReadOnly Property ValorParcialNoRealizado As Long
        ReadOnly Property ValorParcialNoRealizadoToString As String


    End Interface

    ''' <summary>
    ''' Interface para implementar la clase PorcentajeRealizado 
    ''' </summary>
    ''' <remarks>
    ''' Creada : 19/07/2022
    ''' Modificada : 06/02/2026
    ''' 01) Se crea la interface
    ''' </remarks>
    Public Interface IPorcentajeRealizadoTiemposString

        ''' <summary>
        ''' Elapsed, remaining and estimated total time as ready-to-show text.
        ''' </summary>
        Function TiempoInvertidoToString() As String
        Function TiempoRestanteParaAcabarToString() As String
        Function TiempoEstimadoDuracionProcesoToString() As String

    End Interface

    ''' <summary>
    ''' Interface para implementar la clase PorcentajeRealizado 
    ''' </summary>
    ''' <remarks>
    ''' Creada : 19/07/2022
    ''' Modificada : 06/07/2026
    ''' 01) Se crea la interface
    ''' </remarks>
    Public Interface IPorcentajeRealizadoTiemposTimeSpan

        ''' <summary>
        ''' The same three times as TimeSpan values, for arithmetic or custom formatting.
        ''' </summary>
        Function TiempoInvertidoToTimeSpan() As TimeSpan
        Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan
        Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan

    End Interface

End Namespace
