Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Threading

Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Task
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Net

''' <summary>
''' <para>Sobre las imágenes jpg que están contenidas dentro de un directorio.</para>
''' <para>
''' Este ejecutable carga la imagen y realiza dos comportamientos:
''' Obtiene los metadatos (información) de esas imágenes y la carga en su propia estructura
''' </para>
''' </summary>
Public Class FotosFechasCambiaTodoElDirectorioTask
    Inherits VariablesTaskBase
#Region "Campos calculados"
    ''' <summary>
    ''' Es una colección observable conteniendo todos los ficheros del directorio que se examina
    ''' </summary>
    Private _ArchivosDelDirectorioColeccion As ObservableCollection(Of String)
#End Region

#Region "Campos de datos"
    ''' <summary>
    ''' New dates written to every JPEG. It starts as FechasModelo.CreateNew(), and Execute refuses
    ''' to run while it is Nothing or IsEmpty.
    ''' </summary>
    Private _DatosFechaNuevas As FechasModelo
    ''' <summary>
    ''' Folder whose top-level files are processed. Execute fails validation when this is Nothing or
    ''' when the folder does not exist on disk.
    ''' </summary>
    Private _RutaDirectorioOrigenDI As DirectoryInfo
#End Region

#Region "Propiedades"
    Public ReadOnly Property ArchivosDelDirectorioColeccion() As ObservableCollection(Of String)
        Get
            Return _ArchivosDelDirectorioColeccion
        End Get
    End Property

    Public Property DatosFechaNuevas() As FechasModelo
        Get
            Return _DatosFechaNuevas
        End Get
        Set(value As FechasModelo)
            _DatosFechaNuevas = value
        End Set
    End Property

    Public Property RutaDirectorioOrigenDI() As DirectoryInfo
        Get
            Return _RutaDirectorioOrigenDI
        End Get
        Set(value As DirectoryInfo)
            _RutaDirectorioOrigenDI = value
        End Set
    End Property

#End Region

#Region "Constructores"
    ''' <summary>
    ''' Leaves the task with no folder. An instance from CreateNew must have RutaDirectorioOrigenDI
    ''' assigned before Execute, otherwise Execute returns a failed result at its first check.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        Me._ArchivosDelDirectorioColeccion = New ObservableCollection(Of String)
        Me.DatosFechaNuevas = FechasModelo.CreateNew()
        Me.RutaDirectorioOrigenDI = Nothing
    End Sub

    ''' <summary>
    ''' Returns a task with the defaults of the protected constructor: an empty collection,
    ''' CreateNew dates and no folder.
    ''' </summary>
    Public Shared Function CreateNew() As FotosFechasCambiaTodoElDirectorioTask
        Dim Resultado As FotosFechasCambiaTodoElDirectorioTask = New FotosFechasCambiaTodoElDirectorioTask()
        Return Resultado
    End Function
    ''' <summary>
    ''' A new DirectoryInfo is built from the argument's FullName, so the task never holds the
    ''' caller's instance. A Nothing folder argument throws NullReferenceException when FullName is
    ''' read.
    ''' </summary>
    Public Shared Function Create(paramRutaDirectorioOrigenDI As DirectoryInfo,
                                  paramDatosFechaNuevas As FechasModelo) As FotosFechasCambiaTodoElDirectorioTask
        Dim Resultado As FotosFechasCambiaTodoElDirectorioTask = New FotosFechasCambiaTodoElDirectorioTask() With
            {
                .RutaDirectorioOrigenDI = New DirectoryInfo(paramRutaDirectorioOrigenDI.FullName),
                .DatosFechaNuevas = FechasModelo.Create(paramDatosFechaNuevas)
                }
        Return Resultado
    End Function
    ''' <summary>
    ''' Calls Me.New() first so the collection and default dates exist before the two properties are
    ''' overwritten. A Nothing folder throws NullReferenceException at FullName.
    ''' </summary>
    Public Sub New(paramRutaDirectorioOrigenDI As DirectoryInfo,
                   paramDatosFechaNuevas As FechasModelo)
        Me.New()
        Me.RutaDirectorioOrigenDI = New DirectoryInfo(paramRutaDirectorioOrigenDI.FullName)
        Me.DatosFechaNuevas = FechasModelo.Create(paramDatosFechaNuevas)
    End Sub

    ''' <summary>
    ''' Builds the task from another task through the copy constructor below, with the same
    ''' preconditions.
    ''' </summary>
    Public Shared Function Create(paramObjetoFotosFechasCambiaTodoElDirectorioTask03 As FotosFechasCambiaTodoElDirectorioTask) _
        As FotosFechasCambiaTodoElDirectorioTask
        Dim Resultado As FotosFechasCambiaTodoElDirectorioTask = New FotosFechasCambiaTodoElDirectorioTask(paramObjetoFotosFechasCambiaTodoElDirectorioTask03)
        Return Resultado
    End Function
    ''' <summary>
    ''' A Nothing argument raises ArgumentNullException. A source whose RutaDirectorioOrigenDI is
    ''' Nothing throws NullReferenceException when FullName is read.
    ''' </summary>
    Public Sub New(paramObjetoFotosFechasCambiaTodoElDirectorioTask03 As FotosFechasCambiaTodoElDirectorioTask)
        Me.New()
        ArgumentNullException.ThrowIfNull(paramObjetoFotosFechasCambiaTodoElDirectorioTask03,
                                        "paramObjetoFotosFechasCambiaTodoElDirectorioTask03")
        Me.RutaDirectorioOrigenDI = New DirectoryInfo(paramObjetoFotosFechasCambiaTodoElDirectorioTask03.RutaDirectorioOrigenDI.FullName)
        Me.DatosFechaNuevas = FechasModelo.Create(paramObjetoFotosFechasCambiaTodoElDirectorioTask03.DatosFechaNuevas)
    End Sub
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Método que se encarga de recorrer todos los ficheros del directorio sobre los 
    ''' ficheros jpg y cambiar la fecha de la última modificación 
    ''' </summary>
    ''' <returns>Objeto de validación</returns>
    Public Function Execute() As ValidationResult2026
        ' Captured once and used for the reports of the processing loop. The file-reading loop
        ' reads Me.Progress directly instead.
        Dim progress As IProgress(Of PorcentajeRealizadoEventArgs) = MyBase.Progress
        Dim token As CancellationToken = MyBase.TokenCancelacion


        ' These checks run in order and return a failed ValidationResult2026 before any report
        ' file is created. SetResultadoValidacion is not called on these paths, so the base keeps
        ' its previous result.
        If Me.RutaDirectorioOrigenDI Is Nothing Then
            Return New ValidationResult2026(False, "El directorio que se examina tiene un valor NULL")
        End If

        If Not Me.RutaDirectorioOrigenDI.Exists Then
            Return New ValidationResult2026(False, $"El directorio [{Me.RutaDirectorioOrigenDI.FullName}] que se examina NO existe ")
        End If

        ' A folder holding only subfolders is rejected here, because GetFiles lists the files of
        ' the top level only.
        If Me.RutaDirectorioOrigenDI.GetFiles.Length = 0 Then
            Return New ValidationResult2026(False, $"El directorio [{Me.RutaDirectorioOrigenDI.FullName}] no contiene ningún archivo.")
        End If

        If Me.DatosFechaNuevas Is Nothing Then
            Return New ValidationResult2026(False, $"El objeto [DatosFechaNuevas] tiene un valor NULL")
        End If

        If Me.DatosFechaNuevas.IsEmpty Then
            Return New ValidationResult2026(False, $"El objeto [DatosFechaNuevas] tiene un valor [Empty] esta vacío")
        End If


        'Resultados del proceso
        Dim informeResultado As String = String.Empty
        ' This becomes False only for an empty file list or a caught exception. Files rejected one
        ' by one only change the report counters, so a run in which every file is rejected still
        ' returns True.
        Dim isValid As Boolean = True
        Dim mensajeError As String = String.Empty

        Dim elementosArchivosDelDirectorioColeccion As New ObservableCollection(Of FileInfo)
        ' The report is written inside the folder being processed. For example, "D:\Fotos" becomes
        ' "D:\Fotos\Informe_CambioFechasImagenesDelDirectorio.LogLandavel", while "D:\Fotos\" gets
        ' no second separator.
        Dim nombreFicheroInforme As String = Me.RutaDirectorioOrigenDI.FullName
        If Not nombreFicheroInforme.EndsWith(Path.DirectorySeparatorChar) Then
            nombreFicheroInforme += Path.DirectorySeparatorChar
        End If
        nombreFicheroInforme += $"Informe_CambioFechasImagenesDelDirectorio.LogLandavel"

        'Proceso
        Using log As ILogParaInformes2025 = New FotosFechasCambiaTodoElDirectorioTask_Informe(New FileInfo(nombreFicheroInforme))
            ' Everything from here to the Finally is written to the report, whose text becomes the
            ' payload of the returned result.
            log.WriteEntryInfo("Inicio del proceso de cambio de fechas de las imágenes del directorio")
            log.WriteEntryInfo("**********************************")

            log.WriteEntryInfo("CargarArchivosDirectorio")
            log.WriteEntryInfo("Lectura de los ficheros del directorio")
            log.WriteEntryInfo("y carga en la colección observable")
            log.WriteEntryInfo(" ----------------------------------")

            Try
                log.WriteEntryInfo("Leyendo archivos del directorio - Iniciando el proceso")
                Using mutex As New Mutex
                    mutex.WaitOne()
                    log.WriteEntryInfo("Proceso de exploración de directorio - Bloqueado")

                    elementosArchivosDelDirectorioColeccion.Clear()
                    ' The folder is listed again rather than reusing the earlier GetFiles check,
                    ' so totalRegistros is the count at this moment. Subfolders are not entered.
                    Dim ficherosDelDirectorio As String() = System.IO.Directory.GetFiles(Me.RutaDirectorioOrigenDI.FullName)
                    Dim registroActual As Integer = 0
                    'recuperando el total de registro
                    Dim totalRegistros As Integer = ficherosDelDirectorio.Length

                    'el bucle
                    For Each ficheroNombre As String In ficherosDelDirectorio
                        ' Incremented before the cancellation check and the report, so with 4
                        ' files the reports are 1/4, 2/4, 3/4 and 4/4.
                        registroActual += 1

                        ' A default CancellationToken can never be cancelled, so the check is
                        ' skipped for it. A cancelled token throws OperationCanceledException,
                        ' which the Catch below turns into a failed run.
                        If Me.TokenCancelacion <> New CancellationToken AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                            Throw New OperationCanceledException("Tarea cancelada por el usuario", Me.TokenCancelacion)
                        End If

                        'Ejecutar el progress
                        If Me.Progress IsNot Nothing Then
                            Dim argumentoProgress As PorcentajeRealizadoEventArgs =
                                    New PorcentajeRealizadoEventArgs(registroActual, totalRegistros, String.Empty)
                            'Comentar esta línea para no reportar
                            Me.Progress.Report(argumentoProgress)
                        End If

                        ' This local collection of FileInfo, not ArchivosDelDirectorioColeccion,
                        ' is what the processing loop walks through.
                        elementosArchivosDelDirectorioColeccion.Add(New FileInfo(ficheroNombre))
                        log.WriteEntryInfo("Add to colección  [{0}] ", ficheroNombre)
                    Next
                    ' Logged before the mutex is released, so this count covers exactly the files
                    ' listed above.
                    log.WriteEntryInfo("Total ficheros leídos: [{0}]", elementosArchivosDelDirectorioColeccion.Count)

                    mutex.ReleaseMutex()
                    log.WriteEntryInfo("Proceso de exploración de directorio - Desbloqueado")
                End Using
                log.WriteEntryInfo("Leyendo archivos del directorio - Finalizado")

                'Control paranoidor. No debe producirse
                If elementosArchivosDelDirectorioColeccion Is Nothing Then
                    Using sw As New StringWriter
                        sw.WriteLine("Control Paranoico. No debe producirse nunca")
                        sw.WriteLine("PROBLEMA:El objeto colección tiene un valor NULL")
                        sw.WriteLine("Se finaliza el proceso")
                        sw.Flush()
                        mensajeError = sw.ToString
                    End Using
                    isValid = False
                    log.WriteEntryError(mensajeError)
                End If

                ' An empty listing is logged as a warning, not an error. It still sets isValid to
                ' False, so the caller receives a failed result whose payload is the report text.
                If isValid AndAlso elementosArchivosDelDirectorioColeccion.Count = 0 Then
                    Using sw As New StringWriter
                        sw.WriteLine("AVISO:El objeto colección no tiene ningún elemento. Está vacío")
                        sw.WriteLine("No es un error, no hay ficheros, el proceso no puede ejecutarse")
                        sw.WriteLine("Se finaliza el proceso")
                        sw.Flush()
                        mensajeError = sw.ToString
                    End Using
                    isValid = False
                    log.WriteEntryWarning(mensajeError)
                End If

                If isValid Then
                    log.WriteEntryInfo("Bucle de exploración y tratamiento de los ficheros de la colección - Iniciando")
                    ' These base fields hold the position and the total sent in each processing
                    ' report. For example, 10 files give reports running from 1/10 up to 10/10.
                    Me.campoPorcentajeTareaRealizada = 0
                    Me.campoPorcentajeValor100x100Trabajo = elementosArchivosDelDirectorioColeccion.Count

                    log.WriteEntryInfo("Actualizando el objeto de trabajo [Nuevas Fechas]")
                    log.WriteEntryInfo(DatosFechaNuevas.ToInforme())

                    ' The position and the treated counter advance for every file before the JPEG
                    ' check, so in a completed run treated equals accepted plus rejected. Only
                    ' JPEG files send a report, so with a.jpg, b.txt and c.jpg the reports are 1/3
                    ' and 3/3.
                    For Each ficheroFileInfo In elementosArchivosDelDirectorioColeccion
                        'Ejecutar el progress: Incrementar el progress
                        Me.campoPorcentajeTareaRealizada += 1 'suma uno al valor progress

                        'Progress-Suma de la tarea válida
                        log.Contadores.SumarUnoTotalTratados()

                        log.WriteEntryInfo("---")
                        log.WriteEntryInfo("Tarea iniciándose - El fichero [{0}] está siendo tratado (Task).", ficheroFileInfo.Name)

                        'Sólo se pueden hacer cambios en jpg
                        If Not IsImageJpg.IsJpg(ficheroFileInfo) Then
                            ' A file that is not a JPEG is counted under its own rejection reason
                            ' and under the rejected total. It is skipped before the cancellation
                            ' check below, so a run of non-JPEG files continues until the next
                            ' JPEG is reached.
                            mensajeError = $"[Observación] - No se trata. NO es una imagen JPG [{ficheroFileInfo.Name}]."
                            log.WriteEntryWarning(mensajeError)
                            log.Contadores.SumarUno("Rechazado: No es una imagen JPG")
                            log.Contadores.SumarUnoTotalRechazados()
                            Continue For
                        End If

                        ' Cancellation is checked for each JPEG before anything is written to it.
                        ' Files already saved keep their new dates, because nothing here reverts
                        ' them.
                        If Me.TokenCancelacion <> New CancellationToken AndAlso Me.TokenCancelacion.IsCancellationRequested Then
                            Throw New OperationCanceledException("Tarea cancelada por el usuario", Me.TokenCancelacion)
                        End If

                        'Ejecutar el progress
                        If progress IsNot Nothing Then
                            Dim argumentoProgress As PorcentajeRealizadoEventArgs =
                                    New PorcentajeRealizadoEventArgs(Me.campoPorcentajeTareaRealizada,
                                                                     Me.campoPorcentajeValor100x100Trabajo,
                                                                     String.Empty)
                            'Comentar esta línea para no reportar
                            progress.Report(argumentoProgress)
                        End If

                        'Comienza el tratamiento
                        log.WriteEntryInfo("A) Leer los datos del fichero que se esta tratando")
                        ' A new FechasModelo is created for each file, so no state carries over
                        ' between files. The file's data is loaded first, and only the four dates
                        ' below are replaced before saving.
                        Dim datosLecturaGrabacion = FechasModelo.CreateNew
                        datosLecturaGrabacion.RutaEntradaFI = New FileInfo(ficheroFileInfo.FullName)
                        datosLecturaGrabacion.LoadDatosFromDisco()

                        log.WriteEntryInfo("B) cambiar las fechas del fichero con las nuevas fechas")
                        ' All four dates come from the same DatosFechaNuevas, so every JPEG ends
                        ' with identical creation, modification, last-access and EXIF capture
                        ' dates.
                        datosLecturaGrabacion.FechaCreacionDT = Me.DatosFechaNuevas.FechaCreacionDT
                        datosLecturaGrabacion.FechaModificacionDT = Me.DatosFechaNuevas.FechaModificacionDT
                        datosLecturaGrabacion.FechaUltimoAccesoDT = Me.DatosFechaNuevas.FechaUltimoAccesoDT
                        datosLecturaGrabacion.FechaExifDeTomaDT = Me.DatosFechaNuevas.FechaExifDeTomaDT

                        log.WriteEntryInfo("C) Grabar los datos modificados")
                        datosLecturaGrabacion.SaveDatosToDisco()
                        ' A save failure is read from IsValid after SaveDatosToDisco. The error
                        ' text is logged and the file is counted as rejected, and the loop moves
                        ' on to the next file instead of stopping the run.
                        If Not datosLecturaGrabacion.IsValid Then
                            mensajeError = datosLecturaGrabacion.ResultadoValidacion.ErrorContentToString
                            log.WriteEntryWarning(mensajeError)
                            log.Contadores.SumarUno("Rechazado: Fecha no modificada")

                            log.WriteEntryWarning("E) Tarea finalizada Error")
                            log.Contadores.SumarUnoTotalRechazados()
                            Continue For
                        End If

                        log.WriteEntryInfo("D) Grabación OK")
                        log.WriteEntryInfo("E) Tarea finalizada OK")
                        ' A file is counted as accepted only after a save that left IsValid True.
                        log.Contadores.SumarUnoTotalAceptados()
                    Next
                End If
                ' Also logged when isValid was already False and the processing loop was skipped.
                log.WriteEntryInfo("Bucle de exploración y tratamiento de los ficheros de la colección - Finalizado")

            Catch ex As OperationCanceledException
                ' A cancellation from either loop lands here. isValid becomes False, but the
                ' report is still saved in the Finally block.
                Using sw As New StringWriter
                    sw.WriteLine("ERROR")
                    sw.WriteLine("System.OperationCanceledException")
                    sw.WriteLine("Tarea cancelada por el usuario")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    mensajeError = sw.ToString
                End Using
                isValid = False
                log.WriteEntryError(mensajeError)
            Catch ex As UnauthorizedAccessException
                ' Raised, for example, while listing the folder or writing a file. The message
                ' includes the folder as formatted by DirectoryInfo's ToString.
                Using sw As New StringWriter
                    sw.WriteLine("ERROR")
                    sw.WriteLine("System.UnauthorizedAccessException")
                    sw.WriteLine("No tienes permisos para acceder a esta carpeta [{0}].", Me.RutaDirectorioOrigenDI)
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    mensajeError = sw.ToString
                End Using
                isValid = False
                log.WriteEntryError(mensajeError)
            Catch ex As IOException
                ' IOException is caught before the general Exception, because Visual Basic uses
                ' the first Catch that matches.
                Using sw As New StringWriter
                    sw.WriteLine("ERROR")
                    sw.WriteLine("System.IO.IOException")
                    sw.WriteLine("Error de E/S:")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    mensajeError = sw.ToString
                End Using
                isValid = False
                log.WriteEntryError(mensajeError)
            Catch ex As Exception
                ' Any other exception ends the run the same way. This Catch must stay last, or it
                ' would hide the more specific ones above it.
                Using sw As New StringWriter
                    sw.WriteLine("ERROR")
                    sw.WriteLine("System.Exception")
                    sw.WriteLine("Error Indeterminado:")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    mensajeError = sw.ToString
                End Using
                isValid = False
                log.WriteEntryError(mensajeError)
            Finally
                ' Runs on success and after every Catch. The report is flushed and saved, and its
                ' text is taken with ToString before Close, because that text is returned after
                ' the log is closed.
                log.Flush()
                log.Save()
                informeResultado = log.ToString
                log.Close()
            End Try

            'Fin de proceso
            MyBase.SetResultadoValidacion = New ValidationResult2026(isValid, CType(informeResultado, Object))
            ' The same outcome is stored in the base through SetResultadoValidacion and returned.
            ' Its payload is the full report text, while mensajeError only reaches the log.
            Return New ValidationResult2026(isValid, CType(informeResultado, Object))
        End Using
    End Function
#End Region

End Class

''' <summary>
''' Informe del proceso de cambio de fechas de las imágenes de un directorio.
''' </summary>
Public Class FotosFechasCambiaTodoElDirectorioTask_Informe
    Inherits LogParaInformesBase2025

#Region "Campos"
    ''' <summary>
    ''' Set in every constructor from the declaring type of the running constructor, which is this
    ''' report class. It is cleared in Dispose.
    ''' </summary>
    Private _ClienteQueEjecutaEsteLog As String
    ''' <summary>
    ''' Cache for the header text. It is filled on the first read of TextoEncabezadoDelInfome and
    ''' cleared in Dispose.
    ''' </summary>
    Private campoTextoEncabezadoInfome As String

#End Region

#Region "Propiedades"
    Protected Overrides ReadOnly Property ClienteQueEjecutaEsteLog() As String
        Get
            Return Me._ClienteQueEjecutaEsteLog
        End Get
    End Property
    ''' <summary>
    ''' Devuelve un nombre de fichero sin ninguna extensión
    ''' </summary>
    Protected Overrides ReadOnly Property SoloNombreDeFicheroSinRutaSinExtension() As String
        Get
            ' Fixed base name without extension. Only the private constructor assigns it to
            ' EntradaSoloNuevoNombreFichero, while Execute passes a full FileInfo name that
            ' already carries the extension.
            Return $"Informe_CambioFechasImagenesDelDirectorio"
        End Get
    End Property


    ''' <summary>
    ''' Devuelve el texto del encabezado del informe
    ''' </summary>
    Protected Overrides ReadOnly Property TextoEncabezadoDelInfome As String
        Get
            ' The header is built only while the cache is empty. Every constructor forces that
            ' first read, so the date and time shown are those of the report object's creation.
            ' GetCurrentMethod inside this getter gives the report class, not the task, as the
            ' process name.
            If String.IsNullOrWhiteSpace(Me.campoTextoEncabezadoInfome) Then
                Using sw As New StringWriter()
                    sw.WriteLine("--------")
                    sw.WriteLine("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.WriteLine("[Modificaciones De las fechas de las imágenes de un directorio] ")
                    sw.WriteLine("Ejecutado el [{0} a las {1} ]", DateTime.Now.ToLongDateString, DateTime.Now.ToLongTimeString)
                    sw.WriteLine("--------")
                    sw.WriteLine("Este programa cambia las fechas de una imagen")
                    sw.WriteLine(" * La fecha Exif de toma de la imagen")
                    sw.WriteLine(" * La fecha de creación del fichero")
                    sw.WriteLine(" * La fecha de la ultima modificación")
                    sw.WriteLine(" * y la fecha del ultimo acceso")
                    sw.WriteLine("")
                    sw.WriteLine("Cambia las fechas de todas las imágenes de un directorio,")
                    sw.WriteLine("poniendo a todas ellas los mismos datos que se han declarado")
                    sw.WriteLine("a través de un control de entrada de datos.")
                    sw.WriteLine("")
                    sw.WriteLine(" A) Lee los ficheros del directorio")
                    sw.WriteLine("    Los vuelca en una colección observable de imágenes")
                    sw.WriteLine("    y los trata secuencialmente")
                    sw.WriteLine(" B) Si el fichero que trata de imagen que encuentra le cambia la fecha")
                    sw.WriteLine("    sin pedir ningún tipo de permiso")
                    sw.WriteLine(" C) El proceso no sobre escribe ficheros que existan previamente")
                    sw.WriteLine("")
                    sw.WriteLine("--------")
                    sw.WriteLine("Iniciando proceso")
                    sw.WriteLine("--------")
                    sw.Flush()
                    Me.campoTextoEncabezadoInfome = sw.ToString
                End Using
            End If
            ' Later reads return the cached text unchanged, so the timestamp never moves during
            ' the run.
            Return Me.campoTextoEncabezadoInfome
        End Get
    End Property

#End Region

#Region "Constructores"
    ''' <summary>
    ''' Private, so it is reached only through CreateNew. It records the path of the module holding
    ''' this code for the base's name generator, then sets the fixed file name and the header.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        ' Obtener el nombre completo (con la extensión) del .dll o .exe actual
        Dim nombreDireccionEnsamblado As String = System.Reflection.MethodBase.GetCurrentMethod.Module.FullyQualifiedName
        ' Module.FullyQualifiedName is the full path of the .dll or .exe file containing this
        ' class.
        Me.objetoContenidoGeneradorNombres.EntradaNombreEnsambladoEjecutableString = nombreDireccionEnsamblado

        Me.EntradaSoloNuevoNombreFichero = Me.SoloNombreDeFicheroSinRutaSinExtension
        Me._ClienteQueEjecutaEsteLog = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        Me.campoTextoEncabezadoInfome = Me.TextoEncabezadoDelInfome

    End Sub
    Public Shared Function CreateNew() As FotosFechasCambiaTodoElDirectorioTask_Informe
        Return New FotosFechasCambiaTodoElDirectorioTask_Informe
    End Function
    ''' <summary>
    ''' The constructor Execute uses. Reading TextoEncabezadoDelInfome here fills the cache, which
    ''' fixes the header timestamp at construction time.
    ''' </summary>
    Public Sub New(paramNombreFicheroFileInfo As FileInfo)
        MyBase.New()
        ' The report is saved at the file received, here inside the photo folder.
        Me.objetoContenidoGeneradorNombres.SalidaNombreFicheroGeneradoFI = paramNombreFicheroFileInfo
        Me._ClienteQueEjecutaEsteLog = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        Me.campoTextoEncabezadoInfome = Me.TextoEncabezadoDelInfome

    End Sub
    ''' <summary>
    ''' Directory-based variant with the same client name and header setup as the FileInfo
    ''' constructor.
    ''' </summary>
    Public Sub New(paramDirectorioDirectoryInfo As DirectoryInfo)
        MyBase.New()
        ' The report is saved in the folder received, under the fixed name and the default extension.
        Me.objetoContenidoGeneradorNombres.SalidaNombreFicheroGeneradoFI = New FileInfo(Path.Combine(paramDirectorioDirectoryInfo.FullName, Me.SoloNombreDeFicheroSinRutaSinExtension & Me.ExtensionPorDefectoConPunto))
        Me._ClienteQueEjecutaEsteLog = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        Me.campoTextoEncabezadoInfome = Me.TextoEncabezadoDelInfome

    End Sub

    ''' <summary>
    ''' IsDisposed makes repeated calls do nothing. With paramQuienMeLLama False, the text fields
    ''' are not cleared and the base Dispose is not called.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Me.IsDisposed Then
            Exit Sub
        End If

        If paramQuienMeLLama Then
            'Libero los campos de texto
            Me.campoTextoEncabezadoInfome = Nothing
            Me._ClienteQueEjecutaEsteLog = Nothing

            'Libero los objetos gestionados
            MyBase.Dispose(True)
        End If
    End Sub
#End Region

End Class
