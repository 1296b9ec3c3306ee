''' <summary>
''' TextBox with the Z members the library's controls use. ZText is a dependency property that
''' follows Text both ways, and every change of the text raises the routed event ZValueChanged.
''' </summary>
Public Class MyTextBox
    Inherits TextBox

#Region "DependencyProperties"
    ''' <summary>
    ''' Registered with an empty default and OnZTextChanged as its callback, so a new ZText value is
    ''' copied into Text, and that raises OnTextChanged. The round trip then stops, because
    ''' OnTextChanged writes back the same value and WPF only calls a change callback when the value
    ''' is different.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZText), GetType(String), GetType(MyTextBox), New PropertyMetadata(String.Empty, AddressOf OnZTextChanged))

    ''' <summary>
    ''' ZClave is a plain string dependency property with no callback, so it can be bound or styled,
    ''' but nothing in this class reads it.
    ''' </summary>
    Public Shared ReadOnly ZClaveProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZClave), GetType(String), GetType(MyTextBox), New PropertyMetadata(String.Empty))

    Public Property ZText As String
        Get
            Return CStr(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property

    Public Property ZClave As String
        Get
            Return CStr(GetValue(ZClaveProperty))
        End Get
        Set(value As String)
            SetValue(ZClaveProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A Nothing from ZText is shown as an empty box. The comparison skips the assignment when Text
    ''' already holds the value, as happens when the change came from OnTextChanged itself.
    ''' </summary>
    Private Shared Sub OnZTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim objTextBox As MyTextBox = CType(d, MyTextBox)
        Dim texto As String = If(CStr(e.NewValue), String.Empty)
        If objTextBox.Text <> texto Then
            objTextBox.Text = texto
        End If
    End Sub

    ''' <summary>
    ''' The base call runs first so ordinary TextChanged handlers fire. ZText is then updated before
    ''' ZValueChanged is raised, so ZValueChanged handlers already see the new ZText. Every text
    ''' change takes this path, typed or not, including ZWrite, Clear and assignments through ZText.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        MyBase.OnTextChanged(e)
        ' SetCurrentValue keeps a binding set on ZText.
        SetCurrentValue(ZTextProperty, Text)
        OnValueChanged()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Subscriptions go straight into the routed event store, so handlers added in code and in XAML
    ''' share it. The RaiseEvent block is empty, so the event actually fires through OnValueChanged.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Because the event bubbles, a parent element can handle ZValueChanged from any MyTextBox
    ''' inside it.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MyTextBox))

    ''' <summary>
    ''' Protected so that a derived box can raise ZValueChanged without a text change.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' This and the Z properties that follow are plain CLR wrappers over TextBox members, not
    ''' dependency properties. They can be set in code or XAML but cannot be binding targets.
    ''' </summary>
    Public Property ZSpellCheck As Boolean
        Get
            Return SpellCheck.IsEnabled
        End Get
        Set(value As Boolean)
            SpellCheck.IsEnabled = value
        End Set
    End Property

    Public Property ZIsReadOnly As Boolean
        Get
            Return IsReadOnly
        End Get
        Set(value As Boolean)
            IsReadOnly = value
        End Set
    End Property

    Public Property ZBackground As Brush
        Get
            Return Background
        End Get
        Set(value As Brush)
            Background = value
        End Set
    End Property

    Public Property ZForeground As Brush
        Get
            Return Foreground
        End Get
        Set(value As Brush)
            Foreground = value
        End Set
    End Property

    Public Property ZSelectedText As String
        Get
            Return SelectedText
        End Get
        Set(value As String)
            SelectedText = value
        End Set
    End Property

    Public Property ZSelectionStart As Integer
        Get
            Return SelectionStart
        End Get
        Set(value As Integer)
            SelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer
        Get
            Return SelectionLength
        End Get
        Set(value As Integer)
            SelectionLength = value
        End Set
    End Property

    Public Property ZTextWrapping As TextWrapping
        Get
            Return TextWrapping
        End Get
        Set(value As TextWrapping)
            TextWrapping = value
        End Set
    End Property

    ''' <summary>
    ''' When True the box takes the keyboard focus as the mouse enters it.
    ''' </summary>
    Public Property GetKeyboardFocusOnMouseEnter As Boolean

    ''' <summary>
    ''' When True the box gives up the keyboard focus as the mouse leaves it.
    ''' </summary>
    Public Property LostKeyboardFocusOnMouseLeave As Boolean

    Protected Overrides Sub OnMouseEnter(e As MouseEventArgs)
        MyBase.OnMouseEnter(e)
        If GetKeyboardFocusOnMouseEnter Then
            Focus()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As MouseEventArgs)
        MyBase.OnMouseLeave(e)
        ' The IsKeyboardFocused check stops a box that never had the focus from clearing it away
        ' from another element. ClearFocus leaves no element with keyboard focus.
        If LostKeyboardFocusOnMouseLeave AndAlso IsKeyboardFocused Then
            Keyboard.ClearFocus()
        End If
    End Sub
#End Region

#Region "Methods"
    Public Sub ZClear()
        Clear()
    End Sub

    Public Sub ZCopyAll()
        ' After the copy the whole text stays selected, which replaces any earlier selection.
        SelectAll()
        Copy()
    End Sub

    Public Sub ZSelectAll()
        SelectAll()
    End Sub

    Public Sub ZScrollToEnd()
        ScrollToEnd()
    End Sub

    ''' <summary>
    ''' Edit menu, Delete: clears the text.
    ''' </summary>
    Public Sub ZMenuEdicion07EliminarExecute()
        Clear()
    End Sub

    Public Sub ZWrite(paramTextoQueSeAñade As String)
        ' AppendText always adds at the end, whatever the caret or selection, and adds no line
        ' break.
        AppendText(paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteLine(paramTextoQueSeAñade As String)
        ' Environment.NewLine is appended, so each call adds exactly one finished line.
        AppendText(paramTextoQueSeAñade & Environment.NewLine)
    End Sub

    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        ZWriteLine(paramTextoQueSeAñade)
    End Sub

    ''' <summary>
    ''' Writes an Information log line (LineaLog2020 format).
    ''' </summary>
    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String)
        AuxWriteEntry(Dll_Infraestructura2026.Util.Log.MyEventLogEntryType.Information, paramTextoQueSeAñade)
    End Sub

    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String)
        AuxWriteEntry(Dll_Infraestructura2026.Util.Log.MyEventLogEntryType.Warning, paramTextoQueSeAñade)
    End Sub

    ''' <summary>
    ''' Writes an Error log line and tints the background until ZClearErrror.
    ''' </summary>
    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String)
        AuxWriteEntry(Dll_Infraestructura2026.Util.Log.MyEventLogEntryType.Error, paramTextoQueSeAñade)
        ' MistyRose replaces whatever ZBackground held before, and ZClearErrror sets White rather
        ' than restoring that earlier brush.
        Background = Brushes.MistyRose
    End Sub

    ''' <summary>
    ''' Removes the error tint left by ZWriteEntryError.
    ''' </summary>
    Public Sub ZClearErrror()
        Background = Brushes.White
    End Sub

    Private Sub AuxWriteEntry(paramTipo As Dll_Infraestructura2026.Util.Log.MyEventLogEntryType, paramTexto As String)
        ' Each entry is formatted by LineaLog2020, written as a single line through ZWriteLine,
        ' and the LineaLog2020 object is disposed afterwards.
        Using objLinea As New Dll_Infraestructura2026.Util.Log.LineaLog2020(paramTipo, paramTexto)
            ZWriteLine(objLinea.WriteLineaLog())
        End Using
    End Sub
#End Region

End Class
