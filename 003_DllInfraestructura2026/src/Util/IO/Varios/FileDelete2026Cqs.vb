Namespace Util.IO.Varios


    ''' <summary>
    ''' Borrar un fichero de disco duro
    ''' </summary>
    Public Class FileDelete2026Cqs
        Inherits Util.Interfaces.ImplementacionValidationResult
        Implements Util.Interfaces.ICommandSencilla,
                   IFileDelete2026Cqs


        ''' <summary>
        ''' Debo poder indicar al Conversor que quiero que me informe
        ''' del % actual que lleva de Conversión
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Progress As IProgress(Of Util.Numeros.PorcentajeRealizadoEventArgs) _
               Implements IFileDelete2026Cqs.Progress

        ''' <summary>
        ''' Cancelar la tarea si así se lo ordenan
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly SourceCancellationToken As System.Threading.CancellationTokenSource =
                         New System.Threading.CancellationTokenSource()


        ''' <summary>
        ''' Cancelar la tarea si así se lo ordenan
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property TokenCancelacion As System.Threading.CancellationToken = SourceCancellationToken.Token _
               Implements IFileDelete2026Cqs.TokenCancelacion

        ''' <summary>
        ''' Maxima cantidad de tiempo que intentare el borrado de un fichero 
        ''' en el sistema de archivo
        ''' </summary>
        ''' <remarks>Expresado en minutos</remarks>
        Private MinutosDuranteLosQueIntentoElBorrado As Integer = 3


        ''' <summary>
        ''' Nombre del fichero junto con su extensión imprescindible
        ''' </summary>
        ''' <value></value>
        ''' <remarks>Tambien acepto cadenas Vacías (borradas)</remarks>
        Public Property EntradaNombreFicheroOriginalFI As System.IO.FileInfo _
               Implements IFileDelete2026Cqs.EntradaNombreFicheroOriginalFI
            Get
                ' Every read returns a fresh FileInfo, so callers never hold the stored instance,
                ' and the object passed on to the delete reports Exists as the disk stands at that
                ' moment.
                If campoNombreFicheroOriginal Is Nothing Then
                    Return Nothing
                End If
                Return New System.IO.FileInfo(campoNombreFicheroOriginal.FullName)
            End Get
            Set(value As System.IO.FileInfo)
                ' Nothing or a blank name clears the file, which leaves CanExecute False and makes
                ' Execute throw.
                If value Is Nothing OrElse String.IsNullOrWhiteSpace(value.FullName) Then
                    campoNombreFicheroOriginal = Nothing
                Else
                    ' FileInfo does not override Equals, so this compares references. Since the
                    ' stored object is never handed out, in practice a new copy is almost always
                    ' made.
                    If Not Object.Equals(campoNombreFicheroOriginal, value) Then
                        campoNombreFicheroOriginal = New System.IO.FileInfo(value.FullName)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nombre del fichero junto con su extensión imprescindible
        ''' </summary>
        ''' <remarks></remarks>
        Private campoNombreFicheroOriginal As System.IO.FileInfo


        ''' <summary>
        ''' Starts with no file; CreateNew and the public constructors both pass through here.
        ''' </summary>
        Protected Sub New()
            ' Defino el CTor para evitar su mal uso
            Me.EntradaNombreFicheroOriginalFI = Nothing
        End Sub


        ''' <summary>
        ''' The file must be assigned through EntradaNombreFicheroOriginalFI before Execute, or the
        ''' delete throws FileDeleteException.
        ''' </summary>
        Public Shared Function CreateNew() As FileDelete2026Cqs
            Return New FileDelete2026Cqs()
        End Function

        ''' <summary>
        ''' Passing Nothing fails in the constructor with a NullReferenceException, because FullName
        ''' is read there.
        ''' </summary>
        Public Shared Function Create(paramNombreFicheroOriginal As System.IO.FileInfo) As FileDelete2026Cqs
            Return New FileDelete2026Cqs(paramNombreFicheroOriginal)
        End Function

        ''' <summary>
        ''' Borrar un fichero de disco duro
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginalString">Nombre del fichero original que deseo borrar</param>
        ''' <remarks>El fichero solo se puede borrar una vez</remarks>
        Public Sub New(paramNombreFicheroOriginalString As String)

            ' Inicializar
            Me.New()

            ' The FileInfo constructor throws on a Nothing or empty string, so an empty name never
            ' reaches the property's clearing branch through this constructor.
            Me.EntradaNombreFicheroOriginalFI = New System.IO.FileInfo(paramNombreFicheroOriginalString)

        End Sub

        ''' <summary>
        ''' Borrar un fichero de disco duro
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginalFileInfo">Nombre del fichero original que deseo borrar</param>
        ''' <remarks>El fichero solo se puede borrar una vez</remarks>
        Public Sub New(paramNombreFicheroOriginalFileInfo As System.IO.FileInfo)

            ' Inicializar
            Me.New()

            ' Copies by full path, so later changes to the caller's object do not affect the file
            ' that gets deleted.
            Me.EntradaNombreFicheroOriginalFI = New System.IO.FileInfo(paramNombreFicheroOriginalFileInfo.FullName)

        End Sub


        ''' <summary>
        ''' Starts True, so only a first CanExecute that returns False raises CanExecuteChanged.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True


        ''' <summary>
        ''' Se dispara cuando cambia el resultado de CanExecute
        ''' </summary>
        ''' <remarks></remarks>
        Public Event CanExecuteChanged As EventHandler


        ''' <summary>
        ''' Comprueba si la regla CanExecute se da o no
        ''' </summary>
        ''' <returns>TRUE si se cumple la regla.
        ''' FALSE en el caso de que no se cumpla</returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean Implements Util.Interfaces.ICommandSencilla.CanExecute

            ' CanExecute checks only that a name is set, not that the file exists; Execute does
            ' not call it.
            Dim resultado As Boolean

            ' Validar la posibilidad de hacer la acción
            If Me.EntradaNombreFicheroOriginalFI Is Nothing Then
                resultado = False
            ElseIf String.IsNullOrWhiteSpace(Me.EntradaNombreFicheroOriginalFI.FullName) Then
                resultado = False
            Else
                resultado = True
            End If

            ' Booleans compare by value here, so the event fires only when the answer changes.
            If Not Object.Equals(Me.campoCanExecuteAnterior, resultado) Then
                Me.campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return resultado

        End Function


        ''' <summary>
        ''' Ejecuta la acción
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Execute() Implements Util.Interfaces.ICommandSencilla.Execute

            ' Este proceso no genera errores Execute
            Me.ProcesoDelete()

        End Sub


        ''' <summary>
        ''' Indica si el borrado se ha realizado correctamente
        ''' </summary>
        ''' <value></value>
        Public Shadows ReadOnly Property IsValid As Boolean
            Get
                ' Shadows the base member and only reads it, so it reflects the last result stored
                ' through SetResultadoValidacion.
                Return MyBase.IsValid
            End Get
        End Property


        ''' <summary>
        ''' Contiene el resultado del proceso de borrado
        ''' </summary>
        ''' <value></value>
        Public Shadows ReadOnly Property ResultadoValidacion As ValidationResult2026
            Get
                ' Before any delete this is whatever the base class holds; after a delete it
                ' carries the report text.
                Return MyBase.ResultadoValidacion
            End Get
        End Property


        ''' <summary>
        ''' Asigna el resultado del proceso de borrado
        ''' </summary>
        ''' <value></value>
        Public Shadows WriteOnly Property SetResultadoValidacion As ValidationResult2026
            Set(value As ValidationResult2026)
                ' Every outcome of ProcesoDelete is stored through this setter into the base
                ' class.
                MyBase.SetResultadoValidacion = value
            End Set
        End Property


        ''' <summary>
        ''' Borrar un fichero desde el sistema de ficheros,
        ''' desde el disco duro
        ''' </summary>
        ''' <remarks>No lleva parametros de entrada</remarks>
        Private Sub ProcesoDelete()

            ' Execute reaches this directly without calling CanExecute, so with no file set the
            ' overload below throws FileDeleteException instead of returning a failed result.
            Me.ProcesoDelete(Me.EntradaNombreFicheroOriginalFI, Me.Progress, Me.TokenCancelacion)

        End Sub

        ''' <summary>
        ''' Borrar un fichero desde el sistema de ficheros,
        ''' desde el disco duro
        ''' </summary>
        ''' <remarks>Reintenta el borrado mientras el fichero esté bloqueado</remarks>
        Private Sub ProcesoDelete(paramNombreFicheroFI As System.IO.FileInfo,
                                  paramProgress As IProgress(Of Util.Numeros.PorcentajeRealizadoEventArgs),
                                  paramTokenCancelacion As System.Threading.CancellationToken)

            Dim fueBorrado As Boolean
            Dim numIntento As Integer
            Dim sourceString As String
            ' Temporizar con un Stopwatch
            Dim cronometroStopWatch As Stopwatch

            ' A missing name is the only case that throws; every other outcome is stored as a
            ' ValidationResult2026.
            If paramNombreFicheroFI Is Nothing Then
                Throw New FileDeleteException(Nothing,
                                              "ArgumentException - Nombre de fichero con valor NULL",
                                              Nothing)
            ElseIf Not paramNombreFicheroFI.Exists Then

                ' El fichero No se ha borrado porque NO EXISTE en el disco
                ' Doy por buena la operación de borrado
                Dim informeString As String
                ' A file that is already gone counts as deleted, so deleting twice, or deleting a
                ' back file that was never made, reports success.
                Using writer As New System.IO.StringWriter
                    writer.WriteLine("* --Proceso Delete--")
                    writer.WriteLine("PROBLEMA - El fichero No se ha borrado porque NO EXISTE en el disco")
                    writer.WriteLine("Doy por buena la operación de borrado")
                    writer.WriteLine("Borrado..: [{0}] - [True ]", paramNombreFicheroFI.FullName)
                    writer.Flush()
                    informeString = writer.ToString()
                End Using

                ' Valid result even though nothing was removed; the report explains why.
                Me.SetResultadoValidacion = New ValidationResult2026(True, informeString)

                ' Trato de informar al maquinista de cual es el porcentaje actual del proceso
                If Me.Progress IsNot Nothing Then

                    ' This branch reads Me.Progress instead of the parameter; both are the same
                    ' object when the call comes through ProcesoDelete().
                    Dim progreso1 As Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs =
                        Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                    progreso1.Identificador = informeString

                    Me.Progress.Report(progreso1)
                End If

            Else

                ' Iniciar un proceso de borrado
                numIntento = 0
                ' Filled from the report once the retry loop ends.
                sourceString = String.Empty

                Using writer As New System.IO.StringWriter

                    writer.WriteLine("* --Proceso Delete--")

                    ' Actualizar las propiedades del estado del fichero
                    paramNombreFicheroFI.Refresh()

                    ' Inicializar la temporización
                    cronometroStopWatch = New Stopwatch()

                    ' Hora de Inicio del cronómetro
                    cronometroStopWatch.Start()

                    ' Ends the loop on success, on cancellation, or when the time limit has
                    ' passed.
                    Dim salirDelBucle As Boolean = False
                    ' Wall-clock deadline three minutes from now. With a 500 ms pause after each
                    ' failure this allows at most about 360 failed attempts, fewer when Delete
                    ' itself is slow.
                    Dim horaLimite As Date = DateTime.Now.AddMinutes(Me.MinutosDuranteLosQueIntentoElBorrado)
                    ' Remains False unless a Delete call returns without an exception; it becomes
                    ' the IsValid of the final result.
                    Dim borradoCorrecto As Boolean = False

                    ' Each pass checks cancellation, tries one Delete, then checks the deadline.
                    ' The cancellation test is skipped for a default token, because comparing with
                    ' Nothing compares with CancellationToken.None. The token made by this class
                    ' is never cancelled in this class, so only a caller-supplied token can stop
                    ' the loop early.
                    Do
                        Try

                            ' ¿Tengo encargo de parada en el Token?
                            If paramTokenCancelacion <> Nothing Then

                                ' Revisar su estado
                                If paramTokenCancelacion.IsCancellationRequested Then
                                    ' Cancelar ya
                                    writer.WriteLine(System.Threading.Tasks.TaskStatus.Canceled.ToString())
                                    ' Cancellation is checked before every attempt, including the
                                    ' first, so a token that is already cancelled deletes nothing.
                                    writer.WriteLine("Tarea cancelada por el usuario")
                                    If paramProgress IsNot Nothing Then
                                        Dim progreso2 As Util.Numeros.PorcentajeRealizadoEventArgs =
                                            Util.Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                        progreso2.Identificador = "Tarea cancelada por el usuario"
                                        paramProgress.Report(progreso2)
                                    End If
                                    salirDelBucle = True
                                    borradoCorrecto = False
                                    ' Exit Do leaves the loop without the deadline check, and the
                                    ' result is stored as failed.
                                    Exit Do
                                End If
                            End If

                            ' Counted before the attempt, so the first try is 1 and a failed try
                            ' logs its own number.
                            numIntento = numIntento + 1
                            ' Borrado en un Try para capturar el error
                            ' si el fichero está bloqueado
                            paramNombreFicheroFI.Delete()
                            ' FileInfo.Delete does not throw when the file is already gone, so a
                            ' file removed by another process between attempts also counts as
                            ' deleted.
                            salirDelBucle = True
                            borradoCorrecto = True
                            If numIntento = 1 Then
                                writer.WriteLine("Borrado..: [{0}] - [True ]", paramNombreFicheroFI.Name)
                            End If
                            If numIntento > 1 Then
                                ' The 00 format pads the attempt number to two digits, so attempt
                                ' 3 is written as 03.
                                writer.WriteLine("Borrado..: [{0}] - [True ] - Intento [{1:00}]", paramNombreFicheroFI.Name, numIntento)
                            End If

                            If paramProgress IsNot Nothing Then
                                'Trato de informar
                                Dim progreso3 As Util.Numeros.PorcentajeRealizadoEventArgs =
                                    Util.Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                ' The progress text shows the attempt without padding, for example
                                ' Intento [3].
                                progreso3.Identificador =
                                    String.Format("Borrado..: [{0}] - " +
                                                  "[True ] - " +
                                                  "Intento [{1}]", paramNombreFicheroFI.Name, numIntento)
                                paramProgress.Report(progreso3)
                            End If

                        Catch ex As UnauthorizedAccessException
                            ' Fichero de solo lectura o sin permiso: no es un bloqueo temporal
                            salirDelBucle = True
                            writer.WriteLine("Borrado..: [{0}] - [False] - Intento [{1:00}] - {2}", paramNombreFicheroFI.Name, numIntento, ex.Message)
                        Catch ex As Exception
                            ' No logro borrarlo, puede estar bloqueado
                            salirDelBucle = False
                            ' Si otro proceso está leyendo el fichero lo mantiene bloqueado temporalmente
                            writer.WriteLine("Borrado..: [{0}] - " +
                                             "[False] - " +
                                             "Intento [{1:00}] - " +
                                             "Fichero bloqueado - Espera :-)", paramNombreFicheroFI.Name, numIntento)
                            ' Any other exception, not only a sharing violation, is treated as a lock
                            ' and retried until the deadline. Each failure then blocks the thread
                            ' for 500 ms, so a call from the UI thread freezes it for up to three
                            ' minutes.
                            If paramProgress IsNot Nothing Then
                                'Trato de informar
                                Dim progreso4 As Util.Numeros.PorcentajeRealizadoEventArgs =
                                    Util.Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                progreso4.Identificador =
                                    String.Format("Borrando.: [{0}] - " +
                                                  "Intento [{1:00}] - " +
                                                  "Posible bloqueo - " +
                                                  "Espera :-)", paramNombreFicheroFI.Name, numIntento)
                                paramProgress.Report(progreso4)
                            End If

                            ' Hacer una pausa de 500 milisegundos simplemente
                            System.Threading.Thread.Sleep(500)
                        End Try

                        ' Superado el tiempo límite dejo de intentarlo
                        If Not salirDelBucle AndAlso horaLimite < DateTime.Now Then
                            ' Runs after every failed attempt. If the deadline has passed, the
                            ' loop ends with a failed result.
                            salirDelBucle = True
                            writer.WriteLine("ERROR BORRADO ERROR")
                            writer.WriteLine("Fichero NO ha sido borrado")
                            writer.WriteLine("Borrado..: [{0}] - " +
                                             "[False] - " +
                                             "ERROR - " +
                                             "Imposible, el fichero sigue bloqueado " +
                                             "después de [{1:00}] minutos ", paramNombreFicheroFI.Name, Me.MinutosDuranteLosQueIntentoElBorrado)

                            If paramProgress IsNot Nothing Then
                                'Trato de informar
                                Dim progreso5 As New Util.Numeros.PorcentajeRealizadoEventArgs(0L, 0L, String.Empty)
                                progreso5.Identificador =
                                    String.Format("Borrado..: [{0}] - " +
                                                  "[False] - " +
                                                  "ERROR - " +
                                                  "Imposible, el fichero sigue bloqueado " +
                                                  "después de [{1:00}] minutos ", paramNombreFicheroFI.Name, Me.MinutosDuranteLosQueIntentoElBorrado)
                                paramProgress.Report(progreso5)
                            End If
                        End If

                    Loop Until salirDelBucle
                    ' Carries the loop outcome into the final result.
                    fueBorrado = borradoCorrecto

                    ' Hora de Fin y parada del cronómetro
                    cronometroStopWatch.Stop()
                    Dim hora As TimeSpan = cronometroStopWatch.Elapsed
                    ' Elapsed time as minutes:seconds.hundredths. For example, 1 min 5 s 430 ms
                    ' gives 01:05.43; whole hours are not shown, because only the Minutes
                    ' component is used.
                    Dim tiempoString As String = String.Format("{0:00}:{1:00}.{2:00}",
                                                               hora.Minutes,
                                                               hora.Seconds,
                                                               hora.Milliseconds \ 10)
                    ' Mostrar el resultado del temporizador
                    writer.WriteLine("Tiempo empleado en el borrado [{0}]", tiempoString)

                    writer.WriteLine("/ Eof Proceso Delete")
                    writer.Flush()
                    ' Flush comes before ToString so the whole report, including the elapsed time,
                    ' is captured.
                    sourceString = writer.ToString
                End Using

                ' IsValid is True only when a Delete call succeeded; a timeout or a cancellation
                ' leaves it False with the report explaining why.
                Me.SetResultadoValidacion = New ValidationResult2026(fueBorrado, sourceString)

            End If

        End Sub

        ''' <summary>
        ''' Liberar los recursos
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)

            ' Guard against a second Dispose.
            If Not Me.IsDisposed Then

                If paramQuienMeLLama Then
                    If Me.EntradaNombreFicheroOriginalFI IsNot Nothing Then
                        Me.EntradaNombreFicheroOriginalFI = Nothing
                    End If

                    If Me.Progress IsNot Nothing Then
                        ' Drops the progress sink so no more reports reach it.
                        Me.Progress = Nothing
                    End If

                    If Me.SourceCancellationToken IsNot Nothing Then
                        ' Assigning Nothing to the CancellationToken structure sets it to
                        ' CancellationToken.None, which the retry loop never checks.
                        Me.TokenCancelacion = Nothing
                    End If

                End If
                ' The base Dispose always runs with True, even when this method was called with
                ' False.
                MyBase.Dispose(True)
            End If

        End Sub

    End Class

End Namespace
