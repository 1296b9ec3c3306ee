Namespace Util.Net
Public Class IsImageJpg
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Decides by extension only, never by file content: the extension is upper-cased and compared
    ''' with .JPEG and .JPG, so foto.JpG gives True, while a name with no extension yields an empty
    ''' string and False; Nothing also gives False.
    ''' </summary>
    Public Shared Function IsJpg(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As Boolean
        Try
            If paramNombreFicheroFileInfo Is Nothing Then
                Return False
            End If
            Dim varExtensionFichero = paramNombreFicheroFileInfo.Extension.ToUpper

            If String.Equals(varExtensionFichero, ".JPEG") OrElse
                String.Equals(varExtensionFichero, ".JPG") Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any exception becomes False, so callers never see one.
            Return False
        End Try
    End Function
End Class
End Namespace
