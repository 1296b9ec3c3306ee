' Combines a folder picker with an optional recursive-search flag and a backup-folder picker into
' one WPF user control. The control validates the pair, suggests a backup folder name and copies
' the chosen folder into it. Events from the two child controls are ignored while the constructor
' builds the control and restores its saved state. After that, each change may fill in a backup
' path, writes the whole state to an XML INI store through a nested caretaker, and raises this
' control's own bubbling ZValueChanged. Validate caches its result for IsValid, while
' AccionCopiaDirectorio validates again, runs CopiarDirectorioCQS, waits on a worker thread for
' its final task status and then clears the backup options.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.NomFic
Imports Dll_Infraestructura2026.Util.NomFic.ValidationRule



''' <summary>
''' The XAML part supplies InitializeComponent and the child controls
''' ControlOpenFolderBusquedaRecursiva and ControlCopiaDeSeguridad, which almost every member here
''' reads or writes.
''' </summary>
Public Class UC_OpenFolder2024MasCopiaSeguridad


#Region "Eventos Routed - Evento Propio"

    'Ver: Routed Events Overview
    'https://docs.microsoft.com/en-us/dotnet/framework/wpf/advanced/routed-events-overview

    ' 3. Declare the event. 
    Public Shadows Custom Event ZValueChanged As RoutedEventHandler ' Make a custom event.
        AddHandler(value As RoutedEventHandler)
            ' Handlers are kept in WPF's routed event store under the shared identifier, not in a
            ' delegate field. The RaiseEvent block is empty, so a VB RaiseEvent statement would
            ' notify nobody; OnValueChanged raises through MyBase.RaiseEvent instead.
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event
    'Declare a routed event.
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
            EventManager.RegisterRoutedEvent(
                          "ZValueChanged",
                           RoutingStrategy.Bubble,
                         GetType(RoutedEventHandler),
                         GetType(UC_OpenFolder2024MasCopiaSeguridad))


    'raise the custom event.
    Protected Sub OnValueChanged()
        ' The args carry only the routed event, and WPF sets the source to this control, not to
        ' the child whose change led here.
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

#End Region


#Region "EventosPropagadosDesdeControlesHijos"

    ''' <summary>
    ''' Runs when the folder picker reports a new value. The event is not marked handled, so the
    ''' child's own event also keeps bubbling past this control.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZValueChanged
        If Me.semaforoEjecutarEventos = False Then
            Return
        End If
        ' The backup path is derived first so that the memento saved next, and any listener of
        ' ZValueChanged, already see the updated path.
        Me.AccionGenerarNombreDirectorioParaCopiasSeguridad()
        Me.CaretakerGuardarMemento()
        OnValueChanged()
    End Sub

    ''' <summary>
    ''' Check and uncheck events from the children are marked handled even when ignored during
    ''' start-up. Outer elements therefore see only this control's ZValueChanged, never the child
    ''' events.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZChecked(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZChecked
        If Me.semaforoEjecutarEventos = False Then
            e.Handled = True
            Return
        End If
        Me.CaretakerGuardarMemento()
        ' Paso 2 procesarlo y marcar como Handled = True
        OnValueChanged()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same as the checked handler: only the state is saved and announced, and the folder selection
    ''' is left as it is.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZUnChecked(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZUnChecked
        If Me.semaforoEjecutarEventos = False Then
            e.Handled = True
            Return
        End If
        Me.CaretakerGuardarMemento()
        ' Paso 2 procesarlo y marcar como Handled = True
        OnValueChanged()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Checking the backup option fills in a backup path when the field is empty, but only if the
    ''' current state passes validation.
    ''' </summary>
    Private Sub ControlCopiaDeSeguridad_ZChecked(sender As Object, e As RoutedEventArgs) Handles ControlCopiaDeSeguridad.ZChecked
        If Me.semaforoEjecutarEventos = False Then
            e.Handled = True
            Return
        End If
        Me.AccionGenerarNombreDirectorioParaCopiasSeguridad()
        Me.CaretakerGuardarMemento()
        ' Paso 2 procesarlo y marcar como Handled = True
        OnValueChanged()

        e.Handled = True
    End Sub

    Private Sub ControlCopiaDeSeguridad_ZUnChecked(sender As Object, e As RoutedEventArgs) Handles ControlCopiaDeSeguridad.ZUnChecked
        If Me.semaforoEjecutarEventos = False Then
            e.Handled = True
            Return
        End If
        'Como se hace Uncheked en el texto del diretorio de copia
        Me.ZDirectorioDondeSeHaceLaCopia = String.Empty
        Me.CaretakerGuardarMemento()
        ' Paso 2 procesarlo y marcar como Handled = True
        OnValueChanged()

        e.Handled = True
    End Sub


#End Region


#Region "Propiedades"

    ''' <summary>
    ''' Passed to the copier as SeEscribeElLog for each copy run; the constructor sets it to True.
    ''' </summary>
    Public Property SeEscribenFicherosLog As Boolean

    ''' <summary>
    ''' Barra de progreso Según proceso background a realizar
    ''' </summary>
    ''' <remarks>
    ''' 2025/08/18  CREADO
    ''' </remarks>
    Public Property Progress As IProgress(Of Util.Numeros.PorcentajeRealizadoEventArgs)

    Private ReadOnly SourceCancellationToken As CancellationTokenSource = New CancellationTokenSource

    ''' <summary>
    ''' Token para poder detener el hilo 
    ''' </summary>
    ''' <remarks>
    ''' 2025/08/18  CREADO
    ''' </remarks>
    Public Property TokenCancelacion As CancellationToken = SourceCancellationToken.Token

    ''' <summary>
    ''' False while the constructor runs InitializeComponent and restores the memento. Writes into
    ''' the children during that time can raise their events, and the handlers then return early, so
    ''' the half-built state is neither saved back to the store nor announced.
    ''' </summary>
    Private semaforoEjecutarEventos As Boolean

    ''' <summary>
    ''' Directorio que se usa
    ''' </summary>
    Public Property ZDirectorioSeleccionado As String
        Get
            ' Reads and writes go straight to the child control, and this control keeps no copy,
            ' so the memento and the validation always see the child's current value.
            Return Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado
        End Get
        Set(value As String)
            Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable like the child's property. Estado reads .Value, so a null here makes saving the
    ''' memento throw InvalidOperationException.
    ''' </summary>
    Public Property ZCheckBoxBusquedasRecursivas() As Boolean?
        Get
            Return Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas
        End Get
        Set(value As Boolean?)
            Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas = value
        End Set
    End Property

    Public Property ZDirectorioDondeSeHaceLaCopia As String
        Get
            ' Forwards to the backup child; AuxFuncionValidadora and the handlers may also clear
            ' this value as a side effect.
            Return Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia
        End Get
        Set(value As String)
            Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = value
        End Set
    End Property

    ''' <summary>
    ''' A null value behaves like an unchecked box in the If tests of this class, but it makes
    ''' Estado throw when a memento is saved.
    ''' </summary>
    Public Property ZCheckBoxHacerCopiasDeSeguridad() As Boolean?
        Get
            Return Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad
        End Get
        Set(value As Boolean?)
            Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = value
        End Set
    End Property

#End Region


#Region "Metodos Publicos"
    Public Sub New()

        ' The flag must be off before InitializeComponent, because the child handlers are wired
        ' through Handles and can run while the XAML part loads.
        semaforoEjecutarEventos = False

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        SeEscribenFicherosLog = True

        Me.Progress = Nothing
        ' Nothing for a CancellationToken is its default value, which is never canceled. A caller
        ' that wants to stop a copy must assign its own token before AccionCopiaDirectorio.
        Me.TokenCancelacion = Nothing

        ' Writes the stored values into the children. An INI read failure comes out of the
        ' constructor as the wrapped exception built by the caretaker.
        Me.CaretakerRestaurarMemento()
        'A partir de este momento reacciona a los eventos
        Me.semaforoEjecutarEventos = True


    End Sub

    ''' <summary>
    ''' Clears both children with the event flag on. If the children raise events while clearing,
    ''' the handlers run normally and save the cleared state.
    ''' </summary>
    Public Sub ZClear()
        Me.ControlOpenFolderBusquedaRecursiva.ZClear()
        Me.ControlCopiaDeSeguridad.ZClear()
    End Sub

    ''' <summary>
    ''' Starts as an invalid result, so IsValid stays False until Validate has run at least once.
    ''' </summary>
    Public Property ResultadoValidacion As ValidationResult2026 =
                    New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

    ''' <summary>
    ''' A new copier is created for every copy run; the field keeps the latest one so the polling
    ''' loop can read its status.
    ''' </summary>
    Private WithEvents ObjCopiador As CopiarDirectorioCQS

    Private disposedValue As Boolean

    ''' <summary>
    ''' Validación Directa que usa la aplicación.
    ''' </summary>
    ''' <remarks>
    ''' 2025/08/07  Se separa legendo el proceso en una funcion auxiliar que devuelve un resultado. 
    '''             y es llamado por Validate y IsValid.
    '''             Esta funcion es por compatibilidad con lo que ya existe.
    '''             Se plantea que en el futuro en lugar de funciona [Validate, use como la clase Result
    '''             Problema - Validate puede ser llamando muchas veces, y es el que manda los mensajes.
    '''             Solucion, Solo manda mensajes si esta algo mal.
    '''             Esta forma de trabjar es, Positivo si no poner mesaje informando se acepta ok.
    ''' </remarks>
    Public Function Validate() As ValidationResult2026
        ' Validation runs again on every call and the result is cached. It can clear the backup
        ' path or uncheck the backup option in the child control.
        Me.ResultadoValidacion = AuxFuncionValidadora()
        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Esta propiedad es la que acceden las demás clases si es valido o no
    ''' Opera por codigo, para utilizarlo en ComboBoxEjemploTextoValidationRule
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' IsValid does not validate; it only reports the result stored by the last Validate
            ' call, and AccionCopiaDirectorio does not update that result.
            If IsNothing(Me.ResultadoValidacion) Then
                Return False
            End If
            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property

    ''' <summary>
    ''' Copia el directorio seleccionado en el directorio de copia de seguridad
    ''' </summary>
    Public Async Function AccionCopiaDirectorio() As System.Threading.Tasks.Task(Of ValidationResult2026)
        ' Default result, replaced on every path below.
        Dim res As ValidationResult2026 = New ValidationResult2026(False, "Proceso no ejecutado")

        If IsNothing(Me.ControlOpenFolderBusquedaRecursiva) Then
            res = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [OpenFolder] con valor Null")
            Return res
        End If
        If IsNothing(Me.ControlCopiaDeSeguridad) Then
            res = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [ControlCopiaSeguridad] con valor Null")
            Return res
        End If

        Dim todoOk As Boolean = True
        res = Me.AuxFuncionValidadora()
        If res.IsValid = False Then
            todoOk = False
        End If

        If todoOk Then
            ' With a null check state, Not yields null and this branch is skipped, so only an
            ' explicit False stops the copy here. The next branch then requires a non-blank backup
            ' path.
            If Not Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad Then
                res = New ValidationResult2026(False, "Proceso [CopiaDirectorio] No se ejecuta porque el check esta desactivado")
                todoOk = False
            ElseIf String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) Then
                res = New ValidationResult2026(False, "Proceso [CopiaDirectorio] No se ejecuta porque el [Directorio Copia de seguridad] esta vacío")
                todoOk = False
            End If
        End If

        If todoOk Then
            Me.ObjCopiador = CopiarDirectorioCQS.CreateNew()
            ' Both paths were validated just above: the source must exist, and a checked backup
            ' path that passes the rule must not exist yet.
            Me.ObjCopiador.ValorEntradaDirectorioOriginalDI = New DirectoryInfo(Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)
            Me.ObjCopiador.ValorEntradaDirectorioDestinoDI = New DirectoryInfo(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
            Me.ObjCopiador.ValorEntradaFormaDeHacerlaCopiaE = CopiarDirectorioCQS.FormaDeHacerlaCopiaE.CopiaCompleta
            Me.ObjCopiador.SeEscribeElLog = Me.SeEscribenFicherosLog
            Me.ObjCopiador.Progress = Me.Progress
            Me.ObjCopiador.TokenCancelacion = Me.TokenCancelacion
            ' ExecuteTrabajo starts the copy; completion is only detected by polling TaskStatus
            ' below.
            Me.ObjCopiador.ExecuteTrabajo()

            ' The wait runs on a thread-pool task, so the UI thread is free while copying. The
            ' loop spins without delay until the copier reports RanToCompletion, Faulted or
            ' Canceled, and any other status keeps it looping. res is captured by the lambda, so
            ' the value set inside becomes the method's result after Await.
            Await System.Threading.Tasks.Task.Run(
                Sub()
                    Dim terminado As Boolean = False
                    Do
                        Select Case Me.ObjCopiador.TaskStatus
                            Case System.Threading.Tasks.TaskStatus.RanToCompletion
                                Dim msgOk As String
                                ' On success, the copier's ErrorContent becomes the message when
                                ' it has text, otherwise a fixed Ok text is used; the result is
                                ' valid either way.
                                If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                    String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()) Then
                                    msgOk = "[CopiaDirectorio] Proceso  Ok"
                                Else
                                    msgOk = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()
                                End If
                                res = New ValidationResult2026(True, msgOk)
                                terminado = True

                            Case System.Threading.Tasks.TaskStatus.Faulted
                                Dim msgError As String
                                ' Faulted and Canceled both give an invalid result, with the
                                ' copier's message when present or a fixed text otherwise.
                                If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                    String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()) Then
                                    msgError = "[CopiaDirectorio] Excepción no controlada, El problema no esta descrito"
                                Else
                                    msgError = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()
                                End If
                                res = New ValidationResult2026(False, msgError)
                                terminado = True

                            Case System.Threading.Tasks.TaskStatus.Canceled
                                Dim msgCancelado As String
                                If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse
                                    String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()) Then
                                    msgCancelado = "[CopiaDirectorio] El usuario ha cancelado la operación y no se describe el motivo"
                                Else
                                    msgCancelado = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString()
                                End If
                                res = New ValidationResult2026(False, msgCancelado)
                                terminado = True
                        End Select
                    Loop While Not terminado
                End Sub)
        End If

        ' Reached after every run that got past the null checks, whether the copy succeeded,
        ' failed or never started. The next copy therefore needs the option checked and a path
        ' entered again.
        Me.ZCheckBoxHacerCopiasDeSeguridad = New Boolean?(False)
        Me.ZDirectorioDondeSeHaceLaCopia = String.Empty
        Return res
    End Function


#End Region


#Region "Metodos Privados"

    ''' <summary>
    ''' Collects every rule violation in a list instead of stopping at the first, then returns one
    ''' result whose ErrorContent is a multi-line report. The selected folder must be non-empty and
    ''' exist. When the backup option is checked with a non-blank path, that path must pass
    ''' StringRutaValidationRule and must not exist yet, and the two folders must differ.
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult2026

        Dim res As ValidationResult2026 = New ValidationResult2026(False, "Proceso [Validación datos del control] no realizado")

        If IsNothing(Me.ControlOpenFolderBusquedaRecursiva) Then
            res = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [OpenFolder] con valor Null")
            Return res
        End If
        If IsNothing(Me.ControlCopiaDeSeguridad) Then
            res = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [ControlCopiaSeguridad] con valor Null")
            Return res
        End If

        Dim listaProblemas As List(Of String) = New List(Of String)

        'Inicio - Recogo los valores --------------------

        'El siguiente contiene un valor
        Dim dirDPathSeleccionOpenFolder As DirectoryInfo = Nothing
        ' An empty selection adds one problem and leaves dirDPathSeleccionOpenFolder as Nothing,
        ' which skips the same-folder comparison later.
        If Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado.Length = 0 Then
            listaProblemas.Add("ERROR - Regla de negocio, el [Directorio inicial de búsqueda], No puede estar vacía [Empty]")
        Else
            dirDPathSeleccionOpenFolder = New DirectoryInfo(Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)
            'Los siguientes contiene un valor
            If dirDPathSeleccionOpenFolder.Exists = False Then
                listaProblemas.Add("ERROR - Regla de negocio, el [Directorio inicial de búsqueda], SI, Si Tiene que existir en el disco")
            End If
        End If

        Dim dirDPathCopiaSeguridad As DirectoryInfo = Nothing
        ' Comparing a Boolean? with True gives null for a null check state, and If treats that as
        ' False, so a null state skips the backup checks like an unchecked box.
        If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad =
            True _
            AndAlso String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) = False Then

            'Validar la cadena con un string para nombre de fichero con Validator:
            Try
                'Opcion 1 - Con una clase y funcionando ok y mas lógica
                Using r As StringRutaValidationRule = New StringRutaValidationRule
                    ' The rule only checks the text as a path. Only when it passes is a
                    ' DirectoryInfo built and the existence rule applied.
                    Using res1 As ValidationResult2026 = r.Validate(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia,
                                                         CultureInfo.CurrentCulture)
                        If res1.IsValid Then
                            Dim test As DirectoryInfo = New DirectoryInfo(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
                            dirDPathCopiaSeguridad = test
                            'Los siguientes contiene un valor
                            If test.Exists Then
                                ' The backup target must be new. An existing folder is reported,
                                ' but dirDPathCopiaSeguridad is still set, so the same-folder
                                ' check below also runs.
                                listaProblemas.Add("ERROR - Regla de negocio, el [Directorio Copia de seguridad], NO, no Tiene que existir en el disco")
                            End If
                        Else
                            ' A path rejected by the rule adds no problem; the backup field is
                            ' left empty instead.
                            Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = String.Empty
                        End If
                    End Using
                End Using

            Catch ex As Exception
                'Opcion 2 - Usar la clase probada en WPF que es muy ineficiente porque esta zombi. 
                ' Aunque se este usando una interface no debería ser un problema
                ' Pero da problemas al funcionar a pedales
                Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = String.Empty
                ' Any exception from the rule or from DirectoryInfo turns the backup off in the
                ' child rather than adding a problem.
                Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = New Boolean?(False)

            End Try

        End If

        ' Example: selection and backup both point to one existing folder that passes the rule.
        ' The existence rule adds one problem, and if UtilDirectorios.Equals treats the two as the
        ' same, this adds a second, so the report ends with "Encontrados  2".
        If IsNothing(dirDPathSeleccionOpenFolder) = False AndAlso
            IsNothing(dirDPathCopiaSeguridad) = False Then
            If UtilDirectorios.Equals(dirDPathSeleccionOpenFolder, dirDPathCopiaSeguridad) Then
                listaProblemas.Add("ERROR - Regla de negocio, Los directorios [Inicial de búsqueda] y [Directorio Copia de seguridad] deben ser DIFERENTES")
            End If
        End If
        ' Exactly one of the two count checks below is true, so this default is always replaced.
        res = ValidationResult2026.ValidResult 'Reiniciamos la varible por defecto que interpretamos es que son ciertos los valores.

        If listaProblemas.Count = 0 Then

            Dim msgOk As String
            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("Validación Ok.")
                ' {0,-30} pads the label to 30 characters, aligned left, so the bracketed values
                ' line up in the report.
                strWriter.WriteLine("{0,-30} [{1}]", "Check Búsqueda recursiva ", Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas)
                strWriter.WriteLine("{0,-30} [{1}]", "Directorio original Nombre ", Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)

                'Tipo de Forma de hacer la copia
                strWriter.WriteLine("{0,-30} [{1}]", "Check Hacer una copia ", Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad)
                ' With a null check state neither this block nor the next one writes, because both
                ' If and If Not treat null as False.
                If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad Then
                    If String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) Then
                        strWriter.WriteLine("{0,-30} [{1}]", "[PROBLEMA] Directorio copia Nombre ", "No existe ningún valor")
                    Else
                        strWriter.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
                    End If
                End If
                If Not Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad Then
                    If String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) Then
                        strWriter.WriteLine("No se realiza ninguna copia de seguridad")
                        strWriter.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", "No existe ningún valor")
                    Else
                        strWriter.WriteLine("{0}", "Aunque existe un valor en el Directorio copia Nombre, no se usa porque el Check es [False]")
                        strWriter.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
                    End If
                End If

                strWriter.WriteLine("/Eof")
                strWriter.Flush()
                msgOk = strWriter.ToString()
            End Using
            res = New ValidationResult2026(True, msgOk)
        End If

        ' The problem report lists each message in the order found, then the count, and becomes
        ' the ErrorContent of an invalid result.
        If listaProblemas.Count > 0 Then
            'Preparar el mensaje de aviso porque hay fallos:
            Dim msgProblema As String
            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine("----")
                strWriter.WriteLine("PROBLEMAS - PROBLEMAS - En la Validación")

                For Each item As String In listaProblemas
                    strWriter.WriteLine(item)
                Next
                strWriter.WriteLine("Encontrados  {0}", listaProblemas.Count)
                strWriter.WriteLine("/Eof")
                strWriter.Flush()
                msgProblema = strWriter.ToString()
            End Using
            res = New ValidationResult2026(False, msgProblema)
        End If
        Return res
    End Function


    ''' <summary>
    ''' Regla del archivo Xaml
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionGenerarNombreDirectorioParaCopiasSeguridad()
        Dim todoOk As Boolean = True

        Dim res As ValidationResult2026 =
                            New Dll_Infraestructura2026.ValidationResult2026(False, "Proceso no ejecutado")

        ' Missing child controls throw ArgumentNullException here instead of producing a result.
        If IsNothing(Me.ControlOpenFolderBusquedaRecursiva) Then
            Throw New ArgumentNullException("Proceso [AccionGenerarNombreDirectorioParaCopiasSeguridad] Control [OpenFolder] con valor Null")
        End If
        If IsNothing(Me.ControlCopiaDeSeguridad) Then
            Throw New ArgumentNullException("Proceso [AccionGenerarNombreDirectorioParaCopiasSeguridad] Control [ControlCopiaSeguridad] con valor Null")
        End If

        ' A name is only generated when the whole current state validates. Validation may clear a
        ' rejected backup path first, which then lets the next step generate a fresh name.
        res = Me.AuxFuncionValidadora()
        If res.IsValid = False Then
            Return
        End If

        'El siguiente contiene un valor
        Dim recogeDirOpenFolderSeleccionado As String = Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado '
        Dim recogeDirFicheroCopiaSeguridad As String = String.Empty
        'El siguiente contiene o no contiene
        If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad.GetValueOrDefault(False) = True Then
            If Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia.Length = 0 Then
                res = UtilDirectorios.GeneraRutaNuevaParaCopiarElDirectorio(recogeDirOpenFolderSeleccionado)
            Else
                res = New ValidationResult2026(True, Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
            End If
        Else
            Return
        End If

        If res.IsValid = todoOk Then
            ' On success ErrorContent carries the path itself, not an error; the path is written
            ' back and the option is checked. A failed generation clears the whole backup child.
            Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = res.ErrorContent.ToString()
            Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = New Boolean?(True)

        Else
            Me.ControlCopiaDeSeguridad.ZClear()
        End If

    End Sub


    ''' <summary>
    ''' One caretaker per control instance, but it holds no state of its own; every read and write
    ''' goes to the INI store.
    ''' </summary>
    Private ClaseKaretaker As KaretakerEligeDirectorioMasCopiaSeguridadMemento =
        New KaretakerEligeDirectorioMasCopiaSeguridadMemento

    ''' <summary>
    ''' Stores the memento in an IniFileXml store named after the running module's file name without
    ''' extension, under a key equal to this nested class's name. Every instance of the user control
    ''' in the same module therefore reads and writes the same entries, and the last save wins.
    ''' </summary>
    Private Class KaretakerEligeDirectorioMasCopiaSeguridadMemento

        Private Shared Sub AuxKaretakerGuardarMemento(paramAjustesDeFormatoMemento As EligeDirectorioMasCopiaSeguridadMemento)
            ' A null memento is ignored, leaving the stored values as they were.
            If paramAjustesDeFormatoMemento Is Nothing Then
                Exit Sub
            End If
            Try
                Dim nombreSeccionIni As String = System.IO.Path.GetFileNameWithoutExtension(
                    MethodBase.GetCurrentMethod.Module.Name
                  )
                Dim claveIniFichero As String = MethodBase.GetCurrentMethod.DeclaringType.Name
                Using nuevoIni As IIniFile = New IniFileXml(nombreSeccionIni)

                    ' Six values are written under the same key. Their names must match the ones
                    ' read in AuxKaretakerRecuperarMemento, or restored values fall back to
                    ' defaults.
                    nuevoIni.WriteValue(claveIniFichero, "FechaCreacionMemento",
                                        paramAjustesDeFormatoMemento.FechaMemento)
                    nuevoIni.WriteValue(claveIniFichero, "ClaveMemento",
                                        paramAjustesDeFormatoMemento.ClaveMemento)

                    nuevoIni.WriteValue(claveIniFichero, "HacerCopiasDeSeguridad",
                                        paramAjustesDeFormatoMemento.CheckBoxHacerCopiasDeSeguridad)
                    nuevoIni.WriteValue(claveIniFichero, "DirectorioDondeSeHaceLaCopia",
                                        paramAjustesDeFormatoMemento.DirectorioDondeSeHaceLaCopia)


                    nuevoIni.WriteValue(claveIniFichero, "HacerBusquedasRecursivas",
                                        paramAjustesDeFormatoMemento.CheckBoxHacerBusquedasRecursivas)
                    nuevoIni.WriteValue(claveIniFichero, "DirectorioSeleccionado",
                                        paramAjustesDeFormatoMemento.DirectorioSeleccionado)

                    nuevoIni.Flush()
                End Using
            Catch ex As Exception

                ' Any failure is rethrown as a new Exception. Its message is a report with local
                ' time, module, class, method, exception type and message, and the original
                ' exception is kept as InnerException.
                Dim msgError As String
                Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    strWriter.WriteLine("ERROR {0} > {1} > {2}",
                                        MethodBase.GetCurrentMethod.Module.Name,
                                        MethodBase.GetCurrentMethod.DeclaringType.Name,
                                        MethodBase.GetCurrentMethod.Name)
                    strWriter.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                    strWriter.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
                    strWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                    strWriter.WriteLine("Error no previsto.")
                    strWriter.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType Is Nothing Then
                            strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        strWriter.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    strWriter.WriteLine("/ Eof")

                    strWriter.Flush()
                    msgError = strWriter.ToString()
                End Using
                Throw New Exception(msgError, ex)
            End Try

        End Sub

        ''' <summary>
        ''' Missing entries fall back to empty strings and False, so a first run with no saved data
        ''' restores an empty, unchecked state.
        ''' </summary>
        Private Shared Function AuxKaretakerRecuperarMemento() As EligeDirectorioMasCopiaSeguridadMemento
            Try
                Dim nombreSeccionIni As String = System.IO.Path.GetFileNameWithoutExtension(
                    MethodBase.GetCurrentMethod.Module.Name
                  )
                Dim claveIniFichero As String = MethodBase.GetCurrentMethod.DeclaringType.Name

                Dim res As New EligeDirectorioMasCopiaSeguridadMemento
                Using nuevoIni As IIniFile = New IniFileXml(nombreSeccionIni)

                    res.FechaMemento = nuevoIni.GetString(claveIniFichero, "FechaCreacionMemento", String.Empty)
                    res.ClaveMemento = nuevoIni.GetString(claveIniFichero, "ClaveMemento", String.Empty)

                    res.CheckBoxHacerCopiasDeSeguridad = nuevoIni.GetBoolean(claveIniFichero, "HacerCopiasDeSeguridad", False)
                    res.DirectorioDondeSeHaceLaCopia = nuevoIni.GetString(claveIniFichero, "DirectorioDondeSeHaceLaCopia", String.Empty)

                    res.CheckBoxHacerBusquedasRecursivas = nuevoIni.GetBoolean(claveIniFichero, "HacerBusquedasRecursivas", False)
                    res.DirectorioSeleccionado = nuevoIni.GetString(claveIniFichero, "DirectorioSeleccionado", String.Empty)
                End Using
                Return res
            Catch ex As Exception
                ' Read failures are wrapped the same way as write failures. Since the constructor
                ' restores the memento, such an exception propagates out of New.
                Dim msgError As String
                Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    strWriter.WriteLine("ERROR {0} > {1} > {2}",
                                        MethodBase.GetCurrentMethod.Module.Name,
                                        MethodBase.GetCurrentMethod.DeclaringType.Name,
                                        MethodBase.GetCurrentMethod.Name)
                    strWriter.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                    strWriter.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
                    strWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                    strWriter.WriteLine("Error no previsto.")
                    strWriter.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else

                        If ex.GetType Is Nothing Then
                            strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            strWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        strWriter.WriteLine("Message: [{0}]", ex.Message)

                    End If

                    strWriter.WriteLine("/ Eof")

                    strWriter.Flush()
                    msgError = strWriter.ToString()
                End Using
                Throw New Exception(msgError, ex)
            End Try

        End Function


        ''' <summary>
        ''' Nothing is cached: each Get reads the store again, and each Set writes to it at once.
        ''' </summary>
        Public Property UnMemento() As EligeDirectorioMasCopiaSeguridadMemento

            Get
                ' Restore saved state.
                Return AuxKaretakerRecuperarMemento()
            End Get
            Set(value As EligeDirectorioMasCopiaSeguridadMemento)
                ' Save current state.
                AuxKaretakerGuardarMemento(value)

            End Set
        End Property

    End Class


    Public Property Estado As EligeDirectorioMasCopiaSeguridadMemento
        Get
            Dim m As EligeDirectorioMasCopiaSeguridadMemento = New EligeDirectorioMasCopiaSeguridadMemento
            ' ClaveMemento takes the declaring type's name, which for this getter is
            ' UC_OpenFolder2024MasCopiaSeguridad.
            m.ClaveMemento = MethodBase.GetCurrentMethod.DeclaringType.Name

            ' .Value throws InvalidOperationException when a check state is null, so both check
            ' boxes must hold True or False before a memento is saved.
            m.CheckBoxHacerCopiasDeSeguridad = Me.ZCheckBoxHacerCopiasDeSeguridad.Value
            m.DirectorioDondeSeHaceLaCopia = Me.ZDirectorioDondeSeHaceLaCopia

            m.CheckBoxHacerBusquedasRecursivas = Me.ZCheckBoxBusquedasRecursivas.Value
            m.DirectorioSeleccionado = Me.ZDirectorioSeleccionado

            Return m
        End Get
        Set(value As EligeDirectorioMasCopiaSeguridadMemento)
            ' A null memento leaves the control unchanged.
            If value Is Nothing Then
                Exit Property
            End If

            ' Backup values are written before the selected folder. With events enabled, each
            ' write into a child may run the handlers above, which can save and announce
            ' intermediate states.
            Me.ZCheckBoxHacerCopiasDeSeguridad = New Boolean?(value.CheckBoxHacerCopiasDeSeguridad)
            Me.ZDirectorioDondeSeHaceLaCopia = value.DirectorioDondeSeHaceLaCopia

            Me.ZCheckBoxBusquedasRecursivas = New Boolean?(value.CheckBoxHacerBusquedasRecursivas)
            Me.ZDirectorioSeleccionado = value.DirectorioSeleccionado

        End Set
    End Property

    Public Sub CaretakerGuardarMemento()
        ' Called by each enabled child handler, so the store mirrors the latest accepted change.
        ClaseKaretaker.UnMemento = Me.Estado
    End Sub

    Public Sub CaretakerRestaurarMemento()
        ' The constructor calls this while events are off. Calling it later with events on may let
        ' the restored values trigger the handlers, which save again.
        Me.Estado = ClaseKaretaker.UnMemento
    End Sub

#End Region


#Region "MenuFichero"
    ''' <summary>
    ''' Coloca el mismo estado inicial de
    ''' cuando se carga el UC
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZAccionMenuFicheroNew()
        ' Starting anew is the same as clearing both children.
        Me.ZClear()
    End Sub

    ''' <summary>
    ''' Permite listar todos los componentes del control
    ''' </summary>
    Public Sub ZAccionMenuFicheroPrint()
        Throw New NotImplementedException(String.Format("[{0}/{1}]",
                 MethodBase.GetCurrentMethod.DeclaringType.Name,
                 MethodBase.GetCurrentMethod.Name))
    End Sub

#End Region

#Region "MenuEdicion"

    Public Function ZMenuEdicionUndo() As Boolean
        ' Undo and redo, like every edit command below, act on the folder picker only; the backup
        ' child takes no part in them.
        Return Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionUndo
    End Function

    Public Function ZMenuEdicionRedo() As Boolean
        Return Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionRedo
    End Function

    ''' <summary>
    ''' Cuando se le pide que corte, realiza un copiado pero si se pide un pegado 
    ''' Es el cntrol destino de la copia el que decide que hacer con el contenido del clopboard.
    ''' </summary>
    Public Sub ZMenuEdicionCut()
        ' Forwarded unchanged to the folder picker, which decides how the cut is performed.
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionCut()
    End Sub

    Public Sub ZMenuEdicionCopy()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionCopy()
    End Sub

    ''' <summary>
    ''' Copia al clipboard todo el contenido del control (como textBox soporta multilinea)
    ''' </summary>
    Public Sub ZMenuEdicionCopyAll()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionCopyAll()
    End Sub

    Public Sub ZMenuEdicionSelectAll()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionSelectAll()
    End Sub

    Public Sub ZMenuEdicionQuitarSeleccion()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionQuitarSeleccion()
    End Sub


    Public Sub ZMenuEdicionPaste()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionPaste()
    End Sub

    Public Sub ZMenuEdicionDelete()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionDelete()
    End Sub

    Public Sub ZMenuEdicionBuscarEnGoogle()
        ' No text is passed; the folder picker decides what to search for.
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionBuscarEnGoogle()
    End Sub

    Private Sub ZAccionBotonAceptar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]",
                 MethodBase.GetCurrentMethod.DeclaringType.Name,
                 MethodBase.GetCurrentMethod.Name))
    End Sub

    Private Sub ZAccionBotonCancelar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]",
                 MethodBase.GetCurrentMethod.DeclaringType.Name,
                 MethodBase.GetCurrentMethod.Name))
    End Sub

    Private Sub ZAccionBotonTerminar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]",
                 MethodBase.GetCurrentMethod.DeclaringType.Name,
                 MethodBase.GetCurrentMethod.Name))
    End Sub


#End Region

   

End Class
