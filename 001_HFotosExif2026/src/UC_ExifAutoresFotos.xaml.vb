Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports Dll_Infraestructura2026.Util.Cadenas
Imports Dll_Infraestructura2026.Util.Converter
Imports Wpf_Dll_Libreria_2026

Partial Public Class UC_ExifAutoresFotos
    Inherits UserControl

#Region "Para generar eventos de modificación del control"

    ''' <summary>
    ''' Handlers of ZValueChanged are kept in this plain list rather than in the routed-event store,
    ''' and are called in the order they were added.
    ''' </summary>
    Private EventHandlerList As New ArrayList

    ''' <summary>
    ''' The registered routed event is used only to build the RoutedEventArgs passed at raise time;
    ''' invocation itself goes through EventHandlerList.
    ''' </summary>
    Public Shared ReadOnly ValueChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ExifAutoresFotos))

    ''' <summary>
    ''' Evento generado cuando el valor de la propedad cambia su valor.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Adding the same handler twice stores it twice, and it is then invoked twice per
            ' change.
            EventHandlerList.Add(value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            EventHandlerList.Remove(value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            ' The list is enumerated directly, so a handler must not add or remove ZValueChanged
            ' handlers during the call, or the enumeration fails.
            For Each handler As RoutedEventHandler In EventHandlerList
                If handler IsNot Nothing Then
                    Try
                        handler.Invoke(sender, e)
                    Catch ex As Exception
                        Dim aux As String
                        Using ZStringWriter = New StringWriter
                            ZStringWriter.WriteLine("Error al invocar el handler del evento [ZValueChanged]")
                            ZStringWriter.WriteLine("Error Posición [1]: invoking event handler:")
                            ZStringWriter.WriteLine("Objeto donde se produce el error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                            ZStringWriter.WriteLine("Mensaje de error: " & ex.Message)
                            ZStringWriter.WriteLine("Pila de llamadas: " & ex.StackTrace)
                            ZStringWriter.Flush()
                            aux = ZStringWriter.ToString
                        End Using
                        ' The original exception is kept as InnerException, while the message
                        ' gathers the event name, declaring type, message and stack trace for the
                        ' caller.
                        Throw New Exception(aux, ex)
                    End Try
                End If
            Next
        End RaiseEvent
    End Event
    Protected Sub OnValueChanged()
        ' Raises with this control as sender and args that name ValueChangedEvent.
        RaiseEvent ZValueChanged(Me, New RoutedEventArgs(UC_ExifAutoresFotos.ValueChangedEvent))
    End Sub
    Protected Sub OnValueChanged(sender As Object, e As RoutedEventArgs)
        ' Overload for forwarding an event with the caller's own sender and args unchanged.
        RaiseEvent ZValueChanged(sender, e)
    End Sub

#End Region ' Para generar eventos de modificación del control


    ''' <summary>
    ''' Inicializa una nueva instancia del control UC_ExifAutoresFotos.
    ''' </summary>
    Public Sub New()
        ' Esta llamada es necesaria para InitializeComponent, 
        ' situarlo antes de cualquier uso de los controles.
        InitializeComponent()
        ' The tooltip text is built line by line and starts with an empty line, which puts a blank
        ' line at the top of the tooltip.
        Dim aux As String

        Using ZStringWriter = New StringWriter
            ZStringWriter.WriteLine("")
            ZStringWriter.WriteLine("Este control, recibe el valor EXIF de los ")
            ZStringWriter.WriteLine("los nombres de los autores de las imágenes")
            ZStringWriter.WriteLine("Permite introducir y/o modificar los mismos")
            ZStringWriter.WriteLine("pulsa F1 para ver la ayuda")
            ZStringWriter.Flush()
            aux = ZStringWriter.ToString
        End Using
        ' Tooltip and title are set on the inner multiline control, because the XAML holds no
        ' other element to show them.
        ControlPrincipalTextBox.ZToolTip = aux
        ControlPrincipalTextBox.ZClave = "Exif autores de la imagen"
    End Sub


#Region "Para generar los eventos de los botones del Control Multilinea"


    ''' <summary>
    ''' #EVENTO-DEL-UC
    ''' Cuando se pulsa el botón ZBotonBorrarPulsado del control ControlMultilinea2026 
    ''' invoco a la rutina AccionBotonBorrar() que a su vez llama a la rutina 
    ''' ZClear() que limpian el formulario.
    ''' <param name="sender">Control que envía</param>
    ''' <param name="e">Evento recibido</param>
    ''' </summary>
    Private Sub ControlMultilinea2026_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZBotonBorrarPulsado
        ' The Borrar button of the inner control clears the inner text through ZClear.
        AccionBotonBorrar()
    End Sub

    ''' <summary>
    ''' Cuando se pulsa el botón ZBotonExpandirPulsado del control ControlMultilinea2026 
    ''' se llama a AccionBotonExpandir().
    ''' <param name="sender">Control que envía</param>
    ''' <param name="e">Evento recibido</param>
    ''' </summary>
    Private Sub ControlMultilinea2026_ZBotonExpandirPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZBotonExpandirPulsado
        ' Expandir and ValorPorDefecto both lead to AccionBotonAdd, so either button opens the
        ' authors selection dialog.
        AccionBotonExpandir()
    End Sub

    ''' <summary>
    ''' Cuando se pulsa el botón ZBotonValorPorDefectoPulsado del control ControlMultilinea2026 
    ''' se llama a AccionBotonAdd().
    ''' <param name="sender">Control que envía</param>
    ''' <param name="e">Evento recibido</param>
    ''' </summary>
    Private Sub ControlMultilinea2026_ZBotonValorPorDefectoPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZBotonValorPorDefectoPulsado
        AccionBotonAdd()
    End Sub

    ''' <summary>
    ''' Cuando la propiedad valor del control ha sido cambiada.
    ''' llama al método AccionValueChanged()
    ''' <param name="sender">Control que envía</param>
    ''' <param name="e">Evento recibido</param>
    ''' </summary>
    Private Sub ControlMultilinea2026_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZValueChanged
        ' Another handler, TextBoxNombreDirectorioCopia_ZValueChanged, handles the same inner
        ' event and is the one that copies the text and notifies listeners.
        AccionValueChanged()
    End Sub


    ''' <summary>
    ''' #EVENTO-DEL-UC
    ''' Cuando se pulsa el botón ZBotonBorrarPulsado del control ControlMultilinea2026, se ejecuta
    ''' el metodo ZClear().
    ''' Este control solicita el borrado del control multilínea.
    ''' </summary>
    Private Sub AccionBotonBorrar()
        ZClear()
    End Sub

    ''' <summary>
    ''' #EVENTO-DEL-UC
    ''' Cuando se pulsa el botón ZBotonExpandirPulsado del control ControlMultilinea2026 
    ''' 
    ''' En este evento se llama la selección de autores
    ''' </summary>
    Private Sub AccionBotonExpandir()
        AccionBotonAdd()
    End Sub



    ''' <summary>
    ''' #EVENTO-DEL-UC
    ''' Abre la ventana de selección de autores y actualiza el control con el resultado.
    ''' </summary>
    Private Sub AccionBotonAdd()
        ' Authors are exchanged with the dialog as one ';'-separated line held in the inner
        ' control's ZText.
        Dim AutoresTop As String

        ' Recupero el valor actual de autores
        AutoresTop = ControlPrincipalTextBox.ZText
        ' Creo la ventana de selección de autores
        Dim MiVentana = New WindowExifAutoresDialog

        Dim miListaOrigen As List(Of String)
        ' With empty or whitespace text the dialog opens without a preloaded list.
        If Not String.IsNullOrWhiteSpace(AutoresTop) Then
            miListaOrigen = Dll_Infraestructura2026.Util.Cadenas.CSV.LineaCsvToListOfString(";"c, AutoresTop)
            MiVentana.ZFrom_ListOfString(miListaOrigen)
        End If

        If MiVentana.ShowDialog() Then
            ' Recupero el valor de la ventana, la guardo y actualizo el control principal
            miListaOrigen = MiVentana.ZToRead_ListOfString
            AutoresTop = Dll_Infraestructura2026.Util.Cadenas.CSV.ToLineaCsv(";"c, miListaOrigen)
            If Not String.IsNullOrWhiteSpace(AutoresTop) Then
                ' Example: if ToLineaCsv returns "Ana;Luis" followed by a newline,
                ' Environment.NewLine has length 2 on Windows, so Remove(Length - 2, 2) leaves
                ' "Ana;Luis".
                If AutoresTop.EndsWith(Environment.NewLine) Then
                    Dim Longitud As Integer
                    Longitud = Environment.NewLine.Length
                    AutoresTop = AutoresTop.Remove(AutoresTop.Length - Longitud, Longitud)
                End If
            Else
                ' A whitespace-only result is stored as an empty string, so the field ends up
                ' truly empty.
                AutoresTop = String.Empty
            End If
        End If
        ' Written back in every case, so confirming or cancelling both go through the inner
        ' control's ZText setter.
        ControlPrincipalTextBox.ZText = AutoresTop
    End Sub


    ''' <summary>
    ''' #EVENTO-DEL-UC
    ''' Cuando la propiedad valor del control ha sido cambiada.
    ''' </summary>
    Private Sub AccionValueChanged()
    End Sub

#End Region 'Para generar los eventos de los botones del Control Multilinea


    ''' <summary>
    ''' Interface del Control de usuario.
    ''' </summary>
    Public Shadows Property ZText As String
        Get
            ' Convert.ToString turns a Nothing value into an empty string, so ZText never returns
            ' Nothing.
            Return System.Convert.ToString(Me.GetValue(UC_ExifAutoresFotos.ZTextProperty))
        End Get
        Set(value As String)
            ' Esta operación activará indirectamente el OnZTextPropertyChanged
            Me.SetValue(UC_ExifAutoresFotos.ZTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Propiedad de dependencia. Su valor, saldrá o entrará al control ControlMultilinea2026 según se trate de entrada o salida de datos 
    ''' a y desde el control de usuario.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText", GetType(String), GetType(UC_ExifAutoresFotos), New PropertyMetadata(String.Empty, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    ''' <summary>
    ''' Rutina que se llama cuando la propiedad de dependencia ZText es modificada agregando al control su valor.
    '''  <param name="target">Objeto que envía la llamada</param>
    '''  <param name="e">Evento que recibe</param>
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As System.Windows.DependencyObject, e As System.Windows.DependencyPropertyChangedEventArgs)
        ' The callback is shared, so the instance is recovered from target before the inner
        ' control is reached.
        Dim MiControl_UC_CustomControlMultiline = TryCast(target, UC_ExifAutoresFotos)
        ' Setting ZText to Nothing leaves the inner text as it was. The empty
        ' default never reaches the inner control, because WPF calls the callback only on a real
        ' change of value.
        If Not e.NewValue Is Nothing AndAlso Not MiControl_UC_CustomControlMultiline Is Nothing AndAlso Not MiControl_UC_CustomControlMultiline.ControlPrincipalTextBox Is Nothing Then
            ' Actualiza el control multilínea.
            MiControl_UC_CustomControlMultiline.ControlPrincipalTextBox.ZText = e.NewValue.ToString
        End If
    End Sub

    ''' <summary>
    ''' Evento generado cuando desde el control de usuario se comunica que las propedad a cambiado su valor, y
    ''' es preciso a actualizar la propiedad.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZValueChanged
        ' Recojo el nuevo valor del control 
        ' y lo guardo en la propiedad interna del control responsable.
        ZText = ControlPrincipalTextBox.ZText
        ' Lo elevo al escuchador
        OnValueChanged()
    End Sub


    ''' <summary>
    ''' Borrado del formulario.
    ''' </summary>
    Public Sub ZClear()
        ' Clearing goes to the inner control, which keeps the text; this control's ZText follows
        ' only if that control raises ZValueChanged.
        ControlPrincipalTextBox.ZClear()
    End Sub


    ''' <summary>
    ''' Opciones de menu [Edición]
    ''' Lee del control el valor y lo convierte en un canal de datos "ReadOnlyCollection(Of string) a partir
    ''' de la cadena leída del mismo.
    ''' </summary>
    ''' <return>ReadOnlyCollectionStrings enviada por el control.</return>
    Public Function ZToReadOnlyCollectionString() As ReadOnlyCollection(Of String)
        ' Es necesario convertir el string a readOnlyCollection_String
        Using miReadOnlyCollection_To_StringConverter As New ReadOnlyCollection_To_StringConverter
            ' The result is set by assigning to the function name. ConvertBack turns the inner
            ' control's text into a ReadOnlyCollection, inside Using so the converter is disposed.
            ZToReadOnlyCollectionString = miReadOnlyCollection_To_StringConverter.ConvertBack(ControlPrincipalTextBox.ZText)
        End Using
    End Function

    ''' <summary>
    ''' Cuando el menu [Edición], se selecciona la opción [Pegar], se invoca este método
    ''' Lee una colección de string (readOnlyCollection_String) y lo graba en la propiedad del control con el valor 
    ''' convertido a una cadena separado por el "separador" elegido.
    ''' </summary>
    ''' <param name="paramReadOnlyCollection">Colección de strings.</param>
    <Browsable(False)> 'etiquetado para que no lo cargue el interface de Usuario (no se puede poner a azul en la cabecera).
    Public Sub ZFromReadOnlyCollectionString(ByVal paramReadOnlyCollection As ReadOnlyCollection(Of String))
        Dim aux As String
        Using readOnlyCollection_To_StringConverter As New ReadOnlyCollection_To_StringConverter
            ' Convert joins the collection into one string, which then replaces the inner
            ' control's text.
            aux = readOnlyCollection_To_StringConverter.Convert(paramReadOnlyCollection)
        End Using
        ControlPrincipalTextBox.ZText = aux
    End Sub


    ' Implementación del evento Executed del comando de ayuda:
    Private Sub ButtonOpenVentanaHelpCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Runs when F1 triggers ApplicationCommands.Help, which the XAML binds to this handler;
        ' the help window is modal and created fresh each time.
        Dim MiVentana = New WindowExifAutoresHelp
        MiVentana.ShowDialog()
        MiVentana.Close()

    End Sub

End Class
