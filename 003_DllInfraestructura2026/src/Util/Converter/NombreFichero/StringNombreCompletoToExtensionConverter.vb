Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Obtiene la extensión a partir del nombre completo de un fichero
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToExtensionConverter
        Implements IValueConverter

        ''' <summary>
        ''' Devuelve la extensión del fichero
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Path.GetExtension keeps the leading dot, so "informe.pdf" gives ".pdf"; a name with
            ' no dot, or ending in a dot, gives an empty string, and null gives null. Any
            ' exception, such as a failed CStr, becomes UnsetValue.
            Try
                Dim sNombreCompletoDeFichero As String
                sNombreCompletoDeFichero = CStr(value)
                Dim vlExtension As String
                vlExtension = Path.GetExtension(sNombreCompletoDeFichero)
                Return (vlExtension)
            Catch ex As Exception

                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Always throws NotImplementedException, because the extension alone cannot rebuild the
        ''' full file name.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw (New NotImplementedException)
        End Function

    End Class

End Namespace
