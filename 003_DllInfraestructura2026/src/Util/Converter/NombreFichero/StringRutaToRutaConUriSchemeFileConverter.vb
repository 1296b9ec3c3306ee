Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Convierte el origen de información desde la ruta con formato normal
    ''' hasta una cadena que tiene una ruta con el Uri Scheme File 
    ''' </summary>
    <ValueConversion(GetType(String), GetType(FileInfo))>
    Friend Class StringRutaToRutaConUriSchemeFileConverter
        Implements IValueConverter
        Implements IDisposable

        ''' <summary>
        '''  Función que convierte una ruta normal en una ruta con el Uri Scheme File
        ''' </summary>
        ''' <param name="paramNombreFicheroString">Ruta del fichero</param>
        ''' <returns>El nombre completo del fichero en el fomato adecuado.</returns>
        Public Shared Function Convert(paramNombreFicheroString As String) As String
            ' Null, empty or whitespace-only paths throw ArgumentNullException. A path not already
            ' starting with Uri.UriSchemeFile gets that value prepended as it is, and every
            ' DirectorySeparatorChar is replaced by AltDirectorySeparatorChar. On Windows this
            ' turns each '\' into '/'; where both separators are '/', the text after the prefix is
            ' unchanged.
            If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                Throw New ArgumentNullException(NameOf(paramNombreFicheroString), "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If
            Dim vlSalida As String = paramNombreFicheroString
            ' The prefix test ignores case, as ConvertBack does, so a path already starting with
            ' the scheme in any case is returned untouched, separators included.
            If Not vlSalida.StartsWith(System.Uri.UriSchemeFile, StringComparison.OrdinalIgnoreCase) Then
                vlSalida = System.Uri.UriSchemeFile & vlSalida
                vlSalida = vlSalida.Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)

            End If
            Return (vlSalida)
        End Function

        Public Shared Function ConvertBack(paramNombreFicheroString As String) As String
            ' Only null and empty throw here; a whitespace-only string passes on and comes back
            ' unchanged, because it cannot start with the scheme.
            If String.IsNullOrEmpty(paramNombreFicheroString) Then
                Throw New ArgumentNullException(NameOf(paramNombreFicheroString), "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If
            ' A value that is only the scheme, in any letter case, throws ArgumentException
            ' because no path follows it.
            If String.Compare(paramNombreFicheroString.ToUpper(),
                              System.Uri.UriSchemeFile.ToUpper,
                              StringComparison.CurrentCulture) = 0 Then
                Throw New ArgumentException("(2)Nombre completo del fichero no es valido, Solo tiene el Host [" & paramNombreFicheroString & "]", NameOf(paramNombreFicheroString))
            End If
            Dim vlSalida As String = paramNombreFicheroString
            ' Both sides are upper-cased, so the prefix is recognised in any case; it is cut by
            ' the scheme's length and every '/' goes back to the platform separator, undoing
            ' Convert. Text without the prefix is returned as given.
            If vlSalida.ToUpper(CultureInfo.CurrentCulture).StartsWith(System.Uri.UriSchemeFile.ToUpper(CultureInfo.CurrentCulture), StringComparison.CurrentCulture) Then
                vlSalida = vlSalida.Substring(System.Uri.UriSchemeFile.Length)
                vlSalida = vlSalida.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar)
            End If
            Return (vlSalida)
        End Function


        ''' <summary>
        ''' Null throws; a failed CStr or an argument exception from the shared Convert returns
        ''' Nothing, so the bound target receives null rather than UnsetValue.
        ''' </summary>
        Public Function Convert(value As Object,
                        targetType As Type,
                        parameter As Object,
                        culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Try
                Dim vlNombreFichero As String
                vlNombreFichero = CStr(value)
                Return (Convert(vlNombreFichero))
            Catch ex As Exception
                Return (Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as Convert: null throws, and any failure, including a value that is only
        ''' the scheme, returns Nothing.
        ''' </summary>
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Try
                Dim vlNombreFichero As String
                vlNombreFichero = CStr(value)
                Return (ConvertBack(vlNombreFichero))
            Catch ex As Exception
                Return (Nothing)
            End Try
        End Function


#Region "Region IDisposable"
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set on the first call whichever argument is passed; later calls do nothing.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then

                End If
            End If
        End Sub


        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
