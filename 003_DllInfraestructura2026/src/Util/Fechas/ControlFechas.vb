Imports System.IO
Imports System.Text.RegularExpressions

Namespace Util.Fechas
'Principales fuentes de información
'https://www.rfc-es.org/rfc/rfc3339-es.txt
'https://www.rfc-editor.org/rfc/pdfrfc/rfc3339.txt.pdf   Internet Engineering Task Force (IETF)  RFC 3339
'https://datatracker.ietf.org/doc/html/rfc3339
'
'https://www.iso.org/es/iso-8601-date-and-time-format.html
'https://es.wikipedia.org/wiki/ISO_8601

'https://en.wikipedia.org/wiki/Date_format_by_country

'---------
'https://learn.microsoft.com/es-es/dotnet/standard/datetime/customizing-format-strings

Partial Public NotInheritable Class ControlFechas
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; every member is Shared and
    ''' is called as ControlFechas.LaFechaEsCorrecta.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Chequea que la fecha y hora que llegan codificados bajo ISO 8601, sea válida (que los valores esté en los rangos permitidos, que la fecha tenga sentido)
    ''' </summary>
    ''' <param name="paramCadenaConFechaIso8601"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Formatos aceptados  - Caracteres 
    ''' YYYY-MM-DD  o YYYYMMDD
    ''' YYYY-MM-DDTHH:MM:SS  o YYYYMMDDTHHMMSS
    ''' YYYY-MM-DDTHH:MM:SSZ o YYYYMMDDTHHMMSSZ
    ''' </remarks>
    Public Overloads Shared Function LaFechaEsCorrecta(paramCadenaConFechaIso8601 As String) As ValidationResult2026
        '
        'PARÁMETRO -------------------------------------------------
        If String.IsNullOrWhiteSpace(paramCadenaConFechaIso8601) = True Then
            ' Null, empty and whitespace-only input are rejected before any parsing, so the later
            ' Substring calls always have a string to work on.
            Return New ValidationResult2026(False, "Problema - [Cadena con la fecha] - No puede tener un valor NULL, Empty o WhiteSpace")
        End If

        'Chequeos de validación del parámetro ---------------------------------
        'La fecha debe estar expresada bajo el formato ISO8601 en UTC con el valor 'Z' de zona. (Zulu time zone), es la zona por defecto porque es la coordinada universal de tiempos y las demás son diferencial en más o menos HORAS con respecto al UTC
        'Ejemplos:
        ' 20240723 
        ' 20240723082500 
        ' 20240723082500Z 
        ' 2024-07-23 
        ' 2024-07-23T08:25:00  --> ISO8601
        ' 2024-07-23T08:25:00Z --> ISO8601 en UTC
        '
        'Elimino los punto de separación
        '2024-07-23 --> 20240723
        Dim CadenaSinSeparadores As String = paramCadenaConFechaIso8601
        ' Every separator and the letters T and Z are removed wherever they occur, so their
        ' positions are not checked and only the remaining character count decides the format. For
        ' example, "2024-07-23T08:25:00Z" becomes "20240723082500" (14 characters) and
        ' "2024/07/23" becomes "20240723" (8). The removal is case-sensitive, so a lowercase t or
        ' z stays in the string and changes its length.
        CadenaSinSeparadores = CadenaSinSeparadores.Replace("-", "")
        '2024/07/23 --> 20240723
        CadenaSinSeparadores = CadenaSinSeparadores.Replace("/", "")
        '2024_07_23 --> 20240723
        CadenaSinSeparadores = CadenaSinSeparadores.Replace("_", "")
        '08:25:00 --> 082500
        CadenaSinSeparadores = CadenaSinSeparadores.Replace(":", "")
        '20240723T082500 --> 20240723082500
        CadenaSinSeparadores = CadenaSinSeparadores.Replace("T", "")
        '20240723082500Z --> 20240723082500
        CadenaSinSeparadores = CadenaSinSeparadores.Replace("Z", "")
        '
        'Parámetro para que la RegEx que compruebe el general formato inicial
        'Que esté solo fecha
        ' YYYY-MM-DD ó YYYY/MM/DD ó YYYY_MM_DD  ó YYYYMMDD
        'o bien que contenga fecha y hora
        ' YYYY-MM-DDTHH:MM:SS ó YYYY/MM/DDTHH:MM:SS ó YYYY_MM_DDHH:MM:SS ó YYYYMMDDTHHMMSS
        ' YYYY-MM-DDTHH:MM:SSZ ó YYYY/MM/DDTHH:MM:SSZ ó YYYY_MM_DDHH:MM:SSZ ó YYYYMMDDHHMMSSZ
        'Lo que tenga de mas se elimina
        '
        'De manera adicional vamos a trabajar con la cadena sin separadores.
        '
        'La cadena original "2024-07-23" se convierte en "20240723"
        'La cadena original "2024-07-23T08:17:00" se convierte en "20240723081700"
        'La cadena original "2024-07-23T08:17:00Z" se convierte en "20240723081700"
        'El formato de fecha sin separadores o es de tamaño 8 (YYYYMMDD) o bien 14 (YYYYMMDDHHMMSS)
        'De esta forma nos evitamos las comas, puntos, Z, etc..
        '
        'Validamos el Formato general del parámetro
        '-------------------------------------------
        If CadenaSinSeparadores.Length <> 8 Then
            'Si no es igual a 8 para ser una cadena de fecha, tiene que ser 14 para contemplar fecha y tiempo en formato ISO8601
            If CadenaSinSeparadores.Length <> 14 Then
                'No contempla las 2 posibilidades
                'Devolvemos un error
                Dim mensajeError As String
                ' Any length other than 8 or 14 after stripping ends here. For example,
                ' "2024-07-23T08:25:00.123" keeps the dot and the fraction, strips to 18
                ' characters and is rejected; an offset such as "+02:00" adds 5 characters and is
                ' rejected the same way. The message shows both lengths and the accepted formats.
                Using output As New StringWriter()
                    output.WriteLine()
                    output.WriteLine("Problema - [Cadena con la fecha] - El formato de la cadena con la fecha no es correcto")
                    output.WriteLine("Problema - [Cadena recibida....... - Length {0,3}] - [{1}]", paramCadenaConFechaIso8601.Length, paramCadenaConFechaIso8601)
                    output.WriteLine("Problema - [Cadena sin separadores - Length {0,3}] - [{1}]", CadenaSinSeparadores.Length, CadenaSinSeparadores)
                    output.WriteLine("")
                    output.WriteLine("Reglas de negocio:")
                    output.WriteLine(" - )  El formato de fecha y hora debe ser formato ISO 8601:")
                    output.WriteLine("      YYYY-MM-DD  o YYYYMMDD")
                    output.WriteLine("      YYYY-MM-DDTHH:MM:SS  o YYYYMMDDTHHMMSS")
                    output.WriteLine("      YYYY-MM-DDTHH:MM:SSZ o YYYYMMDDTHHMMSSZ")
                    output.WriteLine(" - ) La cadena sin separadores tiene que tener exactamente")
                    output.WriteLine("     o bien  8 caracteres (YYYYMMDD)")
                    output.WriteLine("     o bien 14 caracteres (YYYYMMDDHHMMSS)")
                    output.WriteLine(" - ) Año....: 4 dígitos (1582-9999) ")
                    output.WriteLine(" - )          [1582 es el año en que se introdujo el calendario gregoriano, por lo que no se permiten fechas anteriores a esta fecha]")
                    output.WriteLine(" - )          [9999 Es un valor que estimo suficientemente alto]")
                    output.WriteLine(" - ) Mes....: 2 dígitos (01-12)")
                    output.WriteLine(" - ) Día....: 2 dígitos (01-31)")
                    output.WriteLine(" - ) Hora...: 2 dígitos (00-23)")
                    output.WriteLine(" - ) Minuto.: 2 dígitos (00-59)")
                    output.WriteLine(" - ) Segundo: 2 dígitos (00-59)")
                    output.WriteLine(" - ) Año, mes y día deben ser coherentes")
                    output.WriteLine("     (no puede haber un 31 de febrero, ni un 30 de febrero, ni un 29 de febrero en un año no bisiesto)")
                    output.WriteLine("     Los meses de 30 días no pueden tener 31")
                    output.WriteLine("     Los meses de 31 días no pueden tener un valor superior a 31")
                    output.WriteLine("/Eof")
                    output.Flush()
                    mensajeError = output.ToString()
                End Using
                Return New ValidationResult2026(False, mensajeError)
            End If
        End If
        '
        'El formato de la cadena es correcto: tenemos una cadena de fecha codificada en ISO8601 y sin separadore.
        'Desgranamos los valores para evaluarlos uno a uno como corresponde
        'Vamos a trabajar con las porciones YYYYMMDDHHMMSS
        Try
            ' Values are read from fixed positions in the stripped string: 0-3 year, 4-5 month,
            ' 6-7 day, and for 14 characters 8-9 hour, 10-11 minute, 12-13 second. For example,
            ' "20240723082500" gives 2024, 7, 23, 8, 25, 0.
            Dim año As Integer = Convert.ToInt32(CadenaSinSeparadores.Substring(0, 4)) 'Devuelve YYYY
            Dim mes As Integer = Convert.ToInt32(CadenaSinSeparadores.Substring(4, 2)) 'Devuelve MM
            Dim dia As Integer = Convert.ToInt32(CadenaSinSeparadores.Substring(6, 2)) 'Devuelve DD
            'Valores de hora, minutos y segundos por defecto en 0
            Dim hora = 0
            Dim min = 0
            Dim seg = 0
            ' An 8-character string leaves hour, minute and second at 0, so a date-only value is
            ' checked as midnight.
            If CadenaSinSeparadores.Length = 14 Then
                'si tiene 14 la cadena hay datos de tiempo, sino no los hay
                hora = Convert.ToInt32(CadenaSinSeparadores.Substring(8, 2)) 'devuelve HH
                min = Convert.ToInt32(CadenaSinSeparadores.Substring(10, 2)) 'devuelve MM
                seg = Convert.ToInt32(CadenaSinSeparadores.Substring(12, 2)) 'devuelve SS
            End If
            ' The range checks are delegated to the seven-argument overload with milliseconds
            ' fixed at 0, since the string format carries none.
            Return ControlFechas.LaFechaEsCorrecta(año, mes, dia, hora, min, seg, 0)
        Catch ex As Exception
            ' Catches a conversion failure in any non-numeric portion and returns it as a failed
            ' result instead of throwing. For example, "2024AB23" has length 8, but "AB" cannot be
            ' converted.
            Return New ValidationResult2026(False, $"ERROR - [Cadena con la fecha = {paramCadenaConFechaIso8601}] - ERROR {ex.Message}")
        End Try

    End Function
    ''' <summary>
    ''' Chequea que los componentes de una fecha correspondan a valores 'reales'
    ''' </summary>
    ''' <param name="año">valor 'año' que compone una fecha a comprobar. Debe ser un valor positivo de 4 dígitos 1582-9999</param>
    ''' <param name="mes">valor 'mes' que compone una fecha a comprobar. Debe ser un valor positivo 1-12</param>
    ''' <param name="dia">valor 'dia' que compone una fecha a comprobar. Debe ser un valor positivo 1-31 en función de 'mes' y del 'año'</param>
    ''' <returns></returns>
    Public Overloads Shared Function LaFechaEsCorrecta(año As Integer, mes As Integer, dia As Integer) As ValidationResult2026
        ' Date-only check: the time components are passed as 0, which always pass their range
        ' tests, so only year, month and day can fail.
        Return LaFechaEsCorrecta(año, mes, dia, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Every rule is tested and its message written even after an earlier failure, so one call
    ''' reports all problems. The text is always built but is returned only when hayproblemas is
    ''' True. Accepted ranges are year 1582-9999, month 1-12, day within the month, hour 0-23,
    ''' minute and second 0-59, and millisecond 0-999.
    ''' </summary>
    Public Overloads Shared Function LaFechaEsCorrecta(año As Integer, mes As Integer, dia As Integer, hora As Integer, min As Integer, seg As Integer, mls As Integer) As ValidationResult2026
        Dim hayproblemas As Boolean = False
        Dim mensajeError As String = String.Empty
        Using output As New System.IO.StringWriter()
            output.WriteLine()
            output.WriteLine("La fecha no es correcta")
            '
            If año = 0 Then
                ' Year 0 also fails the minimum-year check below, so it produces two messages.
                output.WriteLine("Problema - [Año] - En una fecha, un año NUNCA puede tomar el valor cero (0)")
                hayproblemas = True
            End If
            If año < 1582 Then
                output.WriteLine("Problema - [Año] - El año mínimo es 1582 [1582 es el año en que se introdujo el calendario gregoriano, por lo que no se permiten fechas anteriores a esta fecha]")
                hayproblemas = True
            End If
            If año > 9999 Then
                output.WriteLine("Problema - [Año] - El año máximo es 9999 ")
                hayproblemas = True
            End If
            '
            If mes < 1 OrElse mes > 12 Then
                output.WriteLine("Problema - [Mes = {0}] - El rango de los meses es [1 hasta 12]", mes)
                hayproblemas = True
            End If
            If dia < 1 Then
                output.WriteLine("Problema - [Día = {0}] - El rango de los días es [1 hasta 31]", dia)
                hayproblemas = True
            End If
            If mes = 2 Then '------------------------------------------------------------------------------------------------------------------------
                '
                'uh oh... estoy trabajando con el mes de Febrero (más jodido de equiparar: en nuestro calendario puede tener 28,29 días)
                'lo evaluo en solitario
                If (año Mod 4 = 0) And ((año Mod 100 <> 0) Or (año Mod 400 = 0)) Then
                    'We have a leap year --> Año bisiesto
                    If dia > 29 Then
                        output.WriteLine("Problema - Mes de Febrero - El [año = {0}] (Año bisiesto), El [Día = {1}] Es superior al rango permitido [1 hasta 29]", año, dia)
                        hayproblemas = True
                    End If
                Else
                    'Normal year     --> Año NO bisiesto
                    If dia > 28 Then
                        output.WriteLine("Problema - Mes de Febrero - El [año = {0}] (Año normal), El [Día = {1}] Es superior al rango permitido [1 hasta 28]", año, dia)
                        hayproblemas = True
                    End If
                End If
                '
                'FIN
            End If

            ' Thirty-day months; the upper bound for the day is checked per group of months
            ' because it depends on the month.
            If mes = 4 OrElse mes = 6 OrElse mes = 9 OrElse mes = 11 Then '-------------------------------------------------------------------------
                If dia > 30 Then
                    output.WriteLine("Problema - [año = {0}] (Año normal), [Mes = {1}] , [Día = {2}] Es superior al rango permitido [1 hasta 30]", año, mes, dia)
                    hayproblemas = True
                End If
            End If
            ' For 31-day months the upper bound is 31, the same limit the general day message
            ' states.
            If mes = 1 OrElse mes = 3 OrElse mes = 5 OrElse mes = 7 OrElse mes = 8 OrElse mes = 10 OrElse mes = 12 Then '------------------------
                If dia > 31 Then
                    output.WriteLine("Problema - [año = {0}] (Año normal), [Mes = {1}] , [Día = {2}] Es superior al rango permitido [1 hasta 31]", año, mes, dia)
                    hayproblemas = True
                End If
            End If

            ' rango horario: 0 = medianoche, 12 = mediodía, 23 = hora anterior a la medianoche
            If hora < 0 OrElse hora > 23 Then
                output.WriteLine("Problema - [hora = {0}] - El rango permitido [0 hasta 23]", hora)
                hayproblemas = True
            End If
            If min < 0 OrElse min > 59 Then
                output.WriteLine("Problema - [Minutos = {0}] - El rango permitido [0 hasta 59]", min)
                hayproblemas = True
            End If
            If seg < 0 OrElse seg > 59 Then
                output.WriteLine("Problema - [Segundos = {0}] - El rango permitido [0 hasta 59]", seg)
                hayproblemas = True
            End If
            ' Milliseconds arrive only through this overload; the other overloads always pass 0.
            If mls < 0 OrElse mls > 999 Then
                output.WriteLine("Problema - [Milisegundos = {0}] - El rango permitido [0 hasta 999]", mls)
                hayproblemas = True
            End If
            output.Flush()
            mensajeError = output.ToString()
        End Using

        ' A valid result carries String.Empty as its message.
        If hayproblemas = True Then
            Return New ValidationResult2026(False, mensajeError)
        Else
            Return New ValidationResult2026(True, String.Empty)
        End If
    End Function

End Class
End Namespace
