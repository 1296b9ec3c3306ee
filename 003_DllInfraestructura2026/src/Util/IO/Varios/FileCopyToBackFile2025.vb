Namespace Util.IO.Varios


    ''' <summary>
    ''' Hacer una copia de seguridad en un fichero ".back"
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileCopyToBackFile2025
        Implements System.IDisposable,
                   Interfaces.ICommandSencilla

        ''' <summary>
        ''' Nombre del fichero original del que se hace la copia de seguridad
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property NombreDeFicheroOriginalFI As System.IO.FileInfo
            Get
                ' Returns the stored copy, which is Nothing after the parameterless constructor
                ' until a caller assigns a file.
                Return campoNombreDeFicheroOriginalFI
            End Get
            Set(value As System.IO.FileInfo)
                ' Keeps a new FileInfo built from the full path instead of the caller's instance,
                ' so the two objects hold separate cached state; assigning Nothing fails here with
                ' a NullReferenceException, because FullName is read first.
                campoNombreDeFicheroOriginalFI = New System.IO.FileInfo(value.FullName)
            End Set
        End Property
        ''' <summary>
        ''' Holds the original file for Validate and HacerCopiaSeguridad; Dispose resets it to
        ''' Nothing.
        ''' </summary>
        Private campoNombreDeFicheroOriginalFI As System.IO.FileInfo = Nothing

        ''' <summary>
        ''' Este atributo contiene el texto del nombre completo del fichero BACK
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreCompletoFicheroBackString As String
            Get
                ' After the parameterless constructor this is String.Empty; with the FileInfo
                ' constructor it stays Nothing. HacerCopiaSeguridad is the only place that fills
                ' it with a real path.
                Return campoNombreCompletoFicheroBackString
            End Get
        End Property
        Private campoNombreCompletoFicheroBackString As String

        ''' <summary>
        ''' Este atributo es un object fileInfo calculado que apunta al fichero Back
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property NombreDeFicheroBackFI As System.IO.FileInfo
            Get
                ' Builds a new FileInfo on every read. Before HacerCopiaSeguridad has run, the
                ' field is empty or Nothing, and the FileInfo constructor rejects both with an
                ' exception.
                Return New System.IO.FileInfo(campoNombreCompletoFicheroBackString)
            End Get
        End Property

        ''' <summary>
        ''' Extension por defecto para este tipo de ficheros
        ''' </summary>
        ''' <remarks></remarks>
        Public Const EXTENSION_POR_DEFECTO As String = "LandavelLog"

        ''' <summary>
        ''' Sufijo que añadiré al nombre del fichero para obtener
        ''' el nombre del fichero Back
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SUFIJO_BACK As String = "_Back"

        ''' <summary>
        ''' ¿Realizada la copia de seguridad?
        ''' </summary>
        ''' <remarks></remarks>
        Private campoSemaforoCopiaSeguridadRealizada As Boolean = False


        ''' <summary>
        ''' Only reachable through CreateNew; it sets every field to its starting value and leaves
        ''' the original file unset.
        ''' </summary>
        Protected Sub New()
            campoNombreDeFicheroOriginalFI = Nothing
            campoNombreCompletoFicheroBackString = String.Empty
            campoSemaforoCopiaSeguridadRealizada = False
        End Sub


        ''' <summary>
        ''' The instance has no original file, so NombreDeFicheroOriginalFI must be assigned before
        ''' CanExecute or Execute, or validation receives Nothing.
        ''' </summary>
        Public Shared Function CreateNew() As FileCopyToBackFile2025
            Return New FileCopyToBackFile2025()
        End Function

        ''' <summary>
        ''' Hacer una copia de seguridad en un fichero ".Back"
        ''' </summary>
        ''' <param name="paramValorEntradaNombreFicheroViejoFI">Nombre del fichero viejo que deseo enviarlo a al fichero Back</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramValorEntradaNombreFicheroViejoFI As System.IO.FileInfo)
            ' Stores the passed instance itself, not a copy as the property setter does. It does
            ' not chain to the parameterless constructor, so the back-file name keeps its default
            ' Nothing.
            campoNombreDeFicheroOriginalFI = paramValorEntradaNombreFicheroViejoFI
        End Sub


        ''' <summary>
        ''' Last result seen by CanExecute. It starts True, so a first call that returns False
        ''' raises CanExecuteChanged, while a first True does not.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True


        ''' <summary>
        ''' Este atributo contiene el resultado de la última validación
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ResultadoValidacion As ValidationResult2026 =
               New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

        ''' <summary>
        ''' Valida el nombre del fichero original
        ''' </summary>
        ''' <returns>El resultado de la validación</returns>
        ''' <remarks></remarks>
        Public Function Validate() As ValidationResult2026
            ' The rule object is disposed right after use; whatever it returns replaces
            ' ResultadoValidacion, so IsValid reads this result until the next Validate or backup
            ' run.
            Using miUnFicheroFileInfoValidationRule As Util.NomFic.UnFicheroFileInfoValidationRule =
                    New Util.NomFic.UnFicheroFileInfoValidationRule()
                Me.ResultadoValidacion = miUnFicheroFileInfoValidationRule.Validate(Me.NombreDeFicheroOriginalFI)
            End Using
            ' Returns the same object that is now stored in ResultadoValidacion.
            Return Me.ResultadoValidacion
        End Function

        ''' <summary>
        ''' Devuelve el valor de la Propiedad IsValid dentro de ResultadoValidacion ValidationResult2026
        ''' </summary>
        ''' <remarks>No lleva parametros de entrada</remarks>
        ''' <returns>Devuelve el valor de la validación [TRUE o FALSE], FALSE si la variable ResultadoValidacion = Nothing</returns>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' The property starts with a failed result that says Validate has not run, so
                ' IsValid is False before any validation; it is Nothing only if a caller assigns
                ' Nothing.
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return Me.ResultadoValidacion.IsValid
                End If
            End Get
        End Property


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
        Public Function CanExecute() As Boolean Implements Interfaces.ICommandSencilla.CanExecute

            Dim resultado As Boolean = True

            ' Validar la posibilidad de hacer la acción
            Me.Validate()
            ' The True set above is always overwritten here by the outcome of the fresh
            ' validation.
            resultado = Me.IsValid

            ' Object.Equals on the two boxed Booleans compares values, so the event fires only
            ' when the result flips, for example from True to False.
            If Not Object.Equals(Me.campoCanExecuteAnterior, resultado) Then
                Me.campoCanExecuteAnterior = resultado
                ' Handlers run synchronously before CanExecute returns its value.
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return resultado
        End Function


        ''' <summary>
        ''' Ejecuta la acción
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Execute() Implements Interfaces.ICommandSencilla.Execute

            ' CanExecute revalidates every time, so Execute always checks the current original
            ' file. On failure AuxDisparararErrorExecute throws, and Execute never returns
            ' normally for an invalid file.
            If Not Me.CanExecute() Then
                Me.AuxDisparararErrorExecute()
            Else
                ' Hacer la tarea que esperan de mi
                Me.HacerCopiaSeguridad()
            End If

        End Sub


        ''' <summary>
        ''' Registra el error, lo muestra en pantalla y lanza una excepción</summary>
        ''' <remarks></remarks>
        Private Sub AuxDisparararErrorExecute()

            ' The message is the error content of the failed validation, so the log, the message
            ' box and the exception all carry the same text.
            Dim mensajeErrorForzosoString As String = Me.ResultadoValidacion.ErrorContent.ToString()

            ' Grabar un error en el LOG
            Dim loMethodBase As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            If loMethodBase IsNot Nothing Then
                ' The log is named after the module of the running method and is disposed as soon
                ' as the entry is written.
                Using miLogAplicacion2020 As Log.LogAplicacion2020 = New Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miLogAplicacion2020.WriteEntryError(mensajeErrorForzosoString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_10_Util_IO\Varios\FileCopyToBackFile2025.vb")
                End Using
            End If

            ' ** Sacar un mensaje de error en pantalla *****
            Dim ano As String = "ERROR"
            Dim mensaje As String = mensajeErrorForzosoString
            Dim boton As System.Windows.MessageBoxButton = System.Windows.MessageBoxButton.OK
            Dim icono As System.Windows.MessageBoxImage = System.Windows.MessageBoxImage.Error
            Dim forzosoCerrar As System.Windows.MessageBoxResult = System.Windows.MessageBoxResult.OK
            Dim opciones As System.Windows.MessageBoxOptions = System.Windows.MessageBoxOptions.DefaultDesktopOnly
            ' MessageBox.Show blocks the calling thread until the user presses OK, so the
            ' exception below is raised only after the box is closed.
            Dim resultados As System.Windows.MessageBoxResult =
           System.Windows.MessageBox.Show(mensaje, ano, boton, icono, forzosoCerrar, opciones)

            ' Callers of Execute receive an ArgumentException carrying the validation text.
            Throw New ArgumentException(mensajeErrorForzosoString)
        End Sub


        ''' <summary>
        ''' Proceso de hacer una copia de seguridad en el fichero BACK
        ''' </summary>
        ''' <remarks>Sin parametros de entrada</remarks>
        Protected Sub HacerCopiaSeguridad()

            ' Calcular el nombre del fichero Back
            '
            ' 1 - Ruta del fichero original
            ' 2 - Su nombre sin extension
            ' 3 - Añadirle el sufijo Back
            ' 4 - Su extension con el punto inicial
            ' 5 - Nombre completo del fichero Back

            Dim informeProceso As String = String.Empty
            ' Failure flag shared by the delete and copy steps: True means a step failed. Once
            ' set, later steps are skipped, and the final result is built from Not hayErrores.
            Dim hayErrores As Boolean = False

            ' The whole report is built in memory and becomes the text of the final
            ' ValidationResult2026.
            Using writer As System.IO.StringWriter = New System.IO.StringWriter()

                writer.WriteLine("")
                writer.WriteLine("INFORME")
                writer.WriteLine("Hacer una copia de seguridad en un fichero")
                writer.WriteLine("Iniciando el proceso de generar el nombre de fichero Back")
                ' Reset first, so a run that fails does not leave True behind from an earlier
                ' success.
                Me.campoSemaforoCopiaSeguridadRealizada = False

                ' Extraer el PATH de la ruta
                Dim rutaString As String = Me.campoNombreDeFicheroOriginalFI.Directory.FullName
                rutaString = Directorios.UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaString)
                writer.WriteLine("Ruta del fichero original .......: [{0}]", rutaString)

                ' Sacar el NameWithOutExtension
                Dim namewithoutExtensionString As String = System.IO.Path.GetFileNameWithoutExtension(Me.campoNombreDeFicheroOriginalFI.FullName)
                writer.WriteLine("Solo el nombre sin Extension ....: [{0}]", namewithoutExtensionString)

                ' Al nameWithoutExtension le añado su sufijo
                namewithoutExtensionString = namewithoutExtensionString & FileCopyToBackFile2025.SUFIJO_BACK
                ' Example: for C:\Datos\informe.txt the name becomes informe_Back, and the back
                ' file ends up as C:\Datos\informe_Back.txt beside the original. For a.b.txt only
                ' the last extension is removed, giving a.b_Back.
                writer.WriteLine("Añadir el sufijo Back ...........: [{0}]", namewithoutExtensionString)

                ' Extraer la extension
                Dim extensionString As String = Me.campoNombreDeFicheroOriginalFI.Extension
                extensionString = Util.Extension.UtilExtension.ExtensionAñadirElPuntoInicial(extensionString)
                writer.WriteLine("Nueva extension con Punto .......: [{0}]", extensionString)

                ' Dar salida al caminito completo
                Me.campoNombreCompletoFicheroBackString = System.IO.Path.Combine(rutaString, namewithoutExtensionString & extensionString)

                writer.WriteLine("----")
                writer.WriteLine("Nombre completo fichero Original : [{0}]", Me.campoNombreDeFicheroOriginalFI.FullName)
                writer.WriteLine("Nombre completo fichero Back ....: [{0}]", Me.campoNombreCompletoFicheroBackString)
                writer.WriteLine("----")

                ' Pues llegó la hora de hacer la copia de seguridad
                writer.WriteLine("Iniciando proceso de hacer una copia de seguridad")

                ' A) Si el fichero Back existe pues lo borro
                writer.WriteLine("A) Si el fichero BAK existe borrarlo")
                ' A stale back file is removed first, so the copy step below never has to write
                ' over an existing file.
                If System.IO.File.Exists(Me.campoNombreCompletoFicheroBackString) Then

                    ' FileDelete2026Cqs keeps retrying a locked file for up to three minutes, so
                    ' this call can block the thread that long.
                    Using miFileDelete2026Cqs = FileDelete2026Cqs.CreateNew()
                        miFileDelete2026Cqs.EntradaNombreFicheroOriginalFI = New System.IO.FileInfo(Me.campoNombreCompletoFicheroBackString)

                        ' Execute does not throw when the file stays locked or the delete is
                        ' cancelled; the outcome is only recorded in IsValid and
                        ' ResultadoValidacion, which are read next.
                        miFileDelete2026Cqs.Execute()
                        ' This line is written whatever happened; the A2 and A3 lines carry the
                        ' real outcome.
                        writer.WriteLine("A1) Fichero BAK borrado OK")
                        ' A failed or cancelled delete sets the flag, which skips the copy and
                        ' marks the whole backup as failed.
                        hayErrores = Not miFileDelete2026Cqs.IsValid
                        writer.WriteLine("A2) Hay errores [{0}]", hayErrores)
                        writer.WriteLine("A3) {0}", miFileDelete2026Cqs.ResultadoValidacion.ErrorContent.ToString())
                    End Using

                End If

                ' B) Copiar el fichero Original en el Back
                If Not hayErrores Then
                    writer.WriteLine("B) Copiar el fichero (si existe) en el Fichero BAK ")
                    ' If the original does not exist, nothing is copied and the flag stays False,
                    ' so the run counts as successful even though no back file is made.
                    If System.IO.File.Exists(Me.campoNombreDeFicheroOriginalFI.FullName) Then

                        Using miFileCopy2024Cqs = FileCopy2024Cqs.CreateNew()
                            ' Origen
                            miFileCopy2024Cqs.FicheroViejoFI = New System.IO.FileInfo(Me.campoNombreDeFicheroOriginalFI.FullName)
                            ' Destino
                            miFileCopy2024Cqs.FicheroNuevoFI = New System.IO.FileInfo(Me.campoNombreCompletoFicheroBackString)

                            ' The copy is validated first, and ExecuteTrabajo runs only when that
                            ' validation passes.
                            miFileCopy2024Cqs.Validate()
                            hayErrores = Not miFileCopy2024Cqs.IsValid
                            writer.WriteLine("B1) Hay errores [{0}]", hayErrores)
                            If Not hayErrores Then
                                miFileCopy2024Cqs.ExecuteTrabajo()
                                writer.WriteLine("B2) Fichero BAK copiado OK")
                            End If
                            ' The copy helper's own result text is added to the report whether or
                            ' not the copy ran.
                            writer.WriteLine("B3) {0}", miFileCopy2024Cqs.ResultadoValidacion.ErrorContent.ToString())
                        End Using

                    End If
                End If

                If Not hayErrores Then
                    ' Set only when both steps succeeded or were skipped because their file did
                    ' not exist.
                    Me.campoSemaforoCopiaSeguridadRealizada = True
                    writer.WriteLine("/Eof Hacer una copia de seguridad OK [Back]")
                Else
                    writer.WriteLine("/Eof Problemas, ha fallado la copia de seguridad [Back]")
                End If

                writer.Flush()
                ' Flush comes before ToString so that the full report text is read.
                informeProceso = writer.ToString()

            End Using
            ' Replaces the file-name validation with the backup outcome: IsValid now means the
            ' backup worked, and the report text travels with it until the next Validate call
            ' overwrites it.
            Me.ResultadoValidacion = New ValidationResult2026(Not hayErrores, informeProceso)

        End Sub


        ''' <summary>
        '''     To detect redundant calls
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Indica si el objeto ya ha sido liberado
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' True only after Dispose has run.
                Return campoDisposedValue
            End Get
        End Property


        ''' <summary>
        ''' Dispose the managed and unmanaged objects
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            ' Guards against repeat calls; the flag is set only on the managed path below.
            If Not Me.campoDisposedValue Then

                ' Only an explicit Dispose clears state; a call with False changes nothing, not
                ' even the disposed flag.
                If paramQuienMeLLama Then

                    Me.campoDisposedValue = True

                    If Me.campoNombreDeFicheroOriginalFI IsNot Nothing Then
                        ' After this a new backup attempt would fail, because HacerCopiaSeguridad
                        ' reads the original file's Directory and FullName.
                        Me.campoNombreDeFicheroOriginalFI = Nothing
                    End If
                    Me.campoNombreCompletoFicheroBackString = Nothing

                    ' Clearing the flag means a disposed instance never reports a finished backup.
                    Me.campoSemaforoCopiaSeguridadRealizada = False

                Else
                    ' Si marco una variable miObjeto=Nothing
                    ' solo logro desvincular la variable del objeto
                    ' pero no logro ayudar al recolector de basura
                End If

            End If
        End Sub


        ''' <summary>
        ''' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' IDisposable Interface
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Me.Dispose(True)
            ' Calls Dispose(True) and then tells the garbage collector not to finalize this
            ' object.
            GC.SuppressFinalize(Me) ' Evitar que me llame dos veces
        End Sub


    End Class

End Namespace
