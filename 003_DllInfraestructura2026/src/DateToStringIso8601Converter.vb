Option Strict On

Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.DependencyProperty


''' <summary>
''' Estándar ISO (International Organization for Standardization) 8601, y estándar correspondiente del 
''' American National Standards Institute (ANSI, ) Esta norma da un formato numérico no ambiguo para 
''' representar las fechas y horas. [Date e Time values according to the Gregorian calendar. 
''' ||wikipedia||    YYYY MM DD T hh mm ss   W H D, Donde (T separador entre DATA y TIME of representation)
'''                  _1  _2 _3   _4 _5 _6 intersección
'''                                            ___________
'''                                            _7 _8 _9 _10  INTERVALO
'''                  1     2     3     4   
'''                  1234567890123456789012345678901234567890   
'''||Wpf||          2011-03-04T08:20:24Z
'''                  1234567890123456789
'''                                  1234
'''                            123456
'''                      12345
'''                      1234567890
''' Esta clase me permite cambiar de una propiedad de TIPO tiempo a TIPO string iso8601 y viceversa.
'''   1. Pasar de una propiedad a "iso8601" string.
'''   2. Tomar un valor "iso8601" string hacerlo una clase de tiempo.
''' En un atributo de Dependencia, a veces, no me dejan guardar valores del tipo Date 
''' ya que puede generarse confusión entre las fechas de Norte américa y Europa, por eso suelo convertir
''' a tipo de fecha estándar "iso8601"
''' </summary>
''' <remarks></remarks>
<ValueConversion(GetType(Date), GetType(String))>
Public Class DateToStringIso8601Converter
    Implements IValueConverter
    Implements IDisposable

    ''
    '     (wikipedia) Date e Time values according to the Gregorian calendar.
    ''                  YYYY MM DD T hh mm ss   W H D
    '                                   _____________
    '                                    1 2 3 4
    '                                     Intersecciones
    ''                  _1  _2 _3   _4 _5 _6 intersección   
    '                                   ___________
    '                                    7 8 9 10 Intervalos
    ''                  1     2     3     4   
    ''                  1234567890123456789012345678901234567890
    ''Ejemplo:
    ''<Wpf>             2011-03-04T08:20:24Z
    ''                  1234567890123456789

    Public Shared Function Convert(paramDate As Date) As String
        ' Comparing with Nothing tests for the default Date, 1 January of year 1 at midnight; that
        ' value returns a fixed all-zero text instead of a formatted date.
        If paramDate = Nothing Then
            ''El '0' entonces no hay fecha o un desastre... 
            ''Lo que le digo que devuelva es una cadena sin.. solo separadores
            Return "0000-00-00T00:00:00"
        Else
            ''Siempre pasarlo a "string" ya de por si complejo para representarlo, pasarle el formato ISO8601
            ''Asegurar que WPF no va a confundir formatos de Norte-América a Europa o viceversa. 
            Dim foDate As String = paramDate.ToString("yyyy-MM-ddTHH:mm:ssZ")
            ' T and Z are copied as literal characters and no conversion to UTC is made, so 4
            ' March 2011 08:20:24 gives 2011-03-04T08:20:24Z whatever the date's kind.
            Return foDate
        End If
    End Function

    ''' <summary>
    ''' Date.Parse reads the text with the current culture and throws FormatException or
    ''' ArgumentNullException on text it cannot read, including the all-zero text from Convert.
    ''' </summary>
    Public Shared Function ConvertBack(unaCadenaConfechaIso8601 As String) As Date
        ''unaCadenaConfechaIso8601 formato está en formato iso8601
        ''Siempre pasarlo a "string" ya de por si complejo para representarlo, pasarle el formato ISO8601
        ''Asegurar que WPF no va a confundir formatos de Norte-América a Europa o viceversa. 
        Return Date.Parse(unaCadenaConfechaIso8601, CultureInfo.CurrentCulture, DateTimeStyles.RoundtripKind)
    End Function

    ''' <summary>
    ''' CDate turns the bound value into a Date; Nothing becomes the default Date and so the
    ''' all-zero text, and any conversion error yields UnsetValue.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Try
            Dim fecha As Date = CDate(value)
            Return Convert(fecha)
        Catch ex As Exception
            Return UnsetValue
        End Try
    End Function

    ''' <summary>
    ''' The text goes through the shared ConvertBack; any parse failure yields UnsetValue, which
    ''' leaves the bound source unchanged.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Dim fecha As String = CStr(value)
            Return ConvertBack(fecha)
        Catch ex As Exception
            Return UnsetValue
        End Try
    End Function

    ''' <summary>
    ''' Returns this same instance, in the shape of a markup extension's ProvideValue.
    ''' </summary>
    Public Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    ''' <summary>
    ''' Set on the first Dispose call of either kind.
    ''' </summary>
    Private campoDisposedValue As Boolean 'To detect redundant calls

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' IDisposable
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Marks the instance disposed on the first call whatever the flag; neither branch has
        ' anything to release.
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama = True Then
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
        Dispose(True)
        ' SuppressFinalize skips finalization for this instance after disposal.
        GC.SuppressFinalize(Me)
    End Sub
End Class
