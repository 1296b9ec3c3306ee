' Plays one fixed help sound, stored in a fixed subfolder beneath the executable's folder, as a
' parameterless command. Execute resolves the base folder through GeneradorRutaFichero2024 and
' checks that the file exists. If it does, Execute queues a background task in which
' UtilMediaPlayer plays the file while the task's thread pumps its dispatcher until playback ends.
' A missing file, or an exception on the calling thread, becomes a text report written through
' LogAplicacion2020 instead of propagating. CanExecute always returns True, and Dispose only
' records that it ran.
Imports System.IO
Imports System.Reflection

Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Ensamblado

Imports Dll_Infraestructura2026.Util.Interfaces

Namespace LayerAccesoDatos
  Public Class ReproducirSonidoHelp
    Implements ICommandSencilla
    Implements IDisposable

    Private Delegate Sub EmptyDelegate()

#Disable Warning CA1416 ' Validar la compatibilidad de la plataforma
    ''' <summary>
    ''' Invoking an empty callback at Background priority on the current thread's dispatcher returns
    ''' only after that dispatcher has run the work queued ahead of it, which is the usual WPF
    ''' DoEvents idiom; on a pool thread, CurrentDispatcher creates a dispatcher for that thread.
    ''' </summary>
    Private Shared Sub DoEventsLandavel()
      System.Windows.Threading.Dispatcher.CurrentDispatcher.Invoke(
       System.Windows.Threading.DispatcherPriority.Background,
       New EmptyDelegate(Sub()

                         End Sub))
    End Sub

    Private campoDisposedValue As Boolean
    Public Sub New()
    End Sub

    Public Event CanExecuteChanged As EventHandler

    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
      Return True
    End Function


    Public Sub Execute() Implements ICommandSencilla.Execute
      Try
        Dim s As String
        Using generadorRutaFichero2024 = New GeneradorRutaFichero2024()
          s = generadorRutaFichero2024.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
        End Using

        Dim rutaAbs As String = System.IO.Path.Combine(s, "01_AccesoDatos_Layer\01_10_Help\")
        ' Example: with a base folder of C:\App, the file resolves to
        ' C:\App\01_AccesoDatos_Layer\01_10_Help\ followed by the file name.
        Dim nomFichero As String = System.IO.Path.Combine(rutaAbs, "Help_BeatlesTruncada.wav")

        Dim soundPlayerFichero = New FileInfo(nomFichero)

        If soundPlayerFichero.Exists Then
          ' The task is not awaited, so Execute returns once playback is queued, and an exception
          ' thrown inside the task does not reach this method's Catch.
          System.Threading.Tasks.Task.Run(
            Sub()
              Using soundPlayer As UtilMediaPlayer = New UtilMediaPlayer(soundPlayerFichero)
                soundPlayer.NombreCompletoFicheroFI = soundPlayerFichero
                soundPlayer.Play()
                ' Keeps the player inside its Using until HaTerminado turns True, so it is not
                ' disposed in the middle of playback.
                Do
                  DoEventsLandavel()
                Loop While Not soundPlayer.HaTerminado
              End Using
            End Sub)

        Else
          'Problema no encontrado. [DebuggerHere] <-------   
          Dim errorString As String
          Using sw As StringWriter = New StringWriter
            sw.WriteLine("PROBLEMA")
            sw.WriteLine("no he encontrado el fichero [{0}]", "Help_BeatlesTruncada.wav")
            sw.WriteLine("[{0}]", soundPlayerFichero.FullName)
            sw.WriteLine("El sonido no se toca y no se genera ningún error")
            sw.WriteLine("/Eof")

            'No vaciamos los buffers. Es un método Null. QUE NO HACE NADA. :-)
            sw.Flush()
            errorString = sw.ToString
          End Using

          ' A missing file is only logged; Execute still returns normally.
          Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
            log.WriteEntryError(errorString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirSonidoHelp.vb")
          End Using
        End If

      Catch ex As Exception
        Dim errorString As String
        ' The report records the local time, module, type and method, plus the exception's type
        ' and message; the exception is logged, not rethrown.
        Using sw As StringWriter = New StringWriter
          sw.WriteLine()
          sw.WriteLine("----")
          sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
          sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
          sw.WriteLine("----")
          sw.WriteLine("Ha habido algún problema al tocar la música Help")
          sw.WriteLine("El sonido no se toca y no se genera ningún error")
          sw.WriteLine("----")
          sw.WriteLine("Datos del error")
          sw.WriteLine("Mensaje de error del sistema:")
          If ex Is Nothing Then
            sw.WriteLine("Problema, el valor de la excepción recibida es Null")
          Else
            If ex.[GetType]() Is Nothing Then
              sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
            Else
              sw.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
            End If
            sw.WriteLine("Message: [{0}]", ex.Message)
          End If
          sw.WriteLine("/ Eof")

          'No vaciamos los buffers. Dejamos la tarea en manos del GC. :-)
          sw.Flush()
          errorString = sw.ToString
        End Using

        Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
          log.WriteEntryError(errorString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirSonidoHelp.vb")
        End Using

      End Try
    End Sub

    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      Me.campoDisposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class

End Namespace
