Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.IO.Printer

Imports Wpf_Dll_Libreria_2026.Util
Imports System.Windows

Imports System.Windows.Controls

Imports Wpf_Dll_Libreria_2026


Partial Public Class UC_FotosFechas
    Inherits UserControl
    Implements IMisUCMenuFichero, IMisUC_MenuAyuda
    'hay que implementar los evento que tiene una interface, es similar a un override
#Region "Evento Observer, objetos propios y globales"


    ''' <summary>
    ''' The shared model behind the whole panel. CargaDatosDesdeDisco fills it from the file,
    ''' InformacionDelControlToModeloVista fills it from the date fields, and ZAccionAceptar saves
    ''' it. ZClear does not reset it, so it keeps the last file and dates until the next load.
    ''' </summary>
    Private objFechasModeloVista As FechasModeloVista = New FechasModeloVista

#End Region

    Public Sub New()
        InitializeComponent()
        ' The panel starts in the same FalseFalseTrue button state that ZAccionMenuFicheroNew and
        ' every load set first.
        ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
    End Sub


#Region "AceptarCancelar res"


#Region "AcptarCancelar  - Eventos Publicos"

    ''' <summary>
    ''' Registers a bubbling routed event owned by this control. The Custom Event's RaiseEvent block
    ''' is empty, so the event is only raised through OnBotonAceptarPulsado.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechas))

    ''' <summary>
    ''' Evento publico para avisar a ventana del boton PULSADO.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers go into the element's routed-event store, so a handler attached on an
            ' ancestor also receives the event as it bubbles up.
            MyBase.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

#End Region

#Region "AceptarCancelarTerminar METODOS PROTEGIDOS"

    ''' <summary>
    ''' Evento protegido que se avisa el padre boton pulsado, sino hay ya caba en un evento publico 'ZBotonEjecutarPulsado' 
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        ' Starts the bubble at this control and goes up through its ancestors.
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Same pattern as the Aceptar event: registered once per type, raised only from
    ''' OnBotonCancelarPulsado.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechas))

    ''' <summary>
    ''' Evento publico para avisar a ventana del boton PULSADO.
    ''' </summary>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Evento protegido que se avisa el padre boton pulsado, sino hay ya caba en un evento publico 'ZBotonEjecutarPulsado' 
    ''' </summary>
    Protected Sub OnBotonCancelarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Same pattern again, for the Terminar button.
    ''' </summary>
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechas))

    ''' <summary>
    ''' Evento publico para avisar a ventana del boton PULSADO.
    ''' </summary>
    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Evento protegido que se avisa el padre boton pulsado, sino hay ya caba en un evento publico 'ZBotonEjecutarPulsado' 
    ''' </summary>
    Protected Sub OnBotonTerminarPulsado()
        MyBase.RaiseEvent(New RoutedEventArgs(ZBotonTerminarPulsadoEventArgs))
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Every new file chosen in the picker triggers a full reload of the four dates.
    ''' </summary>
    Private Sub ControlOpenFileOriginal_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileOriginal.ZValueChanged
        CargaDatosDesdeDisco()
    End Sub
    ''' <summary>
    ''' Re-entrance guard: a load that starts while another is running does nothing but reset the
    ''' buttons.
    ''' </summary>
    Private semaforCargaDatosDesdeDisco As Boolean = False
    Private Sub CargaDatosDesdeDisco()
        ' This runs before the guard, so even a skipped nested call resets the buttons.
        ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()

        If Not semaforCargaDatosDesdeDisco Then
            Try
                semaforCargaDatosDesdeDisco = True
                ' The model must get the file before LoadDatosFromDisco runs, because the load
                ' reads that file.
                objFechasModeloVista.NombreFicheroOriginalFI = ControlOpenFileOriginal.ZValueToFileInfo
                objFechasModeloVista.LoadDatosFromDisco()

                InformacionDelModeloToControl()

                ' The button state is set after the fields are filled. If filling them raises the
                ' date controls' ZValueChanged handlers, this later FalseTrueTrue overrides their
                ' TrueTrueTrue.
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()


            Catch ex As Exception
                ' On failure the fields are blanked, so no dates from the previous file stay on
                ' screen.
                ControlFechaExifDeToma.ZText = String.Empty
                ControlFechaCreacion.ZText = String.Empty
                ControlFechaModificacion.ZText = String.Empty
                ControlFechaUltimoAcceso.ZText = String.Empty

                ' The panel shows the model's report rather than ex.Message, so only what the
                ' model logged before failing is visible.
                ControlTextoInformes.ZText = objFechasModeloVista.GetTextoInformesString
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()

            Finally
                ' The guard is reset in Finally, so a failed load does not block later loads.
                semaforCargaDatosDesdeDisco = False
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Clearing the file picker is treated exactly like File &gt; New.
    ''' </summary>
    Private Sub ControlOpenFileOriginal_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpenFileOriginal.ZBotonBorrarPulsado
        ZAccionMenuFicheroNew()
    End Sub
    Private Sub InformacionDelModeloToControl()
        ' Dates are shown to the second in a fixed 24-hour form, for example 2024-03-05 14:07:09.
        ' Any fraction of a second is dropped, so a save writes the truncated value back.
        ControlFechaExifDeToma.ZText = objFechasModeloVista.FechaExifDeTomaDT.ToString("yyyy-MM-dd HH:mm:ss")
        ControlFechaCreacion.ZText = objFechasModeloVista.FechaCreacionDT.ToString("yyyy-MM-dd HH:mm:ss")
        ControlFechaModificacion.ZText = objFechasModeloVista.FechaModificacionDT.ToString("yyyy-MM-dd HH:mm:ss")
        ControlFechaUltimoAcceso.ZText = objFechasModeloVista.FechaUltimoAccesoDT.ToString("yyyy-MM-dd HH:mm:ss")

        ControlTextoInformes.ZText = objFechasModeloVista.GetTextoInformesString

    End Sub
    Private Sub InformacionDelControlToModeloVista()
        ' Both the screen and the model report are emptied, so the report after a save lists only
        ' this save's lines.
        ControlTextoInformes.ZText = String.Empty
        objFechasModeloVista.ResetTextoInformes()

        'FechaExifDeToma
        If Not Date.TryParse(ControlFechaExifDeToma.ZText, objFechasModeloVista.FechaExifDeTomaDT) Then
            objFechasModeloVista.FechaExifDeTomaDT = objFechasModeloVista.DATE_NULL
            ' The logged value is whatever DATE_NULL holds, whatever the message text says.
            objFechasModeloVista.SetTextoInformesString = $"[FechaExifDeTomaDT] Copia Error se usa el valor Fecha minima [{objFechasModeloVista.FechaExifDeTomaDT}]"
        Else
            objFechasModeloVista.SetTextoInformesString = $"[FechaExifDeTomaDT] Copia OK  [{objFechasModeloVista.FechaExifDeTomaDT}"
        End If

        'FechaCreacionDT
        If Not Date.TryParse(ControlFechaCreacion.ZText, objFechasModeloVista.FechaCreacionDT) Then
            objFechasModeloVista.FechaCreacionDT = objFechasModeloVista.DATE_NULL
            objFechasModeloVista.SetTextoInformesString = $"[FechaCreacionDT] Copia Error se usa el valor Fecha minima [{objFechasModeloVista.FechaCreacionDT}]"
        Else
            objFechasModeloVista.SetTextoInformesString = $"[FechaCreacionDT] Copia OK  [{objFechasModeloVista.FechaCreacionDT}"
        End If

        'FechaModificacionDT
        If Not Date.TryParse(ControlFechaModificacion.ZText, objFechasModeloVista.FechaModificacionDT) Then
            objFechasModeloVista.FechaModificacionDT = objFechasModeloVista.DATE_NULL
            objFechasModeloVista.SetTextoInformesString = $"[FechaModificacionDT] Copia Error se usa el valor Fecha minima [{objFechasModeloVista.FechaModificacionDT}]"
        Else
            objFechasModeloVista.SetTextoInformesString = $"[FechaModificacionDT] Copia OK  [{objFechasModeloVista.FechaModificacionDT}"
        End If

        'FechaUltimoAccesoDT
        If Not Date.TryParse(ControlFechaUltimoAcceso.ZText, objFechasModeloVista.FechaUltimoAccesoDT) Then
            objFechasModeloVista.FechaUltimoAccesoDT = objFechasModeloVista.DATE_NULL
            objFechasModeloVista.SetTextoInformesString = $"[FechaUltimoAccesoDT] Copia Error se usa el valor Fecha minima [{objFechasModeloVista.FechaUltimoAccesoDT}]"
        Else
            objFechasModeloVista.SetTextoInformesString = $"[FechaUltimoAccesoDT] Copia OK  [{objFechasModeloVista.FechaUltimoAccesoDT}"
        End If

    End Sub


    ''' <summary>
    ''' The parent is notified before the save runs. Handled stops the inner button event here, so
    ''' ancestors see only this control's ZBotonAceptarPulsado.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelar_ZBotonEjecutarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonEjecutarPulsado
        OnBotonAceptarPulsado()

        ZAccionAceptar()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' The Cancel event is raised first, then the panel is cleared.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelar_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonCancelarPulsado

        OnBotonCancelarPulsado()

        ZAccionCancelar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Terminar only raises the event; closing anything is left to whoever listens.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelar_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonTerminarPulsado
        OnBotonTerminarPulsado()
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Bad text in a field does not stop the save: it reaches SaveDatosToDisco as DATE_NULL. Only
    ''' an exception aborts, and then the report shows just its message, replacing any lines logged
    ''' so far.
    ''' </summary>
    Protected Sub ZAccionAceptar()
        Try
            ControlTextoInformes.ZText = String.Empty
            InformacionDelControlToModeloVista()
            objFechasModeloVista.SaveDatosToDisco()
            ControlTextoInformes.ZText = objFechasModeloVista.GetTextoInformesString

        Catch ex As Exception
            ControlTextoInformes.ZText = ex.Message
        End Try

    End Sub
    Protected Sub ZAccionCancelar()
        ZClear()
    End Sub


    ''' <summary>
    ''' Any edit in any date field enables all three buttons.
    ''' </summary>
    Private Sub ControlFechaCreacion_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlFechaCreacion.ZValueChanged
        ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()

    End Sub


    Private Sub ControlFechaExifDeToma_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlFechaExifDeToma.ZValueChanged
        ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
    End Sub

    Private Sub ControlFechaModificacion_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlFechaModificacion.ZValueChanged
        ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
    End Sub

    Private Sub ControlFechaUltimoAcceso_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlFechaUltimoAcceso.ZValueChanged
        ControlBotonesAceptarCancelar.ZBotones_TrueTrueTrue()
    End Sub

#Region "METODOS IMPLEMENTADO  de la INTERFACE(New, Save, Open, Close, Print,Aceptar y Cancelar)"

    ''' <summary>
    ''' The buttons are set before ZClear, which then also sets ZBotonEjecutarCanEjecute to False.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
        ZClear()


    End Sub


    Public Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint
        AuxiliarPrint()

    End Sub

    ''' <summary>
    ''' Close does nothing in this panel.
    ''' </summary>
    Public Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose


    End Sub


    ''' <summary>
    ''' Menu Save and menu Aceptar both call ZAccionAceptar directly, without raising
    ''' ZBotonAceptarPulsado.
    ''' </summary>
    Public Sub ZAccionMenuArchivoSave()
        ZAccionAceptar()
    End Sub

    Public Sub ZAccionMenuArchivoAceptar()
        ZAccionAceptar()
    End Sub


    ''' <summary>
    ''' The text printed is what the report box shows, not the model's report, so user edits or
    ''' "Datos borrados" are printed as they are.
    ''' </summary>
    Private Sub AuxiliarPrint()
        Dim textoaImprimir As String = ControlTextoInformes.ZText

        If String.IsNullOrWhiteSpace(textoaImprimir) Then
            textoaImprimir = "No hay ningún texto (informe) grabado en el fichero."
            ' The dialog title is built from the declaring type's name, giving "Control
            ' [UC_FotosFechas]".
            Dim Titulo As String = $"Control [{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}]"
            System.Windows.MessageBox.Show(textoaImprimir, Titulo, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)


        Else
            ' Using disposes the print object once the preview call returns.
            Using objPrint As Wpf_ImpresionFlowDocumentCQS2027 = Wpf_ImpresionFlowDocumentCQS2027.CreateNew
                objPrint.TextoParaImprimir = textoaImprimir
                objPrint.PrintVistaPrevia()
            End Using

        End If
    End Sub


    ''' <summary>
    ''' Clears the controls only; objFechasModeloVista keeps its data.
    ''' </summary>
    Public Sub ZClear()
        ControlOpenFileOriginal.ZClear()
        ControlFechaExifDeToma.ZClear()
        ControlFechaCreacion.ZClear()
        ControlFechaModificacion.ZClear()
        ControlFechaUltimoAcceso.ZClear()
        ControlTextoInformes.ZClear()
        ControlBotonesAceptarCancelar.ZBotonEjecutarCanEjecute = False

        ' Set after the report box's own ZClear, so this text is what remains shown.
        ControlTextoInformes.ZText = "Datos borrados"

    End Sub

#End Region

#Region "MANEJO DE LA AYUDA"


    ''' <summary>
    ''' Forwards the help command to the same method the help menu uses.
    ''' </summary>
    Private Sub MenuAyudaHelpCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ZAccionMenuAyudaHelp()

    End Sub

    Public Sub ZAccionMenuAyudaHelp() Implements IMisUC_MenuAyuda.ZAccionMenuAyudaHelp
        ' A new help window is made each time. ShowDialog blocks until the user closes it, then
        ' Close runs on it.
        Dim windowsAyuda As New UC_FotosFechas_WindowAyuda
        windowsAyuda.ShowDialog()
        windowsAyuda.Close()

    End Sub

#End Region


End Class
