Namespace Util.Net
''' <summary>
''' Usar la clase [MimeTipeFileInfo2026CQS]
''' </summary>

<Obsolete("Usar la clase [MimeTipeFileInfo2026CQS]")>
Public Class MimeTipeFileInfo
    Inherits Mime.InternetMimeType
    ''' <summary>
    ''' Records that Dispose has run; it is read back through IsDisposed.
    ''' </summary>
    Private campoDisposedValueClasesDerivadas As Boolean

    Protected Friend Sub New()
    End Sub

    Public Shared Function CreateNew() As MimeTipeFileInfo
        Return New MimeTipeFileInfo()
    End Function

    ''' <summary>
    ''' Validates the FileInfo and hands its extension, leading dot included (for report.pdf that is
    ''' .pdf), to the inherited BuscarTipoMimeInventado; unlike MimeTipeFileInfo2026CQS, the dot is
    ''' not stripped. Nothing throws ArgumentNullException, and a name without an extension throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub BuscarLosTiposMimeDeLaExtensionDelFicheroFI(paramFileInfo As System.IO.FileInfo)

        If paramFileInfo Is Nothing Then
            Throw New ArgumentNullException(paramName:="paramFileInfo", message:="El objeto FileInfo tiene un valor NULL.")
        End If

        Dim varExtension = paramFileInfo.Extension
        If String.IsNullOrWhiteSpace(varExtension) Then
            Throw New ArgumentException(paramName:="paramFileInfo", message:="la extensión del fichero tiene un valor NULL, Empty, o WhiteSpace.")
        End If

        BuscarTipoMimeInventado(varExtension)
    End Sub

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValueClasesDerivadas
        End Get
    End Property

    ''' <summary>
    ''' The flag is set before the base call, so a second Dispose returns at once without reaching
    ''' the base again.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValueClasesDerivadas Then
            campoDisposedValueClasesDerivadas = True
            If paramQuienMeLLama Then

            End If
            MyBase.Dispose(disposing:=True)
        End If
    End Sub

End Class
End Namespace
