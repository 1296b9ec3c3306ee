Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Util.Directorios.Conversiones

    ''' <summary>
    ''' Declared as String to FileInfo, but both directions return a String.
    ''' </summary>
    <ValueConversion(GetType(String), GetType(System.IO.FileInfo))>
    Friend Class StringRutaToRutaConUriSchemeFileConverter
        Implements IValueConverter
        Implements IDisposable

        Public Sub New()

        End Sub

        Public Shared Function Convert(paramNombreFicheroString As String) As String
            If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                Throw New ArgumentNullException("paramNombreFicheroString", "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            Dim rVal As String = paramNombreFicheroString
            Dim prefijoUri As String = Uri.UriSchemeFile & Uri.SchemeDelimiter

            ' Antes de tocar el nombre - necesito tomar una Decision:
            ' (A) Pertenece a UN FICHERO DEL SISTEMA DE FICHEROS en una URI --? ("File://<<resto>>")
            ' (B) El nombre es una RUTA PARA USAR como sistema de ficheros

            If rVal.StartsWith(prefijoUri, StringComparison.OrdinalIgnoreCase) = False Then
                ' (B) Es una ruta para el SISTEMA DE FICHEROS (NO ES UN URI de ficheros)
                ' se le añade el URI-SchemeFile delante del nombre
                rVal = prefijoUri + rVal

                ' El predominante es el AltDirectorySeparatorChar
                ' cambiamos los directorios para que se ajusten
                rVal = rVal.Replace(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)

            Else
                ' (A) el nombre ya es una URI de Fichero (que contiene un URI-SchemeFile y un URI-"<<Resto>>" )
                ' No hay nada que hacer en cuanto al nombre.
            End If

            Return rVal
        End Function

        Public Shared Function ConvertBack(paramNombreFicheroString As String) As String
            ' En teoría esta función tiene que convertir
            ' la ruta de tipo file:///myDirectory/myFile.txt
            ' en la ruta de tipo  C:\myDirectory\myFile.txt (más o menos)

            If String.IsNullOrEmpty(paramNombreFicheroString) Then
                Throw New ArgumentNullException("paramNombreFicheroString", "(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            ' Rejects the bare scheme name "file" in any case. ToUpper on both sides makes the
            ' comparison case-insensitive.
            If String.Compare(paramNombreFicheroString.ToUpper(), Uri.UriSchemeFile.ToUpper(), StringComparison.CurrentCulture) = 0 Then
                ' paramNombreFicheroString (ES IGUAL) implica que tiene -sólo-  
                ' tiene el Host (file://) y nada más
                Throw New ArgumentException("(2)Nombre completo del fichero no es valido, Solo tiene el Host [" & paramNombreFicheroString & "]", "paramNombreFicheroString")
            End If

            Dim rVal As String = paramNombreFicheroString
            Dim prefijoUri As String = Uri.UriSchemeFile & Uri.SchemeDelimiter

            If rVal.ToUpper(Globalization.CultureInfo.CurrentCulture).StartsWith(prefijoUri.ToUpper(Globalization.CultureInfo.CurrentCulture), StringComparison.CurrentCulture) Then
                ' Quita de la cadena inicial el valor de igualdad
                ' En mi caso file:// es una cadena de 7 letras
                ' así que a partir de la letra 8 (la barra "/") ya no nos vale nada.
                ' Lo que hay que hacer es quitar en blanco y cambiar esas barras que ha cambiado el orden

                rVal = rVal.Substring(prefijoUri.Length)

                rVal = rVal.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
            End If

            Return rVal
        End Function

        ''' <summary>
        ''' Binding entry point. A Nothing value throws, but any failure inside the conversion,
        ''' including an empty or whitespace string, yields Nothing instead of an exception.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Dim rVal As Object

            Try
                ' Paso 1
                Dim entrada1 As String = CStr(value)

                rVal = Convert(entrada1)
            Catch ex As Exception
                rVal = Nothing
            End Try

            Return rVal
        End Function

        ''' <summary>
        ''' Same handling in the reverse direction. An empty string yields Nothing.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            Dim rVal As Object

            Try
                ' Paso 1
                Dim entrada1 As String = CStr(value)

                rVal = ConvertBack(entrada1)
            Catch ex As Exception
                rVal = Nothing
            End Try

            Return rVal
        End Function

#Region "IDisposable Support"
        'Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set whether or not the call comes from Dispose(), since there is nothing
        ''' else to release.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue = False Then
                Me.campoDisposedValue = True

                If paramQuienMeLLama Then
                End If
            End If
        End Sub

        ' Código agregado para implementar el patrón descartable correctamente.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza anterior
            ' en el método Dispose(disposing) que aparece arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
