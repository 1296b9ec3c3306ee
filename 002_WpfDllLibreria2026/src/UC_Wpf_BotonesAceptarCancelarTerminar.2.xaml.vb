Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Clase con métodos y controles de los controles de botones. Botones Ejecutar, Cancelar y Terminar
''' Metodo ZBotonesSituacionINICIOTarea() habilita el boton ZBotonEjecutarCanExecute
''' Metodo ZBotonesSituacionCANCELARTarea() deshabilita el boton ZBotonEjecutarCanExecute
''' Metodo ZBotonesSituacionFINALTarea() deshabilita el boton ZBotonEjecutarCanExecute
''' </summary>
Public Class UC_Wpf_BotonesAceptarCancelarTerminar

#Region " CONTRUCTOR "
    ''' <summary>
    ''' InitializeComponent must run before the lines below, since their change callbacks write to
    ''' ButtonEjecutar, ButtonCancelar and ButtonTerminar.
    ''' </summary>
    Public Sub New()
        ' Carga el diseñador de componentes (necesario).
        InitializeComponent()
        ' The IsEnabled properties default to False while the buttons start enabled. Setting True
        ' fires each change callback and brings the properties in line with the buttons.
        ZBotonEjecutarIsEnabled = True
        ' This setter also sets ZBotonCancelarCanExecute to True, so the state call below must
        ' come after it to leave Cancel unable to run.
        ZBotonCancelarIsEnabled = True
        ZBotonTerminarIsEnabled = True
        ' Starting state: only Terminar can execute.
        Me.ZBotonesSituacionFINALTarea()
    End Sub
#End Region

#Region "eventos click de los 3 botones Ejecutar Cancelar y Terminar"
    ''' <summary>
    ''' All three events bubble, so a container can handle them by attribute. Listeners receive them
    ''' after the bar has already switched state.
    ''' </summary>
    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonEjecutarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    ''' <summary>
    ''' Evento que se dispara cuando suena el click del boton ButtonEjecutar
    ''' </summary>
    Public Custom Event ZBotonEjecutarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)
            ' Handlers live in the routed-event store, and the empty RaiseEvent block means only
            ' OnBotonEjecutarPulsado reaches them.
            MyBase.AddHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonEjecutarPulsado()
        Dim newEventArgs As New RoutedEventArgs(ZBotonEjecutarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Evento que se dispara cuando suena el click del boton Cancelar
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        Dim newEventArgs As New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Evento que se dispara cuando suena el click del boton ButtonTerminar
    ''' </summary>
    Public Custom Event ZBotonTerminarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonTerminarPulsado()
        Dim newEventArgs As New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub

#End Region

#Region "get set de botones de las propiedades IsEnabled"
    ' Decir que Me y getValue y setValue, se debe de poner igual que el nombre de la Variable publica de definicion de la dependencia
    ' se crea una dependencia como si fuera una propieda normal

    '=============== PROPIEDAD ZBotonEjecutarIsEnabled: =====================================================================
    '1. Creamos une Dependency Property
    'Registrar una nueva "Propiedad de dependencia" que estará ligada a un "Manejador de propiedad"
    Public Shared ReadOnly ZBotonEjecutarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "ZBotonEjecutarIsEnabled",          ' Aquí va el Nombre de la Propiedad en el XAML
        GetType(Boolean),         ' Tipo de dato de la Propiedad
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
        New PropertyMetadata(False, AddressOf OnZBotonEjecutarIsEnabledChanged))
    ' Ojo en el objectbinding "default"(New PropertyMetadata(Nothing, AddressOf OnSecondsPropertyChanged))(valor por defecto, Llamada de estado cambiado)


    '2. Creamos un Accesor para poder usar el nombre de la propiedad sin necesidad de calificarlo
    'Property accessor
    Public Property ZBotonEjecutarIsEnabled() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonEjecutarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonEjecutarIsEnabledProperty, value)
        End Set
    End Property

    'This callback will ensure that the logic displayed always reflects
    '   the actual value set to the property.
    Private Shared Sub OnZBotonEjecutarIsEnabledChanged(
    ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        ' Registered for this type, so target is an instance of it; the cast gives the shared
        ' callback access to the button.
        Dim vfila As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)

        'We just call out to update the logic here and take the value directly out of DependencyPropertyChangedEventArgs
        If vfila.ButtonEjecutar.IsEnabled <> CBool(e.NewValue) Then vfila.ButtonEjecutar.IsEnabled = CBool(e.NewValue)
    End Sub

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    Private Sub ButtonEjecutar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
        Handles ButtonEjecutar.IsEnabledChanged
        ' Este codigo se ejecuta cuando cambia la propiedad IsEnabledChanged enabled. Es un evento de la propiedad
        ZBotonEjecutarIsEnabled = CBool(e.NewValue)
    End Sub

    '=============== PROPIEDAD ZBotonCancelarIsEnabled: =====================================================================
    '1. Creamos une Dependency Property
    'Registrar una nueva "Propiedad de dependencia" que estará ligada a un "Manejador de propiedad"
    Public Shared ReadOnly ZBotonCancelarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "ZBotonCancelarIsEnabled",          ' Aquí va el Nombre de la Propiedad en el XAML
    GetType(Boolean),         ' Tipo de dato de la Propiedad
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
    New PropertyMetadata(False, AddressOf OnZBotonCancelarIsEnabledChanged))
    'como inicializar un new poropety para asociarle un nombre y metodo
    'Ojo en el objectbinding "default"(New PropertyMetadata(Nothing, AddressOf OnSecondsPropertyChanged))(valor por defecto, Llamada de estado cambiado)


    '2. Creamos un Accesor para poder usar el nombre de la propiedad sin necesidad de calificarlo
    'Property accessor
    Public Property ZBotonCancelarIsEnabled() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonCancelarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonCancelarIsEnabledProperty, value)
            ' Only this accessor copies the value into ZBotonCancelarCanExecute; SetValue, a
            ' binding or a style on ZBotonCancelarIsEnabledProperty skips this line.
            ' ButtonCancelar_IsEnabledChanged goes through here, so a button re-enabled by an
            ' ancestor also makes Cancel executable again, whatever state method ran last.
            ZBotonCancelarCanExecute = value
        End Set
    End Property

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    'This callback will ensure that the logic displayed always reflects
    '   the actual value set to the property.
    Private Shared Sub OnZBotonCancelarIsEnabledChanged(
    ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        Dim vfila As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)

        'We just call out to update the logic here and take the value directly out of DependencyPropertyChangedEventArgs
        If vfila.ButtonCancelar.IsEnabled <> CBool(e.NewValue) Then vfila.ButtonCancelar.IsEnabled = CBool(e.NewValue)
    End Sub

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    Private Sub ButtonCancelar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
        Handles ButtonCancelar.IsEnabledChanged
        ' Este codigo se ejecuta cuando cambia la propiedad Dependency Properties del Button enabled. Es un evento de la propiedad
        ZBotonCancelarIsEnabled = CBool(e.NewValue)
    End Sub

    '=============== PROPIEDAD ZBotonTerminarIsEnabled: =====================================================================
    '1. Creamos une Dependency Property
    'Registrar una nueva "Propiedad de dependencia" que estará ligada a un "Manejador de propiedad"
    Public Shared ReadOnly ZBotonTerminarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "ZBotonTerminarIsEnabled",          ' Aquí va el Nombre de la Propiedad en el XAML
        GetType(Boolean),         ' Tipo de dato de la Propiedad
        GetType(UC_Wpf_BotonesAceptarCancelarTerminar),
        New PropertyMetadata(False, AddressOf OnZBotonTerminarIsEnabledChanged))
    'como inicializar un new poropety para asociarle un nombre y metodo
    'Ojo en el objectbinding "default"(New PropertyMetadata(Nothing, AddressOf OnSecondsPropertyChanged))(valor por defecto, Llamada de estado cambiado)

    '2. Creamos un Accesor para poder usar el nombre de la propiedad sin necesidad de calificarlo
    'Property accessor
    Public Property ZBotonTerminarIsEnabled() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonTerminarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonTerminarIsEnabledProperty, value)
        End Set
    End Property

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    'This callback will ensure that the logic displayed always reflects
    '   the actual value set to the property.
    Private Shared Sub OnZBotonTerminarIsEnabledChanged(
        ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        Dim vfila As UC_Wpf_BotonesAceptarCancelarTerminar = TryCast(target, UC_Wpf_BotonesAceptarCancelarTerminar)

        'We just call out to update the logic here and take the value directly out of DependencyPropertyChangedEventArgs
        If vfila.ButtonTerminar.IsEnabled <> CBool(e.NewValue) Then vfila.ButtonTerminar.IsEnabled = CBool(e.NewValue)
    End Sub

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    Private Sub ButtonTerminar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
        Handles ButtonTerminar.IsEnabledChanged
        ' Este codigo se ejecuta cuando cambia la propiedad Dependency Properties del Button enabled. Es un evento de la propiedad
        ZBotonTerminarIsEnabled = CBool(e.NewValue)
    End Sub

#End Region

#Region "Modificar IsEnabled tres botones y titulos"

    ''' <summary>
    ''' 1.- Dependency Properties de Botones en situacion Estado INICIO de desarrollo de la Tarea del botón:
    ''' ZBotonEjecutarCanExecute y ZBotonCancelarCanExecute
    ''' </summary>
    Public Sub ZBotonesSituacionINICIOTarea()
        ' State table for Ejecutar, Cancelar and Terminar: INICIO is True, False, True; CANCELAR
        ' is False, True, False; FINAL is False, False, True. These methods change only the
        ' CanExecute values, never the IsEnabled properties.
        ZBotonEjecutarCanExecute = True
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = True
        Me.InvalidateVisual()
        Me.InvalidateVisual()
    End Sub

    ''' <summary>
    ''' 2.- Dependency Properties de Botones en situacion Estado CANCELAR durante el desarrollo de la Tarea del botón:
    ''' ZBotonEjecutarCanExecute y ZBotonCancelarCanExecute
    ''' </summary>
    Public Sub ZBotonesSituacionCANCELARTarea()
        ' Called by the Ejecutar command just before ZBotonEjecutarPulsado is raised, so during a
        ' run only Cancelar can execute. A listener may still switch state again.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = True
        ZBotonTerminarCanExecute = False
        ' Para que vuelvan a verse el titulo y value de los botones
        ' el truco para que se visualicen los botones si no se visualizan es :
        Me.InvalidateVisual()
        ' UpdateLayout runs the pending layout pass synchronously instead of leaving it to the
        ' dispatcher.
        Me.UpdateLayout()
    End Sub

    ''' <summary>
    ''' 3.- Dependency Properties de Botones en situacion Estado después el desarrollo de la Tarea:
    ''' ZBotonEjecutarCanExecute y ZBotonCancelarCanExecute, al mandar "EXIT" o "ESC" y
    ''' o al mandar "EXIT" o "ESC" en el hijo del TabControl, si está abierto un TabControl situado es en Disponente
    ''' para que vuelva a mostrar el valor del tiltulo
    ''' </summary>
    Public Sub ZBotonesSituacionFINALTarea()
        ' This is the state the constructor leaves. It is also the one set by the Cancelar command
        ' before ZBotonCancelarPulsado is raised.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = True
        ' Para que vuelvan a verse el titulo y value de los botones
        ' el truco para que se visualicen los botones si no se visualizan es :
        Me.InvalidateVisual()
        Me.UpdateLayout()
    End Sub

#End Region

#Region "ICommands, con el evento Preview y con el evento TRADICIONAL"
    ''' <summary>
    ''' ICommand tipo Executed para el <see cref="ButtonEjecutar"/>
    ''' </summary>
    Private Sub BotonEjecutarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Lanza el evento del Bo tón click
        Me.ZBotonesSituacionCANCELARTarea()
        ' RaiseEvent en donde se implementa la propiedad Event nombre_evento(lo llamará al ejecutarse)
        OnBotonEjecutarPulsado()
    End Sub

    ''' <summary>
    ''' ICommand tipo CanExecute para el <see cref="ButtonEjecutar"/>
    ''' con la propiedad definida <see cref="ZBotonEjecutarCanExecute"/>
    ''' </summary>
    Private Sub BotonEjecutarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Marking the query handled stops it from bubbling to outer CommandBindings for the same
        ' command, so this value is the final answer.
        e.CanExecute = ZBotonEjecutarCanExecute
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Registered without metadata, so it defaults to False and has no change callback. The value
    ''' only matters when CanExecute is queried.
    ''' </summary>
    Public Property ZBotonEjecutarCanExecute() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonEjecutarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonEjecutarCanExecuteProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZBotonEjecutarCanExecuteProperty As DependencyProperty =
    DependencyProperty.Register("ZBotonEjecutarCanExecute", GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    ''' <summary>
    ''' ICommand tipo Executed para el <see cref="ButtonCancelar"/>
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' The state changes first, so handlers of ZBotonCancelarPulsado see the finished state and
        ' may override it, for example with ZBotonesSituacionINICIOTarea.
        Me.ZBotonesSituacionFINALTarea()
        ' RaiseEvent en donde se implementa la propiedad Event nombre_evento(lo llamará al ejecutarse)
        OnBotonCancelarPulsado()
        e.Handled = True   ' creo que no es necesario
    End Sub

    ''' <summary>
    ''' ICommand tipo CanExecute para el <see cref="ButtonCancelar"/>
    ''' con la propiedad definida <see cref="ZBotonCancelarCanExecute"/>
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ZBotonCancelarCanExecute
        e.Handled = True
    End Sub

    Public Property ZBotonCancelarCanExecute() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonCancelarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonCancelarCanExecuteProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZBotonCancelarCanExecuteProperty As DependencyProperty =
    DependencyProperty.Register("ZBotonCancelarCanExecute", GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

    ''' <summary>
    ''' ICommand tipo Executed para el <see cref="ButtonTerminar"/>
    ''' </summary>
    Private Sub BotonCloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Terminar clears all three, so after it nothing can execute until a state method is
        ' called again.
        ZBotonEjecutarCanExecute = False
        ZBotonCancelarCanExecute = False
        ZBotonTerminarCanExecute = False

        ' Raised after the clear, so a listener that restarts with ZBotonesSituacionINICIOTarea is
        ' not undone here.
        OnBotonTerminarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' ICommand tipo CanExecute para el <see cref="ButtonTerminar"/>
    ''' con la propiedad definida <see cref="ZBotonTerminarCanExecute"/>
    ''' </summary>
    Private Sub BotonCloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' As with the other two queries, it is handled here so outer bindings cannot answer for
        ' Terminar.
        e.CanExecute = ZBotonTerminarCanExecute
        e.Handled = True
    End Sub

    Public Property ZBotonTerminarCanExecute() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonTerminarCanExecuteProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonTerminarCanExecuteProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ZBotonTerminarCanExecuteProperty As DependencyProperty =
    DependencyProperty.Register("ZBotonTerminarCanExecute", GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelarTerminar))

#End Region

End Class
