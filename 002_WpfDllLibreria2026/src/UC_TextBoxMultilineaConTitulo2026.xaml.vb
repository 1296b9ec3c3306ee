Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.ComponentModel

''' <summary>
''' Wraps a MyTextBox named ControlLocalTextBox in a grid with two side buttons, and exposes the
''' inner box's text, height, vertical scrollbar and spell-check settings as its own properties.
''' Text flows both ways. Setting ZText pushes the value into the inner box through
''' OnZTextPropertyChanged. Edits in the inner box, through TextChanged or its ZValueChanged,
''' copy its Text back into ZText and raise this control's bubbling ZValueChanged. The XAML
''' command bindings send the delete, default-value and open-viewer commands to handlers here.
''' Each of these raises its own bubbling event so a host can react, and the viewer also opens a
''' modal dialog seeded with the current text.
''' </summary>
Public Class Uc_TextBoxMultilineaConTitulo2026
    ' Definición de eventos personalizados
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Handlers are kept by WPF's routed-event store for this element rather than in a
            ' delegate field, and they only ever run when OnZValueChanged raises the routed
            ' event.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZValueChanged()
        ' The event bubbles, so ancestors of this control can also catch it with their own
        ' handlers.
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
    ''' <summary>
    ''' Registered once, when the shared fields initialize. The owner type here differs from
    ''' Uc_Wpf_TxtBoxMultiLinea2019, which is why both can register the name "ZValueChanged"
    ''' without conflict.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxMultilineaConTitulo2026))

    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonBorrarPulsado()
        ' Raised by the delete command only after the text has been emptied, so handlers see
        ' the cleared value.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxMultilineaConTitulo2026))

    Public Custom Event ZBotonExpandirPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonExpandirPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonExpandirPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonExpandirPulsado()
        ' Both the button command and a double click raise this before the modal viewer opens,
        ' so handlers run while the old text is still in place.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonExpandirPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonExpandirPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExpandirPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxMultilineaConTitulo2026))

    Public Custom Event ZBotonValorPorDefectoPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonValorPorDefectoPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonValorPorDefectoPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonValorPorDefectoPulsado()
        ' The control itself never changes the text here, so whatever default value is wanted
        ' must be written by a handler of this event.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonValorPorDefectoPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonValorPorDefectoPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonValorPorDefectoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxMultilineaConTitulo2026))


    ''' <summary>
    ''' ZClave and ZToolTip have no change callback, so setting them only stores the value on
    ''' this control.
    ''' </summary>
    Public Shared ReadOnly ZClaveProperty As DependencyProperty = DependencyProperty.Register("ZClave", GetType(String), GetType(Uc_TextBoxMultilineaConTitulo2026), New PropertyMetadata("Sin Valor asignado"))
    Public Shared ReadOnly ZToolTipProperty As DependencyProperty = DependencyProperty.Register("ZToolTip", GetType(String), GetType(Uc_TextBoxMultilineaConTitulo2026), New PropertyMetadata("Sin Valor asignado"))
    ''' <summary>
    ''' AffectsRender requests a new render pass on every change, and the callback copies each
    ''' new value into the inner box.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZText), GetType(String), GetType(Uc_TextBoxMultilineaConTitulo2026), New FrameworkPropertyMetadata(String.Empty, FrameworkPropertyMetadataOptions.AffectsRender, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))
    ''' <summary>
    ''' The default of 20 matches the Height="20" set on the inner box in XAML. WPF does not
    ''' call the callback for a default value, so the two stay in step only because both are set
    ''' to 20.
    ''' </summary>
    Public Shared ReadOnly ZHeightProperty As DependencyProperty = DependencyProperty.Register("ZHeight", GetType(Integer), GetType(Uc_TextBoxMultilineaConTitulo2026), New PropertyMetadata(20, AddressOf OnZHeightPropertyChanged))

    ''' <summary>
    ''' InitializeComponent must run first, because it creates ControlLocalTextBox; calling
    ''' ZClear before it would fail.
    ''' </summary>
    Sub New()
        ' Llamada a InitializeComponent, necesario para inicializar los controles
        InitializeComponent()

        ' Tu código personalizado después de InitializeComponent
        ControlLocalTextBox.ZClear()
    End Sub

#Region "MenuEdicion y BotonPorDefecto"
    '******************************************************************************************************************
    'MENU CONTEXTUAL VINCULADO A UNA TECLA
    '******************************************************************************************************************
    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Clears the box and also sets ZText to empty, so the text is blank before
        ' ZBotonBorrarPulsado is raised.
        ControlLocalTextBox.ZClear()
        ControlLocalTextBox.ZText = String.Empty
        OnZBotonBorrarPulsado()
    End Sub

    ''' <summary>
    ''' The command is disabled until the inner box exists, and also when its text is null,
    ''' empty or only whitespace. For example, "   " disables it. Marking the query handled
    ''' stops it from reaching outer command bindings.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = Not String.IsNullOrWhiteSpace(ControlLocalTextBox.ZText)
        End If
        e.Handled = True
    End Sub
    '******************************************************************************************************************
    'BOTON INF IZ DEL CONTROL
    '******************************************************************************************************************
    Public Property ZBotonValorPorDefectoVisible As Visibility
        Get
            ' This is a plain property over the button's Visibility, not a dependency
            ' property, so it can take a literal value but cannot be the target of a binding.
            Return BotonValorPorDefecto.Visibility
        End Get
        Set(value As Visibility)
            BotonValorPorDefecto.Visibility = value
        End Set
    End Property
    Private Sub BotonValorPorDefectoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionBotonPorDefecto()
    End Sub

    Private Sub BotonValorPorDefectoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled once the inner box exists. The query is marked handled only in that
        ' branch.
        If ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
            e.Handled = True
        End If
    End Sub

    '******************************************************************************************************************
    'BOTON ASOCIADO A UNA FILA DE DATA GRID
    '******************************************************************************************************************
    Private Sub AccionBotonPorDefecto()
        OnZBotonValorPorDefectoPulsado()
    End Sub
#End Region
#Region "Propiedades de dependencia"
    Public Property ZClave As String
        Get
            ' Convert.ToString turns Nothing into an empty string, so the getter never returns
            ' Nothing.
            Return System.Convert.ToString(GetValue(ZClaveProperty))
        End Get
        Set(value As String)
            SetValue(ZClaveProperty, value)
        End Set
    End Property
    Public Property ZToolTip As String
        Get
            Return System.Convert.ToString(GetValue(ZToolTipProperty))
        End Get
        Set(value As String)
            SetValue(ZToolTipProperty, value)
        End Set
    End Property
#End Region
#Region "Propiedades standard"

#Region "Propiedad ZText"
    Public Property ZText As String
        Get
            Return System.Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' WPF calls this only when the stored value actually changes. Writing the same text back
    ''' from the inner-box handlers therefore does not call it again, which is what ends the
    ''' round trip between ZText and the inner box.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Convertir el DependencyObject a tu tipo específico
        Dim wrapperObj As Uc_TextBoxMultilineaConTitulo2026 = TryCast(target, Uc_TextBoxMultilineaConTitulo2026)

        'Para modificar el valor del control local por el del contenedor
        If e.NewValue IsNot Nothing Then
            ' A Nothing value is skipped, so setting ZText to Nothing leaves the inner box's
            ' text as it was.
            wrapperObj.ControlLocalTextBox.ZText = e.NewValue.ToString()
        End If
    End Sub
    'para modificar el texto del contenedor por el del control local
    Private Sub ControlLocalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged
        ' Copies the inner box's Text, not its ZText, into this control. If one edit raises
        ' both ZValueChanged and TextChanged on the inner box, this control's ZValueChanged
        ' fires once for each.
        ZText = ControlLocalTextBox.Text
        OnZValueChanged()
        ' Marking the inner event handled keeps it from bubbling past this control, so outside
        ' listeners see only this control's ZValueChanged.
        e.Handled = True
    End Sub
    Private Sub ControlLocalTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ZText = ControlLocalTextBox.Text
        OnZValueChanged()
        e.Handled = True
    End Sub
#End Region
#Region "Propiedad ZHeight"
    Sub ZClear()
        ' Unlike the delete command, this does not set ZText directly or raise
        ' ZBotonBorrarPulsado.
        ControlLocalTextBox.ZClear()
    End Sub
    Public Property ZHeight As Integer
        Get
            Return CInt(GetValue(ZHeightProperty))
        End Get
        Set(value As Integer)
            SetValue(ZHeightProperty, value)
        End Set
    End Property
    Private Shared Sub OnZHeightPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim wrapperObj As Uc_TextBoxMultilineaConTitulo2026 ' Convertir el DependencyObject a tu tipo específico
        wrapperObj = TryCast(target, Uc_TextBoxMultilineaConTitulo2026)
        ' The value is copied straight to the inner box's Height. For example, a ZHeight of 60
        ' makes the text box 60 device-independent units tall.
        wrapperObj.ControlLocalTextBox.Height = CInt(e.NewValue)
    End Sub
#End Region
#End Region

#Region "Boton Info Der del Control"
    Public Property ZBotonAbrirVisorDeTextoVisible As Visibility
        Get
            Return BotonAbrirVisorDeTexto.Visibility
        End Get
        Set(value As Visibility)
            BotonAbrirVisorDeTexto.Visibility = value
        End Set
    End Property

    Private Sub ControlLocalTextBox_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles ControlLocalTextBox.MouseDoubleClick
        OnZBotonExpandirPulsado()
        ' Opening the dialog after raising the event means handlers run first, and the modal
        ' dialog then blocks until it closes.
        AccionOpenVentanaAuxiliar()
    End Sub
    Private Sub ButtonOpenVentanaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        OnZBotonExpandirPulsado()
        AccionOpenVentanaAuxiliar()
    End Sub
    ''' <summary>
    ''' ShowDialog returns a nullable Boolean. If treats Nothing as False, so the edited text is
    ''' copied back only when the dialog returns True. On cancel the inner box keeps its text.
    ''' </summary>
    Private Sub AccionOpenVentanaAuxiliar()
        'abrir el dialogo de visor de texto e inicialiarlo con el contenido de la Uc...
        Dim FueraDeUc As New WindowsVisorDeUnTextoDialog With {
            .ZText = ControlLocalTextBox.ZText
        }

        'cuando se cierre si hay cambios en el visor se recogen en la propiedad .ZText y se copian a donde proceda...
        If (FueraDeUc.ShowDialog()) Then
            ' Writing the inner ZText sets off the inner box's change handlers above, which
            ' carry the new text into this control's ZText.
            ControlLocalTextBox.ZText = FueraDeUc.ZText
        End If

        'cerramos el dialogo de visualización y/o edicion del texto
        FueraDeUc.Close()

    End Sub
#End Region
#Region "Propiedades Escrollbars"
    ''' <summary>
    ''' Reads and writes the inner box's setting directly, with no value of its own.
    ''' </summary>
    Public Property ZVerticalScrollBarVisibility As ScrollBarVisibility
        Get
            Return ControlLocalTextBox.VerticalScrollBarVisibility
        End Get
        Set(value As ScrollBarVisibility)
            ControlLocalTextBox.VerticalScrollBarVisibility = value
        End Set
    End Property
#End Region
#Region "Propiedades standard"
    ''' <summary>
    ''' Forwards straight to the inner box, with no null check.
    ''' </summary>
    Public Property ZSpellCheck As Boolean
        Get
            Return ControlLocalTextBox.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlLocalTextBox.ZSpellCheck = value
        End Set
    End Property
#End Region

End Class
