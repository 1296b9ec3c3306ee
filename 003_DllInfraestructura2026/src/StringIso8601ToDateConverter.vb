Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

''' <summary>
''' WPF binding converter between text and Date. The interface methods wrap the shared overloads
''' and return DependencyProperty.UnsetValue on any exception, which the binding engine treats
''' as no value produced.
''' </summary>
<ValueConversion(GetType(String), GetType(Date))>
Public Class StringIso8601ToDateConverter
    Implements IValueConverter, IDisposable

    Private campoDisposedValue As Boolean

    Public Sub New()
    End Sub

    Public Shared Function Convert(unaCadenaConfechaIso8601 As String) As Date
        ' Date.Parse reads with the current culture and accepts any format it understands, not
        ' only ISO 8601; null or unparseable text throws.
        Return Date.Parse(unaCadenaConfechaIso8601, CultureInfo.CurrentCulture, DateTimeStyles.RoundtripKind)
    End Function

    Public Shared Function ConvertBack(paramDate As Date) As String
        ' Date.MinValue is written as an all-zero sentinel text instead of being formatted.
        If Date.Compare(paramDate, Date.MinValue) = 0 Then
            Return "0000-00-00T00:00:00"
        Else
            ' The letter Z is copied as a literal and no time-zone conversion is done, so the
            ' Date's stored clock time is written as is.
            Return paramDate.ToString("yyyy-MM-ddTHH:mm:ssZ")
        End If
    End Function

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim resultado As Object
        Try
            Dim cadena As String = CStr(value)
            resultado = Convert(cadena)
        Catch ex As Exception
            resultado = DependencyProperty.UnsetValue
        End Try
        Return resultado
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Dim resultado As Object
        Try
            Dim fecha As Date = CDate(value)
            resultado = ConvertBack(fecha)
        Catch ex As Exception
            resultado = DependencyProperty.UnsetValue
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Returns this same instance, so a caller asking for a provided value gets the converter
    ''' itself.
    ''' </summary>
    Public Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Only raises the flag; the class holds nothing to release and the argument is not read.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            campoDisposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
