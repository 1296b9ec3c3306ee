Namespace Util.Fechas

    ''' <summary>
    ''' Builds ISO 8601 date-time strings to the second, in extended form (with separators) and
    ''' basic form, for the current time or for a given DateTime. Both forms strip to 14 digits and
    ''' are accepted by ControlFechas.LaFechaEsCorrecta.
    ''' </summary>
    Public Class Iso8601FechasMasHorasCompleta
        Implements IDisposable

        Public Sub New()
        End Sub

        'Formato extendido (con separadores) - hora local
        Public Function FechaCompletaLocalFormatoExtendido() As String
            Dim fecha As DateTime = DateTime.Now
            Return FechaCompletaLocalFormatoExtendido(fecha)
        End Function

        Public Function FechaCompletaLocalFormatoExtendido(paramUnaFecha As DateTime) As String
            ' Each part is zero-padded to a fixed width, e.g. 23 July 2024 08:05:09 gives
            ' "2024-07-23T08:05:09". Fractional seconds and any offset are dropped.
            Dim resultado As String = String.Format("{0,4:0000}-{1,2:00}-{2,2:00}T{3,2:00}:{4,2:00}:{5,2:00}", paramUnaFecha.Year, paramUnaFecha.Month, paramUnaFecha.Day, paramUnaFecha.Hour, paramUnaFecha.Minute, paramUnaFecha.Second)
            Return resultado
        End Function

        'Formato extendido (con separadores) - UTC
        Public Function FechaCompletaUtcFormatoExtendido() As String
            Dim fecha As DateTime = DateTime.UtcNow
            Return FechaCompletaUtcFormatoExtendido(fecha)
        End Function

        Public Function FechaCompletaUtcFormatoExtendido(paramUnaFecha As DateTime) As String
            ' Appends Z without converting the value, so the caller must pass a UTC DateTime; the
            ' parameterless overload does this with DateTime.UtcNow.
            Dim resultado As String = $"{FechaCompletaLocalFormatoExtendido(paramUnaFecha)}Z"
            Return resultado
        End Function

        'Formato básico (sin separadores) - hora local
        Public Function FechaCompletaLocalFormatoBasico() As String
            Dim fecha As DateTime = DateTime.Now
            Return FechaCompletaLocalFormatoBasico(fecha)
        End Function

        Public Function FechaCompletaLocalFormatoBasico(paramUnaFecha As DateTime) As String
            ' The basic form keeps the T between date and time, e.g. "20240723T080509".
            Dim resultado As String = String.Format("{0,4:0000}{1,2:00}{2,2:00}T{3,2:00}{4,2:00}{5,2:00}", paramUnaFecha.Year, paramUnaFecha.Month, paramUnaFecha.Day, paramUnaFecha.Hour, paramUnaFecha.Minute, paramUnaFecha.Second)
            Return resultado
        End Function

        'Formato básico (sin separadores) - UTC
        Public Function FechaCompletaUtcFormatoBasico() As String
            Dim fecha As DateTime = DateTime.UtcNow
            Return FechaCompletaUtcFormatoBasico(fecha)
        End Function

        Public Function FechaCompletaUtcFormatoBasico(paramUnaFecha As DateTime) As String
            ' Like the extended UTC variant, this only appends Z, giving "20240723T080509Z" for a
            ' value already in UTC.
            Dim resultado As String = $"{FechaCompletaLocalFormatoBasico(paramUnaFecha)}Z"
            Return resultado
        End Function

#Region "Gestión interna de LIBERACIONES - Interface System.IDisposable"
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Only sets the flag; the class holds no resources to release.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private campoDisposedValue As Boolean
#End Region

    End Class

End Namespace
