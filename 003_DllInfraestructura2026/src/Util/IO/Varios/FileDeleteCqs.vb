' Deletes one file from disk and retries for up to two minutes while the deletion keeps failing
' with any error except access denied. The result is stored as a validation result. Execute passes
' the stored file name, the Progress reporter and the cancellation token to the worker
' ProcesoDelete. The worker writes a text log to a StringWriter, sends each step to the reporter
' when one is set, and ends by assigning SetResultadoValidacion. A file that is already missing
' counts as deleted, and CanExecute only checks that a non-empty name is held.
Imports System.Threading

Namespace Util.IO.Varios

    ''' <summary>
    ''' Borrado de un fichero
    ''' SI realizo un borrado de un fichero que ya ha surgido un error del sistema
    ''' He pasado de borrar el fichero e intentar después borrarlo.
    ''' 
    ''' En esta nueva clase hago un borrado forzoso, esto significa
    ''' que voy intentar borrarlo durante X cantidad de tiempo.
    ''' 
    ''' Debido a que el borrado puede alargarse debido a que hay procesos 
    ''' que tiene bloqueado el fichero.
    ''' </summary>
    Public Class FileDeleteCqs
        Inherits Interfaces.ImplementacionValidationResult
        Implements Interfaces.ICommandSencilla


        ''' <summary>
        ''' Optional receiver of text messages. Each report here fills only Identificador of the
        ''' event args, with no percentage. When it is Nothing, nothing is reported.
        ''' </summary>
        Public Property Progress As IProgress(Of Numeros.PorcentajeRealizadoEventArgs)
        Private ReadOnly SourceCancellationToken As New CancellationTokenSource
        ''' <summary>
        ''' Starts as the token of the private source above, and callers may replace it with their
        ''' own. A default token, such as the one Dispose assigns, turns off the cancellation check
        ''' in the retry loop.
        ''' </summary>
        Public Property TokenCancelacion As CancellationToken = SourceCancellationToken.Token


        ''' <summary>
        ''' Retry deadline in minutes, counted from the moment the loop starts. It is also printed
        ''' in the failure messages.
        ''' </summary>
        Dim MinutosDuranteLosQueIntentoElBorrado As Integer = 2




        ''' <summary>
        ''' The getter returns a clone and the setter stores a clone, so changing either object
        ''' outside never alters the stored name. Assigning Nothing stores a new empty name, which
        ''' makes CanExecute return False. Assigning an equal value keeps the current instance.
        ''' </summary>
        Public Property EntradaNombreFicheroOriginal As NomFic.UnFicheroFI
            Get
                Return campoNombreFicheroOriginal.Clone()
            End Get
            Set
                If Value Is Nothing Then
                    campoNombreFicheroOriginal = NomFic.UnFicheroFI.CreateNew
                Else
                    If NomFic.UnFicheroFI.Equals(campoNombreFicheroOriginal, Value) Then
                        ' No hago nada pues el valor es igual al que ya tengo
                    Else
                        campoNombreFicheroOriginal = Value.Clone()
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing field. The protected constructor fills it with an empty name before any other
        ''' assignment.
        ''' </summary>
        Private campoNombreFicheroOriginal As NomFic.UnFicheroFI




#Region "IMPLEMENTACIÓN DE MIEMBROS INTERFACE - ICommandSencilla "


        ''' <summary>
        ''' Raised only from CanExecute, and only when its answer differs from the previous call.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler


        ''' <summary>
        ''' Last answer given by CanExecute. It starts as True, so a first call on an empty name
        ''' raises CanExecuteChanged and returns False.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        Public Function CanExecute() As Boolean Implements Interfaces.ICommandSencilla.CanExecute

            Dim valorDevuelto As Boolean

            If EntradaNombreFicheroOriginal Is Nothing OrElse
               EntradaNombreFicheroOriginal.IsEmpty Then
                valorDevuelto = False
            Else
                valorDevuelto = True
            End If

            ' Lanzo el evento de CanExecuteChanged
            ' No quiero lanzar el evento sin que haya cambiado el valor que devuelvo
            If Equals(campoCanExecuteAnterior, valorDevuelto) Then

            Else
                campoCanExecuteAnterior = valorDevuelto
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return valorDevuelto
        End Function

        ''' <summary>
        ''' Runs the deletion synchronously on the calling thread and may block until the deadline
        ''' plus one pause. The outcome is read from the inherited validation result, not returned.
        ''' Only a name without a FileInfo throws.
        ''' </summary>
        Public Sub Execute() Implements Interfaces.ICommandSencilla.Execute
            ProcesoDelete()
        End Sub


#End Region

        ''' <summary>
        ''' BORRADO del fichero
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ProcesoDelete()
            ' Takes the FileInfo from a clone of the stored name and passes this instance's own
            ' reporter and token.
            ProcesoDelete(EntradaNombreFicheroOriginal.NombreFicheroFI,
                          Me.Progress,
                          TokenCancelacion)
        End Sub
        Private Sub ProcesoDelete(paramNombreFicheroFI As System.IO.FileInfo,
                                  paramProgress As IProgress(Of Numeros.PorcentajeRealizadoEventArgs),
                                  paramTokenCancelacion As CancellationToken)

            ' This is the only path that throws. The exception carries neither a file name nor an
            ' inner exception.
            If paramNombreFicheroFI Is Nothing Then
                Throw New FileDeleteException(Nothing, "ArgumentException - Nombre de fichero con valor NULL", Nothing)
            End If

            ' An absent file is treated as success: the result is True and the message gives the
            ' full path. This branch reports through the Progress property rather than the
            ' parameter, which is the same object when called through Execute.
            If paramNombreFicheroFI.Exists = False Then
                Dim mensajeError As String
                Using strWrite As New System.IO.StringWriter()
                    strWrite.WriteLine("* --Proceso Delete--")
                    strWrite.WriteLine("PROBLEMA - El fichero No se ha borrado porque NO EXISTE en el disco")
                    strWrite.WriteLine("Doy por buena la operación de borrado")
                    strWrite.WriteLine("Borrado..: [{0}] - [True ]", paramNombreFicheroFI.FullName)


                    strWrite.Flush()
                    mensajeError = strWrite.ToString
                End Using
                Me.SetResultadoValidacion = New ValidationResult2026(True, mensajeError)
                If Me.Progress Is Nothing = False Then
                    Dim entradaPor As Numeros.PorcentajeRealizadoEventArgs = Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                    entradaPor.Identificador = mensajeError
                    Me.Progress.Report(entradaPor)
                End If
            Else
                Dim numIntentoBorrado As Integer = 0
                Dim mensajeError As String = String.Empty
                Dim borradoOk As Boolean = False
                Using strWrite As New System.IO.StringWriter()
                    strWrite.WriteLine("* --Proceso Delete--")


                    ' Exists was read through a FileInfo that caches its state, so Refresh reloads
                    ' it before the delete attempts.
                    paramNombreFicheroFI.Refresh()
                    ' StopWatch
                    Dim stopWatch As New Stopwatch
                    stopWatch.Start()

                    Dim bucleDeBorrado As Boolean = False
                    ' The deadline uses wall-clock time. Attempts continue until the current time
                    ' passes this value.
                    Dim fechaIntentoBorrarHasta As Date = Date.Now.AddMinutes(Me.MinutosDuranteLosQueIntentoElBorrado)

                    Do
                        Try
                            ' Comparing with Nothing tests for the default token, which can never
                            ' be cancelled, so the check is skipped.
                            If paramTokenCancelacion = Nothing Then
                                ' Me han dicho que no DEBO comprobar la cancelación
                                ' Nada que hacer por aquí
                            Else
                                ' Cancellation is checked only before each attempt, so a request
                                ' made during the pause takes effect on the next pass. If it comes
                                ' before the first attempt, numIntentoBorrado stays 0 and the
                                ' result is False.
                                If paramTokenCancelacion.IsCancellationRequested Then
                                    strWrite.WriteLine(System.Threading.Tasks.TaskStatus.Canceled.ToString)
                                    strWrite.WriteLine("Tarea cancelada por el usuario")
                                    If paramProgress Is Nothing = False Then
                                        Dim entrada As Numeros.PorcentajeRealizadoEventArgs = Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                        entrada.Identificador = "Tarea cancelada por el usuario"
                                        paramProgress.Report(entrada)
                                    End If
                                    bucleDeBorrado = True
                                    borradoOk = False
                                    Exit Do
                                End If
                            End If

                            ' The counter goes up before Delete is called, so a failure on the
                            ' first try is logged as attempt 01.
                            numIntentoBorrado += 1


                            ' After a successful Delete, control falls through to the logging
                            ' below. Any exception jumps to a Catch block, and the loop flags keep
                            ' their earlier values until that block changes them.
                            paramNombreFicheroFI.Delete()
                            bucleDeBorrado = True
                            borradoOk = True


                            ' A success on the first attempt is logged without an attempt number.
                            ' Later successes add it: the third try writes "Intento [03]" in the
                            ' log but "Intento [3]" in the progress message, which has no padding.
                            If numIntentoBorrado = 1 Then
                                strWrite.WriteLine("Borrado..: [{0}] - [True ]", paramNombreFicheroFI.Name)
                            End If
                            If numIntentoBorrado > 1 Then
                                strWrite.WriteLine("Borrado..: [{0}] - [True ] - Intento [{1:00}]",
                                 paramNombreFicheroFI.Name,
                                 numIntentoBorrado)
                            End If
                            If paramProgress Is Nothing = False Then
                                Dim entradaPor As Numeros.PorcentajeRealizadoEventArgs = Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                entradaPor.Identificador = $"Borrado..: [{paramNombreFicheroFI.Name}] - [True ] - Intento [{numIntentoBorrado}]"
                                paramProgress.Report(entradaPor)
                            End If

                        Catch ex As UnauthorizedAccessException
                            ' Access denied (for example a read-only file) is not a lock, so the
                            ' loop ends at once with the error detail.
                            bucleDeBorrado = True
                            borradoOk = False
                            strWrite.WriteLine("Borrado..: [{0}] - [False] - Intento [{1:00}] - ERROR - {2}",
                             paramNombreFicheroFI.Name,
                             numIntentoBorrado,
                             ex.Message)
                            If paramProgress Is Nothing = False Then
                                Dim entradaPor As Numeros.PorcentajeRealizadoEventArgs = Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                entradaPor.Identificador = $"Borrado..: [{paramNombreFicheroFI.Name}] - [False] - Intento [{numIntentoBorrado:00}] - ERROR - {ex.Message}"
                                paramProgress.Report(entradaPor)
                            End If
                            Exit Do
                        Catch ex As Exception
                            ' Every other exception type is treated as a possible lock and retried.
                            ' None ends the loop before the deadline.
                            bucleDeBorrado = False
                            strWrite.WriteLine("Borrado..: [{0}] - [False] - Intento [{1:00}] - Fichero bloqueado - Espera :-)",
                             paramNombreFicheroFI.Name,
                             numIntentoBorrado)
                            If paramProgress Is Nothing = False Then
                                Dim entradaPor As Numeros.PorcentajeRealizadoEventArgs = Numeros.PorcentajeRealizadoEventArgs.CreateNew()
                                entradaPor.Identificador = $"Borrando.: [{paramNombreFicheroFI.Name}] - Intento [{numIntentoBorrado:00}] - Posible bloqueo - Espera :-)"
                                paramProgress.Report(entradaPor)
                            End If

                            ' Half-second pause between attempts. With the two-minute deadline
                            ' this allows roughly 240 tries, fewer when each Delete call itself
                            ' takes time.
                            Threading.Thread.Sleep(500)
                        End Try

                        ' Evaluated after every failed attempt. Once the deadline passes, the loop
                        ' ends after the current attempt.
                        If Not borradoOk AndAlso fechaIntentoBorrarHasta < Date.Now Then
                            bucleDeBorrado = True
                            strWrite.WriteLine("ERROR BORRADO ERROR")
                            strWrite.WriteLine("Fichero NO ha sido borrado")
                            strWrite.WriteLine("Borrado..: [{0}] - [False] - ERROR - Imposible, el fichero sigue bloqueado después de [{1:00}] minutos ",
                            paramNombreFicheroFI.Name, Me.MinutosDuranteLosQueIntentoElBorrado)
                            If paramProgress Is Nothing = False Then
                                ' This report is built with the constructor and zero values
                                ' instead of CreateNew. Only Identificador carries information.
                                Dim entradaPor As New Numeros.PorcentajeRealizadoEventArgs(0L, 0L, String.Empty)
                                entradaPor.Identificador = $"Borrado..: [{paramNombreFicheroFI.Name}] - [False] - ERROR - Imposible, el fichero sigue bloqueado después de [{MinutosDuranteLosQueIntentoElBorrado:00}] minutos "
                                paramProgress.Report(entradaPor)
                            End If
                        End If

                    Loop Until bucleDeBorrado
                    ' The elapsed time covers every attempt and pause, including runs that were
                    ' cancelled or refused.
                    stopWatch.Stop()
                    Dim tsFin As TimeSpan = stopWatch.Elapsed
                    ' Formats mm:ss.cc from the Minutes, Seconds and Milliseconds parts. For
                    ' example, 1 min 5 s 347 ms gives 01:05.34, because the hundredths are
                    ' truncated.
                    Dim tiempo As String = String.Format("{0:00}:{1:00}.{2:00}", tsFin.Minutes, tsFin.Seconds, tsFin.Milliseconds \ 10)


                    strWrite.WriteLine("Tiempo empleado en el borrado [{0}]", tiempo)

                    strWrite.WriteLine("/ Eof Proceso Delete")

                    strWrite.Flush()
                    mensajeError = strWrite.ToString
                End Using
                ' borradoOk is True only when a Delete call returned without an exception.
                ' Cancellation, access denied and the deadline all leave it False.
                Me.SetResultadoValidacion = New ValidationResult2026(borradoOk, mensajeError)
            End If

        End Sub


        ''' <summary>
        ''' Drops the held name, the reporter and the token, then calls the base with True. When
        ''' IsDisposed is already True, nothing is done.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.IsDisposed Then
                ' Ya me han liberado antes
            Else
                If paramQuienMeLLama Then
                    If Me.EntradaNombreFicheroOriginal Is Nothing Then
                        ' No tengo nada que liberar
                    Else
                        ' Through the property setter, this stores a new empty name rather than
                        ' Nothing.
                        Me.EntradaNombreFicheroOriginal = Nothing
                    End If
                    If Me.Progress Is Nothing Then
                        'Nada hay que liberar
                    Else
                        Me.Progress = Nothing
                    End If
                    If Me.SourceCancellationToken Is Nothing Then
                        'Nada hay que liberar
                    Else
                        ' Assigns the default token, which turns off the cancellation check in
                        ' ProcesoDelete.
                        Me.TokenCancelacion = Nothing
                    End If

                End If
                MyBase.Dispose(True)
            End If
        End Sub

        ''' <summary>
        ''' Gives the field an empty name so that the getter and CanExecute have an instance to work
        ''' on. Each public constructor chains here first.
        ''' </summary>
        Protected Sub New()
            Me.EntradaNombreFicheroOriginal = NomFic.UnFicheroFI.CreateNew
        End Sub

        ''' <summary>
        ''' Factory for an instance with an empty name. CanExecute returns False until a name is
        ''' assigned.
        ''' </summary>
        Public Shared Function CreateNew() As FileDeleteCqs
            Return New FileDeleteCqs
        End Function
        Public Shared Function Create(paramNombreFicheroOriginal As NomFic.UnFicheroFI) _
                                     As FileDeleteCqs

            Return New FileDeleteCqs(paramNombreFicheroOriginal)
        End Function

        ''' <summary>
        ''' Cloned here and cloned again by the setter, so the caller's object is never stored.
        ''' </summary>
        Public Sub New(paramNombreFicheroOriginal As NomFic.UnFicheroFI)
            Me.New()
            Me.EntradaNombreFicheroOriginal = paramNombreFicheroOriginal.Clone
        End Sub


        ''' <summary>
        ''' Wraps a path string in a new UnFicheroFI, which the setter then clones.
        ''' </summary>
        Public Sub New(paramNombreFicheroOriginalString As String)
            Me.New()
            Me.EntradaNombreFicheroOriginal = New NomFic.UnFicheroFI(paramNombreFicheroOriginalString)
        End Sub


        ''' <summary>
        ''' Wraps an existing FileInfo in a new UnFicheroFI, which the setter then clones.
        ''' </summary>
        Public Sub New(paramNombreFicheroOriginalFileInfo As System.IO.FileInfo)
            Me.New()
            Me.EntradaNombreFicheroOriginal = New NomFic.UnFicheroFI(paramNombreFicheroOriginalFileInfo)
        End Sub


    End Class

End Namespace
