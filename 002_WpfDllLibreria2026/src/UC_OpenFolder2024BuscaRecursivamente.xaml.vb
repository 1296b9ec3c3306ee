' Combines a folder-selection control with a recursive-search checkbox, so the host sees one
' control. It takes the inner control's delete, browse and value-changed notifications and each
' checkbox toggle, and re-raises them as its own bubbling routed events for the container or main
' window. Properties expose the folder text and checkbox state. The clear, new and edit-menu
' methods hand their work to the inner control, so the host only needs this control's members.
Imports System.Windows.Markup
Imports System.Windows

Public Class UC_OpenFolder2024BuscaRecursivamente
    ''' <summary>
    ''' Declara los eventos a controlar:
    ''' </summary>

    '' EVENTO https://stackoverflow.com/questions/867097/user-controls-in-wpf-do-events-have-to-be-re-thrown
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024BuscaRecursivamente))
    ''' <summary>
    ''' Registering the event in the shared field ties the name to this owner type once per program
    ''' run; a second registration with the same name and owner would throw. Bubble routing means
    ''' the event starts at this control and then climbs through each ancestor, so the window can
    ''' handle it without holding a reference to this control.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers go into the element's routed-event store keyed by the shared RoutedEvent,
            ' not into a delegate field.
            MyBase.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' The custom event's RaiseEvent accessor is empty, so a VB RaiseEvent statement would do
    ''' nothing. Every notification must go through this method, which calls the element's own
    ''' RaiseEvent with args built from the registered event so the args carry the correct route.
    ''' </summary>
    Protected Sub OnZBotonBorrarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub
    '' EVENTO
    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024BuscaRecursivamente))
    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnZBotonExaminarDiscoPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub

    '' EVENTO
    ''https://stackoverflow.com/questions/5969518/wpf-custom-events
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024BuscaRecursivamente))
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Each On method creates fresh RoutedEventArgs. Handled is therefore False at the start of
    ''' every raise, whatever an earlier handler did.
    ''' </summary>
    Protected Sub OnValueChanged()
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
    '' EVENTO 
    Private Shared ReadOnly ZCheckedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZChecked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024BuscaRecursivamente))
    Public Custom Event ZChecked As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZCheckedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZCheckedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnChecked()
        MyBase.RaiseEvent(New RoutedEventArgs(ZCheckedEventArgs))
    End Sub
    '' EVENTO 
    Private Shared ReadOnly ZUnCheckedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZUnChecked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024BuscaRecursivamente))
    Public Custom Event ZUnChecked As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZUnCheckedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZUnCheckedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnUnChecked()
        MyBase.RaiseEvent(New RoutedEventArgs(ZUnCheckedEventArgs))
    End Sub

    '' Evento de la DLL que se propaga al contenedor o a la MainWindow.
    Private Sub ControlOpenFolder_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonBorrarPulsado
        ' Clearing runs before the notification, so handlers of ZBotonBorrarPulsado already see an
        ' empty folder and an unchecked box. If the box was checked, the clear itself fires
        ' Unchecked, so ZUnChecked bubbles out before ZBotonBorrarPulsado.
        ZClear()
        OnZBotonBorrarPulsado()
        ' Marking the inner event handled stops handlers further up its route from getting it too.
        ' Ancestors then get only this control's re-raised event, not both.
        e.Handled = True   ''https://stackoverflow.com/questions/23467307/system-windows-routedeventargs-explanation
    End Sub
    Private Sub ControlOpenFolder_ZBotonExaminarDiscoPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZBotonExaminarDiscoPulsado
        OnZBotonExaminarDiscoPulsado()
        e.Handled = True   ''https://stackoverflow.com/questions/23467307/system-windows-routedeventargs-explanation
    End Sub
    Private Sub ControlOpenFolder_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolder.ZValueChanged
        OnValueChanged()
        e.Handled = True   ''https://stackoverflow.com/questions/23467307/system-windows-routedeventargs-explanation
    End Sub

    ''' <summary>
    ''' Reads and writes go straight to the inner control, so this control stores no copy of the
    ''' path that could fall out of step with it.
    ''' </summary>
    Public Property ZDirectorioSeleccionado() As String
        Get
            Return ControlOpenFolder.ZText
        End Get
        Set(value As String)
            ControlOpenFolder.ZText = value
        End Set
    End Property
    ''' <summary>
    ''' The value is nullable because IsChecked can be Nothing for a three-state box. Setting
    ''' Nothing raises neither Checked nor Unchecked, so neither ZChecked nor ZUnChecked fires for
    ''' it.
    ''' </summary>
    Public Property ZCheckBoxBusquedasRecursivas() As Nullable(Of Boolean)
        Get
            Return CheckBoxExploracionRecursivaDeDirectorios.IsChecked
        End Get
        Set(value As Nullable(Of Boolean))
            CheckBoxExploracionRecursivaDeDirectorios.IsChecked = value
        End Set
    End Property

    ''' <summary>Visibility of the recursive-search checkbox.</summary>
    Public Property ZCheckBoxBusquedasRecursivasDeDirectoriosVisibility As Visibility
        Get
            Return CheckBoxExploracionRecursivaDeDirectorios.Visibility
        End Get
        Set(value As Visibility)
            CheckBoxExploracionRecursivaDeDirectorios.Visibility = value
        End Set
    End Property

    ''https://stackoverflow.com/questions/33450413/how-to-catch-if-usercontrol-check-box-is-checked-vb-net
    Private Sub CheckBoxExploracionRecursivaDeDirectorios_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxExploracionRecursivaDeDirectorios.Unchecked
        ' WPF raises Unchecked only when IsChecked actually becomes False. Setting False again
        ' while already unchecked (for example, ZClear twice) fires nothing here.
        OnUnChecked()
    End Sub

    Private Sub CheckBoxExploracionRecursivaDeDirectorios_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxExploracionRecursivaDeDirectorios.Checked
        ' This fires for user clicks and for code that sets ZCheckBoxBusquedasRecursivas to True.
        ' Host handlers cannot tell which of the two caused it.
        OnChecked()
    End Sub
    ''' <summary>
    ''' The checkbox is reset before the inner control is cleared. Any ZUnChecked handler therefore
    ''' still sees the old folder text when it runs.
    ''' </summary>
    Public Sub ZClear()
        CheckBoxExploracionRecursivaDeDirectorios.IsChecked = False
        ControlOpenFolder.ZClear()
    End Sub
    ''' <summary>
    ''' A new-file action has the same effect as clearing, including the ZUnChecked event if the box
    ''' was checked.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew()
        ZClear()
    End Sub
    Public Sub ZAccionMenuFicheroPrint()
        Throw New NotImplementedException($"[{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}/{System.Reflection.MethodBase.GetCurrentMethod().Name}]")
    End Sub
    ''' <summary>
    ''' The Boolean result comes unchanged from the inner control. This control adds nothing to it
    ''' and keeps no undo history of its own.
    ''' </summary>
    Public Function ZMenuEdicionUndo() As Boolean
        Return ControlOpenFolder.ZMenuEdicionUndo()
    End Function
    Public Function ZMenuEdicionRedo() As Boolean
        Return ControlOpenFolder.ZMenuEdicionRedo()
    End Function
    ''' <summary>
    ''' The edit commands from here down only forward to the inner control. Each one acts on that
    ''' control's own selection and state, not on the checkbox.
    ''' </summary>
    Public Sub ZMenuEdicionCut()
        ControlOpenFolder.ZMenuEdicionCut()
    End Sub
    Public Sub ZMenuEdicionCopy()
        ControlOpenFolder.ZMenuEdicionCopy()
    End Sub
    Public Sub ZMenuEdicionCopyAll()
        ControlOpenFolder.ZMenuEdicionCopyAll()
    End Sub
    Public Sub ZMenuEdicionSelectAll()
        ControlOpenFolder.ZMenuEdicionSelectAll()
    End Sub
    Public Sub ZMenuEdicionQuitarSeleccion()
        ControlOpenFolder.ZMenuEdicionQuitarSeleccion()
    End Sub
    Public Sub ZMenuEdicionPaste()
        ControlOpenFolder.ZMenuEdicionPaste()
    End Sub
    Public Sub ZMenuEdicionDelete()
        ControlOpenFolder.ZMenuEdicionDelete()
    End Sub
    Public Sub ZMenuEdicionBuscarEnGoogle()
        ControlOpenFolder.ZMenuEdicionBuscarEnGoogle()
    End Sub

    Private Sub ZAccionBotonAceptar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}/{System.Reflection.MethodBase.GetCurrentMethod().Name}]")
    End Sub

    Private Sub ZAccionBotonCancelar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}/{System.Reflection.MethodBase.GetCurrentMethod().Name}]")
    End Sub

    Private Sub ZAccionBotonTerminar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}/{System.Reflection.MethodBase.GetCurrentMethod().Name}]")
    End Sub
End Class
