Imports System.Globalization
Imports System.IO

Namespace Util.Numeros

    ''' <summary>
    ''' Datos de progreso de una tarea (el T de IProgress(Of T)): lo realizado (ValorParcial) sobre el
    ''' total (Valor100Por100), su porcentaje y los tiempos, medidos desde que se crea la instancia.
    ''' </summary>
    ''' <remarks>
    ''' Con Valor100Por100 a 0 el porcentaje realizado es 0 (no hay división), porque las tareas
    ''' informan con CreateNew() o New(0, 0, texto) cuando sólo mandan un texto.
    ''' </remarks>
    Public Class PorcentajeRealizadoEventArgs
        Inherits EventArgs
        Implements IPorcentajeRealizado, IPorcentajeRealizadoTiemposString, IPorcentajeRealizadoTiemposTimeSpan, IDisposable

        ''' <summary>
        ''' The stopwatch starts when the field is initialized, that is, when the instance is
        ''' created, so every time below is measured from creation and each new instance has its own
        ''' clock.
        ''' </summary>
        Private ReadOnly campoCronometro As Stopwatch = Stopwatch.StartNew()

        ''' <summary>
        ''' No checks: a partial value above the total, or a negative one, gives percentages above
        ''' 100 or below 0 and a negative pending value.
        ''' </summary>
        Public Sub New(paramValorParcial As Long, paramValor100Por100 As Long, paramIdentificador As String)
            Me.ValorParcial = paramValorParcial
            Me.Valor100Por100 = paramValor100Por100
            Me.Identificador = paramIdentificador
        End Sub

        ''' <summary>
        ''' Instancia con 0 de 0 y un identificador vacío
        ''' </summary>
        Public Shared Function CreateNew() As PorcentajeRealizadoEventArgs
            Return New PorcentajeRealizadoEventArgs(0, 0, String.Empty)
        End Function

#Region "IPorcentajeRealizado"

        ''' <summary>
        ''' The setters are public, so a caller can update ValorParcial on the same instance while
        ''' the clock keeps running; this is what gives the time estimates their meaning.
        ''' </summary>
        Public Property Identificador As String Implements IPorcentajeRealizado.Identificador
        Public Property Valor100Por100 As Long Implements IPorcentajeRealizado.Valor100Por100
        Public Property ValorParcial As Long Implements IPorcentajeRealizado.ValorParcial

        ''' <summary>
        ''' ValorParcial * 100 / Valor100Por100; 0 cuando Valor100Por100 es 0
        ''' </summary>
        Public ReadOnly Property ProcentajeRealizado As Decimal Implements IPorcentajeRealizado.ProcentajeRealizado
            Get
                If Valor100Por100 = 0 Then Return 0D
                ' Decimal arithmetic: 25 of 200 gives 2500 / 200 = 12.5.
                Return CDec(ValorParcial) * 100D / CDec(Valor100Por100)
            End Get
        End Property

        Public ReadOnly Property ProcentajeTareaNoRealizada As Decimal Implements IPorcentajeRealizado.ProcentajeTareaNoRealizada
            Get
                ' With Valor100Por100 at 0 the done percentage is 0, so this returns 100.
                Return 100D - ProcentajeRealizado
            End Get
        End Property

        Public ReadOnly Property ProcentajeRealizadoToString As String Implements IPorcentajeRealizado.ProcentajeRealizadoToString
            Get
                ' 12.5 prints as "12.50 %", or "12,50 %" under a culture that uses a decimal
                ' comma.
                Return String.Format(CultureInfo.CurrentCulture, "{0:0.00} %", ProcentajeRealizado)
            End Get
        End Property

        ''' <summary>
        ''' Porcentaje realizado sin decimales (truncado)
        ''' </summary>
        Public ReadOnly Property ProcentajeRealizadoValorInt32 As Integer Implements IPorcentajeRealizado.ProcentajeRealizadoValorInt32
            Get
                ' Decimal.Truncate drops the fraction toward zero: 12.99 gives 12 and -0.5 gives
                ' 0.
                Return CInt(Decimal.Truncate(ProcentajeRealizado))
            End Get
        End Property

        Public ReadOnly Property ValorParcialNoRealizado As Long Implements IPorcentajeRealizado.ValorParcialNoRealizado
            Get
                ' Goes negative when ValorParcial exceeds Valor100Por100, because nothing bounds
                ' the values.
                Return Valor100Por100 - ValorParcial
            End Get
        End Property

        Public ReadOnly Property ValorParcialNoRealizadoToString As String Implements IPorcentajeRealizado.ValorParcialNoRealizadoToString
            Get
                Return ValorParcialNoRealizado.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

#End Region

#Region "Tiempos"

        Public Function TiempoInvertidoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoInvertidoToTimeSpan
            ' Keeps growing until Dispose stops the stopwatch; after that it stays fixed.
            Return campoCronometro.Elapsed
        End Function

        ''' <summary>
        ''' Tiempo invertido escalado a la tarea completa; 0 mientras no hay nada realizado
        ''' </summary>
        Public Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoEstimadoDuracionProcesoToTimeSpan
            ' Avoids dividing by zero and producing a negative estimate when nothing has been done
            ' yet.
            If ValorParcial <= 0 Then Return TimeSpan.Zero
            ' Elapsed multiplied by total/partial: 30 s elapsed with 25 of 100 done gives 30 × 4 =
            ' 120 s. The Decimal result is converted to ticks with CLng, which rounds.
            Return TimeSpan.FromTicks(CLng(campoCronometro.Elapsed.Ticks * (CDec(Valor100Por100) / CDec(ValorParcial))))
        End Function

        Public Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoRestanteParaAcabarToTimeSpan
            ' 120 s estimated minus 30 s elapsed gives 90 s. When partial is 0 the estimate is 0,
            ' and when partial reaches the total the estimate is about equal to the elapsed time;
            ' either way the difference can come out below zero, hence the clamp. Elapsed is read
            ' once here and once inside the estimate, so the two readings can differ by a few
            ' ticks.
            Dim restante As TimeSpan = TiempoEstimadoDuracionProcesoToTimeSpan() - TiempoInvertidoToTimeSpan()
            If restante < TimeSpan.Zero Then Return TimeSpan.Zero
            Return restante
        End Function

        Public Function TiempoInvertidoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoInvertidoToString
            Return FormatoTiempo(TiempoInvertidoToTimeSpan())
        End Function

        Public Function TiempoRestanteParaAcabarToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoRestanteParaAcabarToString
            Return FormatoTiempo(TiempoRestanteParaAcabarToTimeSpan())
        End Function

        Public Function TiempoEstimadoDuracionProcesoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoEstimadoDuracionProcesoToString
            Return FormatoTiempo(TiempoEstimadoDuracionProcesoToTimeSpan())
        End Function

        ''' <summary>
        ''' hh:mm:ss, con las horas totales (más de 24 si hace falta)
        ''' </summary>
        Private Shared Function FormatoTiempo(paramTiempo As TimeSpan) As String
            ' The hours come from Math.Floor(TotalHours) rather than Hours, so 1 day 2 h 5 min 3 s
            ' prints as "26:05:03"; minutes and seconds are the TimeSpan components.
            Return String.Format(CultureInfo.CurrentCulture, "{0:00}:{1:00}:{2:00}", Math.Floor(paramTiempo.TotalHours), paramTiempo.Minutes, paramTiempo.Seconds)
        End Function

#End Region

        ''' <summary>
        ''' Valores de la instancia, para los informes de las tareas
        ''' </summary>
        Public Function ToInforme() As String
            Using writer As New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("Clase [{0}]", NameOf(PorcentajeRealizadoEventArgs))
                ' Each label is padded with dots to 40 characters, so the {0,-40} alignment adds
                ' nothing and all the colons line up.
                writer.WriteLine("{0,-40}: [{1}]", " - Identificador ".PadRight(40, "."c), Identificador)
                writer.WriteLine("{0,-40}: [{1}]", " - ValorParcial ".PadRight(40, "."c), ValorParcial)
                writer.WriteLine("{0,-40}: [{1}]", " - Valor100Por100 ".PadRight(40, "."c), Valor100Por100)
                writer.WriteLine("{0,-40}: [{1}]", " - ProcentajeRealizado ".PadRight(40, "."c), ProcentajeRealizadoToString)
                writer.WriteLine("{0,-40}: [{1}]", " - ValorParcialNoRealizado ".PadRight(40, "."c), ValorParcialNoRealizado)
                writer.WriteLine("{0,-40}: [{1}]", " - TiempoInvertido ".PadRight(40, "."c), TiempoInvertidoToString())
                ' The elapsed time is read several times while the report is built, so the
                ' invested and remaining lines can differ slightly in the instant they reflect.
                writer.WriteLine("{0,-40}: [{1}]", " - TiempoRestanteParaAcabar ".PadRight(40, "."c), TiempoRestanteParaAcabarToString())
                writer.WriteLine("/Eof  Clase [{0}]", NameOf(PorcentajeRealizadoEventArgs))
                writer.Flush()
                Return writer.ToString()
            End Using
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' This property is not part of any of the implemented interfaces; Dispose sets its backing
        ''' field _IsDisposed.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not _IsDisposed Then
                _IsDisposed = True
                ' Once the stopwatch is stopped, every time value stays at the moment of Dispose;
                ' a second call does nothing.
                campoCronometro.Stop()
            End If
        End Sub

#End Region

    End Class
End Namespace
