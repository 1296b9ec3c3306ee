Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Ficheros
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Task
Imports Wpf_Dll_Libreria_2026.Util.Ficheros
Imports Wpf_Dll_Libreria_2026.Util.Ficheros.Busquedas

''' <summary>
''' Wraps a BuscarFicherosCqsTask as a simple command. Callers set the start directory and the
''' recursion flag through Create, a constructor or the properties, and then call Execute. Execute
''' validates through CanExecute, runs the inner search and copies the files it found into this
''' class's own collection. It then stores a success or error summary as the validation result
''' inherited from the base class. Progress and the cancellation token are only passed through to
''' the inner search.
''' </summary>
Public Class LecturaRecursivaFicherosTaskCQS
    Inherits VariablesTaskBase
    Implements ICommandSencilla
    Implements IDisposable


    ' CAMPOS BASE

    ''' <summary>
    ''' Directorio Inicial de la Búsqueda
    ''' </summary>
    Public Property DirectorioInicialDeBusquedaDI As DirectoryInfo = Nothing
    ''' <summary>
    ''' Copied into the inner search options on every run; Dispose resets it to False.
    ''' </summary>
    Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean = True
#Region "[Propiedades Enlazables [DependencyProperty/INotifyPropertyChanged] por el Usuario]"


    ''' <summary>
    ''' Backing store for both public views. Each successful run clears it and refills it, and
    ''' Dispose sets it to Nothing.
    ''' </summary>
    Protected campoObservableCollectionFicherosEncontradosFI As ObservableCollection(Of FileInfo) = New ObservableCollection(Of FileInfo)


    ''' <summary>
    ''' Returns the live instance itself, so a bound view receives the Clear and Add change
    ''' notifications made during each run.
    ''' </summary>
    Public ReadOnly Property ColeccionFicherosObservableFI As ObservableCollection(Of FileInfo)
        Get
            Return campoObservableCollectionFicherosEncontradosFI

        End Get

    End Property
    ''' <summary>
    ''' Builds a new list on every call, so a list already returned does not change later. For
    ''' example, a list taken after a run that found 3 files keeps those 3 entries even after a
    ''' later run finds 10.
    ''' </summary>
    Public ReadOnly Property ListaFicherosOfFileInfo As List(Of FileInfo)
        Get

            Dim miListaFicheros As New List(Of FileInfo)
            For Each itemFile As FileInfo In campoObservableCollectionFicherosEncontradosFI
                miListaFicheros.Add(itemFile)
            Next
            Return miListaFicheros

        End Get

    End Property

#End Region '[Propiedades Enlazables [DependencyProperty/INotifyPropertyChanged] por el Usuario]]"

#Region "[Constructores]"
    ' ESta clase se puede instanciar DE estas maneras

    Protected Sub New()
        ' Inicializo los parámetes de la Clase de Infraestructura Base.
        MyBase.New
        ' The starting state has no progress reporter and no running task; callers that need these
        ' assign them after construction.
        Me.Progress = Nothing
        Me.TokenCancelacion = Nothing
        Me.IsBusy = False
        Me.TaskStatus = TaskStatus.WaitingForActivation
        ' Progress starts at 0 out of 100 with empty text, and PorcentajeEvent is built from these
        ' same three values so that it matches the initial state.
        campoPorcentajeValor100x100Trabajo = 100
        campoPorcentajeTareaRealizada = 0
        campoPorcentajeTextoInformacion = String.Empty
        PorcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada, campoPorcentajeValor100x100Trabajo, campoPorcentajeTextoInformacion)
    End Sub

    ''' <summary>
    ''' Lectura Recursiva Ficheros Task CQS
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function CreateNew() As LecturaRecursivaFicherosTaskCQS
        ' The directory stays Nothing here, so Validate, and therefore Execute, fail until a
        ' caller sets DirectorioInicialDeBusquedaDI.
        Return New LecturaRecursivaFicherosTaskCQS
    End Function

    ''' <summary>
    ''' Lectura Recursiva Ficheros Task CQS
    ''' </summary>
    ''' <param name="paramDirectorioInicialDeBusquedaDI"></param>
    ''' <param name="paramPermitirBusquedasRecursivasEnSubdirectorios"></param>
    ''' <returns></returns>
    Public Shared Function Create(paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                                  paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean) As LecturaRecursivaFicherosTaskCQS
        ' The object initializer goes through the protected parameterless constructor, so the
        ' instance gets no progress reporter and no token.
        Return New LecturaRecursivaFicherosTaskCQS With {
            .DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI,
        .PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios}
    End Function

    ''' <summary>
    ''' Lectura Recursiva Ficheros Task CQS
    ''' </summary>
    ''' <param name="paramDirectorioInicialDeBusquedaDI"></param>
    ''' <param name="paramPermitirBusquedasRecursivasEnSubdirectorios"></param>
    Public Sub New(paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                   paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean)

        ' Passing Nothing for the CancellationToken parameter gives the default token, which can
        ' never be cancelled.
        Me.New(paramDirectorioInicialDeBusquedaDI,
               paramPermitirBusquedasRecursivasEnSubdirectorios,
               Nothing,
               Nothing)

    End Sub

    ''' <summary>
    ''' Lectura Recursiva Ficheros Task CQS
    ''' </summary>
    ''' <param name="paramDirectorioInicialDeBusquedaDI"></param>
    ''' <param name="paramPermitirBusquedasRecursivasEnSubdirectorios"></param>
    ''' <param name="paramProgress"></param>
    ''' <param name="paramTokenCancelacion"></param>
    Public Sub New(paramDirectorioInicialDeBusquedaDI As DirectoryInfo,
                   paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean,
                   paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                   paramTokenCancelacion As CancellationToken)

        ' Llamo al constuctor con parámetros por defecto y no hace falta que lo ponga aquí pues es el que siempre se llama
        Me.New()

        ' Digo al programador que le hago 2 asignaciones
        ' (por si no se da cuenta)
        ' y para que le salga en Intellisense
        ' la carga de trabajo.
        Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
        ' These assignments come after Me.New(), so they override the defaults that constructor
        ' just set.
        Me.PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios

        ' Esto me permite que
        ' --------------------------------------------------------------------------------------------
        ' Esta propiedad es la que procesa la interfaz de forma reactiva BindProgress
        Me.Progress = paramProgress
        ' Esta propiedad es la que procesa la interfaz de forma reactiva BindProgress
        Me.TokenCancelacion = paramTokenCancelacion
        ' --------------------------------------------------------------------------------------------
    End Sub
#End Region '[Constructores]"

#Region "EJECUCIÖN DEL TAREA"

    ''' <summary>
    ''' Called only from Execute after CanExecute returned True, so at validation time the start
    ''' directory was non-null and existed. Any exception from the inner search or from the copy is
    ''' caught here. Status then becomes Faulted and an invalid result replaces the stored one, so
    ''' callers learn of a failed search through TaskStatus and the validation result, not through
    ''' an exception.
    ''' </summary>
    Private Sub EjecutarTareaBusquedaFicheros()


        ' IsBusy and Running are set before the Try, so a bound view shows the busy state even if
        ' creating the inner task throws.
        Me.IsBusy = True
        Me.TaskStatus = TaskStatus.Running

        Try
            ' The inner task is disposed when this Using ends, so its file collection and its
            ' counts are read only inside the block.
            Using objLecturaRecursivaFicherosTask =
                New BuscarFicherosCqsTask(New OpcionesDeBusquedaVO, Me.DirectorioInicialDeBusquedaDI)

                ' 002 Primero, mandar la orden a los parametro
                objLecturaRecursivaFicherosTask.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = PermitirBusquedasRecursivasEnSubdirectorios
                ' Esto me permite que
                ' --------------------------------------------------------------------------------------------
                ' Esta propiedad es la que procesa la interfaz de forma reactiva BindProgress
                objLecturaRecursivaFicherosTask.Progress = Me.Progress
                ' Esta propiedad es la que procesa la interfaz de forma reactiva BindProgress
                objLecturaRecursivaFicherosTask.TokenCancelacion = Me.TokenCancelacion
                ' --------------------------------------------------------------------------------------------


                objLecturaRecursivaFicherosTask.Execute()


                ' Recreates the collection if Dispose had set the field to Nothing, so the Clear
                ' and Add calls below have an instance to work on.
                If campoObservableCollectionFicherosEncontradosFI Is Nothing Then
                    campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of FileInfo)
                End If

                ' Clearing first makes each run replace the previous result rather than add to it.
                ' A second run over a folder with 5 files leaves 5 entries, not 10.
                campoObservableCollectionFicherosEncontradosFI.Clear()


                ' Copies item by item into the existing instance instead of taking the inner
                ' collection, which keeps the object a view is bound to.
                For Each fichero As FileInfo In objLecturaRecursivaFicherosTask.ColeccionFicherosObservableFI
                    campoObservableCollectionFicherosEncontradosFI.Add(fichero)
                Next

                Dim miStringOut As String

                ' End Using Inmediato
                Using mio = New StringWriter
                    mio.WriteLine
                    mio.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
                    mio.WriteLine("Todo correcto")
                    mio.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", PermitirBusquedasRecursivasEnSubdirectorios)
                    mio.WriteLine("*Valor del directorio inicial: [{0}]", DirectorioInicialDeBusquedaDI.FullName)

                    ' Both counts are read from the inner task while it is still inside its Using
                    ' block.
                    mio.WriteLine("*Encontrados [{0}] Directorios", objLecturaRecursivaFicherosTask.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
                    mio.WriteLine("*Encontrados [{0}] Ficheros", objLecturaRecursivaFicherosTask.ColeccionFicherosObservableFI.Count)
                    mio.Flush()
                    miStringOut = mio.ToString
                End Using

                ' Fin del Sub

                Me.IsBusy = False
                Me.TaskStatus = TaskStatus.RanToCompletion
                ' Replaces the text left by Validate with the run summary, marked valid.
                Me.SetResultadoValidacion = New ValidationResult2026(True, miStringOut)

            End Using
        Catch ex As Exception
            ' On the error path the task is marked not busy and Faulted before the error text is
            ' built.
            Me.IsBusy = False
            Me.TaskStatus = TaskStatus.Faulted

            Dim miStringError As String
            Using mio = New StringWriter
                mio.WriteLine
                mio.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
                ' Records the exception type and message together with both inputs, so the stored
                ' text alone identifies the folder and mode that failed.
                mio.WriteLine("Ha ocurrido un ERROR [{0}]", ex.GetType())
                mio.WriteLine("Mensaje [{0}]", ex.Message)
                mio.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", PermitirBusquedasRecursivasEnSubdirectorios)
                mio.WriteLine("*Valor del directorio inicial: [{0}]", DirectorioInicialDeBusquedaDI.FullName)
                mio.Flush()
                miStringError = mio.ToString
            End Using

            ' Stored as an invalid result. The next CanExecute call overwrites it, because
            ' CanExecute re-validates on every call.
            Me.SetResultadoValidacion = New ValidationResult2026(False, miStringError)
        End Try
    End Sub

#End Region '"EJECUCIÖN DEL TAREA"

#Region "Validación"
    ''' <summary>
    ''' Re-checks on every call and stores the result before returning it, so ResultadoValidacion
    ''' and IsValid hold the outcome of the latest check.
    ''' </summary>
    Public Function Validate() As ValidationResult2026
        ' A metodo esto le asigno ResultadoValidacion2026
        Me.SetResultadoValidacion = AuxFuncionValidadora()
        Return CType(Me, ImplementacionValidationResult).ResultadoValidacion
    End Function


    ''' <summary>
    ''' Builds a fixed description of the class, followed by one of three cases. A directory that is
    ''' Nothing is invalid, and so is a path that is not on disk. An existing folder such as C:\Temp
    ''' is valid, and its full path is included in the text.
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult2026

        Dim esValidoLocalBln As Boolean = True

        Dim elTextoInformativoStr As String


        Using mio = New StringWriter
            mio.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
            mio.WriteLine("Esta clase lee los ficheros de un directorio, y devuelve una lista (Observable) con los ficheros")
            mio.WriteLine("Recibe  como parámetros [un directorio], que se va a explorar")
            mio.WriteLine("y un valor Boolean que indica si la [búsqueda es recursiva] no")

            ' DirectoryInfo caches Exists after its first read, so it is refreshed before each check.
            If DirectorioInicialDeBusquedaDI IsNot Nothing Then DirectorioInicialDeBusquedaDI.Refresh()
            ' Nothing is tested before Exists, so Exists is never read on a null reference.
            If (DirectorioInicialDeBusquedaDI Is Nothing) Then
                mio.WriteLine("Ha ocurrido un error")
                mio.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", PermitirBusquedasRecursivasEnSubdirectorios)
                mio.WriteLine("*Valor del directorio: [El directorio tiene un valor NULL (no esta declarado)]")
                esValidoLocalBln = False

            ElseIf (Not DirectorioInicialDeBusquedaDI.Exists) Then
                ' Only existence is checked here; the recursion flag is written into the text for
                ' information and never makes the result invalid.
                mio.WriteLine("Ha ocurrido un error")
                mio.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", PermitirBusquedasRecursivasEnSubdirectorios)
                mio.WriteLine("*Valor del directorio: [El directorio no existe en el disco]")
                esValidoLocalBln = False
            Else

                mio.WriteLine("Todo correcto")
                mio.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", PermitirBusquedasRecursivasEnSubdirectorios)
                mio.WriteLine("*Valor del directorio: [{0}]", DirectorioInicialDeBusquedaDI.FullName)
                esValidoLocalBln = True

            End If

            mio.Flush()
            ' Flush comes before ToString, so the returned text holds every line written above.
            elTextoInformativoStr = mio.ToString
        End Using

        ' Es válido cuando
        Return New ValidationResult2026(esValidoLocalBln, elTextoInformativoStr)

    End Function

    ''' <summary>
    ''' Shadows hides any CanExecuteChanged event of the base class. Handlers attached here are
    ''' raised only from CanExecute.
    ''' </summary>
    Public Shadows Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Starts True, so the first CanExecute raises the event only if validation fails. For example,
    ''' with the directory set to Nothing, V is False, which differs from True, so the event fires
    ''' and False is stored. A second call in the same state fires nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' Not a pure query: every call runs Validate and overwrites the stored validation result.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

        ' CanExecute, me va a llamar 
        ' Validate() y V = RESULTADO
        ' Si V es diferente a campoCanExecuteAnterior
        ' Entonces :
        'CanExecute =V y lanzo error CanExecuteChangedEvent
        Dim canExecute_V As Boolean = True
        ' The return value is ignored; the next line reads IsValid from the result that Validate
        ' has just stored.
        Validate()
        canExecute_V = CType(Me, ImplementacionValidationResult).IsValid
        If campoCanExecuteAnterior <> canExecute_V Then


            campoCanExecuteAnterior = canExecute_V
            ' Raised only when the value changes, so a handler that calls CanExecute again sees no
            ' change and does not trigger the event a second time.
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return canExecute_V

    End Function

    ''' <summary>
    ''' Validation runs again here, so a folder deleted since the last CanExecute is caught before
    ''' the search starts.
    ''' </summary>
    Public Sub Execute() Implements ICommandSencilla.Execute
        ' On failure the helper logs the text, shows it and throws an ArgumentException, which
        ' propagates to the caller of Execute.
        If Not CanExecute() Then
            ' Al disparar esta Excepción,
            ' Provocaría Viene dado  que a mi la propiedad
            ' pública me ha dicho que no puedo ejecutar
            ' esto
            AuxDisparararErrorExecute()
            Return
        End If
        ' Reached only when the current validation passed.
        EjecutarTareaBusquedaFicheros()

    End Sub
#End Region 'Validación

    ''' <summary>
    ''' Reports a failed validation in three steps, in this order. The text is written to the
    ''' application log under the module name and then shown in a modal WindowsVisorDeUnTexto.
    ''' Finally an ArgumentException carrying the same text is thrown, once the window is closed.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
        ' El primer texto, va en intellisense como info.
        Dim textoDeError As String = CType(Me, ImplementacionValidationResult).ResultadoValidacion.ErrorContent.ToString()
        ' A Save Log ERROR
        If System.Reflection.MethodBase.GetCurrentMethod() IsNot Nothing Then
            ' The log is opened and disposed around a single entry, so nothing is held open after
            ' the error.
            Using loguer = New LogAplicacion2020(CStr(System.Reflection.MethodBase.GetCurrentMethod().Module.Name))
                loguer.WriteEntryError(textoDeError, "D:\NET\Definitivos2026\Wpf_Dll_Libreria_2026\Dll_Libreria_2026\03_Vistas_Layer\UC_Wpf_OpenFolderDialog2024\03_Vistas_Layer\LecturaRecursivaFicherosTaskCQS.vb")
            End Using
        End If

        ' LO Muestro en la pantalla para que el Usuario y el instalador lo pueda corregir.
        ' Esto no lo usa nadie... pues busco el el mas cercano al raiz
        Dim vent As New WindowsVisorDeUnTexto With {
            .ZText = textoDeError
        }
        ' ShowDialog blocks until the user closes the window. Because this is a WPF window, it
        ' needs an STA thread, so a failing Execute has to be called from one.
        vent.ShowDialog()
        ' Y lanzo el error por si alguien lo quiere situar también.
        ' Si no AÑADES Messages.Add("", texoError), Te saldria el if...
        ' Y lo lanzas En el método que lo llama
        Throw New ArgumentException(textoDeError)
    End Sub


#Region "[Metodos de Busqueda]"

#End Region ' [Metodos de Busqueda]

#Region "IDisposable Support"
    ' Usado para detectar llamadas redundantes
    Public Overloads ReadOnly Property IsDisposed As Boolean
        Get
            ' Becomes True on the first Dispose call and never returns to False.
            Return campoDisposedValue
        End Get
    End Property
    Private campoDisposedValue As Boolean
    ' No hay finalizador debido a que estos controles al ser controles de visualización
    ' No se su cuando serán instanciados, pero cuando van, van a todos los lados
    ' L'interfaz la cambio en realidad en un programa full y se entiende un poco más el alcance de las cosas.
    Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
        ' The guard makes repeated Dispose calls do nothing.
        If Not Me.campoDisposedValue Then
            ' With False nothing is released and the flag stays unset, so a later Dispose(True)
            ' still performs the full cleanup.
            If paramQuienMeLLama Then
                ' **************************************
                campoDisposedValue = True
                ' Dropping the directory means Validate fails from now on, so Execute throws
                ' rather than searching.
                If (Me.DirectorioInicialDeBusquedaDI IsNot Nothing) Then
                    Me.DirectorioInicialDeBusquedaDI = Nothing
                End If
                If (Me.campoObservableCollectionFicherosEncontradosFI IsNot Nothing) Then
                    campoObservableCollectionFicherosEncontradosFI = Nothing
                End If
                PermitirBusquedasRecursivasEnSubdirectorios = False

                ' Base class cleanup runs last, after this class has released its own references.
                MyBase.Dispose()
            End If

        End If
    End Sub

    ' Código de Visual Basic agregado para implementar correctamente el patrón descartable .
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Para usar correctamente el nuevo método agregado para implementar Dispose(),
        ' No cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        ' Called after Dispose(True) has run, as the standard disposable pattern requires.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
