Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


''' <summary>
''' Wraps an inner MyTextBox named ControlLocalTextBox so that this control's ZText dependency
''' property mirrors the inner text in both directions. Setting ZText pushes the value inward
''' through its change callback. Inner TextChanged or ZValueChanged notifications copy the inner
''' Text back into ZText and raise this control's bubbling ZValueChanged for the host. Command
''' bindings declared in the XAML route ApplicationCommands.Delete and
''' ListaCommands.BotonValorPorDefectoCmd to handlers here that clear or reset the text, each
''' enabled by its own test on ZText. Height, scroll bars and button visibility are forwarded to the
''' inner parts, and a modal viewer dialog can edit the text and write it back.
''' </summary>
Public Class Uc_TextBoxUnaLineaConTitulo2026
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
        ' InitializeComponent has just assigned the named field ControlLocalTextBox, so this is
        ' the earliest point where the inner control can be given an empty starting text.
        ControlLocalTextBox.ZText = String.Empty
    End Sub


#Region "EVENTO PERSONALIZADO 0 ZValueChanged"
    ''' <summary>
    ''' DEFINIMOS Y AÑADIMOS EL EVENTO PERSONALIZADO DENOMINADO ZValueChanged
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' The handler is stored in WPF's routed-event handler store under
            ' ZValueChangedEventArgs, not in a delegate field. Because the RaiseEvent block below
            ' is empty, handlers run only when OnZValueChanged raises the routed event.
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
    ''' Both text-change handlers below call this. With the Bubble strategy, the event travels from
    ''' this control up through its ancestors, such as the host Window, until a handler sets
    ''' Handled.
    ''' </summary>
    Protected Sub OnZValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub
#End Region

#Region "EVENTO PERSONALIZADO 1 ZBotonBorrarPulsado"
    ''' <summary>
    ''' DEFINIMOS Y AÑADIMOS EL EVENTO PERSONALIZADO DENOMINADO ZBotonBorrarPulsado
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' NO imlpementados.
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Same pattern as ZValueChanged: it raises the routed event from this control so that any
    ''' ancestor registered for ZBotonBorrarPulsado can react.
    ''' </summary>
    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub
#End Region

#Region "EVENTO PERSONALIZADO 2 ZBotonExpandirPulsado"
    ''' <summary>
    ''' DEFINIMOS Y AÑADIMOS EL EVENTO PERSONALIZADO DENOMINADO ZBotonExpandirPulsado
    ''' </summary>
    Public Custom Event ZBotonExpandirPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonExpandirPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonExpandirPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' NO imlpementados.
        End RaiseEvent
    End Event

    Protected Sub OnZBotonExpandirPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonExpandirPulsadoEventArgs))
    End Sub

#End Region

#Region "EVENTO PERSONALIZADO 3  ZBotonValorPorDefectoPulsado"
    ''' <summary>
    ''' DEFINIMOS Y AÑADIMOS EL EVENTO PERSONALIZADO DENOMINADO ZBotonValorPorDefectoPulsado
    ''' </summary>
    Public Custom Event ZBotonValorPorDefectoPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonValorPorDefectoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonValorPorDefectoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' NO imlpementados.
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raises ZBotonValorPorDefectoPulsado through WPF in the same way, since the VB RaiseEvent
    ''' block of that event does nothing.
    ''' </summary>
    Protected Sub OnZBotonValorPorDefectoPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonValorPorDefectoPulsadoEventArgs))
    End Sub

#End Region

#Region "COMANDO CLICK DERECHO 1 BOTON ROJO EDICION Menu Eliminar "
    ''' <summary>
    ''' Registered once per type, when the class is first used. Despite the EventArgs suffix, the
    ''' field holds the RoutedEvent identifier that the AddHandler, RemoveHandler and RaiseEvent
    ''' calls above use. EventManager rejects a second registration of the same name for the same
    ''' owner type.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
      EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxUnaLineaConTitulo2026))

    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxUnaLineaConTitulo2026))

    Private Shared ReadOnly ZBotonExpandirPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonExpandirPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxUnaLineaConTitulo2026))

    Private Shared ReadOnly ZBotonValorPorDefectoPulsadoEventArgs As RoutedEvent =
      EventManager.RegisterRoutedEvent("ZBotonValorPorDefectoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_TextBoxUnaLineaConTitulo2026))

    ''' <summary>
    ''' Runs for ApplicationCommands.Delete through the command binding declared in the XAML
    ''' resources. WPF invokes it only while MenuEdicionDeleteCmd_CanExecute reports true.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.ControlLocalTextBox.ZClear()
        Me.ControlLocalTextBox.ZText = String.Empty ' Asegura que la propiedad DP también se vacíe
    End Sub

    ''' <summary>
    ''' Delete is enabled only when ZText has a visible character. For example, "abc" and " a"
    ''' enable it, while "", "   " and Nothing disable it. A missing inner control also disables it.
    ''' </summary>
    Private Sub MenuEdicionDeleteCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        'DECIDIR SI ESTA DISPONIBLEO NO ES MUY IMPORTANTE
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
            Return
        End If

        ' Define la condición bajo la cual la acción Eliminar puede ejecutarse
        e.CanExecute = Not String.IsNullOrWhiteSpace(Me.ControlLocalTextBox.ZText)
    End Sub

#End Region

#Region "BOTON POR DEFECTO FILRO FANTASMA"
    'boton rojo - valor pir defaulkt FILTRO FANTASMA
    ' Propiedades públicas para controlar la visibilidad de los botones desde el XAML
    Public Property ZBotonValorPorDefectoVisible As Visibility
        Get
            ' Plain CLR property passing straight through to the button's Visibility. It can be
            ' set from XAML as a literal value, but it cannot be the target of a binding.
            Return BotonValorPorDefecto.Visibility
        End Get
        Set(value As Visibility)
            BotonValorPorDefecto.Visibility = value
        End Set
    End Property


    ''' <summary>
    ''' RELACIONADO CON EL 'BOTON POR DEFECTO' en este caso lo dejamos a null para que se qudea el tooltip
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BotonValorPorDefectoCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Llama al método de la lógica que maneja el filtro fantasma (limpiar el TextBox)
        AccionBotonPorDefecto()

    End Sub

    ''' <summary>
    ''' This is the exact opposite of the Delete test: the default-value command is enabled only
    ''' while ZText is Nothing, empty or whitespace. For example, "" or "  " enable it and "abc"
    ''' disables it. The button whose Command is this command is greyed out whenever this reports
    ''' false.
    ''' </summary>
    Private Sub BotonValorPorDefectoCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Verifica si el botón puede ser ejecutado
        If Me.ControlLocalTextBox Is Nothing Then
            e.CanExecute = False
            Return
        End If

        e.CanExecute = String.IsNullOrWhiteSpace(Me.ControlLocalTextBox.ZText) ' El comando está habilitado si el texto está vacío
    End Sub


    ''' <summary>
    ''' Writes the default value, an empty string, into the inner ZText, which is the same target
    ''' that the ZText change callback writes to.
    ''' </summary>
    Private Sub AccionBotonPorDefecto()
        Dim zValorPorDefector As String = String.Empty
        Me.ControlLocalTextBox.ZText = zValorPorDefector
    End Sub
#End Region

    ''' <summary>
    ''' ZClave reads "Sin Valor asignado" until a value is set. The getter uses Convert.ToString, so
    ''' a stored Nothing comes back as an empty string.
    ''' </summary>
    Public Shared ReadOnly ZClaveProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(ZClave), GetType(String), GetType(Uc_TextBoxUnaLineaConTitulo2026), New PropertyMetadata("Sin Valor asignado"))

    Public Property ZClave() As String
        Get
            Return Convert.ToString(GetValue(ZClaveProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZClaveProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Same pattern and default as ZClave. The value lives only in the dependency property system
    ''' and is read back through Convert.ToString.
    ''' </summary>
    Public Shared ReadOnly ZToolTipProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(ZToolTip), GetType(String), GetType(Uc_TextBoxUnaLineaConTitulo2026), New PropertyMetadata("Sin Valor asignado"))

    Public Property ZToolTip() As String
        Get
            Return Convert.ToString(GetValue(ZToolTipProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZToolTipProperty, value)
        End Set
    End Property

#Region "PROPIEDADES PRINICPAL .... la que hace cola si me la he currado"
    ''' <summary>
    ''' IMPLEMENAR UNA PROPIEDAD DEPENDIENTE COMO ESTA ES ALGO QUE ME OBLIA HACER ME GUSTA IMPLEMENTAR UNA PROPIEDAD DEPENDIENTE Y CUSTOM EVENT
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
    DependencyProperty.Register(NameOf(ZText), GetType(String), GetType(Uc_TextBoxUnaLineaConTitulo2026), New PropertyMetadata(String.Empty, AddressOf OnZTextPropertyChanged))

    ''' <summary>
    ''' Host-facing text. Assigning it runs OnZTextPropertyChanged, and the handlers below copy
    ''' inner edits back here. WPF calls the callback only when the value actually differs, so
    ''' copying back an identical string does not loop.
    ''' </summary>
    Public Property ZText() As String
        Get
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property

    Private Shared Sub OnZTextPropertyChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim oUc_TextBoxUnaLineaConTitulo2026 As Uc_TextBoxUnaLineaConTitulo2026 = TryCast(target, Uc_TextBoxUnaLineaConTitulo2026)
        ' A Nothing value is skipped. So setting ZText to Nothing leaves the inner text as it was,
        ' while ZText itself reads back as an empty string.
        If e.NewValue IsNot Nothing Then
            oUc_TextBoxUnaLineaConTitulo2026.ControlLocalTextBox.ZText = e.NewValue.ToString
        End If
    End Sub

    'FUNDAMENTAL en llegar a esa maravilla del interior y capturar el valor del TextBox interior

    'ESTO es el proceso inverso del acontecimiento del evento con captura del vàlor del control interno
    Private Sub ControlLocalTextBox_ZValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlLocalTextBox.ZValueChanged

        '/////////////////////////////////////////////////////////////////////////
        '/// ESTE EVENTO LO llejva propio control de textbox de la clase base
        Me.ZText = Me.ControlLocalTextBox.Text

        ' Notificar al contenedor (Window/Page) que el Texto del TextBox ha cambiado.
        Me.OnZValueChanged() ' Dispara el evento de cambio de valor
        ' Marks the inner event handled so that it stops bubbling here. Ancestors then receive
        ' only this control's own ZValueChanged, which is a different routed event from the inner
        ' one despite the shared name.
        e.Handled = True
    End Sub

#End Region

    ''' <summary>
    '''  'I M P O R T A N T E este Evento tambien hay que traspasarlo al control de uc textbox
    '''  4 esto lo uso bastante largo y de una sola linea
    ''' </summary>
    Private Sub ControlLocalTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles ControlLocalTextBox.TextChanged
        ' ZText is updated before ZValueChanged is raised, so a host reading ZText inside its
        ' handler already sees the new text.
        Me.ZText = Me.ControlLocalTextBox.Text

        Me.OnZValueChanged() ' Dispara el evento de cambio de valor
        ' TextChanged is a bubbling routed event. Marking it handled keeps it from reaching
        ' ancestors, which get ZValueChanged instead.
        e.Handled = True
    End Sub

#Region "PROPIEDAD DEPENDIENTE ZHight"
    ''' <summary>
    ''' ZHeight DEFINIDA Propiedad Dependiente Establecer Altura del TextBox interno
    ''' </summary>
    Public Shared ReadOnly ZHeightProperty As DependencyProperty = DependencyProperty.Register(NameOf(ZHeight), GetType(Integer), GetType(Uc_TextBoxUnaLineaConTitulo2026),
        New PropertyMetadata(20, AddressOf OnZHeightPropertyChanged))

    Public Property ZHeight() As Integer
        Get
            Return CInt(GetValue(ZHeightProperty))
        End Get
        Set(ByVal value As Integer)
            SetValue(ZHeightProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' WPF does not run this callback for the default value of 20, so the inner height is touched
    ''' only once ZHeight is assigned. For example, ZHeight = 30 makes the inner box 30 units tall,
    ''' while the user control keeps its declared Height of 60.
    ''' </summary>
    Private Shared Sub OnZHeightPropertyChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim oUc_TextBoxUnaLineaConTitulo2026 As Uc_TextBoxUnaLineaConTitulo2026 = TryCast(target, Uc_TextBoxUnaLineaConTitulo2026)
        oUc_TextBoxUnaLineaConTitulo2026.ControlLocalTextBox.Height = CInt(e.NewValue)
    End Sub

#End Region


#Region "APERTURA DE UNA VENTANA AUXILIAR PARA VER EL CONTENIDO COMPLETO"
    ' CLICK DERECHO, 1 BOTON ROJO EDICION Menu Abrir ventana Auxiliar 
    Private Sub ControlLocalTextBox_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles ControlLocalTextBox.MouseDoubleClick
        'AQUI ESTA EL BOTON POSTERIOREMNTE GESTIONADO POR EL COMMADNDO
        AccionOpenVentanaAuxiliar()
    End Sub

    ''' <summary>
    ''' EN ESS METODO ABRIMOS UNA VENTANA DE DiALOGO QUE ME PERMITE TRABAJAR MUCHO MAS COMODAMENTE CON EL TEXTO
    ''' CONTENIDO EN MI TEXTBOX
    ''' </summary>
    Private Sub AccionOpenVentanaAuxiliar()
        ' Seeds the dialog with the inner control's current ZText.
        Dim oWindowsVisorDeUnTextoDialog As WindowsVisorDeUnTextoDialog = New WindowsVisorDeUnTextoDialog With {
               .ZText = Me.ControlLocalTextBox.ZText
               }

        ' ShowDialog blocks until the dialog closes and returns a nullable Boolean. Only an
        ' explicit True copies the edited text back; False or Nothing leaves the text unchanged.
        If oWindowsVisorDeUnTextoDialog.ShowDialog() = True Then
            Me.ControlLocalTextBox.ZText = oWindowsVisorDeUnTextoDialog.ZText
        End If

        oWindowsVisorDeUnTextoDialog.Close()
    End Sub

#End Region

    ''' <summary>
    ''' RELACIONADO CON EL 1  SCROLBAR
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property ZVerticalScrollBarVisibility() As ScrollBarVisibility
        Get
            ' Not a dependency property: every read and write goes directly to the inner control's
            ' VerticalScrollBarVisibility, so it cannot be bound.
            Return Me.ControlLocalTextBox.VerticalScrollBarVisibility
        End Get
        Set(value As ScrollBarVisibility)
            Me.ControlLocalTextBox.VerticalScrollBarVisibility = value
        End Set
    End Property
    ''' <summary>
    ''' RELACIONADO CON EL 2 SCONTROL INTERNO
    ''' </summary>
    Public Sub ZClear()
        ' Clears only through the inner control's ZClear. Unlike the Delete command handler, it
        ' does not also assign an empty string to ZText.
        Me.ControlLocalTextBox.ZClear()
    End Sub

End Class
