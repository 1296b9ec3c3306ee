' Deletes one file from disk, retrying every 200 ms for up to two minutes while the deletion fails
' with IOException, and stops at the first error of any other type. Execute passes the FileInfo of
' the stored name to ProcesoDeleteDos. That method writes a log to a StringWriter and stores
' success and log together through SetResultadoValidacion. A missing file counts as deleted. There
' is no progress reporting and no cancellation, so the call blocks until success, another error or
' the deadline.
Imports Dll_Infraestructura2026.Util.Interfaces

Namespace Util.IO.Varios


    ''' <summary>
    ''' Borrado de un fichero
    ''' - Se puede dar la circunstancia que haya sufrido un error al borrarlo la aplicación.
    ''' Se empeña en borrarlo y soy incapaz (el sistema) de borrarlo debido a que hay otro proceso
    ''' que lo tiene abierto.
    ''' Para solucionarlo intento borrarlo MinutosDuranteLosQueIntentoElBorrado. en intervalos 
    ''' de 200 milisegundos
    ''' </summary>
    Public Class FileDeleteCqs_Bak
        Inherits ImplementacionValidationResult
        Implements ICommandSencilla


        ''' <summary>
        ''' Retry deadline in minutes from the start of the loop. At 200 ms per pause this allows
        ''' roughly 600 attempts.
        ''' </summary>
        Dim MinutosDuranteLosQueIntentoElBorrado As Integer = 2




        ''' <summary>
        ''' Clones in both directions. Nothing becomes an empty name, and an equal value leaves the
        ''' stored instance unchanged.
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
        Private campoNombreFicheroOriginal As NomFic.UnFicheroFI




#Region "IMPLEMENTACIÓN DE MIEMBROS INTERFACE - ICommandSencilla "


        Public Event CanExecuteChanged As EventHandler


        ''' <summary>
        ''' Starts as True, so the first CanExecute call on an empty name raises CanExecuteChanged.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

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
        ''' Runs synchronously. The outcome is available only through the validation result, and
        ''' only a name without a FileInfo throws.
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            ProcesoDelete()
        End Sub


#End Region


        Private Sub ProcesoDelete()
            ProcesoDeleteDos(EntradaNombreFicheroOriginal.NombreFicheroFI)
        End Sub

        Private Sub ProcesoDeleteDos(paramNombreFicheroFI As System.IO.FileInfo)

            ' Throws with no file name and no inner exception when the name holds no FileInfo.
            If paramNombreFicheroFI Is Nothing Then
                Throw New FileDeleteException(Nothing, "ArgumentException - Nombre de fichero con valor NULL", Nothing)
            End If

            ' A missing file gives a True result with the full path in the message, and the retry
            ' loop is not run.
            If paramNombreFicheroFI.Exists = False Then

                Dim mensajeError As String
                Using strWrite As New System.IO.StringWriter
                    strWrite.WriteLine("PROBLEMA - El ficheroNo se ha borrado porque NO EXISTE en el disco")
                    strWrite.WriteLine("Doy por buena la operación de borrado")
                    strWrite.WriteLine("Borrado OK")
                    strWrite.WriteLine("Viejo... [{0}]", paramNombreFicheroFI.FullName)
                    strWrite.Flush()
                    mensajeError = strWrite.ToString
                End Using
                Me.SetResultadoValidacion = New ValidationResult2026(True, mensajeError)
            Else
                Dim mensajeError As String = String.Empty
                Dim borradoOK As Boolean

                ' Disposed in the Finally block below instead of a Using block, so it is released
                ' even if the logging throws.
                Dim stringWrite As New System.IO.StringWriter

                Try

                    stringWrite.WriteLine("Iniciando el proceso de Borrado")

                    ' Reloads the state that Exists cached before the first Delete attempt.
                    paramNombreFicheroFI.Refresh()
                    ' StopWatch
                    Dim stopWatch As New Stopwatch
                    stopWatch.Start()

                    borradoOK = False
                    Dim hayBloqueo As Boolean = False
                    Dim hayError As Boolean = False

                    Dim bucleDeBorrado As Boolean = False
                    Dim fechaIntentoBorrarHasta As Date = Date.Now.AddMinutes(Me.MinutosDuranteLosQueIntentoElBorrado)

                    ' Makes sure the lock details are written only once, on the first IOException,
                    ' however many retries follow.
                    Dim mensajePrimeraOVariasVeces As Boolean = False
                    Do
                        Try
                            paramNombreFicheroFI.Delete()
                            bucleDeBorrado = True
                            borradoOK = True
                        Catch ex As System.IO.IOException
                            ' Puede deberse a que el fichero esta bloqueado
                            Threading.Thread.Sleep(200)

                            ' Keeps the loop running. The deadline check below is what ends it if
                            ' the lock persists.
                            bucleDeBorrado = False
                            borradoOK = False
                            hayBloqueo = True

                            If mensajePrimeraOVariasVeces Then
                                ' No quiero volverlo a escribir otra vez en el log
                            Else
                                mensajePrimeraOVariasVeces = True
                                stringWrite.WriteLine("PROBLEMA - Fichero BLOQUEADO - [{0} ",
                                                  paramNombreFicheroFI.Name)
                                stringWrite.WriteLine("[{0}]", ex.Message)
                                stringWrite.WriteLine("Intentar borrarlo otra vez ")
                            End If
                        Catch ex As Exception
                            ' ¿Algún otro problema  al borrar el fichero?
                            stringWrite.WriteLine("*** ERROR ****")
                            stringWrite.WriteLine(ex.Message)

                            ' Any error that is not an IOException ends the loop at once with
                            ' borradoOK False. Its message has already been written under the
                            ' error header.
                            bucleDeBorrado = True
                            borradoOK = False
                            hayError = True
                        End Try


                        ' Me controla el número de veces que intento el borrado
                        If fechaIntentoBorrarHasta < Date.Now Then
                            ' Checked after every pass, successes included. After a success
                            ' bucleDeBorrado is already True, so this only cuts repeated failures
                            ' short.
                            bucleDeBorrado = True
                        End If

                    Loop Until bucleDeBorrado

                    stopWatch.Stop()
                    Dim tsFin As TimeSpan = stopWatch.Elapsed
                    ' mm:ss.cc for the whole loop, with hundredths truncated: 65.347 seconds gives
                    ' 01:05.34.
                    Dim tiempo As String = String.Format("{0:00}:{1:00}.{2:00}", tsFin.Minutes, tsFin.Seconds, tsFin.Milliseconds \ 10)

                    ' Written whenever at least one IOException occurred, even if a later attempt
                    ' succeeded.
                    If hayBloqueo Then
                        stringWrite.WriteLine("INFORMACIÓN - El fichero ha estado bloqueado por otro proceso")
                        stringWrite.WriteLine(" Tiempo máximo que se permite el bloqueo [{0}] minutos",
                                              Me.MinutosDuranteLosQueIntentoElBorrado)
                        stringWrite.WriteLine(" Tiempo que ha durado el bloqueo........ [{0}]", tiempo)
                    End If

                    ' The failure text is the same whether the loop ended at the deadline or on
                    ' another error. The error detail written earlier tells the two apart.
                    If borradoOK Then
                        stringWrite.WriteLine("Borrado OK")
                        stringWrite.WriteLine(" - Ruta ... [{0}]\", paramNombreFicheroFI.DirectoryName)
                        stringWrite.WriteLine(" - Fichero. [{0}]", paramNombreFicheroFI.Name)
                    Else
                        stringWrite.WriteLine("ERROR Borrado ERROR")
                        stringWrite.WriteLine(" El bloqueo del fichero continua después de [{0}] minutos",
                                              Me.MinutosDuranteLosQueIntentoElBorrado)
                        stringWrite.WriteLine(" Fichero para borrar... [{0}]", paramNombreFicheroFI.FullName)
                        stringWrite.WriteLine(" Tiempo que ha durado el bloqueo... [{0}]", tiempo)
                        stringWrite.WriteLine(" Fichero NO ha sido borrado por seguir bloqueado")
                    End If
                    stringWrite.Flush()
                    mensajeError = stringWrite.ToString

                Finally
                    If stringWrite Is Nothing Then
                        ' No hay nada que hacer
                    Else
                        stringWrite.Dispose()
                    End If
                End Try

                ' Assigned after the writer is disposed. mensajeError already holds the text
                ' captured before disposal.
                Me.SetResultadoValidacion = New ValidationResult2026(borradoOK, mensajeError)
            End If
        End Sub


        ''' <summary>
        ''' Only the name is dropped, and the setter turns Nothing into an empty name. Nothing is
        ''' done when IsDisposed is already True.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.IsDisposed Then
                ' Ya me han liberado antes
            Else
                If paramQuienMeLLama Then
                    If Me.EntradaNombreFicheroOriginal Is Nothing Then
                        ' No tengo nada que liberar
                    Else
                        Me.EntradaNombreFicheroOriginal = Nothing
                    End If

                End If
                MyBase.Dispose(True)
            End If
        End Sub

        ''' <summary>
        ''' Sets an empty name first. Each public constructor chains here before assigning its own
        ''' value.
        ''' </summary>
        Protected Sub New()
            Me.EntradaNombreFicheroOriginal = NomFic.UnFicheroFI.CreateNew
        End Sub

        Public Shared Function CreateNew() As FileDeleteCqs_Bak
            Return New FileDeleteCqs_Bak
        End Function


        Public Shared Function Create(paramNombreFicheroOriginal As NomFic.UnFicheroFI) _
                                     As FileDeleteCqs_Bak

            Return New FileDeleteCqs_Bak(paramNombreFicheroOriginal)
        End Function

        ''' <summary>
        ''' Cloned here and again by the setter, so the caller's object is never stored.
        ''' </summary>
        Public Sub New(paramNombreFicheroOriginal As NomFic.UnFicheroFI)
            Me.New()
            Me.EntradaNombreFicheroOriginal = paramNombreFicheroOriginal.Clone
        End Sub


        Public Sub New(paramNombreFicheroOriginalString As String)
            Me.New()
            Me.EntradaNombreFicheroOriginal = New NomFic.UnFicheroFI(paramNombreFicheroOriginalString)
        End Sub


        Public Sub New(paramNombreFicheroOriginalFileInfo As System.IO.FileInfo)
            Me.New()
            Me.EntradaNombreFicheroOriginal = New NomFic.UnFicheroFI(paramNombreFicheroOriginalFileInfo)
        End Sub


    End Class

End Namespace
