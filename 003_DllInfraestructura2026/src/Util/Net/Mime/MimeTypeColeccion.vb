Namespace Util.Net.Mime

''' <summary>
''' Essa classe estende a clase System.Collections.Generic.List
''' de mimeType_VO para encontrar um mime type especifico.
''' </summary>
Partial Public Class MimeTypeColeccion
    Inherits Global.System.Collections.Generic.List(Of MimeTypeVO)
    Implements IDisposable

    ''' <summary>
    ''' Indica se o objeto já foi disposed
    ''' </summary>
    Private campoDisposedValue As Boolean

    Private Const PUNTO As Char = "."c

    ''' <summary>
    ''' First argument is the extension, second the content type; Nothing in either throws.
    ''' </summary>
    Private Sub AddLocal(ByVal paramMimeType As String, ByVal paramMimefile As String)

        ' Trimmed before the dot check, so " pdf" becomes ".pdf", ".pdf" stays unchanged, and an
        ' empty value becomes ".".
        Dim _miTypeExt As String = paramMimeType.Trim
        If Not _miTypeExt.StartsWith(PUNTO) Then
            _miTypeExt = PUNTO & _miTypeExt
        End If

        Dim _mimeFileLocal As String = paramMimefile.Trim
        Dim _miVO As New MimeTypeVO(_miTypeExt, _mimeFileLocal)
        MyBase.Add(_miVO)

    End Sub

    ''' <summary>
    ''' Empties the catalogue once; later calls do nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not campoDisposedValue Then
            MyBase.Clear()
            campoDisposedValue = True
        End If
    End Sub

End Class

End Namespace
