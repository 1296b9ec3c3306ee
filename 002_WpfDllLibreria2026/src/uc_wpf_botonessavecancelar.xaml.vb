Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Provides a two-button bar (Aceptar, Cancelar) whose presses reach the host as bubbling routed
''' events. ButtonAceptar invokes ApplicationCommands.Save, and the control's binding turns each
''' Save into ZBotonAceptarPulsado followed by ZBotonSavePulsado. ButtonCancelar invokes
''' ApplicationCommands.Close, which becomes ZBotonCancelarPulsado. ZBotonAceptarIsEnabled gates
''' Aceptar in two ways: through the Save CanExecute handler, and by writing ButtonAceptar.IsEnabled
''' in its change callback. Changes to the button's IsEnabled flow back into the property.
''' </summary>
Public Class UC_Wpf_BotonesSaveCancelar


    ' =============================================================================
    ' EVENTOS
    ' =============================================================================


    ' Define RoutedEvent señalizado OnBotonSavePulsado
    Private Shared ReadOnly ZBotonSavePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonSavePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesSaveCancelar))

    ' Provides CLR accessors for the event "ZBotonSavePulsado"
    Public Custom Event ZBotonSavePulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' The delegate is stored with the routed-event system under the shared identifier, so
            ' the same delegate must be passed to remove it.
            Me.AddHandler(ZBotonSavePulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonSavePulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    ' This method raises the ZBotonSavePulsado event
    Protected Sub OnBotonSavePulsado()
        ' The Save and Aceptar events are separate identifiers raised for the same press, so a
        ' host may listen to either name.
        Dim newEventArgs As New System.Windows.RoutedEventArgs(UC_Wpf_BotonesSaveCancelar.ZBotonSavePulsadoEventArgs)

        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ' Define RoutedEvent señalizado OnBotonAceptarPulsado
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesSaveCancelar))

    ' Provides CLR accessors for the event "ZBotonAceptarPulsado"
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    ' This method raises the ZBotonAceptarPulsado event
    Protected Sub OnBotonAceptarPulsado()
        Dim newEventArgs As New System.Windows.RoutedEventArgs(UC_Wpf_BotonesSaveCancelar.ZBotonAceptarPulsadoEventArgs)

        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ' Define RoutedEvent señalizado OnBotonCancelarPulsado
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesSaveCancelar))

    ' Provides CLR accessors for the event "ZBotonCancelarPulsado"
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    ' This method raises the ZBotonCancelarPulsado event
    Protected Sub OnBotonCancelarPulsado()
        Dim newEventArgs As New System.Windows.RoutedEventArgs(UC_Wpf_BotonesSaveCancelar.ZBotonCancelarPulsadoEventArgs)

        ' The Source is set to this control when raised, and the event bubbles up through the
        ' host's element tree.
        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ' =============================================================================
    ' DEPENDENCY PROPIEDADES
    ' =============================================================================
    ' ÁREA PUBLIC PROPERTIES Uncoupled from MEMBERS
    '=============================================
    '****************************************************************************************
    'DEPENDENCY PROPERTY
    Public Shared ReadOnly ZBotonAceptarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "ZBotonAceptarIsEnabled",
         GetType(Boolean), GetType(UC_Wpf_BotonesSaveCancelar), New FrameworkPropertyMetadata(False,
         FrameworkPropertyMetadataOptions.AffectsRender, AddressOf UC_Wpf_BotonesSaveCancelar.OnZBotonAceptarIsEnabledChanged))


    ''' <summary>
    ''' The default is False, so Aceptar starts disabled. Setting True runs the change callback,
    ''' which enables ButtonAceptar. The button's IsEnabledChanged then writes True back, and
    ''' because the value is unchanged no further callback fires.
    ''' </summary>
    Public Property ZBotonAceptarIsEnabled() As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonAceptarIsEnabledProperty))
        End Get
        Set(ByVal Value As Boolean)
            SetValue(ZBotonAceptarIsEnabledProperty, Value)
        End Set
    End Property

    Private Shared Sub OnZBotonAceptarIsEnabledChanged(target As System.Windows.DependencyObject, e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim ucBotonesSaveCancelar As UC_Wpf_BotonesSaveCancelar = TryCast(target, UC_Wpf_BotonesSaveCancelar)
        ' CBool unboxes the new value. The button is set directly here, in addition to the Save
        ' command gate.
        ucBotonesSaveCancelar.ButtonAceptar.IsEnabled = CBool(e.NewValue)
        ucBotonesSaveCancelar.InvalidateVisual()
        ' UpdateLayout runs layout synchronously, so the new state is measured before this
        ' returns.
        ucBotonesSaveCancelar.UpdateLayout()
    End Sub

    Private Sub ButtonAceptar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonAceptar.IsEnabledChanged
        ' This keeps the property in step with the button, for example when WPF disables the
        ' button because CanExecute answered False. Writing an unchanged value raises no change
        ' callback, which ends the round trip.
        If Me.IsEnabled Then SetCurrentValue(ZBotonAceptarIsEnabledProperty, CBool(e.NewValue))
    End Sub

    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Hosts listening to both events get them in this order for one press: Aceptar handlers
        ' run before Save handlers.
        OnBotonAceptarPulsado()
        OnBotonSavePulsado()
    End Sub

    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' While ZBotonAceptarIsEnabled is False, Save reports not executable and WPF keeps
        ' ButtonAceptar disabled.
        e.CanExecute = ZBotonAceptarIsEnabled
    End Sub

    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The Close command from ButtonCancelar raises only the Cancelar event.
        OnBotonCancelarPulsado()
    End Sub

End Class
