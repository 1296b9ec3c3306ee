' Wraps a file search behind a command-style interface: the caller sets a start directory and a
' recursion flag, then calls Execute. Execute first runs CanExecute, which rebuilds a
' ValidationResult2026 from whether the directory is set and exists on disk; when that fails it
' logs, opens the text in Notepad and throws. When validation passes, a
' Busquedas.BuscarFicherosCqsTask does the search, and its files are copied into this object's own
' observable collection. IsBusy, TaskStatus and the stored validation result are the shared state
' each step updates, so callers read them after Execute to learn the outcome.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Threading
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Lanzar
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Task
Imports Wpf_Dll_Libreria_2026.Util.Ficheros

Public Class LecturaRecursivaFicherosTaskCQS
  Inherits VariablesTaskBase
  Implements ICommandSencilla, IDisposable

  Public Property DirectorioInicialDeBusquedaDI As DirectoryInfo = Nothing
  Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean = True

  ''' <summary>
  ''' Backing store for both file properties, kept as one instance so views bound to it see the
  ''' Clear and Add calls of each run; Dispose sets it to Nothing, and the search re-creates it if
  ''' so.
  ''' </summary>
  Protected campoObservableCollectionFicherosEncontradosFI As New ObservableCollection(Of IO.FileInfo)

  Public ReadOnly Property ColeccionFicherosObservableFI As ObservableCollection(Of FileInfo)
    Get
      Return campoObservableCollectionFicherosEncontradosFI
    End Get
  End Property

  ''' <summary>
  ''' Builds a new List on every read by copying the current items, so a caller can change the
  ''' returned list without touching the observable collection.
  ''' </summary>
  Public ReadOnly Property ListaFicherosOfFileInfo As List(Of FileInfo)
    Get
      Dim result As New List(Of FileInfo)
      For Each fileInfoItem In Me.campoObservableCollectionFicherosEncontradosFI
        result.Add(fileInfoItem)
      Next
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Constructor complejo
  ''' </summary>
  Protected Sub New()
    ' Shared by every public constructor and factory: the task starts idle and waiting, with
    ' progress at 0 out of 100 and empty text, and PorcentajeEvent is built from those same three
    ' values.
    MyBase.New()
    Me.Progress = Nothing
    Me.TokenCancelacion = Nothing
    Me.IsBusy = False                                'El estado false, indica que está en modo espera
    Me.TaskStatus = TaskStatus.WaitingForActivation  'Estado activo del thread, se queda a la espera de ser activado           
    campoPorcentajeValor100x100Trabajo = 100
    campoPorcentajeTareaRealizada = 0
    campoPorcentajeTextoInformacion = String.Empty
    Me.PorcentajeEvent = New PorcentajeRealizadoEventArgs(campoPorcentajeTareaRealizada,
                                                          campoPorcentajeValor100x100Trabajo,
                                                          campoPorcentajeTextoInformacion)
  End Sub

  ''' <summary>
  ''' Constructor estático básico
  ''' </summary>
  Public Shared Function CreateNew() As LecturaRecursivaFicherosTaskCQS
    ' Create and CreateNew go through the protected constructor, so they leave Progress and
    ' TokenCancelacion at the values it set; only the four-argument constructor assigns both.
    Return New LecturaRecursivaFicherosTaskCQS
  End Function

  Public Shared Function Create(ByVal paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                                ByVal paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean) As LecturaRecursivaFicherosTaskCQS
    Dim objeto_result As New LecturaRecursivaFicherosTaskCQS With {
      .DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI,
      .PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios
    }
    Return objeto_result
  End Function

  ''' <summary>
  ''' Constructor sencillo
  ''' </summary>
  Public Sub New(ByVal paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                 ByVal paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean)
    ' Delegates with Nothing for the progress reporter and the cancellation token, so this search
    ' reports no progress.
    MyClass.New(paramDirectorioInicialDeBusquedaDI,
                paramPermitirBusquedasRecursivasEnSubdirectorios,
                Nothing, Nothing)

  End Sub

  ''' <summary>
  ''' Constructor complejo
  ''' </summary>
  Public Sub New(ByVal paramDirectorioInicialDeBusquedaDI As System.IO.DirectoryInfo,
                 ByVal paramPermitirBusquedasRecursivasEnSubdirectorios As Boolean,
                 ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                 ByVal paramTokenCancelacion As CancellationToken)
    MyClass.New()
    Me.DirectorioInicialDeBusquedaDI = paramDirectorioInicialDeBusquedaDI
    Me.PermitirBusquedasRecursivasEnSubdirectorios = paramPermitirBusquedasRecursivasEnSubdirectorios
    Me.Progress = paramProgress
    Me.TokenCancelacion = paramTokenCancelacion
  End Sub

  ''' <summary>
  ''' Runs only from Execute after validation has passed, so DirectorioInicialDeBusquedaDI is
  ''' non-null in both message blocks below.
  ''' </summary>
  Private Sub EjecutarTareaBusquedaFicheros()
    ''ES MUY IMPORTANTE: Que cuando se ejecuta la task, activemos las marcas de los estados
    ''Sí no hacemos, esto se quedaría en modo espera
    Me.IsBusy = True
    Me.TaskStatus = TaskStatus.Running
    Try
      ' The Using block disposes the inner search task once its results and counts have been read.
      Using objBuscaFicheros As New Busquedas.BuscarFicherosCqsTask(Me.DirectorioInicialDeBusquedaDI)
        objBuscaFicheros.OpcionesDeBusqueda.PermitirBusquedasRecursivasEnSubdirectorios = Me.PermitirBusquedasRecursivasEnSubdirectorios
        objBuscaFicheros.Progress = Me.Progress
        objBuscaFicheros.TokenCancelacion = Me.TokenCancelacion
        objBuscaFicheros.Execute()
        If Me.campoObservableCollectionFicherosEncontradosFI Is Nothing Then
          Me.campoObservableCollectionFicherosEncontradosFI = New ObservableCollection(Of FileInfo)
        End If
        ' Clearing before copying makes each run replace the previous list instead of appending to
        ' it; running twice on a folder with 5 files leaves 5 items, not 10.
        Me.campoObservableCollectionFicherosEncontradosFI.Clear()
        For Each fileInfoitem As FileInfo In objBuscaFicheros.ColeccionFicherosObservableFI
          Me.campoObservableCollectionFicherosEncontradosFI.Add(fileInfoitem)
        Next

        '' Una vez acabado la task, activamos la marca de TaskStatus.RanToCompletion      
        Dim mensajeResultado As String
        Using sw As New StringWriter
          sw.WriteLine
          sw.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
          sw.WriteLine("Todo correcto")
          sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
          sw.WriteLine("*Valor del directorio inicial: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
          sw.WriteLine("*Encontrados [{0}] Directorios", objBuscaFicheros.ObjBuscaDirectorios.ColeccionDirectoriosObservableDI.Count)
          sw.WriteLine("*Encontrados [{0}] Ficheros", objBuscaFicheros.ColeccionFicherosObservableFI.Count)
          sw.Flush
          mensajeResultado = sw.ToString
        End Using
        ' Flags are set before the result is stored, so a reader that sees the success result also
        ' sees the task as finished.
        Me.IsBusy = False
        Me.TaskStatus = TaskStatus.RanToCompletion
        Me.SetResultadoValidacion = New ValidationResult2026(True, mensajeResultado)
      End Using
    Catch ex As Exception
      Me.IsBusy = False
      Me.TaskStatus = TaskStatus.Faulted
      Dim mensajeError As String
      Using sw As New StringWriter
        sw.WriteLine
        sw.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
        sw.WriteLine("Ha ocurrido un ERROR [{0}]", ex.GetType)
        sw.WriteLine("Mensaje [{0}]", ex.Message)
        sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
        sw.WriteLine("*Valor del directorio inicial: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
        sw.Flush
        mensajeError = sw.ToString
      End Using
      Me.SetResultadoValidacion = New ValidationResult2026(False, mensajeError)
    End Try
  End Sub

  ''' <summary>
  ''' Para poder crear los métodos públicos que forman parte de la interface ICommandSencilla
  ''' hay que guardarse que el resultado de la validación
  ''' </summary>
  ''' <returns></returns>
  Public Overloads Function Validate() As ValidationResult2026
    ' Stores the fresh result through the base setter and returns it through the base getter, so
    ' IsValid and ResultadoValidacion reflect this call.
    Me.SetResultadoValidacion = AuxFuncionValidadora
    Return ResultadoValidacion
  End Function

  ''' <summary>
  ''' Three outcomes: no directory, a directory missing on disk, or an existing directory; only the
  ''' last gives True. Every message starts with the same four descriptive lines.
  ''' </summary>
  Private Function AuxFuncionValidadora() As ValidationResult2026
    Dim resultado_ValidationResult2026 As ValidationResult2026
    Dim resultadoBoolean As Boolean
    Dim mensajeValidationResult2026 As ValidationResult2026 = ValidationResult2026.ValidResult
    Dim mensaje As String
    Using sw As New StringWriter
      sw.WriteLine("Clase [{0}] ", "Lectura Recursiva Ficheros Task CQS")
      sw.WriteLine("Esta clase lee los ficheros de un directorio, y devuelve una lista (Observable) con los ficheros")
      sw.WriteLine("Recibe  como parámetros [un directorio], que se va a explorar")
      sw.WriteLine("y un valor Boolean que indica si la [búsqueda es recursiva] no")
      If Me.DirectorioInicialDeBusquedaDI Is Nothing Then
        sw.WriteLine("Ha ocurrido un error")
        sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
        sw.WriteLine("*Valor del directorio: [El directorio tiene un valor NULL (no esta declarado)]")
        resultadoBoolean = False
      Else
        ' DirectoryInfo caches Exists after its first read, so it is refreshed before each check.
        Me.DirectorioInicialDeBusquedaDI.Refresh()
        If Me.DirectorioInicialDeBusquedaDI.Exists = False Then
          sw.WriteLine("Ha ocurrido un error")
          sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
          sw.WriteLine("*Valor del directorio: [El directorio no existe en el disco]")
          resultadoBoolean = False
        Else
          sw.WriteLine("Todo correcto")
          sw.WriteLine("*Valor [Permitir Búsquedas Recursivas En Subdirectorios] [{0}]", Me.PermitirBusquedasRecursivasEnSubdirectorios)
          sw.WriteLine("*Valor del directorio: [{0}]", Me.DirectorioInicialDeBusquedaDI.FullName)
          resultadoBoolean = True
        End If
      End If
      sw.Flush
      mensaje = sw.ToString
    End Using
    resultado_ValidationResult2026 = New ValidationResult2026(resultadoBoolean, mensaje)
    Return resultado_ValidationResult2026
  End Function

  ''' <summary>
  ''' Evento que indica que ha cambiado el estado de la propiedad CanExecute y que hay que volver
  ''' a evaluar dicho método.
  ''' </summary>
  Public Event CanExecuteChanged As EventHandler Implements ICommandSencilla.CanExecuteChanged

  ''' <summary>
  ''' Last value returned by CanExecute. It starts True, so the first call that finds an invalid
  ''' directory raises CanExecuteChanged.
  ''' </summary>
  Dim campoCanExecuteAnterior As Boolean = True
  ''' <summary>
  ''' Función lógica que indica si las condiciones de la Validacion se cumplen.
  ''' El código fuente debe ser muy rápido
  ''' </summary>
  Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
    ' Each call revalidates and re-reads the disk through Refresh. For example, if the folder is
    ' deleted, the next call returns False and raises the event once; later calls that are also
    ' False raise nothing.
    Dim resultado As Boolean = True
    Me.Validate()
    resultado = Me.IsValid
    If Equals(campoCanExecuteAnterior, resultado) = False Then
      campoCanExecuteAnterior = resultado
      RaiseEvent CanExecuteChanged(Me, New EventArgs)
    End If
    Return resultado
  End Function

  ''' <summary>
  ''' Función que implementa lo que el ICommandSencilla debe hacer.
  ''' </summary>
  Public Sub Execute() Implements ICommandSencilla.Execute
    ' CanExecute also refreshes ResultadoValidacion, which the error routine reads next.
    If Me.CanExecute = False Then
      AuxDisparararErrorExecute()
      Exit Sub
    End If
    EjecutarTareaBusquedaFicheros()
  End Sub

  ''' <summary>
  ''' Reports a failed validation in three ways with the same text: an error log entry named after
  ''' the current module, a Notepad window, and a thrown ArgumentException that the caller of
  ''' Execute must catch.
  ''' </summary>
  Private Sub AuxDisparararErrorExecute()
    Dim mensaje As String = Me.ResultadoValidacion.ErrorContent.ToString
    Using objLog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
      objLog.WriteEntryError(mensaje)
    End Using
    WpfLanzarNotepad.MostarTextoToNotePad(mensaje)
    Throw New ArgumentException(mensaje)
  End Sub

#Region "IDisposable Support"


  ''' <summary>
  ''' Set at the start of the explicit dispose path, so a second Dispose call returns at once.
  ''' </summary>
  Private campoDisposedValue As Boolean

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return Me.campoDisposedValue
    End Get
  End Property


  Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
    If Me.campoDisposedValue Then
      Exit Sub
    End If
    ' All cleanup, including the base Dispose, happens only when paramQuienMeLLama is True; with
    ' False the method does nothing.
    If paramQuienMeLLama Then
      'código que libera recursos administrados llamados explícitamente...
      Me.campoDisposedValue = True
      ''Liberamos los campos
      If Me.DirectorioInicialDeBusquedaDI IsNot Nothing Then
        ' After this the validation reports a missing directory, so a disposed instance can no
        ' longer pass CanExecute.
        Me.DirectorioInicialDeBusquedaDI = Nothing
      End If

      If Me.campoObservableCollectionFicherosEncontradosFI IsNot Nothing Then
        Me.campoObservableCollectionFicherosEncontradosFI = Nothing
      End If

      Me.PermitirBusquedasRecursivasEnSubdirectorios = False

      MyBase.Dispose()
    End If

  End Sub


  ' Visual Basic agrega este código para que se implemente correctamente el modelo desechable.
  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
    Dispose(True)
    ' Dispose(True) has already released everything, so the finalizer call is suppressed.
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
