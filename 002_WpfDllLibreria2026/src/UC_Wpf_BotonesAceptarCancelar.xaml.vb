Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Clase con métodos y controles de los controles de botones. Botones Aceptar y Cancelar
''' </summary>
Public Class UC_Wpf_BotonesAceptarCancelar

#Region " CONTRUCTOR "
    ''' <summary>
    ''' InitializeComponent must run first: it creates ButtonAceptar and ButtonCancelar and hooks
    ''' the Handles clauses, so touching either button earlier would meet Nothing.
    ''' </summary>
    Public Sub New()
        ' Carga el diseñador de componentes (necesario).
        InitializeComponent()
    End Sub
#End Region

#Region "eventos click de los 2 botones Aceptar y Cancelar"
    ''' <summary>
    ''' Bubble routing lets any ancestor, such as the hosting window, handle ZBotonAceptarPulsado by
    ''' attribute without holding a reference to this control.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelar))

    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelar))

    ''' <summary>
    ''' Evento que se dispara cuando suena el click del boton ButtonAceptar
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)
            ' Handlers are kept in the element's routed-event store rather than a delegate field.
            ' Because the RaiseEvent block is empty, a VB RaiseEvent statement on this event calls
            ' nothing, and only MyBase.RaiseEvent reaches the handlers.
            MyBase.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' A fresh RoutedEventArgs is built per call. RaiseEvent sets its Source to this control, so a
    ''' shared ancestor handler can tell which bar raised it.
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        Dim newEventArgs As New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs)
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
#End Region

#Region "get set de botones de las propiedades IsEnabled"
    ' Decir que Me y getValue y setValue, se debe de poner igual que el nombre de la Variable publica de definicion de la dependencia
    ' se crea una dependencia como si fuera una propieda normal

    '=============== PROPIEDAD ZBotonAceptarIsEnabled: =====================================================================
    '1. Creamos une Dependency Property
    'Registrar una nueva "Propiedad de dependencia" que estará ligada a un "Manejador de propiedad"
    Public Shared ReadOnly ZBotonAceptarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "ZBotonAceptarIsEnabled",          ' Aquí va el Nombre de la Propiedad en el XAML
        GetType(Boolean),         ' Tipo de dato de la Propiedad
        GetType(UC_Wpf_BotonesAceptarCancelar),
        New PropertyMetadata(False, AddressOf OnZBotonAceptarIsEnabledChanged))
    ' Ojo en el objectbinding "default"(New PropertyMetadata(Nothing, AddressOf OnSecondsPropertyChanged))(valor por defecto, Llamada de estado cambiado)


    '2. Creamos un Accesor para poder usar el nombre de la propiedad sin necesidad de calificarlo
    'Property accessor
    Public Property ZBotonAceptarIsEnabled() As Boolean
        Get
            ' GetValue returns a boxed Object, and the metadata default False applies until
            ' something sets the value.
            Return Convert.ToBoolean(GetValue(ZBotonAceptarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            ' SetValue invokes OnZBotonAceptarIsEnabledChanged only when the value actually
            ' changes. That is what ends the round trip with ButtonAceptar_IsEnabledChanged.
            SetValue(ZBotonAceptarIsEnabledProperty, value)
        End Set
    End Property

    'This callback will ensure that the logic displayed always reflects
    '   the actual value set to the property.
    Private Shared Sub OnZBotonAceptarIsEnabledChanged(
    ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

        ' The callback is registered for this type, so target is an instance of it. The shared
        ' method has no Me, hence the cast to reach ButtonAceptar.
        Dim vfila As UC_Wpf_BotonesAceptarCancelar = TryCast(target, UC_Wpf_BotonesAceptarCancelar)

        'We just call out to update the logic here and take the value directly out of DependencyPropertyChangedEventArgs
        vfila.ButtonAceptar.IsEnabled = CBool(e.NewValue)
    End Sub

    ' Evento para cuando cambio la Dependency Property (en codigo dentro de la propiedad)
    Private Sub ButtonAceptar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
        Handles ButtonAceptar.IsEnabledChanged
        ' Este codigo se ejecuta cuando cambia la propiedad IsEnabledChanged enabled. Es un evento de la propiedad
        ' Si el control contenedor esta deshabilitado, el cambio es heredado y no se guarda en la propiedad
        If Not IsEnabled Then Return
        ZBotonAceptarIsEnabled = CBool(e.NewValue)
    End Sub

#End Region

#Region "ICommands, con el evento Preview y con el evento TRADICIONAL"
    ''' <summary>
    ''' ICommand tipo Executed para el <see cref="ButtonAceptar"/>
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' RaiseEvent en donde se implementa la propiedad Event nombre_evento(lo llamará al ejecutarse)
        OnBotonAceptarPulsado()
    End Sub

    ''' <summary>
    ''' ICommand tipo CanExecute para el <see cref="ButtonAceptar"/>
    ''' con la propiedad definida <see cref="ZBotonAceptarIsEnabled"/>
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Accept is offered only while ZBotonAceptarIsEnabled is True. The Cancel binding has no
        ' CanExecute handler.
        e.CanExecute = ZBotonAceptarIsEnabled
    End Sub

    ''' <summary>
    ''' ICommand tipo Executed para el <see cref="ButtonCancelar"/>
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' RaiseEvent en donde se implementa la propiedad Event nombre_evento(lo llamará al ejecutarse)
        OnBotonCancelarPulsado()
    End Sub
#End Region

End Class
