Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Convierte el nombre completo de un fichero, obtenido como un string
    ''' y lo convierte en la parte final, que corresponde al string sin extensión
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Friend Class StringNombreCompletoToSoloNombreSinExtensionConverter
        Implements IValueConverter

        ''' <summary>
        ''' CStr, then Path.GetFileNameWithoutExtension: the text after the last separator loses
        ''' everything from its last dot on, so "C:\datos\informe.final.pdf" gives "informe.final",
        ''' and a null value gives null. Any exception becomes UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            Try
                Dim sNombreCompletoDeFichero As String
                sNombreCompletoDeFichero = CStr(value)
                Dim vlPath As String

                vlPath = Path.GetFileNameWithoutExtension(sNombreCompletoDeFichero)

                Return (vlPath)
            Catch
                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Always throws; only OneWay bindings can use this converter.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
