' Copies one file to a new path, retrying while the copy fails for reasons it treats as a lock,
' and returns a validation result with a multi-line log of what happened. ExecuteTrabajo passes
' the instance's source and destination, the optional progress sink and the cancellation token to
' the shared ProcesoCopyTres, then stores the returned result through SetResultadoValidacion.
' ProcesoCopyTres rejects null or identical names and picks a unique destination name when the
' target exists. It then loops over File.Copy until success, a fatal error, cancellation or a
' two-minute deadline.
Imports System.IO
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.NomFic

Namespace Util.IO.Varios

Public Class FileCopy2024Cqs :
    Inherits UnaParejaFicherosFI
    ''' <summary>
    ''' Optional sink. The copy attempts, errors, the cancellation and the timeout each report a
    ''' PorcentajeRealizadoEventArgs whose Identificador carries the status text. Left as Nothing,
    ''' nothing is reported.
    ''' </summary>
    Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)
    ''' <summary>
    ''' Private source whose token is the default for TokenCancelacion. To cancel a copy from
    ''' outside, assign a token from another source to TokenCancelacion.
    ''' </summary>
    Private ReadOnly SourceCancellationToken As System.Threading.CancellationTokenSource = New Threading.CancellationTokenSource()
    ''' <summary>
    ''' A token taken from a source is not CancellationToken.None, so even this default passes the
    ''' Nothing comparison in ProcesoCopyTres and is checked on every pass.
    ''' </summary>
    Public Property TokenCancelacion As System.Threading.CancellationToken = Me.SourceCancellationToken.Token

    Public ReadOnly Property Key As String
        Get
            ' GetCurrentMethod is this getter, so the result is the name of its declaring class,
            ' FileCopy2024Cqs, even on a derived instance.
            Return System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
        End Get
    End Property
    Protected Sub New()

    End Sub

    Public Shared Function CreateNew() As FileCopy2024Cqs
        Return New FileCopy2024Cqs
    End Function

    Public Sub New(paramValorEntradaNombreFicheroViejoFI As FileInfo, paramValorEntradaNombreFicheroNuevoFI As FileInfo)
        MyBase.New(paramValorEntradaNombreFicheroViejoFI, paramValorEntradaNombreFicheroNuevoFI)
    End Sub

    ''' <summary>
    ''' Runs synchronously on the calling thread. A locked source can keep it in the retry loop for
    ''' about two minutes, sleeping 500 ms between tries.
    ''' </summary>
    Public Sub ExecuteTrabajo()
        Me.SetResultadoValidacion = FileCopy2024Cqs.ProcesoCopyTres(Me.FicheroViejoFI,
                                                           Me.FicheroNuevoFI, Me.Key, Me.Progress, Me.TokenCancelacion)
    End Sub

    ''' <summary>
    ''' Returns valid=False for null input, for the same file on both sides, when the source or its
    ''' folder is missing or access is denied, for a cancelled run, and when the two-minute wait runs
    ''' out. Only a completed copy returns valid=True.
    ''' </summary>
    Private Shared Function ProcesoCopyTres(paramNombreFicheroViejoFI As FileInfo,
                                  paramNombreFicheroNuevoFI As FileInfo,
                                  paramKey As String, ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                                                                    paramTokenCancelacion As Threading.CancellationToken) As ValidationResult2026
        Dim lc_minutosMaximoBloqueoDelFichero As Integer = 2
        Dim campoResultadoDelProceso As String
        Dim lc_validacion As Boolean
        Dim lc_hayQueLiberarElFichero As Boolean

        ' Both names are checked before any disk access. The log says which side was null and
        ' prints the full path of the other.
        If paramNombreFicheroViejoFI Is Nothing OrElse paramNombreFicheroNuevoFI Is Nothing Then

            Using lc_salida As New StringWriter
                lc_salida.WriteLine("ERROR")
                lc_salida.WriteLine("Clase.. [{0}]", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                lc_salida.WriteLine("Función [{0}]", Reflection.MethodInfo.GetCurrentMethod().Name)
                lc_salida.WriteLine("Proceso de copia de ficheros")
                If paramNombreFicheroViejoFI Is Nothing Then
                    lc_salida.WriteLine("El fichero VIEJO tiene un valor null")
                Else
                    lc_salida.WriteLine("Fichero viejo.. [{0}]", paramNombreFicheroViejoFI.FullName)
                End If
                If paramNombreFicheroNuevoFI Is Nothing Then
                    lc_salida.WriteLine("El fichero NUEVO tiene un valor null")
                Else
                    lc_salida.WriteLine("Fichero nuevo.. [{0}]", paramNombreFicheroNuevoFI.FullName)
                End If
                lc_salida.WriteLine("/Eof")
                lc_salida.Flush()
                campoResultadoDelProceso = lc_salida.ToString
            End Using
            Return New ValidationResult2026(False, campoResultadoDelProceso)
        End If

        ' When UtilFichero.Equals holds, nothing is copied and the result is invalid, so a file is
        ' not copied onto itself.
        If UtilFichero.Equals(paramNombreFicheroViejoFI, paramNombreFicheroNuevoFI) Then
            Using lc_salida As New StringWriter
                lc_salida.WriteLine("Proceso de copia de ficheros")
                lc_salida.WriteLine(" * Aviso * Los nombres de fichero son iguales")
                lc_salida.WriteLine(" * Aviso * No se hace la copia")
                lc_salida.WriteLine(" Viejo... [{0}]", paramNombreFicheroViejoFI.Name)
                lc_salida.WriteLine(" Nuevo... [{0}]", paramNombreFicheroNuevoFI.Name)
                lc_salida.WriteLine(" / Eof - No copiado por ficheros iguales")
                lc_salida.Flush()
                campoResultadoDelProceso = lc_salida.ToString
            End Using
            Return New ValidationResult2026(False, campoResultadoDelProceso)
        End If

        ' New FileInfo objects are built from the full paths, so Exists below reads the disk now
        ' rather than any state cached in the caller's instances.
        Dim name_FicheroOriginal As New FileInfo(paramNombreFicheroViejoFI.FullName)
        Dim name_FicheroCopia As New FileInfo(paramNombreFicheroNuevoFI.FullName)
        Dim lc_nuevoNombreDeFichero As String = String.Empty

        Using lc_salida As New StringWriter
            Dim lc_System_Stopwatch As New Stopwatch()
            Call lc_System_Stopwatch.Start()
            Dim StatusCopiado As Boolean = False
            Dim StatusBorrado As Boolean = False
            lc_hayQueLiberarElFichero = False

            campoResultadoDelProceso = String.Empty
            Dim intCount As Integer = 0
            Dim estado_paraBorrar As Boolean = False
            Dim estado_paraAnunciarBorrado As Boolean = False
            ' The deadline is fixed once, before the loop. Each failed try sleeps 500 ms, so there
            ' are at most about 240 attempts before it passes, and fewer when the copy calls
            ' themselves take time.
            Dim lc_At As DateTime = DateTime.Now.AddMinutes(lc_minutosMaximoBloqueoDelFichero)
            ' Starts True. Only the cancellation branch, the fatal-exception catch and the timeout
            ' check set it to False.
            lc_validacion = True

            lc_salida.WriteLine("* --Proceso Copy--")
            lc_salida.WriteLine("a) Control del nombre (nuevo)")
            ' The copy uses overwrite False, so an existing destination is never replaced. Instead
            ' FileGenerarNombreUnicoCqs2025 derives another name from the colliding one, and the
            ' copy goes there.
            If name_FicheroCopia.Exists Then
                Using vc_dll As FileGenerarNombreUnicoCqs2025 = FileGenerarNombreUnicoCqs2025.CreateNew
                    lc_salida.WriteLine("Problema con el nombre")
                    lc_salida.WriteLine(" Colisión   - Nombre (nuevo) ya existe en el disco")
                    lc_salida.WriteLine(" Colisión   - Para evitar colisiones se ha generado un nuevo nombre de fichero")
                    lc_salida.WriteLine(" Colisión   - Nombre que existe ... [{0}] ", name_FicheroCopia.Name)
                    vc_dll.EntradaNombreOriginalFI = name_FicheroCopia
                    vc_dll.Execute()
                    name_FicheroCopia = New FileInfo(vc_dll.SalidaNombreFicheroGeneradoFI.FullName)
                    lc_salida.WriteLine(" Colisión   - Nombre nuevo generado [{0}] ", name_FicheroCopia.Name)
                End Using
            Else
                lc_salida.WriteLine(" Nombre (nuevo) OK")
            End If

            lc_salida.WriteLine("b) Proceso Copy")
            ' StatusCopiado is the loop exit flag, not proof of a copy. Success, cancellation, a
            ' fatal error and the timeout all set it True, and lc_validacion tells them apart.
            Do
                Try


                    ' Comparing with Nothing excludes CancellationToken.None. The check runs
                    ' before every attempt, including the first, so a token that is already
                    ' cancelled gives no copy and valid=False.
                    If paramTokenCancelacion <> Nothing AndAlso paramTokenCancelacion.IsCancellationRequested Then
                        'La tarea se ha cancelado por el usuario
                        lc_salida.WriteLine(System.Threading.Tasks.TaskStatus.Canceled.ToString)
                        lc_salida.WriteLine("Proceso Copy -Tarea cancelada por el usuario")
                        If paramProgress IsNot Nothing Then
                            Dim lc_InfoProgreso As PorcentajeRealizadoEventArgs =
                               PorcentajeRealizadoEventArgs.CreateNew()
                            lc_InfoProgreso.Identificador = "Proceso Copy - Tarea cancelada por el usuario"
                            paramProgress.Report(lc_InfoProgreso)
                        End If
                        StatusCopiado = True 'Se forza para que el bucle termine
                        lc_hayQueLiberarElFichero = False
                        lc_validacion = False
                        Exit Do
                    End If

                    intCount += 1
                    ' If a destination appears after the name check above, this call throws
                    ' IOException. That exception falls to the general catch and is retried like a
                    ' lock until the deadline.
                    System.IO.File.Copy(name_FicheroOriginal.FullName, name_FicheroCopia.FullName, overwrite:=False)
                    StatusCopiado = True
                    lc_hayQueLiberarElFichero = True
                    ' intCount counts attempts, so a later success is logged with its number. For
                    ' example, after two failed tries it prints "Intento [03]".
                    If intCount = 1 Then
                        lc_salida.WriteLine("Copiado OK")
                        lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                        lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                        lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                    End If
                    If intCount > 1 Then
                        lc_salida.WriteLine("Copiado OK -  Intento [{0:00}]", intCount)
                        lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                        lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                        lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                    End If
                    If paramProgress IsNot Nothing Then
                        Dim lc_InfoProgreso As PorcentajeRealizadoEventArgs = PorcentajeRealizadoEventArgs.CreateNew
                        lc_InfoProgreso.Identificador = String.Format("Copiado..: [{0}] - [True ] - Intento [{1}]", name_FicheroCopia.Name, intCount)
                        paramProgress.Report(lc_InfoProgreso)
                    End If

                Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException OrElse TypeOf ex Is UnauthorizedAccessException
                    ' A missing source or folder and denied access do not change by waiting, so
                    ' these end the loop at once with valid=False. Other IOException types, such
                    ' as a sharing violation, fall outside this filter.
                    StatusCopiado = True
                    lc_validacion = False
                    lc_salida.WriteLine("ERROR COPIADO ERROR")
                    lc_salida.WriteLine("Fichero NO ha sido copiado")
                    lc_salida.WriteLine(" {0}", ex.Message)
                    If paramProgress IsNot Nothing Then
                        Dim lc_InfoProgreso As PorcentajeRealizadoEventArgs = PorcentajeRealizadoEventArgs.CreateNew
                        lc_InfoProgreso.Identificador = String.Format("Copiado..: [{0}] - [False] - ERROR - {1}", name_FicheroCopia.Name, ex.Message)
                        paramProgress.Report(lc_InfoProgreso)
                    End If
                Catch ex As Exception
                    '   El fichero está bloqueado en el momento de guardar el valor del fichero
                    '   Otro proceso tiene el fichero bloqueado
                    StatusCopiado = False
                    ' Every other exception is treated as a transient lock. StatusCopiado stays
                    ' False, and the thread sleeps 500 ms before the deadline check and the next
                    ' pass.
                    lc_salida.WriteLine("Copiado..: [{0}] - [False] - Intento [{1:00}] - Fichero bloqueado - Espera :-)", name_FicheroCopia.Name, intCount)
                    lc_salida.WriteLine(" {0}", ex.Message)
                    If paramProgress IsNot Nothing Then
                        Dim lc_InfoProgreso As PorcentajeRealizadoEventArgs = PorcentajeRealizadoEventArgs.CreateNew
                        lc_InfoProgreso.Identificador = String.Format("Copiado.: [{0}] - Intento [{1:00}] - Posible bloqueo - Espera :-)", name_FicheroCopia.Name, intCount)
                        paramProgress.Report(lc_InfoProgreso)
                    End If
                    Threading.Thread.Sleep(500)
                End Try

                ' This runs after every pass but acts only when the pass failed. A copy that
                ' succeeds after the deadline therefore still counts as valid.
                If StatusCopiado = False AndAlso lc_At < DateTime.Now Then
                    StatusCopiado = True
                    lc_validacion = False
                    lc_salida.WriteLine("ERROR COPIADO ERROR")
                    lc_salida.WriteLine("Fichero NO ha sido copiado")
                    lc_salida.WriteLine("Copiado..: [{0}] - [False] - ERROR - Imposible, el fichero sigue bloqueado después de [{1:00}] minutos ", name_FicheroCopia.Name, lc_minutosMaximoBloqueoDelFichero)
                    If paramProgress IsNot Nothing Then
                        Dim lc_InfoProgreso2 As New PorcentajeRealizadoEventArgs(0, 0, String.Empty) With {
                                .Identificador = String.Format("Copiado..: [{0}] - [False] - ERROR - Imposible, el fichero sigue bloqueado después de [{1:00}] minutos ", name_FicheroCopia.Name, lc_minutosMaximoBloqueoDelFichero)
                            }
                        paramProgress.Report(lc_InfoProgreso2)
                    End If
                End If
            Loop While StatusCopiado = False

            ' The elapsed time covers the name check, every attempt and every wait, not only the
            ' successful copy.
            Call lc_System_Stopwatch.Stop()
            Dim lc_Recorrido As TimeSpan = lc_System_Stopwatch.Elapsed
            ' Hours are dropped, and Milliseconds \ 10 keeps whole hundredths. For example, 1
            ' min 5 s 347 ms prints "01:05.34".
            Dim lc_Tiempo As String = String.Format("{0:00}:{1:00}.{2:00}", lc_Recorrido.Minutes, lc_Recorrido.Seconds, lc_Recorrido.Milliseconds \ 10)
            lc_salida.WriteLine("Tiempo empleado en la copia [{0}]", lc_Tiempo)
            lc_salida.WriteLine("/ Eof Proceso Copy")
            lc_salida.Flush()
            campoResultadoDelProceso = lc_salida.ToString
        End Using
        Return New ValidationResult2026(lc_validacion, campoResultadoDelProceso)
    End Function
End Class
End Namespace
