Imports System.Collections.ObjectModel
Imports System.IO
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Task

Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Walks a folder tree from DirectorioInicialDeBusquedaDI. Execute calls CargarDirectorios,
    ''' which checks the start folder and then calls CargarDirectoriosRecursiva for each subfolder.
    ''' Every folder passes through the shared validator ObjValidaDirectorios. Accepted folders go
    ''' into ColeccionDirectoriosObservableDI through AuxAñadirDirectorioALaLista, and Contadores
    ''' tallies treated, accepted and rejected folders. The outcome is published through TaskStatus
    ''' and the validation result, not as a return value.
    ''' </summary>
    Public Class BuscarDirectoriosCqsTask
            Inherits VariablesTaskBase
        Implements ICommandSencilla

    #Region "Objetos simples"

        ''' <summary>
        ''' Holds the rules each folder is checked against. A new validator is built from this
        ''' object at the start of every run, so changes made between runs take effect on the next
        ''' Execute. Dispose also disposes this object, even when the caller passed it in.
        ''' </summary>
        Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

        ''' <summary>
        ''' Directorio inicial desde el que se lanza la busqueda
        ''' </summary>
        Public Property DirectorioInicialDeBusquedaDI As DirectoryInfo

        ''' <summary>
        ''' Estructura observable que se usara para mostrar la informacion obtenida 
        ''' por esta clase.
        ''' </summary>
        Public Property ColeccionDirectoriosObservableDI As New ObservableCollection(Of DirectoryInfo)

        ''' <summary>
        ''' Has no setter; the constructor assigns it through its backing field. It is never reset
        ''' between runs, so a second Execute keeps adding to the earlier totals.
        ''' </summary>
        Public ReadOnly Property Contadores As IDiccionarioContadores

    #End Region

        ''' <summary>
        ''' Read only when a run starts. True creates a file-backed LogSencillo2020; False creates
        ''' LogSencillo2020Null, so the rest of the code can call the log without checking this
        ''' flag.
        ''' </summary>
        Public Property SeEscribeElLog As Boolean

        ''' <summary>
        ''' Created once per run and shared by the whole recursive walk. After each Validate call it
        ''' holds the last folder checked, and AuxAñadirDirectorioALaLista reads that folder back
        ''' from it.
        ''' </summary>
        Private ObjValidaDirectorios As DirectorioStringValidationRule

        ''' <summary>
        ''' Log que se usara para escribir lo que ocurra en el proceso de busqueda de directorios
        ''' </summary>
        Private log As ILogSencillo2020

        ''' <summary>
        ''' Every constructor chains to this one, so options and counters always exist and the
        ''' counters are always labelled "Directorios". No start folder is set here, so CanExecute
        ''' returns False until one is assigned.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            OpcionesDeBusqueda = New OpcionesDeBusquedaVO
            _Contadores = DiccionarioContadores.CreateNew
            Contadores.ValorEntradaNombreDeEsteContador = "Directorios"
        End Sub

        ''' <summary>
        ''' Returns a bare instance with default options and no start folder. Set
        ''' DirectorioInicialDeBusquedaDI before calling Execute, otherwise the run ends as Faulted.
        ''' </summary>
        Public Shared Function CreateNew() As BuscarDirectoriosCqsTask
            Dim resultado As New BuscarDirectoriosCqsTask
            Return resultado
        End Function


        ''' <summary>
        ''' Convenience overload with no progress reporting. Passing Nothing for the token gives its
        ''' default value, which the cancellation checks skip.
        ''' </summary>
        Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                paramDirectorioInicialDeBusquedaDI As DirectoryInfo)

            Me.New(paramOpcionesBusqueda, paramDirectorioInicialDeBusquedaDI, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Options only; the start folder must be assigned later, or CargarDirectorios takes its
        ''' "no folder" error path.
        ''' </summary>
        Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
            Me.New(paramOpcionesBusqueda, Nothing, Nothing, Nothing)
        End Sub


        ''' <summary>
        ''' Full constructor. It first runs the protected constructor, then replaces the default
        ''' options with the given ones. Progress and token may be Nothing; each use of them is
        ''' guarded.
        ''' </summary>
        Sub New(ByRef paramOpcionesBusqueda As OpcionesDeBusquedaVO,
                paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), ' Progress que debe recibirse cuando se inicia la tarea
                paramTokenCancelacion As Threading.CancellationToken)

            Me.New()

            '--- PARTE 2026/01
            Me.Progress = paramProgress
            Me.TokenCancelacion = paramTokenCancelacion

            Me.OpcionesDeBusqueda = paramOpcionesBusqueda
            Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI

            '--- FIN PARTE 2026/01
        End Sub


        ''' <summary>
        ''' Runs one complete search. Every exit path, including the early cancellation, leaves
        ''' IsBusy False through the Finally block. Any exception from validation or from
        ''' Directory.GetDirectories is caught here and ends the whole walk as Faulted. It is not
        ''' rethrown to the caller.
        ''' </summary>
        Protected Sub CargarDirectorios()

            ' Clears any failure left by an earlier run, so only this run's problems are reported.
            ' The collection and the counters are not cleared here, however.
            Me.SetResultadoValidacion = ValidationResult2026.ValidResult
            Me.TaskStatus = Threading.Tasks.TaskStatus.WaitingForActivation
            Me.IsBusy = True

            Try
                '--- Comprobar si procede o no cancelar la tarea
                If Me.TokenCancelacion <> Nothing Then
                    If Me.TokenCancelacion.IsCancellationRequested Then
                        Me.TaskStatus = Threading.Tasks.TaskStatus.Canceled
                        Me.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                        ' This exit happens before the log is created, which is why the Finally
                        ' block checks the log for Nothing before closing it.
                        Exit Sub
                    End If
                End If

                '--- Informar de que esta tarea comienza a ejecutarse
                If Me.Progress IsNot Nothing Then

                    Me.campoPorcentajeTextoInformacion = "Iniciado"
                    ' The caller sees a 0 of 100 report first. The identifier text "Iniciado"
                    ' tells it that the run has started.
                    Me.PorcentajeEvent.Valor100Por100 = 100
                    Me.PorcentajeEvent.ValorParcial = 0
                    Me.PorcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion

                    Me.Progress.Report(Me.PorcentajeEvent)

                End If

                '--- Comenzar tarea
                Me.TaskStatus = Threading.Tasks.TaskStatus.Running

                '--- Preparar el log que se escribira con lo ocurrido en el proceso
                If Me.SeEscribeElLog = True Then
                    ' The log is created only after the first cancellation check and the start
                    ' report. Every later step, including the Catch, can then assume that Me.log
                    ' exists.
                    Me.log = New LogSencillo2020("Informe_CargaDirectorios")
                Else
                    Me.log = New LogSencillo2020Null
                End If

                '------------------------------------
                '-- Comprobar si tenemos un directorio inicial
                If Me.DirectorioInicialDeBusquedaDI Is Nothing OrElse
                Me.DirectorioInicialDeBusquedaDI.Exists = False Then
                    ' A missing or non-existent start folder is handled before any validation. The
                    ' run is marked Faulted without throwing, and the message goes to the progress
                    ' report, the log and the validation result.
                    Me.TaskStatus = Threading.Tasks.TaskStatus.Faulted

                    Dim informeError As String
                    Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("ERROR {0} > {1} > {2}",
                                 Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 Reflection.MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problema detectado: ")
                        sw.WriteLine("El directorio inicial recibido  Tiene un valor NULL. o no existe en el disco")
                        sw.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                        sw.WriteLine("/ Eof")
                        sw.Flush()
                        informeError = sw.ToString
                    End Using

                    '--- Comunicar el porcentaje de tarea realizado
                    If Me.Progress IsNot Nothing Then

                        Me.campoPorcentajeTextoInformacion = "Error"
                        Me.PorcentajeEvent.Valor100Por100 = 100
                        Me.PorcentajeEvent.ValorParcial = 0
                        Me.PorcentajeEvent.Identificador = informeError

                        Me.Progress.Report(Me.PorcentajeEvent)

                    End If

                    ' The same text is written to the log and to the validation result, so the log
                    ' and the result show the same message.
                    Me.log.WriteEntryError(informeError)
                    Me.SetResultadoValidacion = New ValidationResult2026(False, informeError)

                    Me.log.Close()
                    Exit Sub
                End If
                '-----------------------------------------------------------------------

                Dim strDirectorioInicial = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(Me.DirectorioInicialDeBusquedaDI.FullName)

                '--- Validar los argumentos de entrada para asegurarse que todo es correcto

                Me.ObjValidaDirectorios = New DirectorioStringValidationRule(Me.OpcionesDeBusqueda)
                ' Validates the start folder, already normalised to end with a directory
                ' separator. The validator keeps that string and its DirectoryInfo, and the log
                ' lines below read them back from it.
                Me.ObjValidaDirectorios.Validate(strDirectorioInicial)

                Me.log.WriteEntry("Cargado el objeto validador de directorios")

                ' The {0,-35} format left-aligns the labels, so the option values line up in a
                ' column in the log.
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios ReadOnly                ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Ocultos                 ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Vacíos                  ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", Me.ObjValidaDirectorios.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)

                Me.log.WriteEntry("Comprobar si el directorio inicial es valido")
                Me.log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda               ", Me.ObjValidaDirectorios.DirectorioQueSeAnalizaString)

                ' An invalid start folder is turned into an ArgumentException. The Catch of this
                ' same method catches it, so it shows up as a Faulted status and a failed
                ' validation result instead of reaching the caller.
                If Me.ObjValidaDirectorios.IsValid() = False Then
                    Dim cabeceraErrores = String.Format("{0} |> {1}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Dim nombreMetodo = Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

                    Dim msg As String = String.Empty
                    Using msgErrWriter As New StringWriter
                        msgErrWriter.WriteLine(".")
                        msgErrWriter.WriteLine("Problema detectado: ")
                        msgErrWriter.WriteLine("El directorio inicial no es válido.")
                        msgErrWriter.WriteLine(Me.ObjValidaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                        msgErrWriter.WriteLine("La operación de búsqueda de directorios puede realizarse ")
                        msgErrWriter.WriteLine(" /Eof")

                        msgErrWriter.Flush()
                        msg = msgErrWriter.ToString
                    End Using

                    Me.log.WriteEntry(MyEventLogEntryType.Error, msg)

                    Throw New ArgumentException(msg)
                End If

                Me.log.WriteEntry("{0,-35}: [{1}]", " - Directorio Inicial De Búsqueda", "Ok")
                Me.log.WriteEntry("{0,-35}", "Iniciando búsqueda y comprobación de directorios")

                '------------------------------------
                '--- Añadir el directorio inicial de busqueda y continuar realizar la busqueda 
                Me.AuxAñadirDirectorioALaLista(strDirectorioInicial)
                ' The start folder is counted as treated here, after being added as accepted. For
                ' a start folder with two subfolders, one of them rejected, the totals end as
                ' treated 3, accepted 2, rejected 1.
                Me.Contadores.SumarUnoTotalTratados()

                '--- Comprobar si procede o no cancelar la tarea
                If Me.TokenCancelacion <> Nothing Then
                    If Me.TokenCancelacion.IsCancellationRequested Then
                        Me.TaskStatus = Threading.Tasks.TaskStatus.Canceled
                        Me.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                        Me.log.WriteEntryWarning("Tarea cancelada por el usuario")
                        Exit Sub
                    End If
                End If

                '--- Comunicar el porcentaje de tarea realizado
                If Me.Progress IsNot Nothing Then

                    Me.campoPorcentajeTextoInformacion = "Iniciado"
                    Me.PorcentajeEvent.Valor100Por100 = 100
                    ' ValorParcial climbs by one per folder and wraps from 99 back to 0, so it is
                    ' an activity indicator and not a real percentage. For example, 98 becomes 99,
                    ' which is over 98, so it resets to 0.
                    Me.PorcentajeEvent.ValorParcial += 1
                    If Me.PorcentajeEvent.ValorParcial > 98 Then
                        Me.PorcentajeEvent.ValorParcial = 0
                    End If
                    ' {0,4} right-aligns the treated count in four characters. The first folder
                    ' reports "Directorio (   1) - " followed by its path.
                    Me.PorcentajeEvent.Identificador = String.Format("Directorio ({0,4}) - {1}", Me.Contadores.GetValor(Me.Contadores.CONTADOR_TOTAL_TRATADOS), strDirectorioInicial)

                    Me.Progress.Report(Me.PorcentajeEvent)

                End If

                '------------------------------------
                '-- Realizar la busqueda recursiva 
                If Me.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = True Then
                    ' Only with the recursive option set is the tree below the start folder
                    ' visited. Without it, the result holds at most the start folder. Each
                    ' subfolder path is normalised to end with a separator before it is validated.
                    For Each paramDirectorioString In Directory.GetDirectories(strDirectorioInicial)
                        paramDirectorioString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramDirectorioString)
                        CargarDirectoriosRecursiva(paramDirectorioString)
                    Next
                End If

                '------------------------------------
                'Grabar los contadores en el log
                Me.log.WriteEntry(Me.Contadores.ToInforme())

                ' Set after the walk unless a recursive call stopped early on
                ' cancellation, which fails the result.
                If Me.TaskStatus = Threading.Tasks.TaskStatus.Canceled Then
                    Me.SetResultadoValidacion = New ValidationResult2026(False, "Tarea cancelada por el usuario")
                Else
                    Me.TaskStatus = Threading.Tasks.TaskStatus.RanToCompletion
                End If

            Catch ex As Exception

                ' Reached both for the ArgumentException thrown above and for any file-system
                ' error during the walk. The report includes the exception type and message.
                Me.TaskStatus = Threading.Tasks.TaskStatus.Faulted
                Dim informeError As String
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}",
                                 Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto en el proceso (TASK) de búsqueda de directorios.")
                    sw.WriteLine("Mensaje de error del sistema:")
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
                    informeError = sw.ToString
                End Using

                '--- Comunicar el porcentaje de tarea realizado
                If Me.Progress IsNot Nothing Then

                    Me.campoPorcentajeTextoInformacion = "Error"
                    Me.PorcentajeEvent.Valor100Por100 = 100
                    Me.PorcentajeEvent.ValorParcial = 0
                    Me.PorcentajeEvent.Identificador = informeError

                    Me.Progress.Report(Me.PorcentajeEvent)

                End If

                Me.log.WriteEntryError(informeError)
                Me.SetResultadoValidacion = New ValidationResult2026(False, informeError)


            Finally
                ' Runs on every path. The guard covers the early cancellation exit, where no log
                ' has been created yet.
                If Me.log IsNot Nothing Then Me.log.Close()
                Me.IsBusy = False
            End Try

        End Sub

        ''' <summary>
        ''' Handles one folder and then its children, depth first. It counts the folder as treated
        ''' before the cancellation check, so a folder skipped on cancellation still adds to the
        ''' treated total.
        ''' </summary>
        Protected Sub CargarDirectoriosRecursiva(paramDirectorioString As String)

            Me.Contadores.SumarUnoTotalTratados()

            '--- Comprobar si procede o no cancelar la tarea
            If Me.TokenCancelacion <> Nothing Then
                If Me.TokenCancelacion.IsCancellationRequested Then
                    Me.TaskStatus = Threading.Tasks.TaskStatus.Canceled
                    ' On cancellation it only returns. The caller's loop keeps calling this method
                    ' for the remaining siblings, and each of those calls returns here the same
                    ' way.
                    Exit Sub
                End If
            End If

            '--- Comunicar el porcentaje de tarea realizado
            If Me.Progress IsNot Nothing Then

                Me.campoPorcentajeTextoInformacion = "Carga recursiva"
                Me.PorcentajeEvent.Valor100Por100 = 100
                Me.PorcentajeEvent.ValorParcial += 1
                If Me.PorcentajeEvent.ValorParcial > 98 Then
                    Me.PorcentajeEvent.ValorParcial = 0
                End If
                Me.PorcentajeEvent.Identificador = String.Format("Directorio ({0,4}) - {1}", Me.Contadores.GetValor(Me.Contadores.CONTADOR_TOTAL_TRATADOS), paramDirectorioString)

                Me.Progress.Report(Me.PorcentajeEvent)

            End If

            '--- Validar el nuevo directorio recibido
            Me.ObjValidaDirectorios.Validate(paramDirectorioString)

            If ObjValidaDirectorios.IsValid = False Then
                ' A rejected folder is logged as a warning with the validator's reason.
                Dim laLinea As New LineaLog2020(MyEventLogEntryType.Warning, ObjValidaDirectorios.ResultadoValidacion.ErrorContent.ToString)
                Me.log.WriteEntry(laLinea)
                ' Keeps one counter per problem type, named after the TipoProblema value, on top
                ' of the rejected total, so the counter report breaks rejections down by cause.
                Me.Contadores.SumarUno(ObjValidaDirectorios.ResultadoValidacion.TipoProblema.ToString)
                Me.Contadores.SumarUnoTotalRechazados()
                ' Returning before the child loop means nothing under a rejected folder is ever
                ' visited or counted.
                Exit Sub
            Else
                Me.AuxAñadirDirectorioALaLista(paramDirectorioString)
            End If

            ' Comprobar si hay más subdirectorios
            For Each strDirectorio In Directory.GetDirectories(paramDirectorioString)

                ' Children are normalised to end with a separator before the recursive
                ' call.
                strDirectorio = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(strDirectorio)
                CargarDirectoriosRecursiva(strDirectorio)

            Next

        End Sub

        ''' <summary>
        ''' Must be called right after Validate for the same path. The added item is the validator's
        ''' current DirectoryInfo, not one built from the string parameter.
        ''' </summary>
        Protected Sub AuxAñadirDirectorioALaLista(paramDirectorioString As String)

            Me.ColeccionDirectoriosObservableDI.Add(Me.ObjValidaDirectorios.DirectorioQueSeAnalizaDI)
            Me.log.WriteEntry(" {0} ", paramDirectorioString)

            '--- Sumar al conjunto de contadores que controla el total de tratados y el total de aceptados
            Me.Contadores.SumarUnoTotalAceptados()

        End Sub

        ''' <summary>
        ''' Raised only from CanExecute, and only when its answer differs from the previous call.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Holds the last answer from CanExecute. It starts at True, so the first call made without
        ''' a start folder raises CanExecuteChanged.
        ''' </summary>
        Dim campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' The only condition checked is that a start folder object is assigned. Whether the folder
        ''' exists is checked later, in CargarDirectorios.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim Resultado As Boolean = True

            If Me.DirectorioInicialDeBusquedaDI Is Nothing Then Resultado = False

            If Equals(Me.campoCanExecuteAnterior, Resultado) = False Then
                Me.campoCanExecuteAnterior = Resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return Resultado

        End Function

        ''' <summary>
        ''' Lanzar la busqueda
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            ' Runs synchronously on the calling thread. Progress reports and collection changes
            ' happen on that same thread.
            Me.CargarDirectorios()
        End Sub

        ''' <summary>
        ''' Builds a text summary of the options, the start folder and the collected folders.
        ''' DirectorioInicialDeBusquedaDI must be set, because its FullName is read without a check.
        ''' </summary>
        Public Function ToInforme() As String

            Dim informeError As String
            Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-50}: [{1}]", " Clase", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("{0,-50}: [{1}]", " - Fecha local ", Date.Now.ToString("F"))
                sw.WriteLine("{0,-50}: [{1}]", " - Se escribe el informe Log                    ", Me.SeEscribeElLog)
                sw.WriteLine("-------------------------------------")
                sw.WriteLine("{0,-50}: [{1}]", " - Buscar (recursivamente) En Subdirectorios    ", Me.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Raíz De Unidades        ", Me.OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios ReadOnly                ", Me.OpcionesDeBusqueda.PermitirDirectoriosReadOnly)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Ocultos                 ", Me.OpcionesDeBusqueda.PermitirDirectoriosOcultos)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Vacíos                  ", Me.OpcionesDeBusqueda.PermitirDirectoriosVacios)
                sw.WriteLine("{0,-50}: [{1}]", " - Permitir Directorios Que No Existen En Disco ", Me.OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco)
                ' The {0,-50} format left-aligns the labels in a wider column than the one used in
                ' the run log.
                sw.WriteLine("{0,-50}: [{1}]", " - Directorio Inicial De Búsqueda               ", Me.DirectorioInicialDeBusquedaDI.FullName)
                sw.WriteLine("-------------------------------------")
                If Me.ColeccionDirectoriosObservableDI Is Nothing OrElse Me.ColeccionDirectoriosObservableDI.Count < 1 Then
                    sw.WriteLine("No hay directorios listados")
                Else
                    sw.WriteLine("Lista de directorios")
                    For Each itemDirectorio In Me.ColeccionDirectoriosObservableDI
                        sw.WriteLine(" - {0}", itemDirectorio.FullName)
                    Next
                    ' The counter report is printed only when at least one folder was listed, so a
                    ' run that accepted nothing shows no totals here.
                    sw.WriteLine(Me.Contadores.ToInforme)
                End If
                sw.WriteLine(" /Eof")

                sw.Flush()
                informeError = sw.ToString
            End Using

            Return informeError

        End Function

    #Region "IDisposable Support"

        ''' <summary>
        ''' Releases the log, options, validator, counters and collection only when called from
        ''' Dispose (True). IsDisposed prevents a second pass.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            If Me.IsDisposed = False Then
                If paramQuienMeLLama = True Then
                    If Me.log IsNot Nothing Then
                        Me.log.Dispose()
                        Me.log = Nothing
                    End If
                    ' Disposes the options object even when it was passed in by the caller, so the
                    ' caller must not reuse it after this instance is disposed.
                    If Me.OpcionesDeBusqueda IsNot Nothing Then
                        Me.OpcionesDeBusqueda.Dispose()
                        Me.OpcionesDeBusqueda = Nothing
                    End If

                    If Me.ObjValidaDirectorios IsNot Nothing Then
                        Me.ObjValidaDirectorios.Dispose()
                        Me.ObjValidaDirectorios = Nothing
                    End If

                    If Me.DirectorioInicialDeBusquedaDI IsNot Nothing Then
                        Me.DirectorioInicialDeBusquedaDI = Nothing
                    End If

                    If Me.ColeccionDirectoriosObservableDI IsNot Nothing Then
                        ' The collection is cleared before the reference is dropped. Any UI bound
                        ' to it therefore receives a Reset notification and shows an empty list.
                        Me.ColeccionDirectoriosObservableDI.Clear()
                        Me.ColeccionDirectoriosObservableDI = Nothing
                    End If

                    If Me.Contadores IsNot Nothing Then
                        ' The counters are disposed but the reference is kept, because the
                        ' property is read-only.
                        Me.Contadores.Dispose()
                    End If
                End If

                Me.SeEscribeElLog = False

                ' Llamar a la función desechar base.
                MyBase.Dispose(True)
            End If

        End Sub

    #End Region

    End Class

End Namespace
