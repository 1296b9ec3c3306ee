Imports System.Globalization
Imports System.IO
Imports System.Windows.Data
Imports System.Windows.DependencyProperty

''' <summary>
''' Declares FileInfo as the source type and String as the target type for tools that read the
''' binding.
''' </summary>
<ValueConversion(GetType(FileInfo), GetType(String))>
Public Class FileInfoToStringConverter
    Implements IValueConverter

    ''' <summary>
    ''' Convierte un objeto FileInfo a una cadena que representa su ruta completa.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="targetType"></param>
    ''' <param name="parameter"></param>
    ''' <param name="culture"></param>
    ''' <returns></returns>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Any value that is not a FileInfo, including Nothing, yields UnsetValue, which a binding
        ' treats as no value and replaces with its FallbackValue or the property default.
        Try
            Dim loFileInfo As FileInfo = TryCast(value, FileInfo)
            If loFileInfo IsNot Nothing Then
                ' Si el objeto es de tipo FileInfo, devuelve su ruta completa como una cadena
                Return loFileInfo.FullName
            End If
            Return UnsetValue
        Catch ex As Exception
            Return UnsetValue
            ' Maneja la excepción o simplemente ignora el error
        End Try
    End Function

    ''' <summary>
    ''' Convierte de la cadena que representa la ruta del fichero a un objeto FileInfo.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="targetType"></param>
    ''' <param name="parameter"></param>
    ''' <param name="culture"></param>
    ''' <returns></returns>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Nothing, non-string or empty input yields UnsetValue. The FileInfo constructor does not
        ' check that the file exists, so any well-formed path gives an object; a malformed path
        ' makes it throw, which is caught and also yields UnsetValue.
        Try
            Dim fullName As String = TryCast(value, String)
            If Not String.IsNullOrEmpty(fullName) Then
                ' Si el valor es una cadena con una ruta de archivo, crea un objeto FileInfo a partir de ella
                Return New FileInfo(fullName)
            End If
            Return UnsetValue
        Catch ex As Exception
            Return UnsetValue
            ' Maneja la excepción o simplemente ignora el error
        End Try
    End Function
End Class
