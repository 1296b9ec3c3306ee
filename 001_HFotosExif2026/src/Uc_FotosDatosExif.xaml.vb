Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2026.Util.IO.Printer
Imports System.Reflection
Imports Dll_Infraestructura2026.Util.Converter
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Wpf_Dll_Libreria_2026

''' <summary>
''' Crea un User control constriudo a partir de la combinación de varios controles
''' </summary>
''' <remarks></remarks>
Public Class Uc_FotosDatosExif
    Inherits UserControl
    Implements IMisUCMenuFichero, IMisUC_MenuAyuda

#Region "Declaraciones"
    ''' <summary>
    ''' Edits the EXIF metadata of one photo by copying values between a column of field controls
    ''' and the ExifMetadatosModeloVista view-model held in this field. Picking a file loads its
    ''' metadata into the view-model and then into the controls. The accept button copies the
    ''' controls back, saves, and shows the validation text in ControlTextoInformes, which the print
    ''' menu then previews. After every load, edit, save or clear, the three-button bar is set from
    ''' the view-model's IsHayModificacionesDeLosMetaDatos flag. The field is declared WithEvents so
    ''' its ZValueChanged can be caught with a Handles clause, and the control also offers three
    ''' bubbling routed events.
    ''' </summary>
    Protected WithEvents ObjExifMetadatosModeloVista As New ExifMetadatosModeloVista
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Field initializers such as the view-model run before this body, so view-model events can
    ''' fire while the named controls are still Nothing, which is why several handlers test them
    ''' first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, because the picker only exists once the markup is
        ' loaded.
        ControlOpenFileOriginal.ZClear() 'Clear
    End Sub
#End Region

#Region "Declaraciones del contro y los eventos que se utilizan en el propio control"
#Region "AddHandler"
    ' Note: "Public Custom Event".
    ' ========================
    ' Nuevo uso de evento con su instrucción End Event
    ' ======================================================================================
    ' https://www.tutorialsteacher.com/vb.net/custom-event-in-vbnet
    '
    ' Al implementar de esta forma más personalizada las instrucciones AddHandler y RemoveHandler que genera el evento
    ' al utilizar Public Event NombreEvento as MiRoutedEventHandler
    '
    ' No genera un instrucción AddHandler/RemoveHandler cuando personalizamos la palabra clave Custom
    '
    ' Addhandler y/o RemoveHandler de forma personalizada pueden existir ambas juntas

#End Region

#Region "Custom Event"

    '================== ZBotonAceptarPulsado ========================
    ' Evento para poder avisar del botón ZBotonPulsado normal
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Adding or removing a handler goes through the routed event system with the shared
            ' RoutedEvent below, so handlers attached in code or in XAML by a parent all land on
            ' the same routed event.
            [AddHandler](ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raising goes through this method, which builds RoutedEventArgs for the registered event so
    ''' it bubbles from this control up to its ancestors.
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        'RaiseEvent (declarado) en cualquier momento
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
    ''' <summary>
    ''' Registered once per type as Bubble, so any container above this control can listen for it by
    ''' name without a reference to the control.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent(
    "ZBotonAceptarPulsado",
    RoutingStrategy.Bubble,
    GetType(RoutedEventHandler),
    GetType(Uc_FotosDatosExif))
    '================== ZBotonCancelarPulsado ========================
    ' Evento para poder avisar del botón ZBotonPulsado normal
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        'RaiseEvent (declarado) en cualquier momento
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent(
    "ZBotonCancelarPulsado",
    RoutingStrategy.Bubble,
    GetType(RoutedEventHandler),
    GetType(Uc_FotosDatosExif))
    '================== ZBotonTerminarPulsado ========================
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Called from the Terminar handler before AccionTerminar, so listeners above the control hear
    ''' about it first.
    ''' </summary>
    Protected Sub OnBotonTerminarPulsado()
        'RaiseEvent (declarado) en cualquier momento
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent(
    "ZBotonTerminarPulsado",
    RoutingStrategy.Bubble,
    GetType(RoutedEventHandler),
    GetType(Uc_FotosDatosExif))
#End Region

#End Region

#Region "Interface"
#Region "Interface Menu Fichero"
#Region "MenuFichero sobrecarga de métodos"

    ''' <summary>
    ''' New and Close both only empty the eleven field controls; the chosen file, the report text
    ''' and the view-model's loaded values are left as they were.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        ZClear()
    End Sub

    Public Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint

        AuxiliarPrint()

    End Sub

    Public Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose
        ZClear()
    End Sub

#End Region
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Prints only the report text, never the field values, and opens a print preview instead of
    ''' printing directly.
    ''' </summary>
    Private Sub AuxiliarPrint()

        ' An empty or whitespace-only report shows an information box and returns, so the printer
        ' object is never created in that case.
        If String.IsNullOrWhiteSpace(ControlTextoInformes.ZText) Then
            Dim msg As String = "No hay ningún texto (informe) grabado en el fichero."
            Dim Caption As String
            ' Takes the class name by reflection, giving a caption such as "Control
            ' [Uc_FotosDatosExif]".
            Caption = String.Format("Control [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)

            MessageBox.Show(
                msg,
                Caption,
                MessageBoxButton.OK, 'MessageBoxButton button = OK,
                MessageBoxImage.Information, 'MessageBoxImage icon = None,
                MessageBoxResult.OK, 'MessageBoxResult defaultResult = OK,
                MessageBoxOptions.None) 'MessageBoxOptions options = None)
            Return
        End If

        Dim ObjEnPrint As Wpf_ImpresionFlowDocumentCQS2027
        ObjEnPrint = Wpf_ImpresionFlowDocumentCQS2027.CreateNew ' Note: See constructor

        With ObjEnPrint
            ' The Using disposes the printer object when PrintVistaPrevia returns, so the preview
            ' must finish with it before the block ends.
            Using ObjEnPrint
                .TextoParaImprimir = ControlTextoInformes.ZText
                .PrintVistaPrevia()
            End Using

        End With

    End Sub
    ''' <summary>
    '''Borrar datos de los controles 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZClear()

        ' Covers every editable field, including the date, but not the file picker or
        ' ControlTextoInformes.
        ControlTitulo.ZClear()
        ControlSubject.ZClear()
        ControlRating.ZClear()
        ControlKeyWords.ZClear()
        ControlComment.ZClear()
        ControlAutores.ZClear()
        ControlFechaExifDeToma.ZClear()
        ControlApplicationName.ZClear()
        ControlCopyright.ZClear()
        ControlCameraManufacturer.ZClear()
        ControlCameraModel.ZClear()
    End Sub
    ''' <summary>
    ''' Simular que se ha pulsado el botón Aceptar
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub ZAccionMenuBotonAceptar()
        ' Lets a menu run the same save path as the accept button.
        AccionBotonAceptar()
    End Sub
    ''' <summary>
    ''' Simular que se ha pulsado el botón Cancelar
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub ZAccionMenuBotonCancelar()
        AccionCancelar()
    End Sub

#End Region

#Region "MenuAyuda sobrecarga de métodos método herdado de la interface IMisUC_MenuAyuda"

    ''' <summary>
    ''' Command binding entry point that sends the help command to the same method the menu
    ''' interface calls.
    ''' </summary>
    Private Sub MenuAyudaHelpCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ZAccionMenuAyudaHelp()
    End Sub

    Public Sub ZAccionMenuAyudaHelp() Implements IMisUC_MenuAyuda.ZAccionMenuAyudaHelp

        Dim popup As New Uc_FotosDatosExif_WindowAyuda
        ' ShowDialog blocks until the user closes the help window, so Close runs only after it has
        ' already been dismissed.
        popup.ShowDialog()
        popup.Close()

    End Sub

#End Region
#End Region

#Region "Eventos del control ControlBotonesAceptarCancelar"

    Private Sub ControlBotonesAceptarCancelar_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonEjecutarPulsado

        AccionBotonAceptar()

        ' Marking it handled stops the button bar's event from bubbling past this control.
        e.Handled = True
    End Sub
    Private Sub ControlBotonesAceptarCancelar_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonCancelarPulsado

        AccionCancelar()

        e.Handled = True
    End Sub
    Private Sub ControlBotonesAceptarCancelar_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonTerminarPulsado

        ' This control's own routed event is raised before the local action runs.
        OnBotonTerminarPulsado()

        AccionTerminar()

        e.Handled = True
    End Sub
    ''' <summary>
    ''' Mantener sincronizado los controles de formulario con el viewModel ObjExifMetadatosModeloVista
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ObjExifMetadatosModeloVista_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ObjExifMetadatosModeloVista.ZValueChanged

        ' The view-model may raise this before InitializeComponent has created the button bar, so
        ' a null bar is skipped.
        If ControlBotonesAceptarCancelar IsNot Nothing Then
            ' Only the first flag differs between the two states, chosen by whether the view-model
            ' reports pending changes.
            If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
                ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
            Else
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
            End If

        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Shared by ten field controls; the date control is excluded because it has its own handler
    ''' that also writes the view-model.
    ''' </summary>
    Private Sub ControlTitulo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlTitulo.ZValueChanged,
                                                                                            ControlSubject.ZValueChanged,
                                                                                            ControlRating.ZValueChanged,
                                                                                            ControlKeyWords.ZValueChanged,
                                                                                            ControlComment.ZValueChanged,
                                                                                            ControlAutores.ZValueChanged,
                                                                                            ControlApplicationName.ZValueChanged, ControlCopyright.ZValueChanged, ControlCameraModel.ZValueChanged, ControlCameraManufacturer.ZValueChanged

        ' The edited text is copied to the view-model here, so the button state follows the
        ' view-model; this handler also leaves e.Handled unset, so
        ' these events keep bubbling.
        If ControlBotonesAceptarCancelar IsNot Nothing Then
            If sender Is ControlTitulo Then
                ObjExifMetadatosModeloVista.Title = ControlTitulo.ZText
            ElseIf sender Is ControlSubject Then
                ObjExifMetadatosModeloVista.Subject = ControlSubject.ZText
            ElseIf sender Is ControlRating Then
                ObjExifMetadatosModeloVista.Rating = ControlRating.ZText
            ElseIf sender Is ControlComment Then
                ObjExifMetadatosModeloVista.Comment = ControlComment.ZText
            ElseIf sender Is ControlApplicationName Then
                ObjExifMetadatosModeloVista.ApplicationName = ControlApplicationName.ZText
            ElseIf sender Is ControlCopyright Then
                ObjExifMetadatosModeloVista.Copyright = ControlCopyright.ZText
            ElseIf sender Is ControlCameraManufacturer Then
                ObjExifMetadatosModeloVista.CameraManufacturer = ControlCameraManufacturer.ZText
            ElseIf sender Is ControlCameraModel Then
                ObjExifMetadatosModeloVista.CameraModel = ControlCameraModel.ZText
            ElseIf sender Is ControlKeyWords Then
                Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                    ObjExifMetadatosModeloVista.Keywords = ObjCnv.ConvertBack(ControlKeyWords.ControlPrincipalTextBox.ZText)
                End Using
            ElseIf sender Is ControlAutores Then
                Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                    ObjExifMetadatosModeloVista.Author = ObjCnv.ConvertBack(ControlAutores.ControlPrincipalTextBox.ZText)
                End Using
            End If
            If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
                ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
            Else
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
            End If

        End If

    End Sub


    Private Sub AccionBotonAceptar()
        Try
            ' Both the report control and the view-model's report string are reset first, so the
            ' text shown afterwards comes from this save alone.
            ControlTextoInformes.ZClear()

            ObjExifMetadatosModeloVista.TextoInformesString = String.Empty 'Siempre evitar la corrupción de informes

            ' Every view-model property must be set before SaveMetadatosExif, which saves from the
            ' view-model's state.
            ObjExifMetadatosModeloVista.Title = ControlTitulo.ZText
            ObjExifMetadatosModeloVista.Subject = ControlSubject.ZText
            ObjExifMetadatosModeloVista.Rating = ControlRating.ZText
            ObjExifMetadatosModeloVista.Comment = ControlComment.ZText
            ' The date is taken as the control's text, whereas the date handler writes a formatted
            ' ZValorDateTime into the same property.
            ObjExifMetadatosModeloVista.DateTaken = ControlFechaExifDeToma.ZText
            '
            ObjExifMetadatosModeloVista.ApplicationName = ControlApplicationName.ZText
            ObjExifMetadatosModeloVista.Copyright = ControlCopyright.ZText
            ObjExifMetadatosModeloVista.CameraManufacturer = ControlCameraManufacturer.ZText
            ObjExifMetadatosModeloVista.CameraModel = ControlCameraModel.ZText

            Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                ' Keywords are read from the inner ControlPrincipalTextBox, while loading writes
                ' ControlKeyWords.ZText; ConvertBack turns that text into the collection Convert
                ' produced when loading.
                ObjExifMetadatosModeloVista.Keywords = ObjCnv.ConvertBack(ControlKeyWords.ControlPrincipalTextBox.ZText)
            End Using

            Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                ObjExifMetadatosModeloVista.Author = ObjCnv.ConvertBack(ControlAutores.ControlPrincipalTextBox.ZText)
            End Using

            ObjExifMetadatosModeloVista.SaveMetadatosExif()
            ' The same validation text goes to both the view-model and the report control so they
            ' show one result.
            ObjExifMetadatosModeloVista.TextoInformesString = ObjExifMetadatosModeloVista.ResultadoValidacion.ErrorContentToString
            ControlTextoInformes.ZText = ObjExifMetadatosModeloVista.ResultadoValidacion.ErrorContentToString

            If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
                ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
                Return
            End If
            ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()

        Catch ex As Exception
            ' On failure the messages go to the view-model's report setter and to
            ' ControlTextoInformes; nothing in this catch changes the buttons.
            ObjExifMetadatosModeloVista.SetTextoInformesString = ex.Message
            ObjExifMetadatosModeloVista.SetTextoInformesString = "Problemas: Grabar los datos"
            ControlTextoInformes.ZText = ex.Message & Environment.NewLine & "Problemas: Grabar los datos"
        End Try
    End Sub
    Private Sub AccionCancelar()
        ZClear()
    End Sub
    Private Sub AccionTerminar()

    End Sub
    Private Sub ControlFechaExifDeToma_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlFechaExifDeToma.ZValueChanged

        ' The date control comes before the report control and the button bar in the markup, so it
        ' can fire while they are still Nothing.
        If ControlBotonesAceptarCancelar Is Nothing Then
            Return
        End If

        If ControlTextoInformes Is Nothing Then
            Return
        End If

        Try
            ' The cast only suits the date control wired below; any other sender throws, and the
            ' catch handles it.
            Dim localFecha As Date = CType(sender, UC_EntrarFecha2026).ZValorDateTime

            If ObjExifMetadatosModeloVista IsNot Nothing Then

                ' For example, 5 March 2024 at 14:07:09 becomes "2024-03-05T14:07:09", the same
                ' form as the control's ZText that AccionBotonAceptar writes.
                ObjExifMetadatosModeloVista.DateTaken = localFecha.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)

                If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
                    ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
                Else
                    ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
                End If
            End If

        Catch ex As Exception
            ' The report is reset before the error messages are written, so older text does not
            ' stay mixed in with them.
            ControlTextoInformes.ZClear()
            ObjExifMetadatosModeloVista.TextoInformesString = String.Empty 'Siempre evitar la corrupción de informes
            ObjExifMetadatosModeloVista.SetTextoInformesString = ex.Message
            ObjExifMetadatosModeloVista.SetTextoInformesString = "Problemas: al modificar la localFecha de toma de la imagen"


        End Try

        ' Set on both the success and failure paths, since the catch does not leave the method
        ' early.
        e.Handled = True

    End Sub

#Region "ControlOpenFileOriginal"

    Private Sub ControlOpenFileOriginal_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileOriginal.ZBotonBorrarPulsado
        ' Clears the report, its view-model string and the fields but not the view-model's
        ' metadata, so the button state still follows the view-model.
        ControlTextoInformes.ZClear()

        ObjExifMetadatosModeloVista.TextoInformesString = String.Empty 'Siempre evitar la corrupción de informes

        ZClear()

        If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
            ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
        Else
            ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
        End If


        e.Handled = True
    End Sub
    Private Sub ControlOpenFileOriginal_ZBotonShowDialogPulsadoCompleted(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileOriginal.ZBotonShowDialogPulsadoCompleted

        ' Only refreshes the buttons; the metadata itself is loaded in the ZValueChanged handler
        ' of the same picker.
        If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
            ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
        Else
            ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
        End If

    End Sub


    Private Sub ControlOpenFileOriginal_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileOriginal.ZValueChanged

        Try
            ' Set first, so this state stays in place after an early return or a failed load,
            ' since neither path resets the buttons.
            ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()

            If ControlOpenFileOriginal Is Nothing Then
                Return
            End If

            ' With no file chosen the method returns inside the Try, which skips the e.Handled
            ' line at the end.
            If ControlOpenFileOriginal.ZValueToFileInfo Is Nothing Then
                Return
            End If

            ' The path must be set before LoadMetadatosExif, which loads from RutaEntradaFI.
            ObjExifMetadatosModeloVista.RutaEntradaFI = ControlOpenFileOriginal.ZValueToFileInfo
            ObjExifMetadatosModeloVista.LoadMetadatosExif()
            ' A load with errors is turned into an exception so the catch below clears the fields
            ' instead of showing partial values.
            If ObjExifMetadatosModeloVista.HasErrors Then
                Throw New Exception("Problemas al cargar los metadatos Exif de la imagen seleccionada")
            End If

            ControlTitulo.ZText = ObjExifMetadatosModeloVista.Title
            ControlSubject.ZText = ObjExifMetadatosModeloVista.Subject
            ControlRating.ZText = ObjExifMetadatosModeloVista.Rating
            ControlComment.ZText = ObjExifMetadatosModeloVista.Comment

            ControlApplicationName.ZText = ObjExifMetadatosModeloVista.ApplicationName
            ControlCopyright.ZText = ObjExifMetadatosModeloVista.Copyright
            ControlCameraManufacturer.ZText = ObjExifMetadatosModeloVista.CameraManufacturer
            ControlCameraModel.ZText = ObjExifMetadatosModeloVista.CameraModel

            ' The date is written as text, in whatever form the view-model holds it.
            ControlFechaExifDeToma.ZText = ObjExifMetadatosModeloVista.DateTaken

            Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                ControlKeyWords.ZText = ObjCnv.Convert(ObjExifMetadatosModeloVista.Keywords)
            End Using

            Using ObjCnv As New ReadOnlyCollection_To_StringConverter
                ControlAutores.ZText = ObjCnv.Convert(ObjExifMetadatosModeloVista.Author)
            End Using

            ' Shows the validation result of the load, so a file that loads but fails validation
            ' still shows its values together with the problems.
            ControlTextoInformes.ZText = ObjExifMetadatosModeloVista.ResultadoValidacion.ErrorContentToString

            If ObjExifMetadatosModeloVista.IsHayModificacionesDeLosMetaDatos Then
                ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
            Else
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
            End If

        Catch ex As Exception
            ' Empties the fields so no values from an earlier file stay on screen after a failed
            ' load.
            ZClear()
            ObjExifMetadatosModeloVista.SetTextoInformesString = ex.Message
            ObjExifMetadatosModeloVista.SetTextoInformesString = "Problema en el borrado de los valores del formulario"
        End Try

        e.Handled = True
    End Sub

#End Region

#End Region

End Class
