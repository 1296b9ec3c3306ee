Namespace Util.Fechas

    ''' <summary>
    ''' ------
    ''' Sistema de Representación en Cifras Numéricas de fechas y horas del tipo de la norma ISO 8601.
    ''' 
    ''' <example>
    ''' Verificación de Completitud de los Métodos a dar como válidos en esta CLASE
    ''' </example>
    ''' <remarks>
    ''' Antes de utilizar un procedimiento, debes comprobar, qué casos y métodos son los
    ''' que llegarán a tu clase de trabajo.
    ''' Por ejemplo:
    ''' Si utilizo el método FechaCompletaLocal que a su vez está en sobrecarga con:
    '''  System.DateTime.Now
    '''  System.DateTime.UtcNow
    '''  System.DateTime.Today   
    ''' ¿Cuáles demonios, debo incorporar en mi repertorio?
    ''' Una advertencia. 
    ''' Los métodos utilizados en este módulo trabajan con
    ''' System.DateTime
    '''  -- year 0001-01-01 00:00:00
    ''' hasta 
    '''  -- 9999-12-31 235960
    ''' Pero se implementa sin paréntesis de sentido. 
    ''' Debes tener cuidado con qué fechas utilizar.
    ''' La comprobación y el cuidado está en el desarrollo de tu proceso.
    ''' Esta base de clases, debe de contener variantes de los métodos más utilizados.
    ''' </remarks>
    Public Class Iso8601FechasMasHorasCompleta
        Implements IDisposable

#Region "Representación Fechas formato ISO 8601 Fecha-Hora Local"
        ''' <summary>
        ''' Método que representa la fecha y hora local en sistema ISO 8601, formato Extendido 
        ''' <example>Ejemplo: 
        ''' <code>return dosmilquince(2015)-enero(01)-Dia 01(01) T(Caracter separador)
        ''' <para> hora-19(19):minuto-02(02):segundo-58(58).from System.Datetime.Now </para>
        ''' </code>
        ''' resultado ==> "2015-01-01T19:02:58"
        ''' </example>
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Las fechas estarán ajustadas a la hora Local del Sistema y a los decimales
        ''' que se quieran representar. Nunca se devolverán fracciones inferiores al segundo
        ''' </remarks>
        Public Function FechaCompletaLocalFormatoExtendido() As String
            '====================================================


            ' Nota: La razón mi real por la que lo hice, es porque el litij,
            ' no me generá (por software) la fecha en formato XXXX-YY-MMTyy:mm:ss.zzz(Z)
            ' No obstante, a sistemas concretos que genera logs de lo que genera Negocio
            '

            ' System.DateTime.Now

            Dim ahora As DateTime = DateTime.Now
            ' Local clock value. The text carries no offset, so the zone cannot be recovered from
            ' it.
            Dim result As String = FechaCompletaLocalFormatoExtendido(ahora)
            Return result

        End Function

        ''' <summary>
        ''' Versión Sobrecargada que trabaja sobre: System.DateTime.Now
        ''' </summary>
        ''' <param name="paramUnaFecha"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FechaCompletaLocalFormatoExtendido(ByVal paramUnaFecha As DateTime) As String
            '====================================================
            'Partes de una fecha formato extendido.
            '   0               1           2                       3                4           
            '  '----------------------------------------------------|--------------------------'
            '  'Dosmildosce(2012)-Mes02(02)-Dia07(07)T(Car sep) Hora 13(13):Min28(28):Seg31(31)
            '  '----AA Fecha (2012-02-07)-------------------------|------HH Hora = 13:28:31----'
            '  'RESULTA ES: 2012-02-07T13:31:58"
            '  '----------------------------------------------------|--------------------------'
            '  '                YYYY-MM-DD                          |           HH:MM:SS
            '  '│    ├─día del mes (de 01 a 31)                    |       └Segundo(00 a 59)
            '  '│    └─mes (de 01 a 12)                             |   └minuto(00 a 59)
            '  '│                                                   | hora(00 a 23)____
            '  '└ año con cuatro cifras                                  ^Separa Hora-Fecha 
            '   El uso de ceros a la derecha es obligatorio.
            '====================================================

            Dim result As String = String.Format("{0,4:0000}-{1,2:00}-{2,2:00}T{3,2:00}:{4,2:00}:{5,2:00}",
                                                 paramUnaFecha.Year,
                                                 paramUnaFecha.Month,
                                                 paramUnaFecha.Day,
                                                 paramUnaFecha.Hour,
                                                 paramUnaFecha.Minute,
                                                 paramUnaFecha.Second
                                                 )
            ' The year is padded to four digits and every other field to two. Fractions of a
            ' second are dropped, not rounded, and DateTime.Kind is not read. For example, 7
            ' February 2012 13:28:31.999 gives "2012-02-07T13:28:31".
            Return result
        End Function

        ''' <summary>
        ''' Método que representa la fecha y hora Universal en sistema ISO 8601, formato Extendido.
        ''' <example>Ejemplo: 
        ''' <code>return dosmilquince(2015)-enero(01)-Dia 01(01)
        ''' T(Caracter separador)
        ''' hora-19(19):minuto-02(02):segundo-58(58).Z (Letra Zulú, identificado UTC=GMT) from System.Datetime.UtcNow</code>
        ''' resultado ==> "2015-01-01T19:02:58Z"
        ''' </example>
        ''' </summary>
        ''' <returns>Las fechas estarán ajustadas a la hora Universal Coordinada y
        ''' a los decimales que se quieran representar en un sistema ISO 8601
        ''' Nota Zulu. Marcar zona horaria en los sistemas ISO 8601. Una "Z" mayúscula al final de la 
        ''' representación numérica, representa la hora UTC=GMT
        ''' Nunca se devolverán fracciones inferiores al segundo</returns>
        Public Function FechaCompletaUtcFormatoExtendido() As String
            '====================================================
            ' System.DateTime.UtcNow

            Dim ahora As DateTime = DateTime.UtcNow
            ' UtcNow is passed, so the fields formatted are already UTC.
            Dim result As String = FechaCompletaUtcFormatoExtendido(ahora)
            Return result
        End Function

        ''' <summary>
        ''' Versión Sobrecargada que trabaja sobre: System.DateTime.UtcNow
        ''' </summary>
        ''' <param name="paramUnaFecha"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FechaCompletaUtcFormatoExtendido(ByVal paramUnaFecha As DateTime) As String
            ' Reutilizo el método que actualmente implementa la fecha local. Ojo con la hora
            Dim fechaLocal As String = FechaCompletaLocalFormatoExtendido(paramUnaFecha)
            ' The value is not converted, only suffixed with "Z", so the caller must pass a UTC
            ' time. Otherwise the local clock is labelled as UTC. For example, 2015-01-01 19:02:58
            ' UTC gives "2015-01-01T19:02:58Z".
            Dim result As String = String.Format("{0}Z", fechaLocal)
            Return result
        End Function

#End Region

#Region "Representación Fechas formato ISO 8601 Fecha-Hora Local"
        ''' <summary>
        ''' Método que representa la fecha y hora local en sistema ISO 8601, formato Basico 
        ''' <example>Ejemplo: 
        ''' <code>return dosmilquince(2015)-enero(01)-Dia 01(01) T(Caracter separador)
        ''' <para> hora-19(19):minuto-02(02):segundo-58(58).from System.Datetime.Now </para>
        ''' </code>
        ''' resultado ==> "20150101T190258"
        ''' </example>
        ''' </summary>
        ''' <returns>Las fechas estarán ajustadas a la hora Local del Sistema y a los decimales
        ''' que se quieran representar en un sistema ISO 8601
        ''' Nunca se devolverán fracciones inferiores al segundo</returns>
        Public Function FechaCompletaLocalFormatoBasico() As String
            '====================================================

            ' Partes de una fecha formato básico.
            ' System.DateTime.Now

            Dim ahora As DateTime = DateTime.Now
            ' Local clock value, as in the extended form, so no zone appears in the text.
            Dim result As String = FechaCompletaLocalFormatoBasico(ahora)
            Return result

        End Function

        ''' <summary>
        ''' Versión Sobrecargada que trabaja sobre: System.DateTime.Now
        ''' </summary>
        ''' <param name="paramUnaFecha"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FechaCompletaLocalFormatoBasico(ByVal paramUnaFecha As DateTime) As String

            'Partes de una fecha formato básico.
            '   0               1           2                       3            4             
            '  '----------------------------------------------------|--------------------------'
            '  'Dosmildosce(2012)-Mes02(02)-Dia07(07)T(Car sep) Hora 13(13):Min28(28):Seg31(31)
            '  '----AA Fecha (2012-02-07)-------------------------|------HH Hora = 13:28:31----'
            '  'RESULTA ES: 20120207T132831"
            '  '----------------------------------------------------|--------------------------'
            '  '                    YYYYMMDD                        |           HHMMSS
            '  '│    ├─día del mes (de 01 a 31)                    |       └Segundo(00 a 59)
            '  '│    └─mes (de 01 a 12)                             |   └minuto(00 a 59)
            '  '│    Si el día es < de 10, se rellena con un cero   | hora(00 a 23)___
            '  '└ año con cuatro cifras                                  ^Separa Hora-Fecha 
            '   Los ceros a la derecha son obligatorios.

            Dim result As String = String.Format("{0,4:0000}{1,2:00}{2,2:00}T{3,2:00}{4,2:00}{5,2:00}",
                                                 paramUnaFecha.Year,
                                                 paramUnaFecha.Month,
                                                 paramUnaFecha.Day,
                                                 paramUnaFecha.Hour,
                                                 paramUnaFecha.Minute,
                                                 paramUnaFecha.Second
                                                 )
            ' Same fields as the extended form, with no separators except "T". For example, 7
            ' February 2012 13:28:31 gives "20120207T132831". The hour uses the 0 to 23 clock.
            Return result
        End Function

        ''' <summary>
        ''' Método que representa la fecha y hora Universal en sistema ISO 8601, formato Basico
        ''' <example>Ejemplo: 
        ''' <code>return dosmilquince(2015)-enero(01)-Dia 01(01)
        ''' T(Caracter separador)
        ''' hora-19(19):minuto-02(02):segundo-58(58).Z (Letra Zulú, identificado UTC=GMT) from System.Datetime.UtcNow</code>
        ''' resultado ==> "20150101T190258Z"
        ''' </example>
        ''' </summary>
        ''' <returns>Las fechas estarán ajustadas a la hora Universal Coordinada y
        ''' a los decimales que se quieran representar en un sistema ISO 8601
        ''' Nota Zulu. Marcar zona horaria en los sistemas ISO 8601. Una "Z" mayúscula al final de la 
        ''' representación numérica, representa la hora UTC=GMT
        ''' Nunca se devolverán fracciones inferiores al segundo</returns>
        Public Function FechaCompletaUtcFormatoBasico() As String
            '====================================================
            ' System.DateTime.UtcNow

            Dim ahora As DateTime = DateTime.UtcNow
            Dim result As String = FechaCompletaUtcFormatoBasico(ahora)
            Return result
            '
        End Function

        ''' <summary>
        ''' Versión Sobrecargada que trabaja sobre: System.DateTime.UtcNow
        ''' </summary>
        ''' <param name="paramUnaFecha"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FechaCompletaUtcFormatoBasico(ByVal paramUnaFecha As DateTime) As String
            ' Reutilizo el método que actualmente implementa la fecha local. Ojo con la hora
            Dim fechaLocal As String = FechaCompletaLocalFormatoBasico(paramUnaFecha)
            ' As in the extended form, only a "Z" is appended. A UTC input of 2015-01-01 19:02:58
            ' gives "20150101T190258Z".
            Dim result As String = String.Format("{0}Z", fechaLocal)
            Return result
        End Function
#End Region

#Region "Dispose de la Clase"
        ''' <summary>
        ''' Desarrollo del patrón [dispose]
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean
        ''' <summary>
        ''' No member reads this flag, so the formatting methods keep working after Dispose.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Reservo memoria??
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            'si has llamado a esta zona, sabrás cuando se realiza la limpieza
            If campoDisposedValue = False Then
                ' The flag is only set on a direct Dispose call. A call with False leaves
                ' IsDisposed as False.
                If paramQuienMeLLama = True Then
                    'Aquí dejar los procedimientos de limpieza (eliminación de los objetos.
                    ' Si true, se trata de una llamada directa ...

                    ' Ponemos a NuLL los objetos y las referencias (si las hubiese..)

                    campoDisposedValue = True
                Else
                    ' Si false, me ha llamado el Garbage Collector 
                    '    ... no vayas buscado cosas en el patio de mi casa
                End If
            End If
        End Sub

        ''' <summary>
        ''' Desarrollo del patrón [dispose]
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(paramQuienMeLLama As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
