' Plays one of a fixed set of end-of-process sounds, chosen by an enum value, from a subfolder
' next to the running executable. The caller sets EntradaSonidoQueSeToca, which the constructor
' defaults to BeHappy, and then calls Execute, which runs HacerElTrabajo. HacerElTrabajo builds
' the file path and checks that the file exists. If it is missing, a message goes to the
' application log; otherwise a background task plays the file through UtilMediaPlayer and pumps
' the dispatcher until playback ends. Exceptions raised while choosing and checking the file are
' caught and logged, so Execute does not throw them to its caller.
#Region " Option Strict On / Explicit On  "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Threading

Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.LayerAccesoDatos

Namespace LayerAccesoDatos
    Public Class ReproducirSonidosFinFroceso
        Implements ICommandSencilla
        Implements IDisposable

        ''' <summary>
        ''' Empty delegate used only as a no-op work item for DoEventsJms.
        ''' </summary>
        Private Delegate Sub EmptyDelegate()
        ''' <summary>
        ''' Invokes a no-op synchronously at Background priority on the current thread's dispatcher,
        ''' so queued work of higher priority runs before it returns. From a pool thread,
        ''' CurrentDispatcher is the dispatcher belonging to that thread.
        ''' </summary>
        Private Shared Sub DoEventsJms()
            Dispatcher.CurrentDispatcher.Invoke(DispatcherPriority.Background, New EmptyDelegate(Sub()
                                                                                                 End Sub))
        End Sub

        Private Const RUTA_ACCESO_DATOS_LAYER As String = "01_AccesoDatos_Layer\01_20_SonidosFinFroceso\"
        ''' <summary>
        ''' None falls back to the same file as BeHappy.
        ''' </summary>
        Private Const NOMBRE_FICHERO_NONE As String = "Be-happy.mp3"
        Private Const NOMBRE_FICHERO_HELP As String = "Help_BeatlesTruncada.wav"
        Private Const NOMBRE_FICHERO_BE_HAPPY As String = "Be-happy.mp3"
        Private Const NOMBRE_FICHERO_TERMINADO_CORRECTO As String = "TerminadoCorrecto.mp3"
        Private Const NOMBRE_FICHERO_TERMINADO_CANCELADO As String = "TerminadoCancelado.mp3"
        Private Const NOMBRE_FICHERO_TERMINADO_TODO_BIEN As String = "TerminadoTodoBien.mp3"
        Private Const NOMBRE_FICHERO_TERMINADO_PELIGRO As String = "TerminadoPeligro.mp3"
        Private Const NOMBRE_FICHERO_TERMINADO_ERROR As String = "TerminadoError.mp3"

        ''' <summary>
        ''' Passed to the log and to the enum exception as the reported source location.
        ''' </summary>
        Private Const RUTA_FICHERO_FUENTE As String = "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_20_SonidosFinFroceso\ReproducirSonidosFinFroceso.vb"

        ''' <summary>
        ''' Enumeracion de sonidos que se van a tocar
        ''' </summary>
        Public Enum TocoSonidoE
            ''' <summary>
            ''' Values are powers of two, but the Select in HacerElTrabajo matches single values
            ''' only. A combined value such as TerminadoCorrecto Or TerminadoCanceladoPorElUsuario
            ''' (4 + 8 = 12) reaches Case Else, throws, and is then logged by the Catch.
            ''' </summary>
            None = 0
            Help = 1
            BeHappy = 2
            TerminadoCorrecto = 4
            TerminadoCanceladoPorElUsuario = 8
            TerminadoTodoBien = 16
            TerminadoPeligro = 32
            TerminadoError = 64
        End Enum

        ''' <summary>
        ''' Fichero que se va a tocar
        ''' </summary>
        Private campoEntradaSonidoQueSeToca As TocoSonidoE

        ''' <summary>
        ''' Fichero que se va a tocar
        ''' </summary>
        Public WriteOnly Property EntradaSonidoQueSeToca As TocoSonidoE
            Set(value As TocoSonidoE)
                ' Only stores the value; it is read when HacerElTrabajo runs on the next Execute.
                Me.campoEntradaSonidoQueSeToca = value
            End Set
        End Property


        ''' <summary>
        ''' CONSTRUCTOR
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Execute without setting EntradaSonidoQueSeToca plays the BeHappy file.
            Me.campoEntradaSonidoQueSeToca = TocoSonidoE.BeHappy
        End Sub

        ''' <summary>
        ''' Toca un sonido -(No genera excepción)-
        ''' </summary>
        Private Sub HacerElTrabajo()

            Try
                ' 1.- Accedemos a los metadatos
                Dim s01_CarpetaDondeEstaElEnsamblado As String

                ' The generator is disposed as soon as it has returned the executable's folder.
                Using s02_Generador As New Dll_Infraestructura2026.Util.Ensamblado.GeneradorRutaFichero2024()
                    s01_CarpetaDondeEstaElEnsamblado = s02_Generador.FabricaRutas(Dll_Infraestructura2026.Util.Ensamblado.GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
                End Using

                s01_CarpetaDondeEstaElEnsamblado = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, RUTA_ACCESO_DATOS_LAYER)

                '2.- Accedemos al fichero de sonido a tocar
                Dim s02_nombreFichero As String = String.Empty
                ' Each case turns the enum value into a full path under the sounds folder.
                Select Case Me.campoEntradaSonidoQueSeToca
                    Case TocoSonidoE.None
                        '... llamada de emergencia
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_NONE)
                    Case TocoSonidoE.Help
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_HELP)
                    Case TocoSonidoE.BeHappy
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_BE_HAPPY)
                    Case TocoSonidoE.TerminadoCorrecto
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_TERMINADO_CORRECTO)
                    Case TocoSonidoE.TerminadoCanceladoPorElUsuario
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_TERMINADO_CANCELADO)
                    Case TocoSonidoE.TerminadoTodoBien
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_TERMINADO_TODO_BIEN)
                    Case TocoSonidoE.TerminadoPeligro
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_TERMINADO_PELIGRO)
                    Case TocoSonidoE.TerminadoError
                        s02_nombreFichero = Path.Combine(s01_CarpetaDondeEstaElEnsamblado, NOMBRE_FICHERO_TERMINADO_ERROR)
                    Case Else
                        ' The Catch at the end of this method takes this exception, so an unknown
                        ' value is logged and no sound plays.
                        Throw New Util.Enumeraciones.EnumeracionElseException2020(Me.campoEntradaSonidoQueSeToca, "HacerElTrabajo", RUTA_FICHERO_FUENTE, 223)
                End Select
                Dim s03_ficheroConElSonido As New FileInfo(s02_nombreFichero)
                ' Refresh makes Exists reflect the disk at this moment rather than any cached
                ' state of the FileInfo.
                s03_ficheroConElSonido.Refresh()

                Select Case s03_ficheroConElSonido.Exists

                    ' A missing file is reported only through the error log; Execute still returns
                    ' normally.
                    Case False
                        Dim s04_textoLog As String
                        Using sw As New StringWriter
                            sw.WriteLine("PROBLEMA")
                            sw.WriteLine("no he encontrado el fichero [{0}]", s03_ficheroConElSonido.Name)
                            sw.WriteLine("[{0}]", s03_ficheroConElSonido.FullName)
                            sw.WriteLine("El sonido no se toca y no se genera ningún error")
                            sw.WriteLine("/Eof")
                            sw.Flush()
                            s04_textoLog = sw.ToString
                        End Using

                        ' A log object is created for this single entry, named after the current
                        ' module, and disposed straight after.
                        Using log As New Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                            log.WriteEntryError(s04_textoLog, RUTA_FICHERO_FUENTE)
                        End Using

                    Case Else
                        ' 3.- Tocamos el sonido
                        Task.Run(Sub()
                                     ' Runs on a pool thread, so Execute returns without waiting
                                     ' for the sound. Play calls Open, which validates, because no
                                     ' pause is pending. The loop keeps pumping this thread's
                                     ' dispatcher so the player's events can be handled, and it
                                     ' stops once HaTerminado is True. That happens when
                                     ' MediaEnded or MediaFailed clears the playing flag, or at
                                     ' once if Play left the flag False because validation failed.
                                     ' The player is disposed when the loop exits.
                                     Using uM As New UtilMediaPlayer(s03_ficheroConElSonido)
                                         uM.NombreCompletoFicheroFI = s03_ficheroConElSonido
                                         uM.Play()
                                         Do
                                             DoEventsJms()
                                         Loop Until uM.HaTerminado = True
                                     End Using
                                 End Sub)

                End Select


            Catch ex As Exception
                ' Builds a multi-line report with the local time, the module, type and method
                ' names, the sound that was requested, and the exception's type and message.
                Dim textoError As String
                Using sw As New StringWriter()
                    sw.WriteLine()
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("----")
                    sw.WriteLine("Ha habido algún problema al tocar la música [{0}]", Me.campoEntradaSonidoQueSeToca.ToString())
                    sw.WriteLine("El sonido NO suena y no se genera ningún error")
                    sw.WriteLine("----")
                    sw.WriteLine("Datos del error")
                    sw.WriteLine("Mensaje de error del sistema:")
                    ' Guards for a null exception and a null type before they are read, so
                    ' building the report cannot itself throw on those values.
                    If ex Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        sw.WriteLine("Message: [{0}]", ex.Message)
                    End If
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    textoError = sw.ToString
                End Using

                ' The report goes to the same application log used for a missing file, with this
                ' file's path as the source.
                Using log As New Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(textoError, RUTA_FICHERO_FUENTE)
                End Using
            End Try

        End Sub

#Region " Interfaz ICommandSencilla (Create Delegate Commnad) "

        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Always True; CanExecuteChanged is declared but never raised, so command state never
        ''' changes.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Return True
        End Function

        Public Sub Execute() Implements ICommandSencilla.Execute
            ' Execute is the only entry point that plays a sound.
            Me.HacerElTrabajo()
        End Sub

#End Region


#Region " IDisposable Support "

#Region "DATOS - Interfaz IsDisposable"

        ''' <summary>
        ''' Para detectar las llamadas redundantes
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean

#End Region

#Region "PROPIEDADES - Interfaz IsDisposable"

        ''' <summary>
        ''' Indica si el objeto ha sido liberado
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' Becomes True after the first Dispose call.
                Return Me.campoDisposedValue
            End Get
        End Property

#End Region

#Region "MÉTODOS - Interfaz IsDisposable"

        ''' <summary>
        ''' Se implementa este código para liberar los recursos correctamente.
        ''' No cambies este código. Coloca el código para liberar los objetivos
        '''   ... en el método => Dispose(disposing As Boolean)
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Only marks the object as disposed; nothing else is released here, because the media
            ' player is created and disposed inside the playback task.
            Me.campoDisposedValue = True
        End Sub

        ''' <summary>
        ''' Libera los recursos
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambies este código. Coloca el código de limpieza en True en el método => Dispose(disposing As Boolean)
            Dispose(True)
            ' Suppresses finalization after the explicit dispose.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

    End Class
End Namespace
