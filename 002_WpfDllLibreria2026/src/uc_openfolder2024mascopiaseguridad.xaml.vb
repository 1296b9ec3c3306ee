Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.NomFic.ValidationRule
Imports Dll_Infraestructura2026.Util.Numeros

Partial Public Class UC_OpenFolder2024MasCopiaSeguridad


#Region "IProgressToken<PorcentajeRealizadoEventArgs>"


    ''' <summary>
    ''' Copied into the copier's SeEscribeElLog each time AccionCopiaDirectorio starts a copy, so a
    ''' change made during a running copy only affects the next one. The constructor sets it to
    ''' True.
    ''' </summary>
    Public Property SeEscribenFicherosLog As Boolean

    ''' <summary>
    ''' Passed unchanged to the copier when a copy starts. The constructor leaves it as Nothing, so
    ''' a caller that wants progress reports must assign it before calling AccionCopiaDirectorio.
    ''' </summary>
    Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)
    ''' <summary>
    ''' Private source whose token is the initial value of TokenCancelacion. The constructor then
    ''' overwrites TokenCancelacion, so this source's token is only used if a caller assigns it
    ''' back.
    ''' </summary>
    Private ReadOnly SourceCancellationToken As New System.Threading.CancellationTokenSource()
    ''' <summary>
    ''' Read once, when AccionCopiaDirectorio configures the copier. A caller that wants to cancel
    ''' must assign a token from its own source before starting the copy.
    ''' </summary>
    Public Property TokenCancelacion As System.Threading.CancellationToken = SourceCancellationToken.Token

    ''' <summary>
    ''' Gate checked by every child-event handler. It stays False while the constructor builds the
    ''' children and restores the saved state. Restoring sets child properties, and without the gate
    ''' those changes would re-save the memento, regenerate the copy name and raise ZValueChanged
    ''' before the control is ready.
    ''' </summary>
    Private semaforoEjecutarEventos As Boolean


#End Region 'IProgressToken<PorcentajeRealizadoEventArgs>

#Region "Eventos"


    ' Declare the routed event
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent(
                                                "ZValueChanged",
                                                RoutingStrategy.Bubble,
                                   GetType(RoutedEventHandler),
                                   GetType(UC_OpenFolder2024MasCopiaSeguridad))

    ' Provide CLR accessors for the event
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            ' Handlers go into WPF's routed-event store for this element. They therefore receive
            ' ZValueChanged both when this control raises it and when it bubbles up from a
            ' descendant that raises the same routed event.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            ' Removal must pass the same delegate instance that was added, or the handler stays
            ' registered.
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ' This method raises the ZValueChanged event
    Protected Sub OnValueChanged()
        ' Me is the event source, and the event bubbles from here through the visual tree to the
        ' containers that subscribed through ZValueChanged.
        MyBase.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' The source folder changed, so the steps run in order. First a backup name is derived from
    ''' the new folder. Then the state is persisted, so that the generated name is saved too. Only
    ''' then are listeners notified, so they read the final values.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZValueChanged
        ' False only during construction, while the memento is being restored.
        If Me.semaforoEjecutarEventos = True Then
            Me.AccionGenerarNombreDirectorioParaCopiasSeguridad()
            Me.CaretakerGuardarMemento()
            Me.OnValueChanged()
        End If
    End Sub

    ''' <summary>
    ''' Toggling recursive search does not affect the backup path, so no name is generated here. The
    ''' change is only persisted and announced.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZChecked(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZChecked
        If Me.semaforoEjecutarEventos = True Then
            Me.CaretakerGuardarMemento()
            Me.OnValueChanged()
        End If


        ' Marks the child's routed event as handled, so ordinary handlers further up the tree do
        ' not receive it. Containers get the change through this control's ZValueChanged instead.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Mirror of the checked case: the state is persisted and listeners are notified.
    ''' </summary>
    Private Sub ControlOpenFolderBusquedaRecursiva_ZUnChecked(sender As Object, e As RoutedEventArgs) Handles ControlOpenFolderBusquedaRecursiva.ZUnChecked
        If Me.semaforoEjecutarEventos = True Then
            Me.CaretakerGuardarMemento()
            Me.OnValueChanged()
        End If

        e.Handled = True
    End Sub
    ''' <summary>
    ''' Checking the backup box may need a destination.
    ''' AccionGenerarNombreDirectorioParaCopiasSeguridad fills one in automatically when the path is
    ''' empty and validation passes, before the state is saved.
    ''' </summary>
    Private Sub ControlCopiaDeSeguridad_ZChecked(sender As Object, e As RoutedEventArgs) Handles ControlCopiaDeSeguridad.ZChecked
        If Me.semaforoEjecutarEventos = True Then
            Me.AccionGenerarNombreDirectorioParaCopiasSeguridad()
            Me.CaretakerGuardarMemento()
            Me.OnValueChanged()
        End If

        ' Stops the child's routed event here, for the same reason as in the other checkbox
        ' handlers.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Unchecking clears the destination before saving. The persisted memento then holds an
    ''' unchecked box with an empty path, and a later check generates a fresh name.
    ''' </summary>
    Private Sub ControlCopiaDeSeguridad_ZUnChecked(sender As Object, e As RoutedEventArgs) Handles ControlCopiaDeSeguridad.ZUnChecked
        If Me.semaforoEjecutarEventos = True Then
            Me.ZDirectorioDondeSeHaceLaCopia = String.Empty
            Me.CaretakerGuardarMemento()
            Me.OnValueChanged()
        End If

        e.Handled = True
    End Sub

#End Region 'Eventos

#Region "I String del control"

    ''' <summary>
    ''' Visibilidad del CheckBox <see cref="UC_CopiaDeSeguridad">Hacer copia de seguridad</see>
    ''' </summary>
    Public Property ZCheckBoxHacerCopiasDeSeguridadVisibility As Visibility
        Get
            ' Forwards straight to the backup child, so the value lives only there and is not
            ' stored by this control.
            Return Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridadVisibility
        End Get
        Set(value As Visibility)
            Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridadVisibility = value
        End Set
    End Property


    ''' <summary>
    ''' Visibilidad del CheckBox <see cref="UC_OpenFolder2024BuscaRecursivamente">Búsquedas recursivas</see>
    ''' </summary>
    Public Property ZCheckBoxBusquedasRecursivasDeDirectoriosVisibility As Visibility
        Get
            ' Forwards to the folder child, so hiding the recursive checkbox does not change its
            ' checked value.
            Return Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivasDeDirectoriosVisibility
        End Get
        Set(value As Visibility)
            Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivasDeDirectoriosVisibility = value
        End Set
    End Property


    ''' <summary>
    ''' Directorio seleccionado [String]
    ''' </summary> 
    Public Property ZDirectorioSeleccionadoString As String
        Get
            ' The child is Nothing only before InitializeComponent has created it. In that case
            ' Nothing is returned, which differs from the empty string returned for a blank path.
            If Me.ControlOpenFolderBusquedaRecursiva Is Nothing Then
                Return Nothing
            End If

            ' A whitespace-only path such as "   " is normalised to String.Empty, so callers only
            ' need to test for empty.
            If String.IsNullOrWhiteSpace(Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado) Then
                Return String.Empty
            Else
                Return Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado
            End If
        End Get
        Set(value As String)
            Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado = value

        End Set
    End Property

    ''' <summary>
    ''' Directorio seleccionado [DirectoryInfo]
    ''' </summary> 
    Public ReadOnly Property ZDirectorioSeleccionadoDI As DirectoryInfo
        Get
            ' Built from the normalised string. Blank gives Nothing; any other text gives a
            ' DirectoryInfo even if the folder does not exist on disk.
            If String.IsNullOrWhiteSpace(Me.ZDirectorioSeleccionadoString) Then
                Return Nothing
            Else
                Return New DirectoryInfo(Me.ZDirectorioSeleccionadoString)
            End If
        End Get
    End Property

    ''' <summary>
    ''' ¿Busquedas recursivas si/no?
    ''' </summary> 
    Public Property ZCheckBoxBusquedasRecursivas As Boolean?
        Get

            ' Nullable because the child exposes a three-state value. The memento and the
            ' validation report store it as it is.
            Return Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas

        End Get
        Set(value As Boolean?)

            Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas = value

        End Set
    End Property

    ''' <summary>
    ''' Directorio donde se va a copiar el directorio original
    ''' </summary> 
    Public Property ZDirectorioDondeSeHaceLaCopia As String
        Get
            ' The backup destination lives only in the backup child. Validation and automatic name
            ' generation may overwrite it through the child.
            Return Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia

        End Get
        Set(value As String)
            Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = value

        End Set
    End Property
    ''' <summary>
    ''' ¿Hacer una copia del directorio original?
    ''' </summary> 
    Public Property ZCheckBoxHacerCopiasDeSeguridad As Boolean?
        Get

            ' Nullable value from the backup child. The comparisons with True and False elsewhere
            ' treat Nothing as neither, so an indeterminate box skips both branches.
            Return Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad

        End Get
        Set(value As Boolean?)

            Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = value

        End Set
    End Property


#End Region 'auxiliares de UserControl

    ''' <summary>
    ''' The order matters. Events are disabled first, then the children are created, then defaults
    ''' are set. The saved state is restored only after that, and events are re-enabled last. If
    ''' reading the saved state fails, the wrapped exception from the caretaker propagates out of
    ''' the constructor.
    ''' </summary>
    Public Sub New()
        Me.semaforoEjecutarEventos = False

        InitializeComponent()

        Me.SeEscribenFicherosLog = True
        Me.Progress = Nothing
        Me.TokenCancelacion = Nothing

        Me.CaretakerRestaurarMemento()
        Me.semaforoEjecutarEventos = True
    End Sub

    ''' <summary>
    ''' Clears both children but saves no memento itself. Persistence happens only if the children
    ''' raise events while the gate is open.
    ''' </summary>
    Public Sub ZClear()
        Me.ControlOpenFolderBusquedaRecursiva.ZClear()
        Me.ControlCopiaDeSeguridad.ZClear()
    End Sub


#Region "IValidationResult2026"

    ''' <summary>
    ''' Resultado de la validación <see cref="ValidationResult2026">ValidationResult2026</see>
    ''' </summary>
    Public Property ResultadoValidacion As ValidationResult2026 = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

    ''' <summary>
    ''' Stores the result as well as returning it, so IsValid reflects the last Validate call. Other
    ''' methods call AuxFuncionValidadora directly and do not update it.
    ''' </summary>
    Public Function Validate() As ValidationResult2026
        Me.ResultadoValidacion = Me.AuxFuncionValidadora()
        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Propiedad ReadOnly que registra el estado de la clase con <see cref="ResultadoValidacion">ResultadoValidacion</see>
    ''' </summary>
    ''' <returns>
    ''' Por defecto False, pero si el proceso [<see cref="Validate">Validate</see>] es Ok devuelve un [True]
    ''' </returns> 
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Before the first Validate call, the initial invalid result makes this False.
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return Me.ResultadoValidacion.IsValid
            End If
        End Get
    End Property

#End Region 'IValidationResult2026

#Region "Aux Validate -Rutinas grandes separadas"

    ''' <summary>
    ''' Mirar [Validate]
    ''' </summary> 
    Private Function AuxFuncionValidadora() As ValidationResult2026
        ' Default returned only if no later branch replaces it. In practice one of the two final
        ' branches always does.
        Dim ResultadoDevolver As New ValidationResult2026(False, "Proceso [Validación datos del control] no realizado")

        'Controles con valor Nothing
        If Me.ControlOpenFolderBusquedaRecursiva Is Nothing Then
            ' A missing child yields an invalid result instead of an exception. This lets callers
            ' show the message like any other validation failure.
            ResultadoDevolver = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [OpenFolder] con valor Null")
            Return ResultadoDevolver

        End If

        If Me.ControlCopiaDeSeguridad Is Nothing Then
            ResultadoDevolver = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [ControlCopiaSeguridad] con valor Null")
            Return ResultadoDevolver

        End If

        'Validación de los datos
        Dim ListOErrores As New System.Collections.Generic.List(Of String)

        ' Stays Nothing when the source path is empty. The later directory comparison uses that.
        Dim Directorio As DirectoryInfo = Nothing
        'Comprobación de No vacio en Directorio 
        If Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado.Length = 0 Then
            ' Rule 1: the source folder is mandatory.
            ListOErrores.Add("ERROR - Regla de negocio, el [Directorio inicial de búsqueda], No puede estar vacía [Empty]")
        Else
            'Comprobación de No existe Directorio en el disco.
            Directorio = New DirectoryInfo(Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)

            If Directorio.Exists = False Then
                ' Rule 2: a non-empty source must exist on disk.
                ListOErrores.Add("ERROR - Regla de negocio, el [Directorio inicial de búsqueda], SI, Si Tiene que existir en el disco")
            End If
        End If


        Dim ElDirectorioCopiaDI As DirectoryInfo = Nothing
        ' Destination rules apply only when the box is exactly True. False or Nothing skips them.
        If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True Then
            'Comprobación de Valido pero la ruta si Existe Directorio en el disco.
            If String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) = False Then
                Try
                    ' The path-syntax rule is checked first. Only a syntactically valid path is
                    ' tested against the disk.
                    Using MiValidadorDeRuta As New StringRutaValidationRule()
                        Using resultado As ValidationResult2026 = MiValidadorDeRuta.Validate(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia, Globalization.CultureInfo.CurrentCulture)
                            If resultado.IsValid = True Then
                                'construimos el objeto DirectoryInfo para buscar el directorio.
                                If New DirectoryInfo(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia).Exists = True Then
                                    ' Rule 3: the destination must not exist yet, so the copy
                                    ' creates it fresh. After a successful copy the same path
                                    ' would fail this rule.
                                    ListOErrores.Add("ERROR - Regla de negocio, el [Directorio Copia de seguridad], NO, no Tiene que existir en el disco")
                                End If

                            Else
                                ' A syntactically invalid destination is not reported as an error.
                                ' It is silently cleared, so validation can still pass and the
                                ' name generator later sees an empty path and builds a new one.
                                Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = String.Empty
                            End If
                        End Using
                    End Using
                Catch ex As Exception
                    ' Any exception from the path rule or the disk check clears the destination
                    ' and unchecks the box, instead of failing the validation.
                    Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = String.Empty
                    Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = False

                End Try


            End If
        End If

        If Directorio IsNot Nothing OrElse ElDirectorioCopiaDI IsNot Nothing Then
            ' UtilDirectorios.Equals receives the two DirectoryInfo variables as they stand here.
            ' A True result adds the rule that source and copy must be different directories.
            If UtilDirectorios.Equals(Directorio, ElDirectorioCopiaDI) = True Then
                ListOErrores.Add("ERROR - Regla de negocio, Los directorios [Inicial de búsqueda] y [Directorio Copia de seguridad] deben ser DIFERENTES")
            End If
        End If

        ' Placeholder only. Exactly one of the two blocks below replaces it, depending on whether
        ' any error was collected.
        ResultadoDevolver = ValidationResult2026.ValidResult
        If ListOErrores.Count = 0 Then
            'Validación correcta, todas las validaciones se han llevado a cabo
            Dim DatosOk As String
            ' On success the report text is carried in ErrorContent of a valid result. For
            ' example, "{0,-30} [{1}]" pads "Check Hacer una copia " with spaces to 30 characters
            ' and then appends " [True]".
            Using mensajes As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                mensajes.WriteLine("----")
                mensajes.WriteLine("Validación Ok.")
                mensajes.WriteLine("{0,-30} [{1}]", "Check Búsqueda recursiva ", Me.ControlOpenFolderBusquedaRecursiva.ZCheckBoxBusquedasRecursivas)
                mensajes.WriteLine("{0,-30} [{1}]", "Directorio original Nombre ", Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)

                mensajes.WriteLine("{0,-30} [{1}]", "Check Hacer una copia ", Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad)
                ' Notes the odd case of a checked box with no destination. Because of the silent
                ' clearing above, this can pass validation and appear in the report as a problem.
                If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True Then
                    If String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) = True Then
                        mensajes.WriteLine("{0,-30} [{1}]", "[PROBLEMA] Directorio copia Nombre ", "No existe ningún valor")
                    Else
                        mensajes.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
                    End If
                End If
                ' With the box off, any leftover destination is listed but marked as unused.
                If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = False Then
                    If String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) = True Then
                        mensajes.WriteLine("No se realiza ninguna copia de seguridad")
                        mensajes.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", "No existe ningún valor")
                    Else
                        mensajes.WriteLine("{0}", "Aunque existe un valor en el Directorio copia Nombre, no se usa porque el Check es [False]")
                        mensajes.WriteLine("{0,-30} [{1}]", "Directorio copia Nombre ", Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)

                    End If
                End If

                mensajes.WriteLine("/Eof")
                mensajes.Flush()
                DatosOk = mensajes.ToString
            End Using

            ResultadoDevolver = New ValidationResult2026(True, DatosOk)
        End If

        ' The error report lists each rule message and then the count. For example, an empty
        ' source alone gives one line and "Encontrados  1".
        If ListOErrores.Count > 0 Then
            'Errores
            Dim MsgListaError As String
            Using erroresDetectados As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                erroresDetectados.WriteLine("----")
                erroresDetectados.WriteLine("PROBLEMAS - PROBLEMAS - En la Validación")
                For Each item As String In ListOErrores
                    erroresDetectados.WriteLine(item)
                Next
                erroresDetectados.WriteLine("Encontrados  {0}", ListOErrores.Count)
                erroresDetectados.WriteLine("/Eof")
                erroresDetectados.Flush()
                MsgListaError = erroresDetectados.ToString
            End Using

            ResultadoDevolver = New ValidationResult2026(False, MsgListaError)
        End If

        Return ResultadoDevolver

    End Function


#End Region 'Aux Validate - Rutinas grandes separadas

#Region "Funciones/Acciones/Test Genéricas del control"

    ''' <summary>
    ''' Derives a backup destination only when the current data validates and the backup box is on.
    ''' Otherwise it leaves the destination untouched or, if name generation fails, clears the
    ''' backup child.
    ''' </summary>
    Private Sub AccionGenerarNombreDirectorioParaCopiasSeguridad()
        Dim ResultadoOk As Boolean = True
        Dim ResultadoValidacion = New ValidationResult2026(False, "Proceso no ejecutado")

        'Controles con valor Nothing
        If Me.ControlOpenFolderBusquedaRecursiva Is Nothing Then
            ' Unlike the validator, this throws. The event handlers that call it let the exception
            ' propagate.
            Throw New ArgumentNullException("Proceso [AccionGenerarNombreDirectorioParaCopiasSeguridad] Control [OpenFolder] con valor Null")

        End If
        If Me.ControlCopiaDeSeguridad Is Nothing Then
                Throw New ArgumentNullException("Proceso [AccionGenerarNombreDirectorioParaCopiasSeguridad] Control [ControlCopiaSeguridad] con valor Null")

        End If


        'Validación de todos los datos antes de cambiar el que existía [NO TOCAR ORDEN]
        ResultadoValidacion = Me.AuxFuncionValidadora()
        If ResultadoValidacion.IsValid = False Then
            Exit Sub

        End If

        'Con todos lo datos validados hacemos el paso.
        Dim DirectorioSeleccionado As String = Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado

        Dim DirectorioCopias As String = String.Empty


        If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True Then

            ' An empty destination triggers generation. GeneraRutaNuevaParaCopiarElDirectorio
            ' returns the new path inside ErrorContent of its result, which is read back below.
            If Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia.Length = 0 Then
                'si pulsa la opción del CheckBox y no hay un nombre, se genera de forma automática.
                'Por construcción sabemos que viene de un directorio existente en el disco.
                ResultadoValidacion = UtilDirectorios.GeneraRutaNuevaParaCopiarElDirectorio(DirectorioSeleccionado)

            Else
                'Este caso no debe pasar nunca porque lo valida la función auxiliar
                'pero por si acaso y como es obligatorio recuperar el directorio para copiar
                ResultadoValidacion = New ValidationResult2026(True, Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
            End If
        Else
            ' Backup box off or indeterminate: nothing to derive.
            Exit Sub
        End If
        ResultadoOk = ResultadoValidacion.IsValid

        If ResultadoOk = True Then
            ' ErrorContent carries the path here, not an error message. The checkbox is set to
            ' True again along with it.
            Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia = ResultadoValidacion.ErrorContent.ToString
            Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = True
        Else

            ' Generation failed, so the whole backup child is reset instead of keeping a possibly
            ' stale destination.
            Me.ControlCopiaDeSeguridad.ZClear()

        End If

    End Sub





#End Region 'Funciones/Acciones/Test Genéricas del control

#Region "IEjecutorTask"

    ''' <summary>
    ''' Holds the copier for the current run so the polling loop can read its TaskStatus and result.
    ''' Each call replaces it.
    ''' </summary>
    Private WithEvents ObjCopiador As CopiarDirectorioCQS

    Private disposedValue As Boolean

    ''' <summary>
    ''' Runs a full copy of the source folder to the destination and reports the outcome as a
    ''' ValidationResult2026 instead of throwing. Validation failures, a missing child, an unchecked
    ''' box, completion, fault and cancellation all come back through the result.
    ''' </summary>
    Public Async Function AccionCopiaDirectorio() As Task(Of ValidationResult2026)
        Dim ResultadoDevolver As New ValidationResult2026(False, "Proceso no ejecutado")

        'Controles con valor Nothing
        If Me.ControlOpenFolderBusquedaRecursiva Is Nothing Then
            ResultadoDevolver = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [OpenFolder] con valor Null")
            Return ResultadoDevolver
        End If

        If Me.ControlCopiaDeSeguridad Is Nothing Then
            ResultadoDevolver = New ValidationResult2026(False, "Proceso [Validación datos del control] Control [ControlCopiaSeguridad] con valor Null")
            Return ResultadoDevolver
        End If

        Dim ResultadoOk As Boolean = True

        ' Validation is repeated here, so a destination that appeared on disk since the user chose
        ' it is rejected before any copying.
        ResultadoDevolver = Me.AuxFuncionValidadora()
        If ResultadoDevolver.IsValid = False Then
            ResultadoOk = False
        End If

        If ResultadoOk = True Then
            ' Valid data is not enough: the backup box must also be on, or no copy is attempted.
            If Me.ControlCopiaDeSeguridad.ZCheckBoxHacerCopiasDeSeguridad = False Then
                ResultadoDevolver = New ValidationResult2026(False, "Proceso [CopiaDirectorio] No se ejecuta porque el check esta desactivado")
                ResultadoOk = False
            End If
        End If

        If ResultadoOk = True AndAlso String.IsNullOrWhiteSpace(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia) = True Then
            ResultadoDevolver = New ValidationResult2026(False, "Proceso [CopiaDirectorio] No se ejecuta porque el [Directorio Copia de seguridad] esta vacío")
            ResultadoOk = False
        End If

        If ResultadoOk = True Then
            Me.ObjCopiador = CopiarDirectorioCQS.CreateNew()
            Me.ObjCopiador.ValorEntradaDirectorioOriginalDI = New DirectoryInfo(Me.ControlOpenFolderBusquedaRecursiva.ZDirectorioSeleccionado)
            Me.ObjCopiador.ValorEntradaDirectorioDestinoDI = New DirectoryInfo(Me.ControlCopiaDeSeguridad.ZDirectorioDondeSeHaceLaCopia)
            ' CopiaRecursiva selects a full copy. The copier's other modes are not used by this control.
            Me.ObjCopiador.ValorEntradaFormaDeHacerlaCopiaE = CopiarDirectorioCQS.FormaDeHacerlaCopiaE.CopiaRecursiva
            Me.ObjCopiador.SeEscribeElLog = Me.SeEscribenFicherosLog
            Me.ObjCopiador.Progress = Me.Progress
            Me.ObjCopiador.TokenCancelacion = Me.TokenCancelacion
            ' Starts the work on the copier's side. Its status is then observed through TaskStatus
            ' instead of being awaited directly.
            Me.ObjCopiador.Execute()

            ' Polls the copier's TaskStatus on a pool thread until it reaches one of the three
            ' final states. The UI thread is free while awaiting, and ResultadoDevolver is set
            ' inside the lambda before the await returns.
            Await Task.Run(Sub()
                               Dim Terminado As Boolean = False
                               Do
                                   Select Case Me.ObjCopiador.TaskStatus
                                       Case TaskStatus.RanToCompletion
                                           Dim MensajeOk As String
                                           ' In each final state, the copier's own message is
                                           ' preferred. A fixed default is used only when
                                           ' ErrorContent is Nothing or blank.
                                           If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString) Then
                                               MensajeOk = "[CopiaDirectorio] Proceso  Ok"
                                           Else
                                               MensajeOk = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString
                                           End If
                                           ResultadoDevolver = New ValidationResult2026(True, MensajeOk)
                                           Terminado = True

                                       Case TaskStatus.Faulted
                                           Dim MensajeError As String
                                           If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString) Then
                                               MensajeError = "[CopiaDirectorio] Excepción no controlada, El problema no esta descrito"
                                           Else
                                               MensajeError = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString
                                           End If
                                           ResultadoDevolver = New ValidationResult2026(False, MensajeError)
                                           Terminado = True

                                       Case TaskStatus.Canceled
                                           Dim MensajeCancelado As String
                                           If Me.ObjCopiador.ResultadoValidacion.ErrorContent Is Nothing OrElse String.IsNullOrWhiteSpace(Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString) Then
                                               MensajeCancelado = "[CopiaDirectorio] El usuario ha cancelado la operación y no se describe el motivo"
                                           Else
                                               MensajeCancelado = Me.ObjCopiador.ResultadoValidacion.ErrorContent.ToString
                                           End If
                                           ResultadoDevolver = New ValidationResult2026(False, MensajeCancelado)
                                           Terminado = True
                                   End Select
                               Loop While Terminado = False
                           End Sub)
        End If

        ' Runs on every path, including failed validation. The box is unchecked and the
        ' destination cleared, so the next copy needs a new destination. The one just used now
        ' exists and would fail the must-not-exist rule.
        Me.ZCheckBoxHacerCopiasDeSeguridad = False
        Me.ZDirectorioDondeSeHaceLaCopia = String.Empty

        Return ResultadoDevolver
    End Function

#End Region 'IEjecutorTask

#Region "MementoDelControl"

    'Devuelve o establece un valor que indica el estado del objeto
    Public Property Estado As EligeDirectorioMasCopiaSeguridadMemento
        Get
            ' A snapshot of the four user choices. ClaveMemento comes from the declaring type of
            ' this getter, which is this control's class name.
            Dim UnMemento As New EligeDirectorioMasCopiaSeguridadMemento With {
                .ClaveMemento = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                .CheckBoxHacerCopiasDeSeguridad = Me.ZCheckBoxHacerCopiasDeSeguridad,
                .DirectorioDondeSeHaceLaCopia = Me.ZDirectorioDondeSeHaceLaCopia,
                .CheckBoxHacerBusquedasRecursivas = Me.ZCheckBoxBusquedasRecursivas,
                .DirectorioSeleccionado = Me.ZDirectorioSeleccionadoString
                }

            Return UnMemento
        End Get
        Set(value As EligeDirectorioMasCopiaSeguridadMemento)
            ' A Nothing memento is ignored and the current values are kept. Each assignment goes
            ' through the child properties, so children may raise their change events.
            If value IsNot Nothing Then
                Me.ZCheckBoxHacerCopiasDeSeguridad = value.CheckBoxHacerCopiasDeSeguridad
                Me.ZDirectorioDondeSeHaceLaCopia = value.DirectorioDondeSeHaceLaCopia

                Me.ZCheckBoxBusquedasRecursivas = value.CheckBoxHacerBusquedasRecursivas
                Me.ZDirectorioSeleccionadoString = value.DirectorioSeleccionado


            End If
        End Set
    End Property

    'Guarda el estado del objeto en el array de historial
    Public Sub CaretakerGuardarMemento()
        ' Every save writes the shared settings store at once. There is no in-memory history, so
        ' only the latest state survives.
        Me.ClaseKaretaker.UnMemento = Me.Estado
    End Sub

    'Restaura el estado del objeto desde el array de historial.
    Public Sub CaretakerRestaurarMemento()
        ' Reads the settings store and pushes its values into the children. It is called from the
        ' constructor while the event gate is closed.
        Me.Estado = Me.ClaseKaretaker.UnMemento
    End Sub

    ''' <summary>
    ''' Stateless wrapper. All its work is done by shared methods, so every instance of this control
    ''' reads and writes the same stored section.
    ''' </summary>
    Private ClaseKaretaker As New KaretakerEligeDirectorioMasCopiaSeguridadMemento

    Private Class KaretakerEligeDirectorioMasCopiaSeguridadMemento

        ''' <summary>
        ''' The getter reads from the store and the setter writes to it on every access, so two
        ''' reads may return different objects.
        ''' </summary>
        Public Property UnMemento As EligeDirectorioMasCopiaSeguridadMemento
            Get
                Return AuxKaretakerRecuperarMemento()
            End Get
            Set(value As EligeDirectorioMasCopiaSeguridadMemento)
                AuxKaretakerGuardarMemento(value)
            End Set
        End Property


        ''' <summary>
        ''' A Nothing memento is skipped silently and nothing is written.
        ''' </summary>
        Private Shared Sub AuxKaretakerGuardarMemento(paramAjustesDeFormatoMemento As EligeDirectorioMasCopiaSeguridadMemento)
            If paramAjustesDeFormatoMemento IsNot Nothing Then
                Try
                    ' The store name is the running module's file name without its extension, for
                    ' example "MyLib.dll" gives "MyLib". The section is the nested caretaker class
                    ' name, so it is the same for every instance.
                    Dim ICharset As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Dim ISection As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

                    Using ObjIni As IIniFile = New IniFileXml(ICharset)
                        ' Some keys are literal strings, such as "HacerCopiasDeSeguridad". Others
                        ' come from NameOf. The reader must use exactly the same keys, or values
                        ' are not found and revert to defaults.
                        ObjIni.WriteValue(ISection, "FechaCreacionMemento", paramAjustesDeFormatoMemento.FechaMemento)
                        ObjIni.WriteValue(ISection, NameOf(paramAjustesDeFormatoMemento.ClaveMemento), paramAjustesDeFormatoMemento.ClaveMemento)

                        ObjIni.WriteValue(ISection, "HacerCopiasDeSeguridad", paramAjustesDeFormatoMemento.CheckBoxHacerCopiasDeSeguridad)
                        ObjIni.WriteValue(ISection, NameOf(paramAjustesDeFormatoMemento.DirectorioDondeSeHaceLaCopia), paramAjustesDeFormatoMemento.DirectorioDondeSeHaceLaCopia)

                        ObjIni.WriteValue(ISection, "HacerBusquedasRecursivas", paramAjustesDeFormatoMemento.CheckBoxHacerBusquedasRecursivas)
                        ObjIni.WriteValue(ISection, NameOf(paramAjustesDeFormatoMemento.DirectorioSeleccionado), paramAjustesDeFormatoMemento.DirectorioSeleccionado)

                        ' Flushed before the Using block disposes the store, so the values are
                        ' written out even if later code fails.
                        ObjIni.Flush()
                    End Using

                Catch ex As Exception
                    Dim MensajeError As String
                    Using mensajes As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                        mensajes.WriteLine("----")
                        mensajes.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                        mensajes.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                        mensajes.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                        mensajes.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        mensajes.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                        mensajes.WriteLine("Error no previsto.")
                        mensajes.WriteLine("Mensaje de error del sistema:")

                        If ex Is Nothing Then
                            mensajes.WriteLine("Problema, el valor de la excepción recibida es Null")

                        Else
                            If ex.GetType Is Nothing Then
                                mensajes.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                mensajes.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                            End If
                            mensajes.WriteLine("Message: [{0}]", ex.Message)

                        End If
                        mensajes.WriteLine("/ Eof")
                        mensajes.Flush()
                        MensajeError = mensajes.ToString
                    End Using
                    ' Any write failure is rethrown as a new Exception with a formatted report and
                    ' the original exception as InnerException. It propagates through
                    ' CaretakerGuardarMemento into the event handlers.
                    Throw New Exception(MensajeError, ex)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Always returns a new memento. Missing keys fall back to empty strings and False, so a
        ''' first run yields an empty folder, no recursion and no backup.
        ''' </summary>
        Private Shared Function AuxKaretakerRecuperarMemento() As EligeDirectorioMasCopiaSeguridadMemento

            Try
                Dim ICharset As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Dim ISection As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
                Dim UnMemento As New EligeDirectorioMasCopiaSeguridadMemento

                Using ObjIni As IIniFile = New IniFileXml(ICharset)

                    UnMemento.FechaMemento = ObjIni.GetString(ISection, "FechaCreacionMemento", String.Empty)
                    UnMemento.ClaveMemento = ObjIni.GetString(ISection, NameOf(UnMemento.ClaveMemento), String.Empty)

                    ' Booleans come back as False when absent. The nullable checkbox properties
                    ' therefore never receive Nothing from a restore.
                    UnMemento.CheckBoxHacerCopiasDeSeguridad = ObjIni.GetBoolean(ISection, "HacerCopiasDeSeguridad", False)

                    UnMemento.DirectorioDondeSeHaceLaCopia = ObjIni.GetString(ISection, NameOf(UnMemento.DirectorioDondeSeHaceLaCopia), String.Empty)

                    UnMemento.CheckBoxHacerBusquedasRecursivas = ObjIni.GetBoolean(ISection, "HacerBusquedasRecursivas", False)

                    UnMemento.DirectorioSeleccionado = ObjIni.GetString(ISection, NameOf(UnMemento.DirectorioSeleccionado), String.Empty)

                End Using

                Return UnMemento

            Catch ex As Exception
                Dim MensajeError As String
                Using mensajes As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                    mensajes.WriteLine("----")
                    mensajes.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                    mensajes.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    mensajes.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                    mensajes.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    mensajes.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                    mensajes.WriteLine("Error no previsto.")
                    mensajes.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        mensajes.WriteLine("Problema, el valor de la excepción recibida es Null")

                    Else
                        If ex.GetType Is Nothing Then
                            mensajes.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            mensajes.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        mensajes.WriteLine("Message: [{0}]", ex.Message)

                    End If
                    mensajes.WriteLine("/ Eof")
                    mensajes.Flush()
                    MensajeError = mensajes.ToString
                End Using
                ' Read failures are wrapped the same way as write failures. When called from the
                ' constructor, the control cannot be created.
                Throw New Exception(MensajeError, ex)
            End Try

        End Function

    End Class

#End Region 'MementoDelControl

#Region "Menús y botones"

    ''' <summary>
    ''' Clears both children but does not save the memento directly.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew()
        Me.ZClear()
    End Sub

    Public Sub ZAccionMenuFicheroPrint()
        Throw New NotImplementedException(String.Format("[{0}/{1}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name))
    End Sub

    ''' <summary>
    ''' Undo and the edit commands below act only on the folder child. The backup destination field
    ''' is not affected by them.
    ''' </summary>
    Public Function ZMenuEdicionUndo() As Boolean
        Return Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionUndo()
    End Function

    ''' <summary>
    ''' Returns whatever the folder child reports for redo, unchanged.
    ''' </summary>
    Public Function ZMenuEdicionRedo() As Boolean
        Return Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionRedo()
    End Function

    Public Sub ZMenuEdicionCut()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionCut()
    End Sub

    Public Sub ZMenuEdicionCopy()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionCopy()
    End Sub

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

    ''' <summary>
    ''' Forwarded to the folder child like the other edit commands.
    ''' </summary>
    Public Sub ZMenuEdicionBuscarEnGoogle()
        Me.ControlOpenFolderBusquedaRecursiva.ZMenuEdicionBuscarEnGoogle()
    End Sub

    Private Sub ZAccionBotonAceptar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name))
    End Sub

    Private Sub ZAccionBotonCancelar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name))
    End Sub

    Private Sub ZAccionBotonTerminar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException(String.Format("[{0}/{1}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name))
    End Sub

#End Region 'Menús y botones

End Class
