Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.NomFic.ValidationRule

Partial Public Class Uc_Wpf_OpenFileDialog2024
    Inherits UserControl
    Implements IMyTextBox

    ''' <summary>
    ''' Wraps an inner MyTextBox with command-bound buttons so the user can type a file path, pick
    ''' one with the system open dialog, erase it, or read an error message. The path lives in the
    ''' inner box: the ZText dependency property pushes values into it, and the inner box's
    ''' value-change notifications are raised again as this control's ZValueChanged. Open and Delete
    ''' are routed commands bound in the markup. Each one raises a bubbling routed event around its
    ''' work, so outer code can react before and after the dialog or after erasing. ZSetError and
    ''' ZResetError decide whether the error button is visible, and ZValidate checks the current
    ''' text on demand.
    ''' </summary>
    Private UltimoNombreFicheroSeleccionado As String = String.Empty
    Private _DescripcionDelError As String
    ''' <summary>
    ''' Bubbling routed events registered once for the type. Each Custom Event below maps AddHandler
    ''' and RemoveHandler onto one of these identifiers. The matching On method raises it with this
    ''' control as source, so handlers attached to any ancestor element also receive it.
    ''' </summary>
    Private Shared ReadOnly ZTextChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZTextChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))
    Private Shared ReadOnly ZBotonShowDialogPulsadoStartingEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoStarting", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))
    Private Shared ReadOnly ZBotonShowDialogPulsadoCompletedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonShowDialogPulsadoCompleted", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_OpenFileDialog2024))
    ''' <summary>
    ''' The default is String.Empty, and every change runs OnZTextPropertyChanged, which pushes the
    ''' new value into the inner text box.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText", GetType(String), GetType(Uc_Wpf_OpenFileDialog2024), New PropertyMetadata(String.Empty, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' Spell checking is turned off because the content is a path. The error state starts cleared,
    ''' so the error button stays hidden until ZSetError is called.
    ''' </summary>
    Sub New()
        InitializeComponent()
        ButtonError.Visibility = Visibility.Collapsed
        ZSpellCheck = False
        ZResetError()

    End Sub

    ''' <summary>
    ''' Runs on every edit of the inner box, whether typed or set from code.
    ''' </summary>
    Private Sub TextBoxEntraDirectorio_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged


        RaiseEvent ZTextChanged(sender, e)
        OnZTextChanged()
        ' Marking the inner TextChanged as handled stops it bubbling past this control, so
        ' ancestors see this control's ZTextChanged and not the inner box's event.
        e.Handled = True
    End Sub

    Public Custom Event ZTextChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZTextChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZTextChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZTextChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZTextChangedEventArgs))
    End Sub


    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    Public Custom Event ZBotonShowDialogPulsadoStarting As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonShowDialogPulsadoStartingEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonShowDialogPulsadoStarting()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoStartingEventArgs))
    End Sub

    Public Custom Event ZBotonShowDialogPulsadoCompleted As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonShowDialogPulsadoCompletedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonShowDialogPulsadoCompleted()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonShowDialogPulsadoCompletedEventArgs))
    End Sub

    ''' <summary>
    ''' Part of IMyTextBox. OnValueChanged raises it whenever the inner box reports a value change.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        OnValueChanged()
        e.Handled = True
    End Sub

    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            ' Convert.ToString turns a null stored value into an empty string, so this getter
            ' never returns Nothing.
            Return Convert.ToString(MyBase.GetValue(ZTextProperty))
        End Get
        Set(value As String)
            MyBase.SetValue(ZTextProperty, value)

        End Set
    End Property

    ''' <summary>
    ''' Only non-null values are copied, so setting ZText to Nothing leaves the box text as it was.
    ''' A value such as C:\tmp\a.txt replaces the inner box text. A target that is not this control
    ''' type, or one whose inner box is not yet created, is skipped.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim control As Uc_Wpf_OpenFileDialog2024 = TryCast(target, Uc_Wpf_OpenFileDialog2024)
        If e.NewValue IsNot Nothing Then
            If Not control Is Nothing Then
                If Not control.ControlLocalTextBox Is Nothing Then
                    control.ControlLocalTextBox.Text = e.NewValue.ToString()
                End If
            End If
        End If
    End Sub

    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged

        Dim control As Uc_Wpf_OpenFileDialog2024 = TryCast(sender, Uc_Wpf_OpenFileDialog2024)
        If control.ControlLocalTextBox IsNot Nothing Then
            MyBase.SetValue(ZTextProperty, ControlLocalTextBox.Text)
            OnValueChanged()
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only text gives Nothing. Any other text is turned into a FileInfo
    ''' without checking that the file exists.
    ''' </summary>
    Public Property ZValueToFileInfo As Global.System.IO.FileInfo
        Get
            Dim fInfo As Global.System.IO.FileInfo = Nothing

            Try
                If String.IsNullOrWhiteSpace(ControlLocalTextBox.Text) Then
                    fInfo = Nothing
                Else
                    fInfo = New System.IO.FileInfo(ControlLocalTextBox.Text)
                End If
            Catch ex As Exception
                fInfo = Nothing
            End Try

            Return fInfo

        End Get
        Set(value As Global.System.IO.FileInfo)

            ' A Nothing value is ignored, so this property cannot empty the box; ZClear does that.
            If value Is Nothing Then
                Return
            End If

            ControlLocalTextBox.Text = value.FullName

        End Set
    End Property

    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            ' Guards against the inner box being absent: the getter reports editable and the
            ' setter ignores the write.
            If ControlLocalTextBox Is Nothing Then
                Return False
            End If

            Return ControlLocalTextBox.IsReadOnly
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox Is Nothing Then
                Return
            End If
            ControlLocalTextBox.IsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As System.Windows.Media.Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.Background
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.Background = value
        End Set
    End Property

    Public Property ZForeground As System.Windows.Media.Brush Implements IMyTextBox.ZForeground
        Get
            Return ControlLocalTextBox.ZForeground
        End Get
        Set(value As System.Windows.Media.Brush)
            ControlLocalTextBox.ZForeground = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.SelectedText
        End Get
        Set(value As String)
            ControlLocalTextBox.SelectedText = value
        End Set
    End Property

    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.SelectionStart
            End If

        End Get
        Set(value As Integer)
            ControlLocalTextBox.SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.SelectionLength
            End If

        End Get
        Set(value As Integer)
            ControlLocalTextBox.SelectionLength = value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If ControlLocalTextBox Is Nothing Then
                Return TextWrapping.NoWrap
            Else
                Return ControlLocalTextBox.ZTextWrapping
            End If

        End Get
        Set(value As TextWrapping)
            ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox Is Nothing Then
            Return
        End If
        ControlLocalTextBox.ScrollToEnd()
    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox Is Nothing Then
            Return
        End If
        ControlLocalTextBox.Clear()
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox Is Nothing Then
            Return
        End If
        ControlLocalTextBox.ZSelectAll()
    End Sub

    ''' <summary>
    ''' Open is always available while the inner box exists.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)


        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Delete is enabled only when the inner box holds text, so the eraser button is disabled while
    ''' the box is empty. A single space still counts as text here.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)


        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else


            If ControlLocalTextBox.ZText.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If

        e.Handled = True
    End Sub

    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Raised before the dialog is built, so listeners can prepare for it or read the old
        ' value.
        OnZBotonShowDialogPulsadoStarting()

        Dim dialog As New Microsoft.Win32.OpenFileDialog
        ' The last picked name seeds the dialog, and non-blank box text overrides it below. If the
        ' box is blank, the dialog still opens on the last pick, but the field is cleared.
        ' Example: after picking C:\a.txt and typing the box empty, the dialog shows C:\a.txt. If
        ' that dialog is cancelled, the next one starts with no name.
        dialog.FileName = UltimoNombreFicheroSeleccionado

        ' A single filter entry in display|pattern form that matches every file.
        dialog.Filter = "Todos los ficheros (.*)|*.*"

        Dim openFileDialog As Microsoft.Win32.OpenFileDialog = dialog
        UltimoNombreFicheroSeleccionado = String.Empty
        If Not String.IsNullOrWhiteSpace(ControlLocalTextBox.ZText) Then
            openFileDialog.FileName = ControlLocalTextBox.ZText
            UltimoNombreFicheroSeleccionado = ControlLocalTextBox.ZText
        End If

        ' ShowDialog blocks until the user closes the dialog. It returns True on OK and False on
        ' cancel.
        Dim open As Boolean? = openFileDialog.ShowDialog()

        ' A Nullable Boolean that is False or Nothing fails this test, so cancelling leaves the
        ' text unchanged.
        If open Then
            ControlLocalTextBox.ZText = openFileDialog.FileName
            UltimoNombreFicheroSeleccionado = openFileDialog.FileName
        End If

        ' Raised whether or not a file was chosen, after the text has been updated.
        OnZBotonShowDialogPulsadoCompleted()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)


        ' Clearing the remembered name as well means the next dialog opens with no file
        ' preselected.
        ControlLocalTextBox.Clear()
        UltimoNombreFicheroSeleccionado = String.Empty

        ' Raised after clearing, so handlers already see an empty box.
        OnZBotonBorrarPulsado()

        e.Handled = True
    End Sub

    Public Function ZIsEmpty() As Boolean
        ' Whitespace-only text such as three spaces counts as empty.
        Return String.IsNullOrWhiteSpace(ZText)
    End Function

    Private Sub ButtonError_Click(sender As Object, e As RoutedEventArgs)
        ' Shows the full message set by ZSetError; the button's tooltip carries the same text.
        Dim mensaje As String = Me.DescripcionDelError
        MessageBox.Show(mensaje, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        e.Handled = True
    End Sub

    Private Property DescripcionDelError As String
        Get
            Return Me._DescripcionDelError
        End Get
        Set(value As String)
            Me._DescripcionDelError = value
        End Set
    End Property

    Public ReadOnly Property ZHayErrores As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(Me.DescripcionDelError)
        End Get
    End Property

    ''' <summary>
    ''' Stores the message for the error button's click and tooltip and makes the button visible. It
    ''' does not validate anything itself.
    ''' </summary>
    Public Sub ZSetError(mensaje As String)
        Me.DescripcionDelError = mensaje
        Me.ButtonError.ToolTip = mensaje
        Me.ButtonError.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' Empties the message, restores the default tooltip and hides the button again.
    ''' </summary>
    Public Sub ZResetError()

        Me.DescripcionDelError = String.Empty
        Me.ButtonError.ToolTip = "[Error] El nombre de fichero tiene algún error [Normalmente esta vacío]"
        Me.ButtonError.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Validates the inner box's ZText with the current culture and returns the rule's result
    ''' unchanged. If the inner box is missing, it returns an invalid result with its own message
    ''' instead of throwing.
    ''' </summary>
    Public Function ZValidate() As ValidationResult2026

        If ControlLocalTextBox Is Nothing Then
            Return New ValidationResult2026(False, "El control (ControlLocalTextBox) tiene un valor NULL")
        End If

        ' The rule is disposable, so Using releases it before the result goes back to the caller.
        Using regla As New StringConvertToFileInfoValidationRule
            Dim resultadoVal As ValidationResult2026 = regla.Validate(ControlLocalTextBox.ZText, System.Globalization.CultureInfo.CurrentCulture)
            Return resultadoVal
        End Using

    End Function

    ''' <summary>
    ''' Runs ZValidate again on every read, so the answer always reflects the current text.
    ''' </summary>
    Public ReadOnly Property ZIsValid As Boolean
        Get
            Return ZValidate().IsValid
        End Get
    End Property
End Class
