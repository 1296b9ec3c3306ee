Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
''' <summary>
''' Provides a three-button bar (Ejecutar, Cancelar, Terminar) that turns button presses into
''' bubbling routed events for the host screen. Each button invokes a standard application command
''' (Save, Stop, Close) whose binding lives on this control. The Executed handler for each command
''' raises the matching ZBoton...Pulsado event. The CanExecute handler answers from the matching
''' Boolean dependency property, and WPF uses that answer to enable or grey out the button. The host
''' drives the buttons by binding or setting those properties, or by calling a ZBotones_ preset that
''' sets all three at once.
''' </summary>
Public Class UC_Wpf_BotonesAceptarCancelarTerminar2026

    ''' <summary>
    ''' Each flag guards one preset method. It is True only while that method's body runs, so a call
    ''' that re-enters the same preset in that time skips the body. The Finally block clears the
    ''' flag even when a setter throws.
    ''' </summary>
    Dim semaforoTrueTrueTrue As Boolean = False
    Dim semaforoFalseTrueTrue As Boolean = False
    Dim semaforoFalseFalseTrue As Boolean = False
    Dim semaforoTrueFalseTrue As Boolean = False
    ' EVENTOS
    ' =============================================================================

    ' DefineRoutedEvent señalizado OnBotonEjecutarPulsado

    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent = System.Windows.EventManager.RegisterRoutedEvent("ZBotonEjecutarPulsado", System.Windows.RoutingStrategy.Bubble, GetType(System.Windows.RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026))


    ' Provides CLR accessors for the event "ZBotonEjecutarPulsado"
    Public Custom Event ZBotonEjecutarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As System.Windows.RoutedEventHandler)
            ' A VB AddHandler on this event stores the delegate with the WPF routed-event system
            ' under the shared identifier rather than in a field, so RemoveHandler must pass the
            ' same delegate to detach it.
            Me.AddHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As System.Windows.RoutedEventHandler)
            Me.RemoveHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    ' This method raises the ZBotonEjecutarPulsado event
    Protected Sub OnBotonEjecutarPulsado()
        ' The args carry only the event identity. UIElement.RaiseEvent sets this control as
        ' Source. With Bubble routing, the event then climbs from here through each parent until a
        ' handler marks it handled.
        Dim newEventArgs As New System.Windows.RoutedEventArgs(UC_Wpf_BotonesAceptarCancelarTerminar2026.ZBotonEjecutarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub


    ' Define RoutedEvent señalizado OnBotonCancelarPulsado
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026))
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
        ' This follows the same pattern as the Ejecutar raiser. The host tells the three presses
        ' apart only by which event it subscribes to.
        Dim newEventArgs As New RoutedEventArgs(UC_Wpf_BotonesAceptarCancelarTerminar2026.ZBotonCancelarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ' Define RoutedEvent señalizado OnBotonTerminarPulsado
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026))
    ' Provides CLR accessors for the event "ZBotonTerminarPulsado"
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

        End RaiseEvent
    End Event

    ' This method raises the ZBotonTerminarPulsado event
    Protected Sub OnBotonTerminarPulsado()
        ' The Terminar press reaches the host through this raiser, called from the Close command
        ' handler.
        Dim newEventArgs As New RoutedEventArgs(UC_Wpf_BotonesAceptarCancelarTerminar2026.ZBotonTerminarPulsadoEventArgs)
        MyBase.RaiseEvent(newEventArgs)
    End Sub

    ' =============================================================================
    ' DEPENDENCY PROPIEDADES
    ' =============================================================================

    ' -----------------------------------------------------------------------------
    'DEPENDENCY PROPIEDAD que es un VALOR
    Public Shared ReadOnly ZBotonEjecutarCanEjecuteProperty As DependencyProperty = System.Windows.DependencyProperty.Register("ZBotonEjecutarCanEjecute",
    GetType(Boolean),
    GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026),
    New System.Windows.FrameworkPropertyMetadata(True,
    FrameworkPropertyMetadataOptions.AffectsRender))


    'PROPERTIES de la Dependency Propiedad

    Public Property ZBotonEjecutarCanEjecute() As Boolean
        Get
            ' The registered default is True. Until the host sets or binds a value, Ejecutar
            ' reports executable and stays enabled.
            Return (CBool(MyBase.GetValue(ZBotonEjecutarCanEjecuteProperty)))
        End Get
        Set(ByVal Value As Boolean)
            ' SetValue updates bindings. The button's enabled state changes only when WPF next
            ' asks the CanExecute handler, which reads this value.
            MyBase.SetValue(ZBotonEjecutarCanEjecuteProperty, Value)
        End Set
    End Property

    ' -----------------------------------------------------------------------------
    'DEPENDENCY PROPIEDAD que es un VALOR
    Public Shared ReadOnly ZBotonCancelarCanEjecuteProperty As DependencyProperty = System.Windows.DependencyProperty.Register("ZBotonCancelarCanEjecute",
    GetType(Boolean),
    GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026),
    New System.Windows.FrameworkPropertyMetadata(True,
    FrameworkPropertyMetadataOptions.AffectsRender))

    'PROPERTIES de la Dependency Propiedad

    Public Property ZBotonCancelarCanEjecute() As Boolean
        Get
            Return (CBool(MyBase.GetValue(ZBotonCancelarCanEjecuteProperty)))
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(ZBotonCancelarCanEjecuteProperty, Value)
        End Set
    End Property

    ' -----------------------------------------------------------------------------
    'DEPENDENCY PROPIEDAD que es un VALOR
    Public Shared ReadOnly ZBotonTerminarCanEjecuteProperty As DependencyProperty = System.Windows.DependencyProperty.Register("ZBotonTerminarCanEjecute",
    GetType(Boolean),
    GetType(UC_Wpf_BotonesAceptarCancelarTerminar2026),
    New System.Windows.FrameworkPropertyMetadata(True,
    FrameworkPropertyMetadataOptions.AffectsRender))

    'PROPERTIES de la Dependency Propiedad

    Public Property ZBotonTerminarCanEjecute() As Boolean
        Get
            Return (CBool(MyBase.GetValue(ZBotonTerminarCanEjecuteProperty)))
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(ZBotonTerminarCanEjecuteProperty, Value)
        End Set
    End Property


    ' COMANDOS
    ' =============================================================================
    Private Sub BotonEjecutarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' This runs when ButtonEjecutar invokes ApplicationCommands.Save and the command routes up
        ' to this control's binding.
        OnBotonEjecutarPulsado()
        ' Marking the command handled stops it from bubbling further. A Save binding on the host
        ' window therefore does not also run for this press.
        e.Handled = True
    End Sub

    Private Sub BotonEjecutarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' A command button is disabled whenever CanExecute is False. For example, setting
        ' ZBotonEjecutarCanEjecute to False makes this return False, and Ejecutar greys out on the
        ' next requery.
        e.CanExecute = ZBotonEjecutarCanEjecute
        ' Handling the query here keeps ancestors' Save bindings from overriding the answer for
        ' this button.
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' ButtonCancelar uses ApplicationCommands.Stop, so Stop is the command that maps to the
        ' Cancelar event.
        OnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = ZBotonCancelarCanEjecute
        e.Handled = True
    End Sub

    Private Sub BotonCloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' ButtonTerminar uses ApplicationCommands.Close, which maps to the Terminar event.
        OnBotonTerminarPulsado()
        e.Handled = True
    End Sub

    Private Sub BotonCloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Terminar is enabled exactly when ZBotonTerminarCanEjecute is True.
        e.CanExecute = ZBotonTerminarCanEjecute
        e.Handled = True
    End Sub

    ' =============================================================================
    Public Sub ZBotones_TrueTrueTrue()
        ' Each preset is named by the three states in the order Ejecutar, Cancelar, Terminar. This
        ' one enables all three buttons.
        Try
            If Me.semaforoTrueTrueTrue = False Then
                Me.semaforoTrueTrueTrue = True
                Me.ZBotonEjecutarCanEjecute = True
                Me.ZBotonCancelarCanEjecute = True
                Me.ZBotonTerminarCanEjecute = True
                ' AffectsRender already requests a redraw when a value changes. This call also
                ' requests one when all three values were already True and nothing changed.
                Me.InvalidateVisual()
                Me.InvalidateVisual()
            End If
        Finally
            Me.semaforoTrueTrueTrue = False
        End Try
    End Sub
    ' =============================================================================
    Public Sub ZBotones_FalseTrueTrue()
        Try

            If Me.semaforoFalseTrueTrue = False Then
                Me.semaforoFalseTrueTrue = True
                ' With FalseTrueTrue, the Save CanExecute handler now answers False. Only Cancelar
                ' and Terminar stay clickable.
                Me.ZBotonEjecutarCanEjecute = False
                Me.ZBotonCancelarCanEjecute = True
                Me.ZBotonTerminarCanEjecute = True
                Me.InvalidateVisual()
                Me.InvalidateVisual()
            End If
        Finally
            Me.semaforoFalseTrueTrue = False
        End Try
    End Sub
    ' =============================================================================
    Public Sub ZBotones_FalseFalseTrue()
        Try
            If Me.semaforoFalseFalseTrue = False Then
                Me.semaforoFalseFalseTrue = True
                ' Terminar is True in every preset, so the bar always leaves a way to finish the
                ' screen.
                Me.ZBotonEjecutarCanEjecute = False
                Me.ZBotonCancelarCanEjecute = False
                Me.ZBotonTerminarCanEjecute = True
                Me.InvalidateVisual()
                Me.InvalidateVisual()
            End If
        Finally
            Me.semaforoFalseFalseTrue = False
        End Try
    End Sub
    ' =============================================================================
    Public Sub ZBotones_TrueFalseTrue()
        Try
            If Me.semaforoTrueFalseTrue = False Then
                Me.semaforoTrueFalseTrue = True
                ' With TrueFalseTrue, Ejecutar and Terminar are clickable, while the Stop
                ' CanExecute handler answers False for Cancelar.
                Me.ZBotonEjecutarCanEjecute = True
                Me.ZBotonCancelarCanEjecute = False
                Me.ZBotonTerminarCanEjecute = True
                Me.InvalidateVisual()
                Me.InvalidateVisual()
            End If
        Finally
            Me.semaforoTrueFalseTrue = False
        End Try
    End Sub

End Class
