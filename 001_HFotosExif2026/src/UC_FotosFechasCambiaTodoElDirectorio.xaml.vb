Option Explicit On
Option Strict On
Option Infer Off
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Wpf_Dll_Libreria_2026

''' <summary>
''' Lets the user pick a photo folder, optionally back it up, and write four new dates onto every
''' photo in it, running the work off the UI thread while reporting progress. When the folder picker
''' changes, the choice is validated and the button set is enabled to match. The Execute button, or
''' ZAccionBotonAceptar, first checks that at least one date is set, then renews the cancellation
''' source, runs the backup if its box is ticked, and hands the dates and folder to
''' FotosFechasCambiaTodoElDirectorioTask on a worker thread. The backup and the date task share one
''' Progress instance and one cancellation token, so both feed the same message box and are stopped
''' by the same Cancel. The result is written to the message box and the buttons go back to their
''' idle pattern, while Terminate, Help and the menu actions are exposed to the hosting window.
''' </summary>
Public Class UC_FotosFechasCambiaTodoElDirectorio


    ''' <summary>
    ''' Progress(Of T) captures the synchronization context that is current when it is built, here
    ''' during construction of the control. Reports raised from the Task.Run worker are therefore
    ''' posted back to the control's thread, where updating the message box is allowed.
    ''' </summary>
    Private progress As New Progress(Of Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs)(
           Sub(UnPorcentaje As Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs)
               ControlMensajesInformativosTask.ZActualizaDatos(UnPorcentaje)
           End Sub)
    ''' <summary>
    ''' A cancelled source stays cancelled, so AccionBotonAceptarAsync replaces this source and the
    ''' cached token together before each run.
    ''' </summary>
    Private sourceCancellationToken As New System.Threading.CancellationTokenSource()
    Private tokenCancellation As System.Threading.CancellationToken = sourceCancellationToken.Token


    ''' <summary>
    ''' The add and remove blocks route handlers to the registered routed event, which bubbles up to
    ''' the host. Raising is done through OnBotonEjecutarPulsado, not through RaiseEvent.
    ''' </summary>
    Public Custom Event ZBotonEjecutarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonEjecutarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonEjecutarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(UC_FotosFechasCambiaTodoElDirectorio.ZBotonEjecutarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonEjecutarPulsadoEventArgs As RoutedEvent _
        = EventManager.RegisterRoutedEvent("ZBotonEjecutarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechasCambiaTodoElDirectorio))

    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(UC_FotosFechasCambiaTodoElDirectorio.ZBotonCancelarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent _
        = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechasCambiaTodoElDirectorio))

    Public Custom Event ZBotonTerminarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonTerminarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonTerminarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub OnBotonTerminarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(UC_FotosFechasCambiaTodoElDirectorio.ZBotonTerminarPulsadoEventArgs))
    End Sub
    Private Shared ReadOnly ZBotonTerminarPulsadoEventArgs As RoutedEvent _
        = EventManager.RegisterRoutedEvent("ZBotonTerminarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FotosFechasCambiaTodoElDirectorio))

    ''' <summary>
    ''' These public entry points let the host's menus trigger the same actions as the buttons. The
    ''' task returned by AccionBotonAceptarAsync is not awaited, so this returns at its first Await.
    ''' </summary>
    Public Sub ZAccionBotonAceptar()
        AccionBotonAceptarAsync()
    End Sub
    Public Sub ZAccionBotonCancelar()
        AccionBotonCancelar()
    End Sub
    Public Sub ZAccionBotonTerminar()
        AccionBotonTerminar()
    End Sub

#Region "Metodos_SubRutinas"
    ''' <summary>
    ''' Runs every time the folder picker reports a new value. Its validation decides whether the
    ''' Execute button becomes available.
    ''' </summary>
    Private Sub ControlOpenFolderMasCopiaSeguridad_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderMasCopiaSeguridad.ZValueChanged
        ' Guards against the event arriving before these controls, which are declared after the
        ' folder picker in the markup, have been assigned.
        If ControlMensajesInformativosTask Is Nothing Then Return
        If ControlBotonesAceptarCancelar Is Nothing Then Return
        '--
        System.Media.SystemSounds.Asterisk.Play()
        Dim unResultado As Dll_Infraestructura2026.ValidationResult2026 = ControlOpenFolderMasCopiaSeguridad.Validate()
        ControlMensajesInformativosTask.ZTextoInformes = unResultado.ErrorContent.ToString

        ' A valid folder switches the buttons to the TrueFalseTrue pattern. Otherwise they get
        ' FalseFalseTrue, the same idle pattern used after a run and by ZClear.
        If unResultado.IsValid Then
            ControlBotonesAceptarCancelar.ZBotones_TrueFalseTrue()
        Else
            ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
        End If
        '--
        Me.InvalidateVisual()
        Me.UpdateLayout()
    End Sub

    Private Async Sub ControlBotonesAceptarCancelar_ZBotonEjecutarPulsado(sender As Object, e As RoutedEventArgs)
        System.Media.SystemSounds.Asterisk.Play()
        ' A refused backup throws; its message is shown and the buttons return to idle.
        Try
            Await AccionBotonAceptarAsync()
        Catch ex As Exception
            ControlMensajesInformativosTask.ZTextoInformes = ex.Message
            ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
        End Try
    End Sub
    Private Sub ControlBotonesAceptarCancelar_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs)
        System.Media.SystemSounds.Asterisk.Play()
        AccionBotonCancelar()
    End Sub
    Private Sub ControlBotonesAceptarCancelar_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs)
        System.Media.SystemSounds.Asterisk.Play()
        ' Passes the inner Terminate click on as this control's own bubbling event, so the host
        ' decides what terminating means.
        OnBotonTerminarPulsado()
    End Sub


    ''' <summary>
    ''' Resets every child control and leaves the buttons in the idle pattern, so Execute stays
    ''' unavailable until the folder picker reports a valid choice again.
    ''' </summary>
    Public Sub ZClear()
        ControlOpenFolderMasCopiaSeguridad.ZClear()
        ControlMensajesInformativosTask.ZClear()
        ControlFechaExifDeToma.ZClear()
        ControlFechaCreacion.ZClear()
        ControlFechaModificacion.ZClear()
        ControlFechaUltimoAcceso.ZClear()
        ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
        '--
        ControlBotonesAceptarCancelar.Focus()
        ControlBotonesAceptarCancelar.InvalidateVisual()
        ControlBotonesAceptarCancelar.UpdateLayout()
    End Sub

    ''' <summary>
    ''' Does the whole run: it checks the dates, optionally backs up, applies the dates on a worker
    ''' thread, and then reports. Both branches end with the buttons back in the FalseFalseTrue
    ''' pattern.
    ''' </summary>
    Private Async Function AccionBotonAceptarAsync() As Task
        ControlMensajesInformativosTask.ZClear()
        ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
        ControlBotonesAceptarCancelar.Focus()
        ' The short delay yields to the dispatcher, so the cleared messages and the new button
        ' state are drawn before any work starts.
        Await Task.Delay(50)

        ' Date.MinValue marks an empty date field. Only when all four are empty is the run
        ' refused; for example, with just the creation date set the Else branch runs and the other
        ' three are passed on as MinValue.
        If Date.Equals(ControlFechaExifDeToma.ZValorDateTime, Date.MinValue) AndAlso
           Date.Equals(ControlFechaCreacion.ZValorDateTime, Date.MinValue) AndAlso
           Date.Equals(ControlFechaModificacion.ZValorDateTime, Date.MinValue) AndAlso
           Date.Equals(ControlFechaUltimoAcceso.ZValorDateTime, Date.MinValue) Then
            ControlMensajesInformativosTask.ZAppendLine("Todas las fechas tiene un valor NULL, el proceso no se ejecuta")
            ControlMensajesInformativosTask.ZScrollToEnd()
            ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
            ControlBotonesAceptarCancelar.Focus()
            ControlBotonesAceptarCancelar.InvalidateVisual()
            ControlBotonesAceptarCancelar.UpdateLayout()
        Else
            ' Disposes the previous source and builds a fresh one, so a Cancel from an earlier run
            ' does not cancel this one at once.
            Me.sourceCancellationToken.Dispose()
            Me.sourceCancellationToken = New System.Threading.CancellationTokenSource()
            Me.tokenCancellation = Me.sourceCancellationToken.Token

            Dim DatosFechas As FechasModelo
            Dim DirectorioDI As DirectoryInfo
            Dim Resultado As Dll_Infraestructura2026.ValidationResult2026
            Dim Mensaje As String

            ' The backup is awaited before the date task is created, and its returned result is
            ' not inspected here.
            If ControlOpenFolderMasCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True Then
                Await AccionCopiarDirectorios()
                ' The copy unticks the box, and its value change sets the idle buttons: Cancel is
                ' made available again for the date task.
                ControlBotonesAceptarCancelar.ZBotones_FalseTrueTrue()
            End If

            ' The model copies the four values as entered, including any MinValue left in unset
            ' fields.
            DatosFechas = FechasModelo.CreateNew()
            DatosFechas.FechaExifDeTomaDT = ControlFechaExifDeToma.ZValorDateTime
            DatosFechas.FechaCreacionDT = ControlFechaCreacion.ZValorDateTime
            DatosFechas.FechaModificacionDT = ControlFechaModificacion.ZValorDateTime
            DatosFechas.FechaUltimoAccesoDT = ControlFechaUltimoAcceso.ZValorDateTime

            DirectorioDI = Nothing
            If ControlOpenFolderMasCopiaSeguridad IsNot Nothing Then
                DirectorioDI = ControlOpenFolderMasCopiaSeguridad.ZDirectorioSeleccionadoDI
            End If

            ' The task receives the shared progress reporter and the current token, so its reports
            ' reach the message box and the Cancel button can stop it.
            Dim Tarea As FotosFechasCambiaTodoElDirectorioTask = FotosFechasCambiaTodoElDirectorioTask.CreateNew()
            Tarea.Progress = progress
            Tarea.TokenCancelacion = Me.tokenCancellation
            Tarea.RutaDirectorioOrigenDI = DirectorioDI
            Tarea.DatosFechaNuevas = DatosFechas
            ' Execute runs on a thread-pool thread. The Await resumes on the control's thread,
            ' which lets the control updates that follow run safely.
            Resultado = Await Task.Run(Function() Tarea.Execute())

            Mensaje = String.Empty
            ' The report is built as text, for example a blank line, the heading, "  - Válido...:
            ' False", "  - Detalles.: " and then the result's ErrorContent text.
            Using Sb As StringWriter = New StringWriter()
                Sb.WriteLine()
                Sb.WriteLine("Resultado del proceso de examen de los ficheros encontrados:")
                Sb.WriteLine(String.Format("  - Válido...: {0}", Resultado.IsValid))
                Sb.WriteLine("  - Detalles.: ")
                Sb.WriteLine(Resultado.ErrorContent.ToString())
                Sb.Flush()
                Mensaje = Sb.ToString()
            End Using

            ControlMensajesInformativosTask.ZAppendLine(Mensaje)
            ControlMensajesInformativosTask.ZScrollToEnd()
            ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
            ControlBotonesAceptarCancelar.Focus()
            ControlBotonesAceptarCancelar.InvalidateVisual()
            ControlBotonesAceptarCancelar.UpdateLayout()
        End If

        Await Task.Delay(50)
    End Function

    Private Async Function AccionCopiarDirectorios() As Task(Of Dll_Infraestructura2026.ValidationResult2026)

        ' The box is checked again here, so this method reports a failed result by itself whenever
        ' the backup is not requested.
        If ControlOpenFolderMasCopiaSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True Then
            ' The folder control gets the same progress reporter and token as the date task, so
            ' backup progress shows in the same message box and Cancel also stops the copy.
            ControlOpenFolderMasCopiaSeguridad.Progress = progress
            ControlOpenFolderMasCopiaSeguridad.TokenCancelacion = Me.tokenCancellation
            'Acción realizada por el CONTROL de forma interna
            Dim ResultadoCopia As Dll_Infraestructura2026.ValidationResult2026 = Await ControlOpenFolderMasCopiaSeguridad.AccionCopiaDirectorio()
            'Fin
            Dim ValidationResult_ As New Dll_Infraestructura2026.ValidationResult2026(ResultadoCopia.IsValid, ResultadoCopia.ErrorContent)
            If ValidationResult_.IsValid = True Then
                ControlMensajesInformativosTask.ZTextoInformes = "Directorios copiados"
            Else
                ControlMensajesInformativosTask.ZTextoInformes = "Problemas. Directorios no se han copiado"
            End If
            Return ValidationResult_
        Else
            ControlMensajesInformativosTask.ZTextoInformes = "No esta el Check activado, los directorios NO se copian"
            ' When the box is unticked, the returned result is invalid and carries the same text
            ' that is shown to the user.
            Dim ValidationResult_ As New Dll_Infraestructura2026.ValidationResult2026(False, "No esta el Check activado, los directorios NO se copian")
            Return ValidationResult_
        End If

    End Function


    Private Sub AccionBotonCancelar()
        ' Signals the token held by the running task and by the backup. The next run replaces this
        ' source with a new one.
        Me.sourceCancellationToken.Cancel()
    End Sub
    Private Sub AccionBotonTerminar()
        ' The buttons are put into the idle pattern before the host is told to terminate.
        ControlBotonesAceptarCancelar.ZBotones_FalseFalseTrue()
        OnBotonTerminarPulsado()
    End Sub

#End Region '#Region "Metodos_SubRutinas"

#Region "Menu_General"
    ''' <summary>
    ''' Efectua el Comando de limpiar el control dejandolo todo en valor NULL
    ''' SubRutina invocada desde del Menu superior de la ventana
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZAccionMenuArchivoNew()
        ZClear()
    End Sub
    ''' <summary>
    ''' Efecute una orden de imprimir si el usurio pulsa el Menu --> Archivo --> Imprimir (Crtl + I)
    ''' SubRutina invocada desde del Menu superior de la ventana
    ''' </summary>
    ''' <remarks>Metodo sin terminar de desarrollar y que no esta disponible, para poder activar tendria que ver la forma de imprimir o pasar a la impresora el contenido del control Usercontrol ???</remarks>
    Public Sub ZAccionMenuArchivoPrint()
        Dim Mensaje As String
        Using Sb As StringWriter = New StringWriter()
            Sb.WriteLine()
            Sb.WriteLine("Esta opción del menú de impresión de documento")
            Sb.WriteLine("no esta disponible de momento")
            Sb.WriteLine("/Eof")
            Sb.Flush()
            Mensaje = Sb.ToString()
        End Using
        Dim TituloVentana As String = "Acción PRINT documento"


        ' DefaultDesktopOnly shows the box on the default desktop with no owner window.
        MessageBox.Show(Mensaje, TituloVentana, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.No, MessageBoxOptions.DefaultDesktopOnly)
    End Sub

#End Region '#Region "Menu_General"

#Region "Menu Ayuda del menu superior... Formato Windows (Carpeta con muchos ficheros)"

    Private Sub HelpCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZAccionMenuAyudaHelp()
    End Sub
    Public Sub ZAccionMenuAyudaHelp()
        ' ShowDialog blocks until the user closes the help window, so Close only runs afterwards.
        Dim Ventana As New UC_FotosFechasCambiaTodoElDirectorio_WindowsAyuda()
        Ventana.ShowDialog()
        Ventana.Close()
    End Sub

#End Region

End Class 'Public Class
