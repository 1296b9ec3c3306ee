Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero
    ''' <summary>
    ''' Convierte un string de entrada a una ruta (El directorio del fichero)
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToRutaConverter
        Implements IValueConverter

        ''' <summary>
        ''' Path.GetDirectoryName returns everything before the last separator:
        ''' "C:\datos\informe.pdf" gives "C:\datos", a bare "informe.pdf" gives an empty string, and
        ''' a root such as "C:\" or a null value gives null. Exceptions become UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            Try
                Dim sNombreCompletoDeFichero As String
                sNombreCompletoDeFichero = CStr(value)
                Dim vlPath As String

                vlPath = Path.GetDirectoryName(sNombreCompletoDeFichero)

                Return (vlPath)
            Catch ex As Exception

                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Always throws, so the converter works only in OneWay bindings.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw (New NotImplementedException)
        End Function

    End Class

End Namespace
