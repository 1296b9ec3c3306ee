Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Presents an inner MyTextBox named ControlLocalTextBox behind the IMyTextBox interface,
''' forwarding every interface property and method to it. Some members guard against a missing inner
''' control by returning neutral defaults or ignoring writes. The inner control's ZValueChanged is
''' caught, marked handled and re-raised as this control's own bubbling ZValueChanged.
''' ApplicationCommands.Delete, bound in the XAML, is passed to the inner control's delete routine
''' while any text is present.
''' </summary>
Public Class Uc_Wpf_TxtBoxUnaLinea2020
    Inherits UserControl
    Implements IMyTextBox

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "EVENTO PERSONALIZADO ZValueChanged"
    ''' <summary>
    ''' DEFINIMOS Y AÑADIMOS EL EVENTO PERSONALIZADO DENOMINADO ZValueChanged
    ''' </summary>
    Public Shadows Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' The handler goes into WPF's routed-event store for ZValueChangedEventArgs. Because
            ' the RaiseEvent block is empty, the event is raised only through OnValueChanged.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' NO imlpementados.
        End RaiseEvent
    End Event

    ''' <summary>
    ''' This shares the name "ZValueChanged" with the inner and titled controls' events, which
    ''' EventManager allows because the owner type differs. It is a distinct routed event, so
    ''' handlers attached for one never receive the others.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
      EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Wpf_TxtBoxUnaLinea2020))

    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
#End Region

#Region "EVENTO EL CONTROL DEL USER CONTROL subscribe al evento Zvaluechanged del control personalizado interno"
    ''' <summary>
    ''' Relays the inner change as this control's event, and Handled stops the inner event from
    ''' bubbling further. No text is copied here, because ZText reads the inner Text directly on
    ''' every access.
    ''' </summary>
    Private Sub ControlLocalTextBox_ZValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged

        OnValueChanged()
        e.Handled = True
    End Sub
#End Region

#Region "PROPIEDAD DEPENDIENTE Sincronizacion con el control llamado ControlLocalTextBox "

    ''' <summary>
    ''' Not a dependency property and stores nothing itself: each read and write goes to the inner
    ''' Text. Before InitializeComponent assigns the field, the getter returns an empty string and
    ''' the setter drops the value.
    ''' </summary>
    Property ZText As String Implements IMyTextBox.ZText
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return String.Empty
            Else
                Return Me.ControlLocalTextBox.Text
            End If

        End Get
        Set(ByVal value As String)
            If Me.ControlLocalTextBox Is Nothing Then

            Else
                Me.ControlLocalTextBox.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' ZSpellCheck, ZBackground, ZForeground, ZSelectedText and ZCopyAll forward without a null
    ''' check. They may be used only once InitializeComponent has created the inner control.
    ''' </summary>
    Property ZSpellCheck As Boolean Implements IMyTextBox.ZSpellCheck
        Get
            Return Me.ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property

    ''' <summary>
    ''' A missing inner control reads as False, and writes to this property are ignored.
    ''' </summary>
    Property ZIsReadOnly As Boolean Implements IMyTextBox.ZIsReadOnly
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return False
            Else
                Return Me.ControlLocalTextBox.ZIsReadOnly
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.ControlLocalTextBox Is Nothing Then
            Else
                Me.ControlLocalTextBox.ZIsReadOnly = value
            End If
        End Set
    End Property

    Public Property ZBackground As Brush Implements IMyTextBox.ZBackground
        Get
            Return Me.ControlLocalTextBox.ZBackground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZBackground = value
        End Set
    End Property

    Public Property ZForeground As Brush Implements IMyTextBox.ZForeground
        Get
            Return Me.ControlLocalTextBox.ZForeground
        End Get
        Set(value As Brush)
            Me.ControlLocalTextBox.ZForeground = value
        End Set
    End Property

    Public Property ZSelectedText As String Implements IMyTextBox.ZSelectedText
        Get
            Return Me.ControlLocalTextBox.ZSelectedText
        End Get
        Set(value As String)
            Me.ControlLocalTextBox.ZSelectedText = value
        End Set
    End Property


    ''' <summary>
    ''' Reads fall back to 0 when the inner control is missing, but the setter has no guard. The
    ''' same holds for ZSelectionLength.
    ''' </summary>
    Public Property ZSelectionStart As Integer Implements IMyTextBox.ZSelectionStart
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return Me.ControlLocalTextBox.ZSelectionStart
            End If
        End Get
        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionStart = value
        End Set
    End Property

    Public Property ZSelectionLength As Integer Implements IMyTextBox.ZSelectionLength
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return 0
            Else
                Return Me.ControlLocalTextBox.ZSelectionLength
            End If
        End Get
        Set(ByVal value As Integer)
            Me.ControlLocalTextBox.ZSelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to NoWrap when the inner control is missing, while the setter requires the
    ''' control to exist.
    ''' </summary>
    Public Property ZTextWrapping As TextWrapping Implements IMyTextBox.ZTextWrapping
        Get
            If Me.ControlLocalTextBox Is Nothing Then
                Return TextWrapping.NoWrap
            Else
                Return Me.ControlLocalTextBox.ZTextWrapping
            End If
        End Get
        Set(ByVal value As TextWrapping)
            Me.ControlLocalTextBox.ZTextWrapping = value
        End Set
    End Property

    Public Sub ZScrollToEnd() Implements IMyTextBox.ZScrollToEnd
        If Me.ControlLocalTextBox Is Nothing Then
        Else
            Me.ControlLocalTextBox.ZScrollToEnd()
        End If
    End Sub

    Public Sub ZClear() Implements IMyTextBox.ZClear
        If Me.ControlLocalTextBox Is Nothing Then
        Else
            Me.ControlLocalTextBox.ZClear()
        End If
    End Sub

    Public Sub ZCopyAll() Implements IMyTextBox.ZCopyAll
        Me.ControlLocalTextBox.ZCopyAll()
    End Sub

    Public Sub ZSelectAll() Implements IMyTextBox.ZSelectAll
        If Me.ControlLocalTextBox Is Nothing Then
        Else
            Me.ControlLocalTextBox.ZSelectAll()
        End If
    End Sub

#End Region

#Region "COMANDO CLICK DERECHO 1 BOTON ROJO EDICION Menu Eliminar "
    ''' <summary>
    ''' Runs for ApplicationCommands.Delete through the binding in this control's XAML, and hands
    ''' the work to the inner control's ZMenuEdicion07EliminarExecute.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        'pasapalabra para el llamarlo desde el control personalizado
        Me.ControlLocalTextBox.ZMenuEdicion07EliminarExecute()
    End Sub

    Private Sub MenuEdicionDeleteCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        'Version 001 Antigua 202001

        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
            Return
        End If

        ' Any character counts here, so "  " enables Delete even though the titled control's
        ' whitespace test would reject it. Only zero-length text disables the command.
        If Me.ControlLocalTextBox.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If

    End Sub
#End Region

End Class
