Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Convierte el nombre completo del fichero (Con Path y nombre + extensión)
    ''' a tan solo el nombre completo dentro del fichero.
    ''' Esto lo realiza cogiendo la última parte del objeto string
    ''' desde su final hacia principio,según aparece el caracter 
    ''' <see cref="IO.Path.DirectorySeparatorChar"/>
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class StringNombreCompletoToSoloNombreMasExtensionConverter
        Implements IValueConverter


        ''' <summary>
        ''' There is no null check: CStr(Nothing) is Nothing and Path.GetFileName returns null for
        ''' null, so an empty source gives null. Otherwise everything after the last directory
        ''' separator is returned: "C:\datos\informe.pdf" gives "informe.pdf" on Windows, and a path
        ''' ending in a separator gives an empty string. Failures become UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            Try
                Dim sNombreCompletoDeFichero As String = CStr(value)
                Dim vlPath As String
                vlPath = Path.GetFileName(sNombreCompletoDeFichero)

                Return (vlPath)
            Catch ex As Exception

                Return (DependencyProperty.UnsetValue)
            End Try
        End Function

        ''' <summary>
        ''' Always throws, so this converter works only in OneWay bindings.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw (New NotImplementedException)
        End Function

    End Class

End Namespace
