Namespace Util.Net.Mime

    ''' <summary>
    ''' Un elemento de la colección Mime: la extensión (con su punto) y el tipo Mime que le
    ''' corresponde, por ejemplo [.jpg] y [image/jpeg].
    ''' </summary>
    Public Class MimeTypeVO

        Public Sub New(paramExtensionConPunto As String, paramMimeType As String)
            Me.Extension = paramExtensionConPunto
            Me.MimeType = paramMimeType
        End Sub

        ''' <summary>
        ''' Extensión con el punto inicial, por ejemplo [.jpg]
        ''' </summary>
        Public ReadOnly Property Extension As String

        ''' <summary>
        ''' Tipo Mime completo, por ejemplo [image/jpeg]
        ''' </summary>
        Public ReadOnly Property MimeType As String

        ''' <summary>
        ''' Tipo principal: la parte anterior a la barra, por ejemplo [image] para [image/jpeg].
        ''' Sin barra es el tipo completo.
        ''' </summary>
        Public ReadOnly Property TipoMimePrincipal As String
            Get
                If MimeType Is Nothing Then Return String.Empty
                Dim posicionBarra = MimeType.IndexOf("/"c)
                Return If(posicionBarra < 0, MimeType, MimeType.Substring(0, posicionBarra)).Trim
            End Get
        End Property

    End Class
End Namespace
