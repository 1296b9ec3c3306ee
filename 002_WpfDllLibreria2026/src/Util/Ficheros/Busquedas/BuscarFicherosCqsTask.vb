' Lists and filters the files beneath a start directory. A run first executes a
' BuscarDirectoriosCqsTask with the same options, start directory, progress sink and token to get
' the directory list. It then takes each directory's files and checks each path with
' NombreFicheroStringValidationRule. Accepted files go, as FileInfo, into an observable
' collection, and every file is counted as treated, accepted or rejected. Execute runs
' CargarFicheros on the calling thread, which drives the base class state (TaskStatus, IsBusy,
' validation result) and writes either a real or a null log according to SeEscribeElLog.
' OpcionesDeBusqueda and DirectorioInicialDeBusquedaDI must be set before Execute; results are
' read afterwards from ColeccionFicherosObservableFI, ListaFicherosOfFileInfo, Contadores and
' ToInforme.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Ficheros
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Rutas
Imports Dll_Infraestructura2026.Util.Task

Namespace Util.Ficheros.Busquedas
''' <summary>
''' TaskStatus, IsBusy, Progress, TokenCancelacion, SetResultadoValidacion, IsDisposed and the
''' campoPorcentaje fields all come from VariablesTaskBase; this class only sets them in the order a
''' run needs.
''' </summary>
Public Class BuscarFicherosCqsTask
    Inherits VariablesTaskBase
    Implements Dll_Infraestructura2026.Util.Interfaces.ICommandSencilla

#Region "Campos, Propiedades, Eventos "
    ' ----------------------------------------------------------------------
    '           CAMPOS
    ' ----------------------------------------------------------------------
    Protected campoObservableCollectionFicherosEncontradosFI As New System.Collections.ObjectModel.ObservableCollection(Of FileInfo)

    ''' <summary>
    ''' Replaced at the start of every run once the first cancellation check has passed, closed in
    ''' the Finally block, and disposed in Dispose.
    ''' </summary>
    Private log As ILogSencillo2020

    ' ----------------------------------------------------------------------
    '           PROPIEDADES
    ' ----------------------------------------------------------------------
    ''' <summary>
    ''' Propiedad,
    ''' Es ñas opciones de busqueda que el usuario puede seleccionar 
    ''' en la interface de usuario.
    ''' </summary>
    ''' <returns></returns>
    Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

    ''' <summary>
    ''' A run fails with TaskStatus.Faulted when this is Nothing or the directory does not exist on
    ''' disk; CanExecute only tests for Nothing.
    ''' </summary>
    Public Property DirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo

    ''' <summary>
    ''' Objeto que se utiliza para realizar la búsqueda de directorios
    ''' </summary>
    ''' <returns></returns>
    Public Property ObjBuscaDirectorios As BuscarDirectoriosCqsTask

    ''' <summary>
    ''' File counters named "Ficheros": totals of treated, accepted and rejected files, plus one
    ''' entry per rejection TipoProblema text added during validation.
    ''' </summary>
    Public ReadOnly Property Contadores As IDiccionarioContadores

    Public ReadOnly Property ColeccionFicherosObservableFI As Collections.ObjectModel.ObservableCollection(Of System.IO.FileInfo)
        Get
            ' Returns the live collection, not a copy, so changes made through it change the
            ' search result.
            Return campoObservableCollectionFicherosEncontradosFI
        End Get
    End Property

    Public ReadOnly Property ListaFicherosOfFileInfo As List(Of System.IO.FileInfo)
        Get
            ' Builds a fresh list on every read: adding to or removing from it leaves the
            ' collection alone, but the FileInfo objects are the same references.
            Dim resultado As New Generic.List(Of FileInfo)
            For Each objFileInfo As FileInfo In campoObservableCollectionFicherosEncontradosFI
                resultado.Add(objFileInfo)
            Next
            Return resultado
        End Get
    End Property

    ''' <summary>
    ''' Read when a run starts, both to choose between LogSencillo2020 and LogSencillo2020Null and
    ''' to copy the setting onto the directory searcher.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean

    ' ----------------------------------------------------------------------
    '           EVENTOS
    ' ----------------------------------------------------------------------

#End Region

#Region "Constructores"
    ''' <summary>
    ''' Shared set-up for the public constructors. It leaves a ready task with no start directory,
    ''' no progress sink and no token, so CanExecute is false until a directory is set.
    ''' </summary>
    Protected Sub New()
        OpcionesDeBusqueda = New OpcionesDeBusquedaVO
        DirectorioInicialDeBusquedaDI = Nothing
        ObjBuscaDirectorios = Nothing
        campoObservableCollectionFicherosEncontradosFI = New System.Collections.ObjectModel.ObservableCollection(Of FileInfo)
        MyBase.SetResultadoValidacion = ValidationResult2026.ValidResult

        SeEscribeElLog = True

        MyBase.Progress = Nothing
        MyBase.TokenCancelacion = Nothing

        MyBase.IsBusy = False
        MyBase.TaskStatus = TaskStatus.WaitingForActivation

        ' 100 is the whole against which campoPorcentajeTareaRealizada is measured until the
        ' directory count replaces it during a run.
        campoPorcentajeValor100x100Trabajo = 100 ' Debe suponer el 100%
        campoPorcentajeTareaRealizada = 0
        campoPorcentajeTextoInformacion = String.Empty
        ' This single instance is overwritten and reported again at every step, so a progress
        ' receiver that needs earlier values has to copy them while handling each report.
        PorcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)

        ' Created once per instance and backing the read-only Contadores property; runs reuse it.
        _Contadores = DiccionarioContadores.CreateNew()
        Contadores.ValorEntradaNombreDeEsteContador = "Ficheros"
    End Sub


    ''' <summary>
    ''' Constructor por defecto, sin Progress ni token de cancelación
    ''' </summary>
    ''' <param name="paramOpcionesBusqueda"></param>
    ''' <param name="paramDirectorioInicialDeBusquedaDI"></param>
    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                   paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo)
        ' Passing Nothing for progress and token means no progress reports. Because CargarFicheros
        ' compares the token with Nothing before each check, all cancellation checks are skipped
        ' too.
        Me.New(paramOpcionesBusqueda, paramDirectorioInicialDeBusquedaDI, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Constructor por defecto, sin Progress ni token de cancelación
    ''' </summary>
    ''' <param name="paramOpcionesBusqueda"></param>
    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
        ' The start directory stays Nothing, so DirectorioInicialDeBusquedaDI must be assigned
        ' before Execute or the run ends as Faulted.
        Me.New(paramOpcionesBusqueda, Nothing, Nothing, Nothing)
    End Sub


    Public Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                   paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)
        ' The shared defaults run first, so the four assignments below overwrite them.
        Me.New()
        Me.OpcionesDeBusqueda = paramOpcionesBusqueda
        Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
        Me.Progress = paramProgress
        Me.TokenCancelacion = paramTokenCancelacion
    End Sub

#End Region

#Region "IBuscadorFicherosDisco"
    ''' <summary>
    ''' Runs the whole search. It ends in one of these ways: cancellation (TaskStatus.Canceled and
    ''' an invalid result with a cancellation message), a missing start directory (Faulted), an
    ''' exception (Faulted, message in the result), or success (RanToCompletion). In each case the
    ''' Finally block sets IsBusy back to False.
    ''' </summary>
    Protected Sub CargarFicheros()

        ' The file counts of this run go to the Contadores property and feed the log, the closing
        ' progress messages and ToInforme. Like the collection, they are not reset between runs.
        Dim objDiccionarioContadores As IDiccionarioContadores = Me.Contadores

        ' Inicializando, creando objetos que voy a utilizar en el proceso
        MyBase.SetResultadoValidacion = ValidationResult2026.ValidResult

        ' The status stays WaitingForActivation through the first cancellation check and the
        ' "Iniciado" report, and becomes Running only after them.
        MyBase.TaskStatus = TaskStatus.WaitingForActivation
        MyBase.IsBusy = True
        Try
            '----
            ' Venta de oportunidad para detectar el token de cancelación
            '----
            If Not MyBase.TokenCancelacion = Nothing Then
                If MyBase.TokenCancelacion.IsCancellationRequested Then
                    MyBase.TaskStatus = TaskStatus.Canceled
                    ' Generar un resultado de validación destacando que ha habido un error.
                    MyBase.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                    Exit Sub
                End If
            End If

            '----
            ' Comunicar al usuario la inicialización.
            '----
            If Not Me.Progress Is Nothing Then
                Me.campoPorcentajeTextoInformacion = "Iniciado"
                ' The opening report is 0 of 100 whatever the size of the search.
                PorcentajeEvent.Valor100Por100 = 100
                PorcentajeEvent.ValorParcial = 0
                PorcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
                Me.Progress.Report(PorcentajeEvent)
            End If

            Me.TaskStatus = TaskStatus.Running

            ' Inicializamos el objeto de log.
            '------------------------------------------
            If Me.SeEscribeElLog Then
                ' A new log per run; the directory searcher is told to write its own report by
                ' copying SeEscribeElLog further down.
                log = New LogSencillo2020("Informe_CargaFicheros")
            Else
                log = New LogSencillo2020Null()
            End If

            '----
            ' Comprobando parametros de configuración
            '----
            If Me.DirectorioInicialDeBusquedaDI Is Nothing OrElse
               Not Me.DirectorioInicialDeBusquedaDI.Exists Then
                Me.TaskStatus = TaskStatus.Faulted
                Dim mensaje As String
                Using objStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                    objStringWriter.WriteLine("----")
                    objStringWriter.WriteLine("ERROR {0} > {1} > {2}",
                                                                       System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                                                       System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                                                       System.Reflection.MethodBase.GetCurrentMethod.Name)
                    objStringWriter.WriteLine("Problema detectado: ")
                    objStringWriter.WriteLine("El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                    objStringWriter.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                    objStringWriter.WriteLine("/ Eof")
                    objStringWriter.Flush()
                    mensaje = objStringWriter.ToString()
                End Using

                If Not Me.Progress Is Nothing Then
                    Me.campoPorcentajeTextoInformacion = "Error"
                    PorcentajeEvent.Valor100Por100 = 100
                    PorcentajeEvent.ValorParcial = 0
                    PorcentajeEvent.Identificador = mensaje
                    Me.Progress.Report(PorcentajeEvent)
                End If
                ' The same text goes to the progress sink, the error log and the validation
                ' result, so a caller can read it from any one of them.
                log.WriteEntryError(mensaje)
                ' Generar un resultado de validación destacando que ha habido un error.
                MyBase.SetResultadoValidacion = New ValidationResult2026(False, mensaje)
                log.Close()
                Exit Sub
            End If

            '-----------------------------------------------------
            ' Cargar todos los directorios posibles
            '-----------------------------------------------------
            ' ------------------------------------------ 
            ' Inicializamos el buscador de directorios
            ' Pasamos las mismas opciones de búsqueda al validador.

            ObjBuscaDirectorios = New BuscarDirectoriosCqsTask(OpcionesDeBusqueda, DirectorioInicialDeBusquedaDI, Me.Progress, Me.TokenCancelacion)
            ObjBuscaDirectorios.SeEscribeElLog = SeEscribeElLog
            log.WriteEntry("Cargado el objeto BUSCADOR de directorios")

            log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
            log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", ObjBuscaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
            log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", ObjBuscaDirectorios.DirectorioInicialDeBusquedaDI.FullName)

            ' The loop further down reads ColeccionDirectoriosObservableDI right after this call,
            ' so the directory list must be complete when Execute returns.
            ObjBuscaDirectorios.Execute()

            log.WriteEntry("--------")

            '----
            ' Venta de oportunidad para detectar el token de cancelación
            '----
            log.WriteEntry("Objeto Buscador directorio trabajo terminado.")
            log.WriteEntry("Encontraras mas información sobre la lectura de directorios ")
            log.WriteEntry(" en el informe [InformeCargaDirectorios]")
            log.WriteEntry(" que se encuentra en el mismo sitio que este informe que estas leyendo")

            log.WriteEntry(ObjBuscaDirectorios.Contadores.ToInforme)
            log.WriteEntry("--------")
            ' Because the searcher shares the token, a cancellation requested during the directory
            ' search is caught here, before any file is read.
            If Not MyBase.TokenCancelacion = Nothing Then
                If MyBase.TokenCancelacion.IsCancellationRequested Then
                    MyBase.TaskStatus = TaskStatus.Canceled
                    ' Generar un resultado de validación destacando que ha habido un error.
                    MyBase.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                    log.WriteEntryWarning("Tarea cancelada por el usuario")

                    Exit Sub
                End If
            End If

            '----
            ' Comunicar al usuario el progreso, que se ha realizar la carga de 
            ' directorios disponibles en el disco
            '----
            If Not Me.Progress Is Nothing Then
                ' From here on the whole is the directory count and ValorParcial is the position
                ' of the current directory, e.g. the third of 12 directories reports 3 of 12.
                PorcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count
                PorcentajeEvent.ValorParcial = 0
                PorcentajeEvent.Identificador = String.Format("{0,-35}: [{1,4}]", " - Total Directorios Leídos ", ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
                Me.Progress.Report(PorcentajeEvent)
            End If

            ' ------------------------------------------
            log.WriteEntry("{0,-35}: [{1}]", " - Total Directorios leídos ", ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)

            ' ------------------------------------------
            ' Empezamos a cargar ficheros, pero antes obtenemos la
            ' primera colección de directorios
            ' para cada directorio obtenemos la lista de ficheros que existen
            ' después los validamos
            ' ------------------------------------------
            ' ------------------------------------------
            ' ' creamos un objeto para validar los ficheros y 
            ' pasamos como parametros las mismas opcione sque el buscador tuvo 
            ' dando la posibilidad al usuario que puedan ser distintas las opciones de 
            ' búsqueda de ficheros que las de los directorios.
            ' ------------------------------------------

            Using objValidarFicheros As New NombreFicheroStringValidationRule(Me.OpcionesDeBusqueda)
                log.WriteEntry(" ---")
                log.WriteEntry("Cargado el objeto VALIDADOR de Ficheros")
                log.WriteEntry(" ---")
                log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", objValidarFicheros.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", objValidarFicheros.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", objValidarFicheros.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", objValidarFicheros.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", objValidarFicheros.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", objValidarFicheros.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                log.WriteEntry(" ---")
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros ReadOnly                   ", objValidarFicheros.OpcionesDeBusqueda.PermitirFicherosReadOnly)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Ocultos                    ", objValidarFicheros.OpcionesDeBusqueda.PermitirFicherosOcultos)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Vacíos                     ", objValidarFicheros.OpcionesDeBusqueda.PermitirFicherosVacios)
                log.WriteEntry("{0,-35}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", objValidarFicheros.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)
                log.WriteEntry(" ---")
                ' 1-based position of the current directory; it is the ValorParcial of each report
                ' in the loop.
                Dim contador As Integer = 0
                PorcentajeEvent.ValorParcial = 0
                PorcentajeEvent.Valor100Por100 = ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count
                log.WriteEntry("Obtener la lista de ficheros de la lista de directorios")
                For Each objDi As DirectoryInfo In ObjBuscaDirectorios.ColeccionDirectoriosObservableDI
                    contador += 1
                    '----
                    ' Venta de oportunidad para detectar el token de cancelación
                    '----
                    If Not MyBase.TokenCancelacion = Nothing Then
                        If MyBase.TokenCancelacion.IsCancellationRequested Then
                            MyBase.TaskStatus = TaskStatus.Canceled
                            ' Generar un resultado de validación destacando que ha habido un error.
                            MyBase.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                            log.WriteEntryWarning("Tarea cancelada por el usuario")
                            Exit Sub
                        End If
                    End If


                    '----
                    ' Comunicar al usuario el progreso
                    '----
                    If Not Me.Progress Is Nothing Then
                        ' Directory.GetFiles is called here only for the count in the message, and
                        ' again for the loop, so the count shown can differ from the files walked
                        ' if the directory changes in between.
                        Me.campoPorcentajeTextoInformacion = String.Format("Tratando el directorio [{0,4} de {1,4}] - Con [{2,5}] Ficheros || [{3}] ",
                                                                           contador,
                                                                           ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count,
                                                                           Directory.GetFiles(objDi.FullName).Length,
                                                                           objDi.FullName)
                        PorcentajeEvent.ValorParcial = contador
                        PorcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
                        Me.Progress.Report(PorcentajeEvent)
                    End If
                    log.WriteEntry("--------")
                    log.WriteEntry(Me.campoPorcentajeTextoInformacion)
                    ' Directory.GetFiles returns only the files directly inside this directory, so
                    ' depth comes only from the directory list. An exception it throws, such as
                    ' denied access, ends the whole run in the Catch block, not just this
                    ' directory.
                    For Each str As String In Directory.GetFiles(objDi.FullName)

                        ' Para la secuencia del fichero
                        objDiccionarioContadores.SumarUnoTotalTratados()

                        objValidarFicheros.NombreCompletoFicheroQueSeAnalizaString = str
                        ' The verdict is read afterwards from IsValid, ResultadoValidacion and
                        ' NombreFicheroQueSeAnalizaFI on the same validator, which is reused for
                        ' every file.
                        objValidarFicheros.Validate()

                        '----
                        ' Venta de oportunidad para detectar el token de cancelación
                        '----
                        If Not MyBase.TokenCancelacion = Nothing Then
                            ' The file has already been counted as treated, so a cancellation here
                            ' leaves the totals uneven: for example 5 treated, 3 accepted and 1
                            ' rejected.
                            If MyBase.TokenCancelacion.IsCancellationRequested Then
                                MyBase.TaskStatus = TaskStatus.Canceled
                                ' Generar un resultado de validación destacando que ha habido un error.
                                MyBase.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                                log.WriteEntryWarning("Tarea cancelada por el usuario")
                                Exit Sub
                            End If
                        End If

                        If objValidarFicheros.IsValid Then
                            '---
                            ' El fichero es válido
                            '---
                            objDiccionarioContadores.SumarUnoTotalAceptados()
                            Me.ColeccionFicherosObservableFI.Add(objValidarFicheros.NombreFicheroQueSeAnalizaFI)
                            ' The number in brackets is the treated total just raised, i.e. the
                            ' sequence number of this file.
                            log.WriteEntry("[{0,5}] - Fichero tratado Ok - {1}", objDiccionarioContadores.GetValor(objDiccionarioContadores.CONTADOR_TOTAL_TRATADOS), str)
                        Else
                            '---
                            ' El fichero es NO es válido
                            '---
                            objDiccionarioContadores.SumarUnoTotalRechazados()
                            ' Adds one to a counter keyed by the problem type's text, so the
                            ' counters end with a tally per rejection reason next to the totals.
                            objDiccionarioContadores.SumarUno(objValidarFicheros.ResultadoValidacion.TipoProblema.ToString)
                            log.WriteEntry(MyEventLogEntryType.Error, "[{0,5}] - {1}", objDiccionarioContadores.GetValor(objDiccionarioContadores.CONTADOR_TOTAL_TRATADOS), objValidarFicheros.ResultadoValidacion.ErrorContent.ToString)
                        End If
                    Next
                Next

            End Using

            log.WriteEntry("--------")
            log.WriteEntry("Proceso de lectura de ficheros, terminado sin problemas.")
            log.WriteEntry("--------")
            log.WriteEntry("A modo de resumen")
            ' Directory totals come from the searcher's own counters, file totals from this task's
            ' counters.
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", ObjBuscaDirectorios.Contadores.GetValorTotalTratados)
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", ObjBuscaDirectorios.Contadores.GetValorTotalAceptados)
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)
            log.WriteEntry("--------")
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", objDiccionarioContadores.GetValorTotalTratados)
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", objDiccionarioContadores.GetValorTotalAceptados)
            log.WriteEntry("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", objDiccionarioContadores.GetValorTotalRechazados)
            log.WriteEntry("--------")

            '----
            ' Comunicar al usuario el progreso
            '----
            If Not Me.Progress Is Nothing Then
                ' These two reports keep the last ValorParcial and Valor100Por100 of the loop, so
                ' with 12 directories they still carry 12 of 12.
                Dim mensaje As String =
                    String.Format(" Proceso   | Total Directorios Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                        Me.ObjBuscaDirectorios.Contadores.GetValorTotalTratados,
                        Me.ObjBuscaDirectorios.Contadores.GetValorTotalAceptados,
                        Me.ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)
                PorcentajeEvent.Identificador = mensaje
                Me.Progress.Report(PorcentajeEvent)

                mensaje =
                    String.Format(" Terminado | Total Ficheros    Tratados  [{0,4}] Aceptados [{1,4}], Rechazados [{2,4}]  ",
                        objDiccionarioContadores.GetValorTotalTratados,
                        objDiccionarioContadores.GetValorTotalAceptados,
                        objDiccionarioContadores.GetValorTotalRechazados)
                PorcentajeEvent.Identificador = mensaje
                Me.Progress.Report(PorcentajeEvent)
            End If

            ' levantamos las cortinas y salimos
            Me.TaskStatus = TaskStatus.RanToCompletion
            log.WriteEntry(TaskStatus.RanToCompletion.ToString)

        Catch ex As Exception
            '----
            ' Error no esperado en ejecución.
            '----
            Me.TaskStatus = TaskStatus.Faulted
            log.WriteEntry(TaskStatus.Faulted.ToString)

            Dim mensaje As String
            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}",
                                 System.Reflection.MethodBase.GetCurrentMethod.Module.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod.Name)
                sw.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de ficheros.")

                sw.WriteLine("Mensaje de error del sistema:")
                ' Each part of the exception is tested before it is read, so building the message
                ' does not depend on the exception's contents.
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                mensaje = sw.ToString
            End Using

            ' As on the missing-directory path, the error report resets the progress to 0 of 100
            ' and carries the full message as Identificador.
            If Not Me.Progress Is Nothing Then
                Me.campoPorcentajeTextoInformacion = "Error"
                PorcentajeEvent.Valor100Por100 = 100
                PorcentajeEvent.ValorParcial = 0
                PorcentajeEvent.Identificador = mensaje
                Me.Progress.Report(PorcentajeEvent)
            End If
            log.WriteEntryError(mensaje)

            ' Generar un resultado de validación destacando que ha habido un error.
            MyBase.SetResultadoValidacion = New ValidationResult2026(False, mensaje)
        Finally
            ' A la seguridad, No siempre es necesario, pero si alguna vez me olvido 
            ' cerrarlo en el cuerpo del programa ...
            If Not log Is Nothing AndAlso Not log.IsDisposed Then
                log.Close()
            End If
            '---
            ' Siempre
            '---
            Me.IsBusy = False
        End Try
    End Sub

#End Region

#Region "Implementación de ICommand"
    ''' <summary>
    ''' Raised only from CanExecute, and only when its answer differs from the previous one.
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler


    ''' <summary>
    ''' Starts True, so the first CanExecute call on a task without a start directory already raises
    ''' CanExecuteChanged; one with a directory raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ' Como lo uso para los tiempos...
    Public Function CanExecute() As Boolean Implements Interfaces.ICommandSencilla.CanExecute
        Dim resultado As Boolean = True
        ' Es false si no está disponible el directorio inicial de búsqueda.
        If Me.DirectorioInicialDeBusquedaDI Is Nothing Then
            resultado = False
        End If

        If Not Object.Equals(campoCanExecuteAnterior, resultado) Then
            campoCanExecuteAnterior = resultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Runs the search on the calling thread and returns only after every directory and file has
    ''' been handled, or after a cancellation or error.
    ''' </summary>
    Public Sub Execute() Implements Interfaces.ICommandSencilla.Execute
        Me.CargarFicheros()
    End Sub

#End Region

    ''' <summary>
    ''' Builds a text summary from the current options, start directory and the counters of the last
    ''' run; it can be called before any run or after a failed one.
    ''' </summary>
    Public Function ToInforme() As String
        Dim resultado As String
        Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            sw.WriteLine("{0,-50}: [{1}]", " Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            sw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
            sw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", Me.SeEscribeElLog)
            sw.WriteLine("-------------------------------------")
            sw.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", Me.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", Me.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", Me.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", Me.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", Me.OpcionesDeBusqueda.PermitirDirectoriosVacios)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", Me.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
            ' With no start directory, the null-conditional leaves the value empty, so the line
            ' prints empty brackets instead of throwing.
            sw.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", Me.DirectorioInicialDeBusquedaDI?.FullName)
            sw.WriteLine("----")
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros ReadOnly                   ", Me.OpcionesDeBusqueda.PermitirFicherosReadOnly)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Ocultos                    ", Me.OpcionesDeBusqueda.PermitirFicherosOcultos)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Vacíos                     ", Me.OpcionesDeBusqueda.PermitirFicherosVacios)
            sw.WriteLine("{0,-50}: [{1}]", " - Permitir Ficheros Que No Existen En Disco    ", Me.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco)
            sw.WriteLine("-------------------------------------")
            ' Directory totals are shown only when a searcher exists and listed at least one
            ' directory.
            If Me.ObjBuscaDirectorios Is Nothing OrElse Me.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count < 1 Then
                sw.WriteLine("No hay directorios listados")
            Else
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Tratados  ", Me.ObjBuscaDirectorios.Contadores.GetValorTotalTratados)
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Aceptados ", Me.ObjBuscaDirectorios.Contadores.GetValorTotalAceptados)
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Directorios Rechazados", Me.ObjBuscaDirectorios.Contadores.GetValorTotalRechazados)
                sw.WriteLine("--------")
            End If

            ' File totals depend on the accepted files in the collection, not on the treated
            ' count: if 8 files were treated and all rejected, only "No hay ficheros listados" is
            ' written.
            If Me.ColeccionFicherosObservableFI Is Nothing OrElse Me.ColeccionFicherosObservableFI.Count < 1 Then
                sw.WriteLine("No hay ficheros listados")
            Else
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Tratados     ", Me.Contadores.GetValorTotalTratados)
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Aceptados    ", Me.Contadores.GetValorTotalAceptados)
                sw.WriteLine("{0,-30}: [{1,4}]", " - Total Ficheros Rechazados   ", Me.Contadores.GetValorTotalRechazados)
                sw.WriteLine("--------")
            End If

            sw.WriteLine(" /Eof")
            sw.Flush()
            resultado = sw.ToString()
        End Using
        Return resultado
    End Function

#Region "IDisposable Support"

    ''' <summary>
    ''' Releases what this task owns; the IsDisposed test makes a second call do nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Si ya estaba desechado anteriormente, salimos
        If Not Me.IsDisposed Then
            ' lanzado por mi o por el sistema?
            If paramQuienMeLLama Then
                ' Libero mis objetos
                If log IsNot Nothing Then
                    ' DirectCast requires the object held by log to implement IDisposable;
                    ' otherwise this line throws InvalidCastException.
                    DirectCast(log, IDisposable).Dispose()
                    log = Nothing
                End If

                If Not Me.OpcionesDeBusqueda Is Nothing Then
                    ' The options object that came in through the constructor, and was also passed
                    ' to the directory searcher, is disposed here, so neither the caller nor the
                    ' searcher should use it afterwards.
                    Me.OpcionesDeBusqueda.Dispose()
                    Me.OpcionesDeBusqueda = Nothing
                End If

                If Not Me.DirectorioInicialDeBusquedaDI Is Nothing Then
                    ' No hay disponible un dispose
                    Me.DirectorioInicialDeBusquedaDI = Nothing
                End If

                If Not Me.ObjBuscaDirectorios Is Nothing Then
                    Me.ObjBuscaDirectorios.Dispose()
                    Me.ObjBuscaDirectorios = Nothing
                End If

                If Not Me.campoObservableCollectionFicherosEncontradosFI Is Nothing Then
                    ' After this, ColeccionFicherosObservableFI returns Nothing and reading
                    ' ListaFicherosOfFileInfo throws a NullReferenceException.
                    Me.campoObservableCollectionFicherosEncontradosFI = Nothing
                End If

                Me.Contadores?.Dispose()
                Me.SeEscribeElLog = False
                ' The base class is disposed last, after every member that might still use its
                ' state.
                MyBase.Dispose(True)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
