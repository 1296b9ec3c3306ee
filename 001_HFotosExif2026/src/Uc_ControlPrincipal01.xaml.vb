Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Converter
Imports Dll_Infraestructura2026.Util.Interfaces

Partial Public Class Uc_ControlPrincipal01
    Inherits UserControl
    Implements IMisUCMenuFichero, IMisUC_TresBotonesAceptarCancelarTerminar

#Region "Para generar eventos de modificación del control"

    ''' <summary>
    ''' The three routed events are registered once per type with the Bubble strategy, so a window
    ''' or panel that contains this control can catch them with AddHandler without holding a
    ''' reference to it.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_ControlPrincipal01))
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_ControlPrincipal01))
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_ControlPrincipal01))

    ''' <summary>
    ''' Evento emitido al pusar el botón Aceptar.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZBotonAceptarPulsadoEvent
        AddHandler(value As RoutedEventHandler)
            ' Handlers go into the WPF routed-event store on this element, not into a VB delegate
            ' field, so only UIElement.RaiseEvent reaches them.
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The custom event's own RaiseEvent block is empty, so the event is raised here by building
    ''' RoutedEventArgs with the registered event and calling UIElement.RaiseEvent, which walks up
    ''' the element tree.
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(Uc_ControlPrincipal01.ZBotonAceptarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Evento emitido al pusar el botón Cancelar.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZBotonCancelarPulsadoEvent
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Raised the same way as the Aceptar event; the args carry only the routed event, and the
    ''' source is filled in by WPF.
    ''' </summary>
    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(Uc_ControlPrincipal01.ZBotonCancelarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Evento emitido al pulsar el botón salir sin salvar, es decir, vale (terminar) pero se pierden los cambios.
    ''' </summary>
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZBotonTerminarPulsadoEvent
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' AccionTerminar calls this, so both the Terminar button and the interface method end up
    ''' bubbling ZBotonTerminarPulsado to the host.
    ''' </summary>
    Protected Sub OnBotonTerminarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(Uc_ControlPrincipal01.ZBotonTerminarPulsadoEventArgs))
    End Sub


#End Region ' Para generar eventos de modificación del control


    ''' <summary>
    ''' #Requerido por la intefaz --> IMisUC_TresBotonesAceptarCancelarTerminar
    ''' Cuando se pulsa el botón Aceptar, se invoca a este método, que llama a AccionAceptar().
    ''' </summary>
    Public Sub ZAccionBotonAceptar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZAccionBotonAceptar
        ' The interface entry point and the Save command handler both go through AccionAceptar, so
        ' a host calling the interface and a user pressing the button get the same behaviour.
        AccionAceptar()
    End Sub
    ''' <summary>
    ''' Cuando se pulsa el botón Cancelar, se invoca a este método, que llama a AccionCancelar().
    ''' </summary>
    Public Sub ZAccionBotonCancelar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZAccionBotonCancelar
        AccionCancelar()
    End Sub

    ''' <summary>
    ''' Cuando se pulsa el botón Terminar, se invoca a este método, que llama a AccionTerminar().
    ''' </summary>
    Public Sub ZAccionBotonTerminar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.ZAccionBotonTerminar
        AccionTerminar()
    End Sub

#Region "SECCION_COMANDOS"

    ' --- ¡¡¡ IMPORTANTE !!! Implementación de comandos 
    ' ---      ENLAZADOS CON LA INTERFAZ  
    ' ---    <Dll_Infraestructura2026.Util.Interfaces.IMisUC_TresBotonesAceptarCancelarTerminar> ---

    ' === COMANDO [ACEPTAR] (generico) ===

    Private Sub BotonEjecutarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The Aceptar button is bound to ApplicationCommands.Save, so this handler runs for the
        ' button click and for any Save gesture routed through this control.
        AccionAceptar()
        ' Marking the command handled stops it from bubbling further, so a Save binding on an
        ' enclosing window does not run as well.
        e.Handled = True
    End Sub

    Private Sub BotonEjecutarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled, so WPF never greys out the Aceptar button, whatever state the control is
        ' in.
        e.CanExecute = True
        e.Handled = True
    End Sub


    ' === COMANDO [CANCELAR] ===


    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The Cancelar button uses ApplicationCommands.Stop; this handler runs it and marks it
        ' handled so an outer Stop binding does not also fire.
        AccionCancelar()
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Kept always true, so the Cancelar button stays enabled.
        e.CanExecute = True
        e.Handled = True
    End Sub


    ' === COMANDO [CERRAR - lo que llamo yo salir limpio] ===


    Private Sub BotonCloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Close command path: button, then this handler, then AccionTerminar, then
        ' OnBotonTerminarPulsado, then the bubbling ZBotonTerminarPulsado event that the host
        ' listens to.
        AccionTerminar()
        e.Handled = True
    End Sub

    Private Sub BotonCloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always executable, so the Terminar button is enabled from the start.
        e.CanExecute = True
        e.Handled = True
    End Sub


    ''' <summary>
    ''' # Requerido por: IMisUC_TresBotonesAceptarCancelarTerminar
    ''' Invocada al pulsar el botón "Aceptar"; emite el evento ZBotonAceptarPulsado.
    ''' </summary>
    Private Sub AccionAceptar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.AccionAceptar
        Me.OnBotonAceptarPulsado()
    End Sub

    ''' <summary>
    ''' # Requerido por: IMisUC_TresBotonesAceptarCancelarTerminar
    ''' Invocada al pulsar el botón "Cancelar"; emite el evento ZBotonCancelarPulsado.
    ''' </summary>
    Private Sub AccionCancelar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.AccionCancelar
        Me.OnBotonCancelarPulsado()
    End Sub

    ''' <summary>
    ''' # Requerido por: IMisUC_TresBotonesAceptarCancelarTerminar
    ''' Invocada al pulsar el botón "Terminar (salir)"; emite el evento ZBotonTerminarPulsado.
    ''' </summary>
    Private Sub AccionTerminar() Implements IMisUC_TresBotonesAceptarCancelarTerminar.AccionTerminar
        ' Terminar does no work of its own and only signals the host.
        Me.OnBotonTerminarPulsado()
    End Sub


#End Region 'SECCION_COMANDOS


#Region "SECCION_MENU_FICHERO"

    ''' <summary>
    ''' Opciones de menu [Archivo]
    ''' Menu [Nuevo] (New)
    ''' Cuando en el menu [Archivo] se selecciona la opción [Nuevo], se borran los datos del control.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        ' The Nuevo option of the Archivo menu is routed to the same clearing routine a host can
        ' call directly.
        Me.ZClear()
    End Sub

    ''' <summary>
    ''' Opciones de menu [Archivo]
    ''' Menu [Imprimir] () Print()
    ''' </summary>
    Friend Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint
        Throw New System.NotImplementedException("Menu [Imprimir] no implementada.")
    End Sub

    ''' <summary>
    ''' Opciones de menu [Archivo]
    ''' Menu [Cerrar] () Close()
    ''' </summary>
    Friend Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose
        Throw New System.NotImplementedException("Menu [Close] no implementada.")
    End Sub


#End Region ' SECCION_MENU_FICHERO


    Public Sub AccionPrint()
        Throw New System.NotImplementedException("Acción [Imprimir] llamada pero no implementada.")
    End Sub

    ''' <summary>
    ''' Proceso de borrado de datos del formulario de muestra y s control.
    ''' </summary>
    Public Sub ZClear()

    End Sub


    ''' <summary>
    ''' Each button creates a new dialog instance. ShowDialog blocks until the user closes it, so
    ''' Close runs only after the dialog has returned.
    ''' </summary>
    Private Sub BtnDatosExif_Click(sender As Object, e As RoutedEventArgs)

        Dim MiVentana = New WindowMetadatosExifDialog
        MiVentana.ShowDialog()
        MiVentana.Close()

    End Sub

    Private Sub BtnSoloFechas_Click(sender As Object, e As RoutedEventArgs)

        ' Same pattern as the Exif button: a fresh modal dates dialog on every click, so no state
        ' carries over between openings.
        Dim MiVentana = New WindowMetadatosFechasDialog
        MiVentana.ShowDialog()
        MiVentana.Close()

    End Sub

    Private Sub BtnFechasImagenesDirectorio_Click(sender As Object, e As RoutedEventArgs)
        ' Opens the dialog for changing the dates of a folder's images, also modal and recreated
        ' on each click.
        Dim MiVentana = New WindowMetadatosCambioFechasDirectorioDialog
        MiVentana.ShowDialog()
        MiVentana.Close()

    End Sub

End Class
