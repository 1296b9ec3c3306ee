Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports UC_Wpf_BotonesAceptarCancelarTerminar = Wpf_Dll_Libreria_2026.UC_Wpf_BotonesAceptarCancelarTerminar

''' <summary>
''' Three-button bar whose XAML binds Ejecutar to ApplicationCommands.Save, Cancelar to
''' ApplicationCommands.Stop and Terminar to ApplicationCommands.Close. Each button carries two
''' kinds of state: an IsEnabled property that is mirrored both ways with the button, and a
''' CanExecute flag that the command binding reads. The Situacion presets switch the flags as a task
''' moves on. Each press first changes the flags and then raises a bubbling routed event for the
''' host.
''' </summary>
Public Class UC_Wpf_BotonesAceptarCancelarTerminar

    ' True while a button's IsEnabledChanged handler copies its state into the property.
    Private _copiandoEstadoBoton As Boolean

    ''' <summary>
    ''' Worked start state: the three IsEnabled assignments set each button's local IsEnabled to
    ''' True, and the Cancelar one also sets ZBotonCancelarCanExecute True.
    ''' ZBotonesSituacionFINALTarea then leaves Ejecutar False, Cancelar False and Terminar True, so
    ''' a new bar offers only Terminar.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ZBotonEjecutarIsEnabled = True
        ZBotonCancelarIsEnabled = True
        ZBotonTerminarIsEnabled = True

        ' Must come after the IsEnabled lines. If it ran before them, the True that the
        ' ZBotonCancelarIsEnabled setter copies into ZBotonCancelarCanExecute would overwrite its
        ' Cancelar False.
        ZBotonesSituacionFINALTarea()
    End Sub


    ''' <summary>
    ''' Evento que informa al Control padre que se ha pulsado el <c>boton Ejecutar</c>
    ''' </summary>
    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonEjecutarPulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    ''' <summary>
    ''' Add and remove attach handlers to the registered routed event. The RaiseEvent block is
    ''' empty, so a VB RaiseEvent statement does nothing, and the On methods below are the way to
    ''' fire these events.
    ''' </summary>
    Public Custom Event ZBotonEjecutarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonEjecutarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonEjecutarPulsadoEventArgs))
    End Sub
    ''' <summary>
    ''' Evento que informa al Control padre que se ha pulsado el <c>boton Cancelar</c>
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonCancelarPulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub


    ''' <summary>
    ''' Evento que informa al Control padre que se ha pulsado el <c>boton Terminar</c>
    ''' </summary>
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonTerminarPulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonTerminarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs))
    End Sub


    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' </summary>
    Public Shared ReadOnly ZBotonEjecutarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonEjecutarIsEnabled), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.AffectsRender, New PropertyChangedCallback(AddressOf OnZBotonEjecutarIsEnabledChanged)))

    ''' <summary>
    ''' Mirrors ButtonEjecutar's IsEnabled but does not feed the Save command, whose CanExecute
    ''' reads ZBotonEjecutarCanExecute. Setting this True therefore does not make Ejecutar clickable
    ''' while that flag is False.
    ''' </summary>
    Public Property ZBotonEjecutarIsEnabled As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonEjecutarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonEjecutarIsEnabledProperty, value)

        End Set
    End Property
    Private Shared Sub OnZBotonEjecutarIsEnabledChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ctr As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)
        If Not ctr._copiandoEstadoBoton Then ctr.ButtonEjecutar.IsEnabled = e.NewValue
    End Sub

    ''' <summary>
    ''' Writes the button's effective enabled state back into the property. Because
    ''' DependencyProperty callbacks run only on a real change, the two do not loop.
    ''' </summary>
    Private Sub ButtonEjecutar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonEjecutar.IsEnabledChanged
        _copiandoEstadoBoton = True
        ZBotonEjecutarIsEnabled = e.NewValue
        _copiandoEstadoBoton = False
    End Sub


    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' </summary>
    Public Shared ReadOnly ZBotonCancelarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonCancelarIsEnabled), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.AffectsRender, New PropertyChangedCallback(AddressOf OnZBotonCancelarIsEnabledChanged)))
    ''' <summary>
    ''' Unlike the other two IsEnabled properties, assigning this one through the property also
    ''' copies the value into ZBotonCancelarCanExecute. A binding or a direct SetValue bypasses this
    ''' setter and skips that copy.
    ''' </summary>
    Public Property ZBotonCancelarIsEnabled As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonCancelarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonCancelarIsEnabledProperty, value)

            ZBotonCancelarCanExecute = value
        End Set
    End Property
    Private Shared Sub OnZBotonCancelarIsEnabledChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ctr As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)
        If Not ctr._copiandoEstadoBoton Then ctr.ButtonCancelar.IsEnabled = e.NewValue
        ctr.InvalidateVisual()
        ctr.InvalidateVisual()
    End Sub

    Private Sub ButtonCancelar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonCancelar.IsEnabledChanged
        ' Bypasses the property setter, so the button's effective enabled state does not
        ' rewrite ZBotonCancelarCanExecute.
        _copiandoEstadoBoton = True
        SetValue(ZBotonCancelarIsEnabledProperty, e.NewValue)
        _copiandoEstadoBoton = False
    End Sub


    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' </summary>
    Public Shared ReadOnly ZBotonTerminarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonTerminarIsEnabled), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.AffectsRender, New PropertyChangedCallback(AddressOf OnZBotonTerminarIsEnabledChanged)))
    Public Property ZBotonTerminarIsEnabled As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonTerminarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonTerminarIsEnabledProperty, value)

        End Set
    End Property
    Private Shared Sub OnZBotonTerminarIsEnabledChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ctr As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)
        If Not ctr._copiandoEstadoBoton Then ctr.ButtonTerminar.IsEnabled = e.NewValue
    End Sub

    Private Sub ButtonTerminar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonTerminar.IsEnabledChanged
        _copiandoEstadoBoton = True
        ZBotonTerminarIsEnabled = e.NewValue
        _copiandoEstadoBoton = False
    End Sub

#Region "version Final Que se NOS habia OLVIDADO NO lo habiamos  TERMINADO"
    ''' <summary>
    ''' Inicio ----------> TODO True
    ''' </summary>
    Public Sub ZBotonesSituacionTodoTRUE()
        ' The presets set only the three CanExecute flags and leave the IsEnabled properties
        ' alone. The buttons pick up the new flags when WPF next requeries the commands, not
        ' through the InvalidateVisual calls.
        ZBotonEjecutarCanExecute = True
        ZBotonCancelarCanExecute = True
        ZBotonTerminarCanExecute = True

        InvalidateVisual()
        InvalidateVisual()
    End Sub

    ''' <summary>
    ''' ----------> Cancelar/Terminar True 
    ''' </summary>
    Public Sub ZBotonesSituacionCancelarTerminarTRUE()
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = True
        ZBotonTerminarCanExecute = True

        InvalidateVisual()
        InvalidateVisual()
    End Sub

    ''' <summary>
    ''' ----------> Creacion de Carpeta
    ''' Borrado de Carpeta  Todo False
    ''' Borrado Carpets/Files  ????
    ''' Borrado Directories o SubDirectories   Todo True ---> Pero no vayan a salir Corriendo
    ''' Creacion  Dicrectories o Subdirectories  Todo True ---> Pero no vayan a salir Corriendo
    ''' copias seguridad 
    ''' </summary>
    Public Sub ZBotonesSituacionINICIOTarea()
        ZBotonEjecutarCanExecute = True
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = True

        InvalidateVisual()
        InvalidateVisual()
    End Sub

    ''' <summary>
    ''' ----------> Cancelar True 
    ''' </summary>
    Public Sub ZBotonesSituacionCANCELARTarea()

        ' Only Cancelar stays available. The Save handler applies this before it tells the host,
        ' so while the host's task runs, the user can only cancel.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = True
        ZBotonTerminarCanExecute = False

        InvalidateVisual()
        UpdateLayout()
    End Sub

    ''' <summary>
    ''' ----------> Todo sigue TRUE y con 
    ''' RESET
    ''' </summary>
    Public Sub ZBotonesSituacionFINALTarea()
        ' Only Terminar stays available. Both the constructor and the Stop handler end in this
        ' state.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = True

        InvalidateVisual()
        UpdateLayout()
    End Sub
#End Region

    Private Sub BotonEjecutarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The preset is applied before the event is raised, so the host's handler can replace it
        ' without being overwritten, for example by calling ZBotonesSituacionFINALTarea when the
        ' work ends.
        ZBotonesSituacionCANCELARTarea()
        OnBotonEjecutarPulsado()
    End Sub

    Private Sub BotonEjecutarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Marking the query handled stops it from reaching Save bindings on ancestors, so only
        ' this control decides whether Ejecutar is enabled.
        e.CanExecute = ZBotonEjecutarCanExecute
        e.Handled = True

    End Sub

    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' Incide SOBRE EL BDE
    ''' </summary>
    Public Shared ReadOnly ZBotonEjecutarCanExecuteProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonEjecutarCanExecute), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    ''' <summary>
    ''' The CanExecute flags are plain dependency properties with default False and no change
    ''' callback. Setting one changes nothing on screen until the commands are requeried.
    ''' </summary>
    Public Property ZBotonEjecutarCanExecute As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonEjecutarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonEjecutarCanExecuteProperty, value)

        End Set
    End Property


    ''' <summary>
    ''' Runs ZBotonesSituacionFINALTarea before raising the event, so when the host hears of the
    ''' cancel, only Terminar is available, and the host's handler may still choose another preset.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        'UC_Wpf_BotonesAceptarCancelarTerminar > Cancelado, EL Layer OK solo ha reseteado

        ZBotonesSituacionFINALTarea()
        OnBotonCancelarPulsado()
        e.Handled = True
    End Sub


    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        e.CanExecute = ZBotonCancelarCanExecute
        e.Handled = True


    End Sub

    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' Incide SOBRE EL BDE
    ''' </summary>
    Public Shared ReadOnly ZBotonCancelarCanExecuteProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonCancelarCanExecute), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    Public Property ZBotonCancelarCanExecute As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonCancelarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonCancelarCanExecuteProperty, value)

        End Set
    End Property

    Private Sub BotonCloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Clears all three flags. After Terminar, no button works until the host calls one of the
        ' presets.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = False

        OnBotonTerminarPulsado()
        e.Handled = True


    End Sub

    Private Sub BotonCloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Terminar's availability comes only from this flag. The constructor leaves it True, and
        ' only ZBotonesSituacionCANCELARTarea and the Close handler turn it off.
        e.CanExecute = ZBotonTerminarCanExecute
        e.Handled = True


    End Sub

    ''' <summary>
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' Incide SOBRE EL BDE
    ''' </summary>
    Public Shared ReadOnly ZBotonTerminarCanExecuteProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonTerminarCanExecute), GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))
    Public Property ZBotonTerminarCanExecute As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonTerminarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonTerminarCanExecuteProperty, value)
        End Set
    End Property
End Class
