Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports Dll_Infraestructura2026.Util.Directorios


Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Convierte el origen de información desde la ruta con formato normal
    ''' hasta una cadena que tiene una ruta con el carácter separador de directorios al final
    ''' </summary>
    <ValueConversion(GetType(String), GetType(String))>
    Friend Class StringRutaToRutaConDirectorySeparatorCharConverter
        Implements IValueConverter


        ''' <summary>
        ''' Null throws ArgumentNullException; otherwise the text goes to
        ''' UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar and its result is
        ''' returned. Any exception from CStr or from that helper becomes Nothing, so the target
        ''' shows null instead of an error.
        ''' </summary>
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Try
                Dim vlNombreDirectorio As String
                vlNombreDirectorio = CStr(value)
                Dim vlNombreFicheroYDirectorioFormateado As String
                vlNombreFicheroYDirectorioFormateado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(vlNombreDirectorio)
                Return (vlNombreFicheroYDirectorioFormateado)
            Catch ex As Exception
                Return (Nothing)
            End Try
        End Function

        ''' <summary>
        ''' The reverse direction hands the edited text to
        ''' UtilDirectorios.RutaQuitarDelFinalElCaracterDirectorySeparatorChar, with the same null
        ''' check and the same Nothing on failure, so in a TwoWay binding the source receives
        ''' whatever that helper returns.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Try
                Dim vlNombreFichero As String
                vlNombreFichero = CStr(value)
                Dim vlNombreFicheroYDirectorioFormateado As String
                vlNombreFicheroYDirectorioFormateado = UtilDirectorios.RutaQuitarDelFinalElCaracterDirectorySeparatorChar(vlNombreFichero)
                Return (vlNombreFicheroYDirectorioFormateado)
            Catch ex As Exception
                Return (Nothing)
            End Try
        End Function
    End Class
End Namespace
