Imports System.Windows
Imports System.Windows.Controls.Primitives

Imports UC_Wpf_BotonesEjecutarCancelar = Wpf_Dll_Libreria_2026.UC_Wpf_BotonesEjecutarCancelar

''' <summary>
''' Two-button bar whose XAML binds Ejecutar to ApplicationCommands.Save and Cancelar to
''' ApplicationCommands.Close. The command handlers below turn each press into bubbling routed
''' events, so the host can listen on this control or on any ancestor. Only Ejecutar has an enabled
''' state, kept in ZBotonEjecutarIsEnabled. It starts False, so Ejecutar stays disabled until the
''' host sets it True.
''' </summary>
Public Class UC_Wpf_BotonesEjecutarCancelar

    ''' <summary>
    ''' Evento que informa al Control padre que se ha pulsado el <c>boton Ejecutar</c>
    ''' </summary>
    Private Shared ReadOnly ZBotonSavePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonSavePulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesEjecutarCancelar))
    ''' <summary>
    ''' Add and remove attach handlers to the registered routed event. The RaiseEvent block is
    ''' empty, so a VB RaiseEvent statement on this event does nothing, and OnBotonSavePulsado is
    ''' the way to fire it.
    ''' </summary>
    Public Custom Event ZBotonSavePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonSavePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonSavePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The same Ejecutar press raises this after ZBotonEjecutarPulsado, so a host may listen to
    ''' either event.
    ''' </summary>
    Protected Sub OnBotonSavePulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonSavePulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Evento que informa al Control padre que se ha pulsado el <c>boton Ejecutar</c>
    ''' </summary>
    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonEjecutarPulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesEjecutarCancelar))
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
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(NameOf(ZBotonCancelarPulsado), RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesEjecutarCancelar))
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
    ''' El control padre Invoca a este Control y jugamos con su estado
    ''' </summary>
    Public Shared ReadOnly ZBotonEjecutarIsEnabledProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZBotonEjecutarIsEnabled), GetType(Boolean), GetType(UC_Wpf_BotonesEjecutarCancelar),
        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.AffectsRender, New PropertyChangedCallback(AddressOf OnZBotonEjecutarIsEnabledChanged)))
    Public Property ZBotonEjecutarIsEnabled As Boolean
        Get
            Return Convert.ToBoolean(GetValue(ZBotonEjecutarIsEnabledProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(ZBotonEjecutarIsEnabledProperty, value)

        End Set
    End Property
    ''' <summary>
    ''' Pushes a changed property value onto ButtonEjecutar. WPF calls this only when the value
    ''' really changes, which ends the round trip with ButtonEjecutar_IsEnabledChanged: when the
    ''' button reports back the value just set, the assignment changes nothing and no second
    ''' callback runs.
    ''' </summary>
    Private Shared Sub OnZBotonEjecutarIsEnabledChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ctr As UC_Wpf_BotonesEjecutarCancelar = TryCast(target, UC_Wpf_BotonesEjecutarCancelar)
        ' e.NewValue is an Object and is converted to Boolean implicitly. Because the button has a
        ' command, it shows as enabled only when this local value and the Save CanExecute are both
        ' True.
        ctr.ButtonEjecutar.IsEnabled = e.NewValue
        ctr.InvalidateVisual()
        ctr.UpdateLayout()
    End Sub

    ''' <summary>
    ''' Writes the button's effective enabled state back into the property, so a change from any
    ''' source other than a disabled parent or ancestor ends up in ZBotonEjecutarIsEnabled.
    ''' </summary>
    Private Sub ButtonEjecutar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonEjecutar.IsEnabledChanged
        If IsEnabled Then
            ZBotonEjecutarIsEnabled = e.NewValue
        End If
    End Sub


    'There Is No Current Boton Cancelar Mecanismo

    Private Sub BotonEjecutarCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        OnBotonEjecutarPulsado()
        OnBotonSavePulsado()
    End Sub

    Private Sub BotonEjecutarCmd_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' The Save binding asks this each time WPF requeries commands. With the default False, the
        ' Ejecutar button stays disabled and Executed is not called.
        e.CanExecute = ZBotonEjecutarIsEnabled
    End Sub

    ''' <summary>
    ''' Close has no CanExecute handler in the XAML, so WPF treats this binding as always
    ''' executable, and the command never disables Cancelar.
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        OnBotonCancelarPulsado()
    End Sub

End Class
