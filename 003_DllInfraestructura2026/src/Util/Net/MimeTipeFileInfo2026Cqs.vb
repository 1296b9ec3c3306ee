Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports System.Windows

Namespace Util.Net
''' <summary>
''' Command object: an extension or FileInfo is loaded, CanExecute checks that a non-blank extension
''' exists and records a ValidationResult2026, and Execute runs the inherited lookup and copies
''' MimeType into ValorSalidaString.
''' </summary>
Public Class MimeTipeFileInfo2026CQS
    Inherits Mime.InternetMimeType
    Implements ICommandSencilla

#Region "Campos privados de la propiedad publica"
    ''' <summary>
    ''' Holds the extension without its leading dot; it is empty after construction and is the only
    ''' field CanExecute checks.
    ''' </summary>
    Private campoValorEntradaExtensionString As String
    ''' <summary>
    ''' Kept for reference only; Execute works from the extension taken from it, not from the
    ''' FileInfo itself.
    ''' </summary>
    Private campoValorEntradaNombreFicheroFI As System.IO.FileInfo
    ''' <summary>
    ''' Result of Execute, copied from the inherited MimeType; it stays empty until Execute
    ''' succeeds.
    ''' </summary>
    Private campoValorSalidaString As String
#End Region

#Region "Propiedades publicas"
    ''' <summary>
    ''' Sólo la extensión ejemplo: .mp4, .pdf, .jpg, cr2, arw, raw
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ValorEntradaExtensionString As String
        Get
            Return campoValorEntradaExtensionString
        End Get
        Set(value As String)
            ' Exactly one leading dot is removed: .jpg becomes jpg, ..jpg becomes .jpg, and jpg is
            ' left unchanged.
            If value IsNot Nothing AndAlso value.StartsWith("."c) Then
                value = value.Remove(0, 1)
            End If
            campoValorEntradaExtensionString = value
        End Set
    End Property
    ''' <summary>
    ''' Para usar el programa usar esta propiedad
    ''' </summary>
    ''' <returns></returns>
    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
        Get
            Return campoValorEntradaNombreFicheroFI
        End Get
        Set(value As System.IO.FileInfo)
            campoValorEntradaNombreFicheroFI = value
            ' Going through the property strips the dot, so foto.CR2 stores CR2. Assigning the
            ' extension directly later replaces it without touching the stored FileInfo.
            If value IsNot Nothing Then
                ValorEntradaExtensionString = value.Extension
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter is private, so only the constructors and Execute change the result from
    ''' outside-facing code.
    ''' </summary>
    Public Property ValorSalidaString As String
        Get
            Return campoValorSalidaString
        End Get
        Private Set(value As String)
            campoValorSalidaString = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Every other constructor chains here first, so ResultadoValidacion is never Nothing and
    ''' starts invalid with a "not executed" message until CanExecute runs.
    ''' </summary>
    Protected Sub New()
        ' GetCurrentMethod is this constructor, so the declaring type name is this class.
        Dim varNombreMetodo = Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        Dim mensajeError As String = $"Identificación [{varNombreMetodo}]. Proceso [Validate] no ejecutado"
        Me.SetResultadoValidacion = New ValidationResult2026(
            False,
            mensajeError)

        campoValorEntradaExtensionString = String.Empty
        campoValorEntradaNombreFicheroFI = Nothing
        campoValorSalidaString = String.Empty

    End Sub

    ''' <summary>
    ''' The instance returned has no extension, so CanExecute answers False until one is set.
    ''' </summary>
    Public Shared Function CreateNew() As MimeTipeFileInfo2026CQS
        Return New MimeTipeFileInfo2026CQS
    End Function

    ''' <summary>
    ''' The extension goes through the property setter, so Create(".mp4") stores mp4.
    ''' </summary>
    Public Shared Function Create(ByVal paramValorEntradaSoloUnaExtension As String) As MimeTipeFileInfo2026CQS
        Dim varSalida As New MimeTipeFileInfo2026CQS With {
            .ValorEntradaExtensionString = paramValorEntradaSoloUnaExtension
        }
        Return varSalida
    End Function

    Public Sub New(ByVal ValorEntradaExtensionString As String)
        Me.New
        Me.ValorEntradaExtensionString = ValorEntradaExtensionString
    End Sub

    ''' <summary>
    ''' Parameter names match the property names so System.Text.Json binds them by name. The
    ''' FileInfo is assigned after the extension, so when both are given the FileInfo's extension
    ''' wins: ("pdf", foto.jpg, "") ends with jpg.
    ''' </summary>
    <System.Text.Json.Serialization.JsonConstructorAttribute>
    Public Sub New(ByVal ValorEntradaExtensionString As String,
                   ByVal ValorEntradaNombreFicheroFI As System.IO.FileInfo,
                   ByVal ValorSalidaString As String)
        Me.New
        Me.ValorEntradaExtensionString = ValorEntradaExtensionString
        Me.ValorEntradaNombreFicheroFI = ValorEntradaNombreFicheroFI
        ' A deserialized result is restored as is, without running Execute.
        Me.ValorSalidaString = ValorSalidaString
    End Sub

    Public Shared Function Create(ByVal paramValorEntradaNombreFicheroFI As System.IO.FileInfo) As MimeTipeFileInfo2026CQS
        Dim varSalida As New MimeTipeFileInfo2026CQS With {
            .ValorEntradaNombreFicheroFI = paramValorEntradaNombreFicheroFI
        }
        Return varSalida
    End Function

    Public Sub New(ByVal ValorEntradaNombreFicheroFI As System.IO.FileInfo)
        Me.New()
        Me.ValorEntradaNombreFicheroFI = ValorEntradaNombreFicheroFI
    End Sub

    ''' <summary>
    ''' Builds a copy through the copy constructor; the copy's validation result is fresh and
    ''' unvalidated, not copied.
    ''' </summary>
    Public Shared Function Create(ByVal paramMimeTipeFileInfo2026CQS As MimeTipeFileInfo2026CQS) As MimeTipeFileInfo2026CQS
        Dim varSalida As New MimeTipeFileInfo2026CQS(paramMimeTipeFileInfo2026CQS)
        Return varSalida
    End Function

    Public Sub New(ByVal paramMimeTipeFileInfo2026CQS As MimeTipeFileInfo2026CQS)
        Me.New
        ' The chained constructor runs first, so validation state is already initialized before
        ' the null check can throw.
        ArgumentNullException.ThrowIfNull(paramMimeTipeFileInfo2026CQS, NameOf(paramMimeTipeFileInfo2026CQS))
        Me.FromClone(paramMimeTipeFileInfo2026CQS)
    End Sub

    ''' <summary>
    ''' Writes the fields directly, bypassing the setters: the extension is not stripped again and
    ''' the FileInfo does not overwrite it. ResultadoValidacion is not copied.
    ''' </summary>
    Public Sub FromClone(ByVal paramObjetoMimeTipeFileInfo2026CQS As MimeTipeFileInfo2026CQS)
        Me.campoValorEntradaExtensionString = paramObjetoMimeTipeFileInfo2026CQS.ValorEntradaExtensionString
        Me.campoValorEntradaNombreFicheroFI = paramObjetoMimeTipeFileInfo2026CQS.ValorEntradaNombreFicheroFI
        Me.campoValorSalidaString = paramObjetoMimeTipeFileInfo2026CQS.ValorSalidaString
    End Sub

    ''' <summary>
    ''' Private fields can be set in the initializer because the code is inside the class; as with
    ''' FromClone, setters and validation state are bypassed.
    ''' </summary>
    Public Function ToClone() As MimeTipeFileInfo2026CQS
        Dim varClone As New MimeTipeFileInfo2026CQS With {
            .campoValorEntradaExtensionString = ValorEntradaExtensionString,
            .campoValorEntradaNombreFicheroFI = ValorEntradaNombreFicheroFI,
            .campoValorSalidaString = ValorSalidaString
            }
        Return varClone
    End Function

#Region "InterfaceValidation2026"
    ''' <summary>
    ''' Estado de validacion, si es True es valida.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Text.Json.Serialization.JsonIgnore()>
    Public Property ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' Estado de si la validacion ha ido bien o no
    ''' </summary>
    ''' <value>
    ''' </value>
    ''' <remarks></remarks>
    <System.Text.Json.Serialization.JsonIgnore()>
    Public WriteOnly Property SetResultadoValidacion As ValidationResult2026
        Set(value As ValidationResult2026)
            ' Stores a new ValidationResult2026 built from IsValid and ErrorContent rather than
            ' keeping the instance passed in.
            Me.ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
        End Set
    End Property
#End Region

#Region "Interface ICommandSencilla"
    ''' <summary>
    ''' Es necesario que todas las propiedades del CrudCQS necesarias para hacer Executed esten cargadas
    ''' </summary>
    ''' <remarks></remarks>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Remembers the last CanExecute answer. Starting at True means the first call with a missing
    ''' extension raises CanExecuteChanged, while a first valid call does not.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim varBoolCanExecute As Boolean
        ' The only rule is a non-blank extension; the FileInfo is never checked, so a blank
        ' extension blocks the command even when a FileInfo is set.
        If String.IsNullOrWhiteSpace(campoValorEntradaExtensionString) Then
            varBoolCanExecute = False

            Dim varString2 As String

            ' Inside CanExecute the declaring type is this class, so the message names it.
            Dim varNombreMetodo = Reflection.MethodBase.GetCurrentMethod

            Using strwr As New System.IO.StringWriter
                If varNombreMetodo IsNot Nothing Then
                    strwr.WriteLine("Clase: [{0}]", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                Else
                    strwr.WriteLine(" Clase [MimeTipeFileInfo2026CQS]")
                End If

                strwr.WriteLine(" Problema, la extension tiene un valor NULL, Empty o WhiteSpace")
                strwr.WriteLine(" Regla de negocio: La Extension DEBE existir siempre")
                strwr.WriteLine(" El proceso (Averiguar el tipo Mime de un fichero) no puede realizarse")
                strwr.Flush()
                varString2 = strwr.ToString
            End Using
            ' Every call overwrites the validation result, so it always reflects the latest
            ' CanExecute.
            Me.SetResultadoValidacion = New ValidationResult2026(False, varString2)
        Else
            varBoolCanExecute = True
            Me.SetResultadoValidacion = New ValidationResult2026(True, "Todo correcto")
        End If


        ' The event fires only on a change: calls giving False, False, True raise it on the first
        ' (True to False) and third (False to True).
        If Not Object.Equals(campoCanExecuteAnterior, varBoolCanExecute) Then
            campoCanExecuteAnterior = varBoolCanExecute
            RaiseEvent CanExecuteChanged(sender:=Me, e:=New System.EventArgs)
        End If
        Return varBoolCanExecute
    End Function

    Public Sub Execute() Implements ICommandSencilla.Execute
        ' CanExecute runs again here, refreshing the validation result that the error path reads,
        ' and may raise CanExecuteChanged.
        If Not CanExecute() Then
            ' This helper always ends by throwing ArgumentException, so a failed Execute reaches
            ' the caller as an exception.
            AuxDisparararErrorExecute()
            Return
        End If
        FuncionQueHaceElTrabajo()
    End Sub
#End Region

    Private Sub AuxDisparararErrorExecute()
        ' Reads the message that CanExecute stored a moment earlier.
        Dim varMensajeError = Me.ResultadoValidacion.ErrorContentToString

        Dim varMetodoActual = System.Reflection.MethodBase.GetCurrentMethod
        If varMetodoActual IsNot Nothing Then
            ' The log is named after the module that contains this method and is disposed right
            ' after the entry is written.
            Using varlog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                varlog.WriteEntryError(varMensajeError)
            End Using
        End If

        Dim varMessageTitle = "ERROR en MimeTipe"
        ' A modal WPF box that blocks this thread until OK is pressed; DefaultDesktopOnly shows it
        ' on the default desktop. The exception below is raised only after it closes.
        MessageBox.Show(messageBoxText:=varMensajeError,
                                    caption:=varMessageTitle,
                                     button:=MessageBoxButton.OK,
                                  icon:=MessageBoxImage.Error,
                                     defaultResult:=MessageBoxResult.OK,
                                     options:=MessageBoxOptions.DefaultDesktopOnly)

        ' Logging and the message box happen before the throw, so the user is told even if the
        ' caller catches the exception.
        Throw New ArgumentException(varMensajeError)
    End Sub
    Private Sub FuncionQueHaceElTrabajo()
        ' The inherited lookup receives the dot-less extension (mp4, not .mp4), and its result is
        ' read back from MimeType.
        Me.BuscarTipoMimeInventado(Me.ValorEntradaExtensionString)

        Me.campoValorSalidaString = Me.MimeType


    End Sub

#Region "IDisposable Support"
    'ESTE CÓDIGO SE AÑADE PARA LA IMPLEMENTACIÓN DE IDISPOSABLE.

    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' IsDisposed comes from the base. Fields are cleared and the base disposed only when the
        ' argument is True.
        If Not IsDisposed Then
            If paramQuienMeLLama Then

                Me.campoValorEntradaExtensionString = Nothing
                Me.campoValorEntradaNombreFicheroFI = Nothing
                Me.campoValorSalidaString = Nothing

                MyBase.Dispose(disposing:=True)
            End If

        End If
    End Sub

#End Region

End Class
End Namespace
