Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Wraps a MyTextBox named ControlLocalTextBox and implements IMyTextBox by forwarding each
''' member to it, so callers can use this user control wherever the interface is expected. Most
''' members check that the inner box exists. When it does not, getters return a neutral value
''' (empty text, False, 0, NoWrap) and methods do nothing. The brush, spell-check, selected-text
''' and copy-all members, and some setters, forward without that check. The inner box's
''' ZValueChanged is caught, marked handled and raised again as this control's own bubbling
''' ZValueChanged. The delete command in the XAML clears the inner box whenever it holds any
''' text.
''' </summary>
Public Class Uc_Wpf_TxtBoxMultiLinea2020
    Implements IMyTextBox

    'agregar ZAppendline
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        ' The check means a call made before the named element is assigned is silently
        ' ignored.
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZAppendLine(paramTextoQueSeAñade)
        End If
    End Sub

#Region "Eventos"
    ''' <summary>
    ''' Handlers are kept by WPF's routed-event store, and OnValueChanged is the only place this
    ''' event is raised.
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

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
    ''' <summary>
    ''' The owner type is this class, so the same name can also be registered by
    ''' Uc_TextBoxMultilineaConTitulo2026.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxMultiLinea2020))
#End Region
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ' The event is raised again with this control as its source, then the inner one is
        ' marked handled so ancestors see only one event per inner change.
        OnValueChanged()
        e.Handled = True
    End Sub
#Region "PROPIEDADES IMyCLONETEXTBOX"
    Public Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty string while the inner box does not exist, and a value set at that
    ''' point is dropped.
    ''' </summary>
    Public Property ZText As String Implements IMyTextBox.ZText
        Get
            If ControlLocalTextBox Is Nothing Then
                Return String.Empty
            Else
                Return ControlLocalTextBox.ZText
            End If
        End Get
        Set(value As String)
            If ControlLocalTextBox IsNot Nothing Then
                ControlLocalTextBox.ZText = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reports False while the inner box does not exist, so a caller cannot tell that state
    ''' apart from an editable box.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If ControlLocalTextBox Is Nothing Then
                Return False
            Else
                Return ControlLocalTextBox.ZIsReadOnly
            End If
        End Get
        Set(value As Boolean)
            If ControlLocalTextBox IsNot Nothing Then
                ControlLocalTextBox.ZIsReadOnly = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no null check, unlike the text members, so it relies on the inner box already
    ''' existing.
    ''' </summary>
    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            ControlLocalTextBox.ZBackground = value
        End Set
    End Property
    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return ControlLocalTextBox.ZForeground
        End Get
        Set(value As Brush)
            ControlLocalTextBox.ZForeground = value
        End Set
    End Property
    'nuevas propiedades
    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property
    ''' <summary>
    ''' Only the getter has the fallback of 0; the setter forwards directly.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionStart
            End If
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property
    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return ControlLocalTextBox.ZSelectionLength
            End If
        End Get
        Set(value As Integer)
            ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property
    ''' <summary>
    ''' NoWrap is reported while the inner box does not exist; the setter forwards without a
    ''' check.
    ''' </summary>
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
#End Region
#Region "INTERFAZ IMyCloneTextBox"
    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZScrollToEnd()
        End If
    End Sub
    Public Sub ZClear() Implements IMyTextBox.ZClear
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZClear()
        End If
    End Sub
    ''' <summary>
    ''' Forwards directly, with no check that the inner box exists.
    ''' </summary>
    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        ControlLocalTextBox.ZCopyAll()
    End Sub
    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If ControlLocalTextBox IsNot Nothing Then
            ControlLocalTextBox.ZSelectAll()
        End If
    End Sub
#End Region
#Region "Label, Multiline and Print"
    ''' <summary>
    ''' Text of the label above the box; with no text the label is collapsed.
    ''' </summary>
    Public Property Label As String
        Get
            Return CStr(ControlLabel.Content)
        End Get
        Set(value As String)
            ControlLabel.Content = value
            ControlLabel.Visibility = If(String.IsNullOrEmpty(value), Visibility.Collapsed, Visibility.Visible)
        End Set
    End Property

    Public Property ForegroundLabel As Brush
        Get
            Return ControlLabel.Foreground
        End Get
        Set(value As Brush)
            ControlLabel.Foreground = value
        End Set
    End Property

    ''' <summary>
    ''' True (the XAML default): the box accepts line breaks and wraps. False: a single line.
    ''' </summary>
    Public Property Multiline As Boolean
        Get
            Return ControlLocalTextBox.AcceptsReturn
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.AcceptsReturn = value
            ControlLocalTextBox.TextWrapping = If(value, TextWrapping.Wrap, TextWrapping.NoWrap)
        End Set
    End Property

    ''' <summary>
    ''' Prints the text through the print preview, as the project prints its texts.
    ''' </summary>
    Public Sub ZPrint()
        Using objPrint As Dll_Infraestructura2026.Util.IO.Printer.Wpf_ImpresionFlowDocumentCQS2027 = Dll_Infraestructura2026.Util.IO.Printer.Wpf_ImpresionFlowDocumentCQS2027.CreateNew
            objPrint.TextoParaImprimir = ZText
            objPrint.PrintVistaPrevia()
        End Using
    End Sub
#End Region
#Region "MenuEdicionDeleteCmd"
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Only clears the inner box. Any ZText change reaches listeners only through the inner
        ' box's own change event, and no separate delete event is raised.
        ControlLocalTextBox.ZClear()
    End Sub

    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Enables the command on any non-empty text, including whitespace. For example, "  "
        ' has length 2 and enables it, whereas the other control would disable it.
        If ControlLocalTextBox.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

#End Region

End Class
