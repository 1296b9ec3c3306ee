' Makes a backup of one file in its own folder, named with "_Back" before the extension, and then
' deletes the original so a new, empty one can be created. Execute calls CanExecute, which
' validates the current FileInfo and stores the result in ResultadoValidacion. If validation
' fails, the error is logged, shown in Notepad and thrown. Otherwise HacerCopiaSeguridad runs
' three steps in order through the FileDeleteCqs and FileCopy2024Cqs commands: delete the old
' backup, copy the original, delete the original. Its step-by-step report becomes the new
' ResultadoValidacion. The file must be given through the constructor or NombreDeFicheroLogUsadoFI
' before Execute.
Imports System.ComponentModel
Imports System.IO
Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Extension
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.NomFic
Imports Dll_Infraestructura2026.Util.Lanzar

Namespace Util.IO.Varios

    ''' <summary>
    ''' Proceso para hacer copia de seguridad con un message de error composito 
    ''' </summary>
    Public Class FileHacerCopiaDeSeguridad2025Cqs
        Implements IDisposable, ICommandSencilla

        Public Const EXTENSION_POR_DEFECTO As String = "LandavelLog"

        Private campoNombreDeFicheroLogUsadoFI As FileInfo = Nothing
        ''' <summary>
        ''' Devuelve el nombre del fichero back-up realizado
        ''' </summary>
        ''' <returns></returns>
        Public Property NombreDeFicheroLogUsadoFI() As FileInfo
            Get
                Return campoNombreDeFicheroLogUsadoFI
            End Get
            Set(ByVal value As FileInfo)
                ' The setter stores a new FileInfo built from the path instead of keeping the
                ' caller's instance. A Nothing value fails when its FullName is read.
                campoNombreDeFicheroLogUsadoFI = New FileInfo(value.FullName)
            End Set
        End Property

        Private campoNombreCompletoFicheroBackString As String
        ''' <summary>
        ''' This is empty until HacerCopiaSeguridad builds the backup path, and it keeps that path
        ''' even when a later step fails.
        ''' </summary>
        Public ReadOnly Property NombreCompletoFicheroBackString() As String
            Get
                Return campoNombreCompletoFicheroBackString
            End Get
        End Property

        ''' <summary>
        ''' This is True only after a HacerCopiaSeguridad run in which the last executed step
        ''' reported no error. It is reset at the start of each run and by Dispose.
        ''' </summary>
        Private campoSemaforoCopiaSeguridadRealizada As Boolean = False

        ''' <summary>
        ''' The protected empty constructor is reached through CreateNew and leaves the file unset,
        ''' so NombreDeFicheroLogUsadoFI has to be assigned before Validate or Execute.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            campoNombreDeFicheroLogUsadoFI = Nothing
            campoNombreCompletoFicheroBackString = String.Empty
            campoSemaforoCopiaSeguridadRealizada = False
        End Sub

        ''' <summary>
        ''' Devuelve una nueva instancia usando el contructor vacío
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As FileHacerCopiaDeSeguridad2025Cqs
            Return New FileHacerCopiaDeSeguridad2025Cqs
        End Function

        ''' <summary>
        ''' The given FileInfo is stored as is, unlike the property setter, which copies it. The
        ''' other fields keep their declared defaults.
        ''' </summary>
        Public Sub New(ByVal paramValorEntradaNombreFicheroViejoFI As FileInfo)
            MyBase.New()
            campoNombreDeFicheroLogUsadoFI = paramValorEntradaNombreFicheroViejoFI
        End Sub


        ''' <summary>
        ''' This starts as an invalid result so that IsValid reads False until Validate runs.
        ''' Validate replaces it, and a finished backup replaces it again with the step report.
        ''' </summary>
        Public Property ResultadoValidacion As ValidationResult2026 = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

        ''' <summary>
        ''' The check is delegated to UnFicheroFileInfoValidationRule on the current file. Each call
        ''' overwrites ResultadoValidacion, which discards any earlier backup report.
        ''' </summary>
        Public Function Validate() As ValidationResult2026
            Using objetoValidador As UnFicheroFileInfoValidationRule = New UnFicheroFileInfoValidationRule
                ResultadoValidacion = objetoValidador.Validate(NombreDeFicheroLogUsadoFI)
            End Using
            Return ResultadoValidacion
        End Function

        Public ReadOnly Property IsValid As Boolean
            Get
                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get
        End Property

        Public Event CanExecuteChanged As EventHandler

        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Every call runs Validate again, so calling CanExecute replaces ResultadoValidacion. The
        ''' saved previous value starts as True, so the first failing call raises CanExecuteChanged
        ''' and the first passing call does not.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim canBeExecute As Boolean = True

            Validate()

            canBeExecute = IsValid
            If Not campoCanExecuteAnterior.Equals(canBeExecute) Then
                campoCanExecuteAnterior = canBeExecute
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return canBeExecute
        End Function

        ''' <summary>
        ''' The input is the file already held by the instance. For example, with C:\Logs\app.log a
        ''' valid run ends with C:\Logs\app_Back.log present and app.log removed.
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            If Not CanExecute() Then
                AuxDisparararErrorExecute()
            Else
                ' ------------ valores de ENTRADA ------------------
                ' Campos ya existentes dentro de la clase
                ' ------------ valores de ENTRADA ------------------
                HacerCopiaSeguridad()
            End If
        End Sub


        ''' <summary>
        ''' The message comes from the failed validation's ErrorContent. It is written to the
        ''' application log, opened in Notepad and then thrown as an ArgumentException, so Execute
        ''' does not return normally after a failed validation.
        ''' </summary>
        Private Sub AuxDisparararErrorExecute()
            Dim textoMessage As String = ResultadoValidacion.ErrorContent.ToString
            Using objetoLogAplicacion As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                objetoLogAplicacion.WriteEntryError(textoMessage)
            End Using
            WpfLanzarNotepad.MostarTextoToNotePad(textoMessage)
            Throw New ArgumentException(textoMessage)
        End Sub

        ''' <summary>
        ''' Each step writes its outcome into a StringWriter. The esErrorGrabandoDatos flag is
        ''' overwritten by every step that runs, so the final result reflects the last executed
        ''' step, not all of them.
        ''' </summary>
        Protected Sub HacerCopiaSeguridad()

            Dim textoFinal As String = String.Empty
            Dim esErrorGrabandoDatos As Boolean = False


            Using stringWriter As New StringWriter

                stringWriter.WriteLine("")
                stringWriter.WriteLine("Hacer una copia de seguridad")
                stringWriter.WriteLine("Generando el nombre de fichero Bak")

                ' The flag is cleared first so that a failed run never leaves a True value from an
                ' earlier success.
                campoSemaforoCopiaSeguridadRealizada = False

                Dim rutaString As String = campoNombreDeFicheroLogUsadoFI.Directory.FullName
                rutaString = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaString)
                stringWriter.WriteLine("Ruta del fichero original .......: [{0}]", rutaString)

                Dim nombreFicheroSinExtension = Path.GetFileNameWithoutExtension(campoNombreDeFicheroLogUsadoFI.FullName)
                nombreFicheroSinExtension = nombreFicheroSinExtension + "_Back"
                stringWriter.WriteLine("Solo el nombre sin Extension ....: [{0}]", nombreFicheroSinExtension)

                Dim ExtensionConPunto = campoNombreDeFicheroLogUsadoFI.Extension
                ExtensionConPunto = UtilExtension.ExtensionAñadirElPuntoInicial(ExtensionConPunto)
                stringWriter.WriteLine("Nueva extension con Punto .......: [{0}]", ExtensionConPunto)

                ' For example, folder C:\Logs\, name app_Back and extension .log give
                ' C:\Logs\app_Back.log.
                campoNombreCompletoFicheroBackString = Path.Combine(rutaString, nombreFicheroSinExtension & ExtensionConPunto)
                stringWriter.WriteLine("Nombre completo fichero Back ....: [{0}]", campoNombreCompletoFicheroBackString)
                stringWriter.WriteLine("Nombre completo fichero Original : [{0}]", campoNombreDeFicheroLogUsadoFI.FullName)
                stringWriter.WriteLine("Iniciando proceso de hacer una copia de seguridad")
                stringWriter.WriteLine("A) Si el fichero BAK existe borrarlo")

                ' Any old backup is deleted first so that the copy in step B does not find the
                ' destination already in place.
                If File.Exists(campoNombreCompletoFicheroBackString) Then
                    Using objCommandBorrarFicheroDestino As FileDeleteCqs = FileDeleteCqs.CreateNew()
                        'Nombre completo con ruta
                        objCommandBorrarFicheroDestino.EntradaNombreFicheroOriginal = CType(campoNombreCompletoFicheroBackString, NombreDeFichero2020)
                        objCommandBorrarFicheroDestino.Execute()
                        esErrorGrabandoDatos = Not objCommandBorrarFicheroDestino.IsValid
                        stringWriter.WriteLine("Hay errores [{0}]", esErrorGrabandoDatos)
                        stringWriter.WriteLine(objCommandBorrarFicheroDestino.ResultadoValidacion.ErrorContent.ToString)
                    End Using
                End If

                stringWriter.WriteLine("B) Copiar el fichero (si existe) en el Fichero BAK ")
                ' If the original does not exist, only step A has run, and the error flag keeps
                ' step A's result.
                If File.Exists(campoNombreDeFicheroLogUsadoFI.FullName) Then
                    Using objCommandCopiarFichero As FileCopy2024Cqs = FileCopy2024Cqs.CreateNew
                        objCommandCopiarFichero.FicheroViejoFI = New FileInfo(campoNombreDeFicheroLogUsadoFI.FullName)
                        objCommandCopiarFichero.FicheroNuevoFI = New FileInfo(campoNombreCompletoFicheroBackString)
                        ' Validate runs before ExecuteTrabajo so the copy is attempted only when
                        ' its inputs pass. The report line that follows shows whichever result the
                        ' copy command holds last.
                        objCommandCopiarFichero.Validate()
                        esErrorGrabandoDatos = Not objCommandCopiarFichero.IsValid
                        stringWriter.WriteLine("Hay errores [{0}]", esErrorGrabandoDatos)
                        If Not esErrorGrabandoDatos Then
                            objCommandCopiarFichero.ExecuteTrabajo()
                            esErrorGrabandoDatos = Not objCommandCopiarFichero.IsValid
                        End If
                        stringWriter.WriteLine(objCommandCopiarFichero.ResultadoValidacion.ErrorContent.ToString)
                    End Using
                    stringWriter.WriteLine("C) Ahora borrar el original que existía, para poder crear uno nuevo y limpio")

                    ' This delete runs only when the original existed and the copy ended without
                    ' errors.
                    If Not esErrorGrabandoDatos Then
                        ' The original is deleted only after a successful copy, so an original is
                        ' never lost without a backup.
                        Using objCommandBorrarOriginal As FileDeleteCqs = FileDeleteCqs.CreateNew
                            objCommandBorrarOriginal.EntradaNombreFicheroOriginal = CType(campoNombreDeFicheroLogUsadoFI.FullName, NombreDeFichero2020)
                            objCommandBorrarOriginal.Execute()
                            esErrorGrabandoDatos = Not objCommandBorrarOriginal.IsValid
                            stringWriter.WriteLine("Hay errores [{0}]", esErrorGrabandoDatos)
                            stringWriter.WriteLine(objCommandBorrarOriginal.ResultadoValidacion.ErrorContent.ToString)
                        End Using
                    End If
                End If
                stringWriter.WriteLine("/Eof Hacer una copia de seguridad")
                ' Todos los processo ejecutados correcamente. Anotamos el proceso como EJECUTADO
                If esErrorGrabandoDatos = False Then
                    campoSemaforoCopiaSeguridadRealizada = True
                End If
                ' Forzar el vaciado de datos
                stringWriter.Flush()
                ' The report is captured before the writer is disposed, and it then becomes the
                ' text of ResultadoValidacion.
                textoFinal = stringWriter.ToString()
            End Using
            ' IsValid is the opposite of the error flag left by the last executed step.
            ' The text holds the whole step-by-step report.
            ResultadoValidacion = New ValidationResult2026(Not esErrorGrabandoDatos, textoFinal)
        End Sub

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Valor de la base Dispose
        ''' </summary>
        ''' <returns></returns>
        ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The bulk of the clean-up code is implemented in Dispose(bool)
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Repeated Dispose calls return here, so cleanup runs once.
            If campoDisposedValue Then
                Exit Sub
            End If

            ' Only the managed branch marks the instance as disposed and clears the file, the
            ' backup path and the flag. A call with False changes nothing.
            If paramQuienMeLLama Then
                'dispose managed state (managed objects).                
                campoDisposedValue = True
                If campoNombreDeFicheroLogUsadoFI Is Nothing Then
                Else
                    campoNombreDeFicheroLogUsadoFI = Nothing
                End If
                campoNombreCompletoFicheroBackString = Nothing
                campoSemaforoCopiaSeguridadRealizada = False
            Else
                ' Si NO es True, nos están llamando desde el finalizador. 
                ' En ese punto NO deben de estar accesibles otros objetos 
            End If

        End Sub

        ''' <summary>
        ''' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(bool disposing).
            Dispose(True)

            ' SuppressFinalize stops the runtime from running a finalizer once Dispose(True) has
            ' already cleaned up.
            System.GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
