Imports System.Globalization
Imports Dll_Infraestructura2026.Util.Extension
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Task

Namespace Util.Directorios

''' <summary>
''' Dado un directorio
''' lo copia a un directorio destino
''' </summary>
Public Class CopiarDirectorioCQS
    Inherits VariablesTaskBase
    Implements ICommandSencilla, IDisposable

    ''' <summary>
    ''' Esta forma de hacer la copia de los directorios y su contenido
    ''' </summary>
    Public Enum FormaDeHacerlaCopiaE
        ''' <summary>
        '''Si el origen es [C:\temp]  
        '''el destino [..\destino]
        '''La copia [   destino\temp\ Sin hacerlo recursivo sobre el origen 
        '''Solo sobre el primer nivel]
        ''' </summary>
        CopiarSoloUnDirectorio
        ''' <summary>
        '''Si el origen es [C:\temp]  
        '''el destino [..\destino]
        '''La copia [   destino\temp\ Hacerlo recursivo sobre el origen 
        '''Es decir dentro de temp hay 2 subdirectorios,
        '''pues los crea dentro de destino\temp]
        ''' </summary>
        CopiaRecursiva
    End Enum
    Private campoValorEntradaDirectorioOriginal As System.IO.DirectoryInfo
    Private campoValorEntradaDirectorioCopia As System.IO.DirectoryInfo
    Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True

    Public Property ValorEntradaDirectorioOriginalDI As System.IO.DirectoryInfo
        Get
            If campoValorEntradaDirectorioOriginal Is Nothing Then Return Nothing

            Return campoValorEntradaDirectorioOriginal
        End Get

        Set(paramValue As System.IO.DirectoryInfo)
            Dim SeCambioValorEntradaDirectorioCopia As Boolean = False

            If campoValorEntradaDirectorioOriginal Is Nothing AndAlso paramValue Is Nothing Then
                SeCambioValorEntradaDirectorioCopia = False
            End If

            'Si es nothing y me llega un objeto valido
            If campoValorEntradaDirectorioOriginal Is Nothing AndAlso Not paramValue Is Nothing Then
                ' A new DirectoryInfo is built from FullName, so the stored object is not the
                ' caller's instance.
                campoValorEntradaDirectorioOriginal = New System.IO.DirectoryInfo(paramValue.FullName)
                SeCambioValorEntradaDirectorioCopia = True
            End If

            'si no tiene ningun valor y me llega nothing salgo 
            If Not campoValorEntradaDirectorioOriginal Is Nothing AndAlso paramValue Is Nothing Then
                SeCambioValorEntradaDirectorioCopia = True
                campoValorEntradaDirectorioOriginal = Nothing
            End If

            'miro si traen el mismo valor
            If Not campoValorEntradaDirectorioOriginal Is Nothing AndAlso
                Not paramValue Is Nothing Then
                ' The comparison ignores case under the current culture. A path that differs only
                ' in case keeps the stored instance.
                If Not String.Equals(campoValorEntradaDirectorioOriginal.FullName, paramValue.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    'Son objetos distintos actualizo
                    campoValorEntradaDirectorioOriginal = New System.IO.DirectoryInfo(paramValue.FullName)
                    SeCambioValorEntradaDirectorioCopia = True
                End If
            End If
            If SeCambioValorEntradaDirectorioCopia Then
            End If
        End Set
    End Property
    Public Property ValorEntradaDirectorioDestinoDI As System.IO.DirectoryInfo
        Get
            If campoValorEntradaDirectorioCopia Is Nothing Then Return Nothing

            Return campoValorEntradaDirectorioCopia
        End Get
        Set(paramValue As System.IO.DirectoryInfo)
            Dim SeCambioValorEntradaDirectorioDestino As Boolean = False

            If campoValorEntradaDirectorioCopia Is Nothing AndAlso paramValue Is Nothing Then
                SeCambioValorEntradaDirectorioDestino = False
            End If

            'Si es nothing y me llega un objeto valido
            If campoValorEntradaDirectorioCopia Is Nothing AndAlso Not paramValue Is Nothing Then
                ' As with the origin, a copy built from FullName is stored instead of the caller's
                ' object.
                campoValorEntradaDirectorioCopia = New System.IO.DirectoryInfo(paramValue.FullName)
                SeCambioValorEntradaDirectorioDestino = True
            End If

            'si no tiene ningun valor y me llega nothing salgo 
            If Not campoValorEntradaDirectorioCopia Is Nothing AndAlso paramValue Is Nothing Then
                SeCambioValorEntradaDirectorioDestino = True
                campoValorEntradaDirectorioCopia = Nothing
            End If

            'miro si traen el mismo valor
            If Not campoValorEntradaDirectorioCopia Is Nothing AndAlso Not paramValue Is Nothing Then
                ' Same rule as the origin: a path that differs only in case, under the current
                ' culture, keeps the stored instance.
                If Not String.Equals(campoValorEntradaDirectorioCopia.FullName, paramValue.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    'Son objetos distintos actualizo
                    campoValorEntradaDirectorioCopia = New System.IO.DirectoryInfo(paramValue.FullName)
                    SeCambioValorEntradaDirectorioDestino = True
                End If
            End If
            If SeCambioValorEntradaDirectorioDestino Then
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is CopiarSoloUnDirectorio; the constructor sets it explicitly as well.
    ''' </summary>
    Public Property ValorEntradaFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE

    Private CampoLog As ILogSencillo2020

    Public Property SeEscribeElLog As Boolean = True

    ''' <summary>
    ''' Set on each run and compared with every source file, so the run's own log is never copied.
    ''' </summary>
    Protected NOMBRE_FICHERO_LOG_FI As System.IO.FileInfo
    Private Contadores As DiccionarioContadores
    Private textoMensajeLogNumeroFicherosCopiados As String = String.Empty
    Private textoMensajeParaErrorContent As String = String.Empty

#Region "Constructor"
    ''' <summary>
    ''' The result starts as invalid, with a "not yet run" message, so reading it before a run never
    ''' looks like success.
    ''' </summary>
    Protected Sub New()
        SeEscribeElLog = True
        ValorEntradaDirectorioOriginalDI = Nothing
        ValorEntradaDirectorioDestinoDI = Nothing
        ValorEntradaFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio

        'Resultado de la validacion
        Me.SetResultadoValidacion = New ValidationResult2026(False, $"Proceso [{System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name}-{System.Reflection.MethodInfo.GetCurrentMethod.Name}] aun no se ha ejecutado ")
    End Sub

    Public Shared Function CreateNew() As CopiarDirectorioCQS
        ' Returns an instance with no paths and a single-level copy mode; both paths must be set
        ' before Execute.
        Dim ElObjeto As New CopiarDirectorioCQS()
        Return ElObjeto

    End Function

    Public Shared Function Create(
            ByVal paramDirectorioOriginalDI As System.IO.DirectoryInfo,
            ByVal paramDirectorioDestinoDI As System.IO.DirectoryInfo,
            ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE) As CopiarDirectorioCQS
        ' Unlike the public constructor, nulls pass through here unchecked.
        Dim ElObjeto As New CopiarDirectorioCQS() With {
            .ValorEntradaDirectorioOriginalDI = paramDirectorioOriginalDI,
            .ValorEntradaDirectorioDestinoDI = paramDirectorioDestinoDI,
            .ValorEntradaFormaDeHacerlaCopiaE = paramFormaDeHacerlaCopiaE
        }
        Return ElObjeto
    End Function

    Public Sub New(
             ByVal paramDirectorioOriginalDI As System.IO.DirectoryInfo,
            ByVal paramDirectorioDestinoDI As System.IO.DirectoryInfo,
            ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE)
        ' The protected constructor runs first, so the defaults and the "not yet run" result are
        ' set before the arguments are assigned.
        MyClass.New()

        ' These checks throw before any property is assigned.
        ArgumentNullException.ThrowIfNull(paramDirectorioOriginalDI, NameOf(paramDirectorioOriginalDI))
        ArgumentNullException.ThrowIfNull(paramDirectorioDestinoDI, NameOf(paramDirectorioDestinoDI))

        Me.ValorEntradaDirectorioOriginalDI = paramDirectorioOriginalDI
        Me.ValorEntradaDirectorioDestinoDI = paramDirectorioDestinoDI
        Me.ValorEntradaFormaDeHacerlaCopiaE = paramFormaDeHacerlaCopiaE
    End Sub
#End Region

#Region "Metodo publico Main,Copy file"
    ''' <summary>
    ''' Invoca la función que contiene la copia
    ''' de los fichero
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CopyDirectory()

        AccionCopiarDirectorios()
    End Sub
#End Region

#Region "Metodos privados copiar directorios"

    ''' <summary>
    ''' Esta función copia un directorio
    ''' de origen ParamDirectorioOriginal
    ''' a un directorio de Destino ParamDirectorioDestino
    ''' Se le pasa un Directorio de entrada, en la función
    ''' se tienen que sacar los subdirectorio que hubiera
    ''' 
    ''' Este metodo vuelve a ser llamado recursivamente
    '''  recorriendo UNA VEZ A cada subdirectorio
    ''' que venga de un ParamDirectorioOriginalDI
    ''' Es decir si tiene 6 subdirectorios se llama 7 veces 
    '''a este metodo, es llamado en un "foreach" 
    ''' Como parámetro se le pasan por orden, el directorio 
    ''' de origen, de destino ya que se debe copiar de origen
    ''' a destino, 
    ''' y en caso de que la forma de hacer la copia, sea recursiva 
    ''' de forma que copie directorios y subdirectorios
    ''' </summary>
    ''' <param name="paramDirectorioOriginalDI">el directorio a copiar</param>
    ''' <param name="paramDirectorioDestinoDI">directorio de copia</param>
    ''' <param name="paramFormaDeHacerlaCopiaE">Forma de hacer la copia</param>
    ''' <remarks></remarks>
    Private Sub AuxCopyDirectory(ByVal paramDirectorioOriginalDI As System.IO.DirectoryInfo,
                                 ByVal paramDirectorioDestinoDI As System.IO.DirectoryInfo,
                                 ByVal paramFormaDeHacerlaCopiaE As FormaDeHacerlaCopiaE)

        'Se lleva una relación de los ficheros copiados
        'Y de los que no
        'Con el resultado y el por qué de que no se hayan copiado
        Try

            'Obtengo una referenia a los sub directorios
            'Para el caso en el que se trate de un proceso recursivo
            Dim losSubdirectoriosDI() As System.IO.DirectoryInfo = paramDirectorioOriginalDI.GetDirectories()

            'Creo el directorio destino
            System.IO.Directory.CreateDirectory(paramDirectorioDestinoDI.FullName)

            ' The subfolder list was read before the destination was created, so a destination
            ' nested inside the source is not in that list and this level does not copy it into
            ' itself.
            CampoLog.WriteEntry("--------")
            Me.textoMensajeParaErrorContent = $"** Creado el directorio [{paramDirectorioDestinoDI.FullName}]"
            CampoLog.WriteEntry("Iniciando el proceso de copia de los ficheros del directorio")
            CampoLog.WriteEntry("--------")
            CampoLog.WriteEntry(Me.textoMensajeParaErrorContent)

            'Para poder situar el contador en el objeto correcto
            Me.Contadores.SumarUno("TotalDirectoriosCopiados")
            'Para el Total de último nivel trata y superado
            Me.Contadores.SumarUnoTotalTratados()
            ' Each directory adds one to treated and accepted, so those totals count directories
            ' as well as files.
            Me.Contadores.SumarUnoTotalAceptados()

            Me.textoMensajeParaErrorContent = $"** Iniciando la copia de los ficheros"
            CampoLog.WriteEntry(Me.textoMensajeParaErrorContent)

            'Inicio la barra de porcentaje
            CampoLog.WriteEntry("Iniciando el proceso del copia del directorio")
            CampoLog.WriteEntry("--------")

            'Inicio el valor de para lo que valga 100% y lo que valga 0% 
            campoPorcentajeTareaRealizada = 0
            'Compruebo todos directorios hijos
            campoPorcentajeValor100x100Trabajo = Me.ValorEntradaDirectorioOriginalDI.GetDirectories.Length

            Me.textoMensajeParaErrorContent = $"Iniciando el proceso del copia del directorio"
            'Llamada al Reporteador de PROGRESO
            If Not Me.Progress Is Nothing Then
                PorcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                PorcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                'Establezco el identificador unico para reportar el progreso. De momento vacio
                PorcentajeEvent.Identificador = String.Empty
                Me.Progress.Report(PorcentajeEvent)
            End If
            CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent)


            'El Sleep solo lo uso para ralentizar la ejecucion del periodo
            System.Threading.Thread.Sleep(25)

            'Compruebo si me ha llegado la notificacion de que quieren cancelar
            'En teoria aqui se procesa el valor de una tarea lanzada de forma asincrona
            If Not Me.TokenCancelacion = Nothing Then
                ' Cancellation is only checked between steps: before the files, after each file
                ' and after the file loop. A CopyTo already running always finishes.
                If Me.TokenCancelacion.IsCancellationRequested = True Then
                    Me.TaskStatus = TaskStatus.Canceled
                    Me.IsBusy = False
                    'tiene pinta de que sea codigo especifico para la tarea asincrona en cuestion
                    Me.SetResultadoValidacion = New ValidationResult2026(False, $"[copia del directorio] Tarea cancelada por el usuario")

                    Return
                End If
            End If

            Me.textoMensajeParaErrorContent = $"Copia de ficheros del directorio"

            'Compruebo el total de ficheros
            campoPorcentajeValor100x100Trabajo = paramDirectorioOriginalDI.GetFiles.Length
            ' Progress restarts for each directory, measured against that directory's file count.
            ' With 4 files it reports 1/4, 2/4, 3/4 and 4/4.
            campoPorcentajeTareaRealizada = 0

            'Copy all the files of the current directory.
            For Each flNext As System.IO.FileInfo In paramDirectorioOriginalDI.GetFiles()
                'Si el fichero es el propio fichero LOG del proceso
                'no se copia
                If UtilExtension.Equals(flNext, Me.NOMBRE_FICHERO_LOG_FI) Then
                    ' The process's own log file is not copied if it turns up in the source tree.
                    ' It counts as treated and rejected under TotalLogRechazados, not as a failed
                    ' copy.
                    Me.textoMensajeParaErrorContent = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                    False,
                                    "Copy fichero",
                                    flNext.Name,
                                    Nothing,
                                    "Es un fichero LOG (mio) - No se copia")
                    CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent)
                    'El objetivo de mis ficheros LOG es dar testigo
                    'de lo que hace el programa, y no son parte de
                    'la tesis, ni contienen informacion (en general interesante)
                    'No los copio
                    Me.Contadores.SumarUno("TotalLogRechazados")
                    Me.Contadores.SumarUnoTotalTratados()
                    Me.Contadores.SumarUnoTotalRechazados()
                Else
                    ' Only the file name is kept, so files land directly in this level's
                    ' destination folder.
                    Dim destinoFile As String = System.IO.Path.Combine(paramDirectorioDestinoDI.FullName, flNext.Name)
                    'Copio el fichero
                    Try
                        ' Counted as treated before the copy, so every file not skipped adds one
                        ' to treated and then exactly one to accepted or to rejected.
                        Me.Contadores.SumarUnoTotalTratados()
                        ' FileInfo.CopyTo without an overwrite flag throws IOException when the
                        ' target file already exists; the Catch below counts that as
                        ' FicherosCopiaFallida and the loop goes on with the next file.
                        flNext.CopyTo(destinoFile)

                        Me.textoMensajeParaErrorContent = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                True,
                                                                "Copy fichero",
                                                                flNext.Name,
                                                                Nothing,
                                                                $"Copia Ok - TO  [{destinoFile}]")
                        CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent)
                        Me.Contadores.SumarUno("TotalFicherosCopiados")
                        Me.Contadores.SumarUnoTotalAceptados()

                    Catch ex As Exception
                        ' A failing file is logged and counted, and the loop continues with the
                        ' next file.
                        Me.textoMensajeParaErrorContent = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                False,
                                                                "Copy fichero",
                                                                flNext.Name,
                                                                ex.GetType.ToString,
                                                                $"Copia Fallida - [{ex.Message}]")
                        CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent)
                        Me.Contadores.SumarUno("FicherosCopiaFallida")
                        Me.Contadores.SumarUnoTotalRechazados()
                    End Try
                End If
                ' This counts every file handled, including the skipped log and failed copies. The
                ' successful copies are in TotalFicherosCopiados.
                Me.campoPorcentajeTareaRealizada += 1
                If Not Me.Progress Is Nothing Then
                    PorcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                    PorcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                    'Establezco el identificador unico para reportar el progreso. De momento vacio
                    PorcentajeEvent.Identificador = String.Empty
                    Me.Progress.Report(PorcentajeEvent)
                End If

                'Compruebo si me ha llegado la notificacion de que quieren cancelar
                'En teoria aqui se procesa el valor de una tarea lanzada de forma asincrona
                If Not Me.TokenCancelacion = Nothing Then
                    If Me.TokenCancelacion.IsCancellationRequested = True Then
                        Me.TaskStatus = TaskStatus.Canceled
                        Me.IsBusy = False
                        'tiene pinta de que sea codigo especifico para la tarea asincrona en cuestion
                        Me.textoMensajeParaErrorContent = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                          False,
                                                                          "Copy directorio",
                                                                          Nothing,
                                                                          Nothing,
                                                                          "Tarea cancelada por el usuario")
                        CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent)
                        CampoLog.WriteEntryWarning($"TaskStatus..: [{Me.TaskStatus.ToString()}] ")
                        ' Returning skips the remaining files and the subfolders of this
                        ' directory.
                        Return
                    End If
                End If

            Next

            ' The number here is the count of files handled in this directory only, not a total
            ' for the whole run.
            Me.textoMensajeLogNumeroFicherosCopiados = $"Copiados [{campoPorcentajeTareaRealizada}] fichero(s)"
            CampoLog.WriteEntry(Me.textoMensajeLogNumeroFicherosCopiados)

            'Compruebo si me ha llegado la notificacion de que quieren cancelar
            'En teoria aqui se procesa el valor de una tarea lanzada de forma asincrona
            If Not Me.TokenCancelacion = Nothing Then
                If Me.TokenCancelacion.IsCancellationRequested = True Then
                    Me.TaskStatus = TaskStatus.Canceled
                    Me.IsBusy = False
                    'tiene pinta de que sea codigo especifico para la tarea asincrona en cuestion
                    Me.textoMensajeParaErrorContent = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                      False,
                                                                      "Copy directorio",
                                                                      Nothing,
                                                                      Nothing,
                                                                      "Tarea cancelada por el usuario")
                    CampoLog.WriteEntryWarning(Me.textoMensajeParaErrorContent)
                    CampoLog.WriteEntryWarning($"TaskStatus..: [{Me.TaskStatus.ToString()}] ")
                    Return
                End If
            End If
            ' Only CopiaRecursiva descends into subfolders. The single-level mode copies just the
            ' files of the origin.
            If paramFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiaRecursiva Then
                ' Si la copia es recursiva, debo
                ' Añadir aquí la llamada recursiva a 
                'todos los subdirectorios
                For Each diSourceSubDir As System.IO.DirectoryInfo In losSubdirectoriosDI
                    ' Each subfolder goes under the current destination with the same name; a
                    ' subfolder "a" goes to Path.Combine(destination, "a").
                    Dim nextTargetSubDir As String = System.IO.Path.Combine(paramDirectorioDestinoDI.FullName, diSourceSubDir.Name)
                    Dim nextTargetSubDirDI As New System.IO.DirectoryInfo(nextTargetSubDir)
                    AuxCopyDirectory(diSourceSubDir, nextTargetSubDirDI, FormaDeHacerlaCopiaE.CopiaRecursiva)

                Next
            End If

            ' Reached only when every file of this level was handled without cancellation. Only
            ' the top level reports completion, so a poller does not stop while subfolders are
            ' still copying, and a subfolder that failed or was cancelled keeps its status and result.
            If paramDirectorioOriginalDI Is Me.ValorEntradaDirectorioOriginalDI AndAlso
               Me.TaskStatus <> TaskStatus.Faulted AndAlso Me.TaskStatus <> TaskStatus.Canceled Then
                Me.SetResultadoValidacion = ValidationResult2026.ValidResult
                Me.TaskStatus = TaskStatus.RanToCompletion
                Me.IsBusy = False

                Me.SetResultadoValidacion = New ValidationResult2026(True, $"[Auxiliar Copia del directorio] - Terminado sin problemas")
            End If
        Catch ex As Exception
            'La excepcion se dispara y se gestionA en la funcion asincrona que lo invoca
            Me.TaskStatus = TaskStatus.Faulted
            ' The exception is not rethrown: a failing folder, for example one whose listing is
            ' denied, ends only its own call, and a parent level goes on with its next subfolder.
            Me.IsBusy = False
            Me.SetResultadoValidacion = New ValidationResult2026(False, ex.Message)

        End Try

    End Sub

#End Region


#Region "Implementacion ICommand"
    ''' <summary>
    ''' Este evento se delcara para las clases que necesitan ejecutar
    ''' algún tipo de acción asincrona
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Starts as True, so the first CanExecute that returns False raises CanExecuteChanged, while a
    ''' first True raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' Válida si se pueden cumplir las reglas de negocio para 
    ''' ejecutar esta clase/comando.
    ''' </summary>
    ''' <returns>True si se cumplen las reglas de negocio.</returns>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

        ' CanExecute also overwrites ResultadoValidacion, because Validate stores its result as a
        ' side effect.
        Dim Result As Boolean = True
        'Hacer here las comprobaciones que sean oportunas
        Dim respuestaValidacion As ValidationResult2026 = Me.Validate()
        If Not respuestaValidacion.IsValid Then
            Result = False
        End If

        'Cuando la logica interna de este comando cambia
        'se dispara el evento canExecuteChange
        'puede cambiar o no
        If Not Object.Equals(Me.campoCanExecuteAnterior, Result) Then
            campoCanExecuteAnterior = Result
            'Disparar el evento
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Invoca el algoritmo de ejecución principal.
    ''' </summary>
    Public Sub Execute() Implements ICommandSencilla.Execute

        ' Invalid input sets Faulted and then throws through DisparararErrorExecute, so Execute
        ' never returns normally on invalid input.
        If Not Me.CanExecute() Then
            Me.TaskStatus = TaskStatus.Faulted
            Me.DisparararErrorExecute()
        Else
            Me.CopyDirectory()
        End If
    End Sub

    ''' <summary>
    ''' Builds a text report of every rule the inputs break, writes it to the application log and
    ''' always throws an ArgumentException carrying the same text.
    ''' </summary>
    Private Sub DisparararErrorExecute()
        Dim strBuilder As String = String.Empty

        'Meto en el string Builder todo el texto del error
        Using sw As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
            sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            sw.WriteLine("Esta FUNCION [{0}]", "ICommandSencilla.Execute")
            sw.WriteLine("Se encarga de copiar un directorio completo")
            sw.WriteLine("copiando unicamente un nivel o bien todo de forma recursiva")
            sw.WriteLine("----")
            sw.WriteLine("Recibe por parámetro:")
            sw.WriteLine("Un objeto [DirectorioOriginalDI] ")
            sw.WriteLine("Un objeto [DirectorioDestinoDI] ")
            sw.WriteLine("Un objeto [Forma de hacer la copia] ")
            sw.WriteLine("----")
            sw.WriteLine("PROBLEMAS")
            sw.WriteLine("----")
            sw.WriteLine("Valores de las propiedades de la clase usadas por la función [ICommandSencilla.Execute]")
            ' Refresh makes Exists reflect the disk now rather than the state cached when the
            ' DirectoryInfo was built.
            Me.ValorEntradaDirectorioOriginalDI?.Refresh()
            If Me.ValorEntradaDirectorioOriginalDI Is Nothing Then
                sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioOriginalDI ", "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioOriginalDI ", Me.ValorEntradaDirectorioOriginalDI.FullName)
                If Not Me.ValorEntradaDirectorioOriginalDI.Exists Then
                    sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioOriginalDI ", "ERROR - Regla de negocio, TIENE que EXISTIR en el disco")
                End If
            End If
            Me.ValorEntradaDirectorioDestinoDI?.Refresh()
            If Me.ValorEntradaDirectorioDestinoDI Is Nothing Then
                sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioDestinoDI ", "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioDestinoDI ", Me.ValorEntradaDirectorioDestinoDI.FullName)
                ' The copy expects a destination that does not yet exist; an existing one is
                ' reported as a rule error.
                If Me.ValorEntradaDirectorioDestinoDI.Exists Then
                    sw.WriteLine("{0,-30} [{1}]", "Parámetro DirectorioDestinoDI ", "ERROR - Regla de negocio, No TIENE que existir en el disco")
                End If
            End If
            sw.WriteLine("{0,-30} [{1}]", "Forma de hacer la copia del directorio ", Me.ValorEntradaFormaDeHacerlaCopiaE.ToString)

            sw.WriteLine("----")
            sw.WriteLine("/ Eof")
            sw.Flush()
            strBuilder = sw.ToString()
        End Using
        'Grabo el texto en el fichero log
        Using logAplicacion As New LogAplicacion2020(Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            logAplicacion.WriteEntryError(strBuilder)

        End Using

        'La excepcion al ser un evento asincrono se tiene que gestionar en la funcion asincrona
        Throw New ArgumentException(strBuilder)
    End Sub

    ''' <summary>
    ''' Valida las propiedades y devuelve el resultado de
    ''' las validaciones
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Validate() As ValidationResult2026
        ' The result is stored in ResultadoValidacion as well as returned, so later reads see the
        ' latest validation.
        Using VR As CopiarDirectorioValidationRule = CopiarDirectorioValidationRule.CreateNew()
            'Guardo el resultado de la validación
            'Si ha ido bien o no
            Me.SetResultadoValidacion = VR.Validate(Me, CultureInfo.CurrentCulture)

        End Using

        Return Me.ResultadoValidacion
    End Function
#End Region

#Region "Implementacion de IDisposable"
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property
    Protected Overridable Shadows Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' paramQuienMeLLama False releases nothing, and once the flag is set further calls do
        ' nothing.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                'Libero recursos

                Me.campoDisposedValue = True
                ' Assigning Nothing goes through the property setters, which clear the stored
                ' DirectoryInfo.
                If Not Me.ValorEntradaDirectorioOriginalDI Is Nothing Then
                    Me.ValorEntradaDirectorioOriginalDI = Nothing
                End If
                If Not Me.ValorEntradaDirectorioDestinoDI Is Nothing Then
                    Me.ValorEntradaDirectorioDestinoDI = Nothing
                End If


                ' The log is flushed and disposed only while it is still open, so calling Dispose
                ' twice does not touch it again.
                If Not Me.CampoLog Is Nothing Then
                    If Not Me.CampoLog.IsDisposed Then
                        Me.CampoLog.Flush()
                        Me.CampoLog.Dispose()
                        System.Threading.Thread.Sleep(1000)
                    End If
                End If

                ' The mode goes back to its default value.
                Me.ValorEntradaFormaDeHacerlaCopiaE = FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio

            Else
                'no quieren liberar el recurso
            End If
        End If
    End Sub
    Public Shadows Sub Dispose() _
    Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Metodo asincrono copiar directorios"
    ''' <summary>
    ''' Valida las propiedades, prepara el fichero LOG y los contadores
    ''' y lanza de forma asincrona la copia del directorio
    ''' </summary>
    ''' <returns>El resultado de la validación/ejecución</returns>
    Private Async Function AccionCopiarDirectorios() As System.Threading.Tasks.Task(Of ValidationResult2026)
        ' This placeholder is replaced straight away by the Validate result.
        Me.SetResultadoValidacion = New ValidationResult2026(False, "Proceso [AccionCopiarDirectorios] aun no se ha ejecutado ")

        'Compruebo las reglas de negocio
        Me.SetResultadoValidacion = Me.Validate()
        If Not Me.ResultadoValidacion.IsValid Then
            Me.TaskStatus = TaskStatus.Faulted
            Me.IsBusy = False
            Me.SetResultadoValidacion = New ValidationResult2026(Me.ResultadoValidacion.IsValid, Me.ResultadoValidacion.ErrorContent)
            ' This call always throws ArgumentException, so the Return below is not reached;
            ' inside this Async function the exception is stored in the returned task instead of
            ' reaching the caller directly.
            Me.DisparararErrorExecute()
            Return Me.ResultadoValidacion
        End If

        'Contadores para el informe final
        Me.Contadores = DiccionarioContadores.CreateNew()
        ' The counters are created fresh for each run and disposed in Finally, so the report
        ' covers one run only.
        Me.Contadores.ValorEntradaNombreDeEsteContador = "Copia completa de directorios"

        Try
            'Nombre del fichero LOG del proceso
            Dim directorioDelLog As String = Me.ValorEntradaDirectorioOriginalDI.FullName
            Dim nombreDelLog As String = "Informe_CopiaDeDirectorios"
            Dim extensionDelLog As String = "LandavelLog"
            Me.NOMBRE_FICHERO_LOG_FI = New System.IO.FileInfo($"{directorioDelLog}{nombreDelLog}.{extensionDelLog}")
            ' With logging off, a null logger is used, so every CampoLog call below works without
            ' a check.
            If Me.SeEscribeElLog Then
                Me.CampoLog = New LogSencillo2020(Me.NOMBRE_FICHERO_LOG_FI)
            Else
                Me.CampoLog = New LogSencillo2020Null()
            End If

            CampoLog.WriteEntry("--------")
            CampoLog.WriteEntry("Proceso [{0}]", New Object() {System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name})
            CampoLog.WriteEntry("Ejecutado el [{0} a las {1} ]", New Object() {Date.Now.ToLongDateString(), Date.Now.ToLongTimeString()})
            CampoLog.WriteEntry("--------")
            CampoLog.WriteEntry("Este proceso se encarga de copiar (recursivamente) un directorio")
            CampoLog.WriteEntry("copiando unicamente un nivel o bien todo de forma recursiva")
            CampoLog.WriteEntry("--------")
            CampoLog.WriteEntry("Iniciando proceso [copia del directorio]")
            CampoLog.WriteEntry("Origen. [{0}]", New Object() {Me.ValorEntradaDirectorioOriginalDI.FullName})
            CampoLog.WriteEntry("Destino [{0}]", New Object() {Me.ValorEntradaDirectorioDestinoDI.FullName})
            CampoLog.WriteEntry("Copia.. [{0}]", New Object() {Me.ValorEntradaFormaDeHacerlaCopiaE.ToString()})
            CampoLog.WriteEntry("--------")

            ' The status passes through Created and then Running, and each state is logged.
            Me.TaskStatus = TaskStatus.Created
            Me.IsBusy = True
            CampoLog.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString()}] ")
            Me.TaskStatus = TaskStatus.Running
            Me.IsBusy = True
            CampoLog.WriteEntry($"TaskStatus..: [{Me.TaskStatus.ToString()}] ")

            CampoLog.WriteEntry("Iniciando el proceso del [copia del directorio]")
            CampoLog.WriteEntry("--------")

            'Inicio el valor de para lo que valga 100% y lo que valga 0% 
            campoPorcentajeTareaRealizada = 0
            ' The first progress report is measured against the origin's subfolder count.
            campoPorcentajeValor100x100Trabajo = Me.ValorEntradaDirectorioOriginalDI.GetDirectories.Length

            Me.textoMensajeParaErrorContent = "Iniciando el proceso del [copia del directorio]"
            'Llamada al Reporteador de PROGRESO
            If Not Me.Progress Is Nothing Then
                PorcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                PorcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                'Establezco el identificador unico para reportar el progreso. De momento vacio
                PorcentajeEvent.Identificador = String.Empty
                Me.Progress.Report(PorcentajeEvent)
            End If
            CampoLog.WriteEntryInfo(Me.textoMensajeParaErrorContent)

            System.Threading.Thread.Sleep(25)

            'Compruebo si me ha llegado la notificacion de que quieren cancelar
            If Not Me.TokenCancelacion = Nothing Then
                If Me.TokenCancelacion.IsCancellationRequested = True Then
                    Me.TaskStatus = TaskStatus.Canceled
                    Me.IsBusy = False
                    Me.SetResultadoValidacion = New ValidationResult2026(False, " [copia del directorio] - Tarea cancelada por el usuario")
                    ' Exit Try skips the copy and the completion lines, but Finally still writes
                    ' the report and closes the log.
                    Exit Try
                End If
            End If

            'Lanzo la copia de forma asincrona
            Await System.Threading.Tasks.Task.Run(Sub() AuxCopyDirectory(Me.ValorEntradaDirectorioOriginalDI, Me.ValorEntradaDirectorioDestinoDI, Me.ValorEntradaFormaDeHacerlaCopiaE))

            ' A cancel or a failure inside the copy keeps its status; a failure keeps its result.
            If Me.TaskStatus = TaskStatus.Canceled Then
                Me.SetResultadoValidacion = New ValidationResult2026(False, " [copia del directorio] - Tarea cancelada por el usuario")
            ElseIf Me.TaskStatus <> TaskStatus.Faulted Then
                Me.TaskStatus = TaskStatus.RanToCompletion
                Me.SetResultadoValidacion = New ValidationResult2026(True, "[copia del directorio] - Terminado sin problemas")
            End If
            Me.IsBusy = False
        Catch ex As Exception
            Me.TaskStatus = TaskStatus.Faulted
            Me.IsBusy = False
            Me.SetResultadoValidacion = New ValidationResult2026(False, ex.Message)
        Finally
            ' Finally runs on success, on cancellation and on a caught exception, so the counter
            ' report is always written.
            CampoLog.WriteEntry("/Eof - proceso")
            CampoLog.WriteEntry(Me.Contadores.ToInforme())
            CampoLog.Flush()
            CampoLog.Close()
            Me.Contadores.Dispose()
            System.Threading.Thread.Sleep(50)
            Me.IsBusy = False
            ' Raised last, after the report is written, the log is closed and IsBusy is False.
            Me.OnZTaskTerminada()
        End Try

        Return Me.ResultadoValidacion
    End Function
#End Region

End Class
End Namespace
