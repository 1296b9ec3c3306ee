Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Util.Converter.NombreFichero

    ''' <summary>
    ''' Convierte el origen de información en el tipo destino
    ''' </summary>
    <ValueConversion(GetType(String), GetType(FileInfo))>
    Friend Class StringToFileInfoConverter
        Implements IValueConverter, IDisposable

        ''' <summary>
        ''' Funcion que el la responsable de convertir la informacion
        ''' </summary>
        ''' <param name="paramNombreFicheroString">Nombre completo del fichero</param>
        ''' <returns>Objeto FileInfo del fichero</returns>
        Public Shared Function Convert(paramNombreFicheroString As String) As FileInfo
            ' The FileInfo constructor checks only the path text, so the file need not exist. Null
            ' throws ArgumentNullException and an empty string ArgumentException, and the bare
            ' Throw passes either on unchanged.
            Dim resultadoFileInfo As FileInfo = Nothing
            Try
                resultadoFileInfo = New FileInfo(paramNombreFicheroString)
            Catch ex As Exception
                Throw
            End Try
            Return resultadoFileInfo
        End Function
        ''' <summary>
        '''  Función que convierte el objeto FileInfo en un objeto String
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Objeto FileInfo</param>
        ''' <returns>El nombre completo del fichero</returns>
        Public Shared Function ConvertBack(paramNombreFicheroFileInfo As FileInfo) As String
            ' FullName is the absolute path, so a relative name given to Convert comes back
            ' resolved against the current directory as it stood when the FileInfo was created. A
            ' null argument throws NullReferenceException.
            Return paramNombreFicheroFileInfo.FullName
        End Function



        ''' <summary>
        ''' Null throws; a value CStr cannot convert, or a path FileInfo rejects, returns Nothing,
        ''' so the bound target gets null.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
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
        ''' CType to FileInfo throws InvalidCastException for any other type; that and any other
        ''' failure are caught and returned as Nothing.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Try
                Dim vlNombreFichero As FileInfo
                vlNombreFichero = CType(value, System.IO.FileInfo)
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
        ''' The flag is set on the first call whatever the argument, repeated calls do nothing, and
        ''' no conversion member checks it.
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
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
