Namespace Util.Net
Public Class IsImageRaw
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Same rule as IsJpg with another list: the upper-cased extension must equal .CR2, .RAW or
    ''' .ARW, so shot.arw gives True and shot.dng gives False; Nothing gives False.
    ''' </summary>
    Public Shared Function IsRaw(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As Boolean
        Try
            If paramNombreFicheroFileInfo Is Nothing Then
                Return False
            End If
            Dim varExtensionFichero = paramNombreFicheroFileInfo.Extension.ToUpper

            If String.Equals(varExtensionFichero, ".CR2") OrElse
                String.Equals(varExtensionFichero, ".RAW") OrElse
                String.Equals(varExtensionFichero, ".ARW") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any exception becomes False, so the caller never sees one.
            Return False
        End Try
    End Function
End Class
End Namespace
