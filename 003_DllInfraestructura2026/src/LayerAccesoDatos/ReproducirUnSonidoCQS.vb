' Plays a caller-chosen sound file as a command whose inputs are a folder relative to the
' executable's folder and a file name, both set through properties after CreateNew. CanExecute
' validates both inputs on every call, stores the result in ResultadoValidacion and raises
' CanExecuteChanged when validity differs from the previous call. Execute then takes one of two
' paths. With invalid inputs it logs the validation report, hands it to WpfLanzarNotepad and
' throws ArgumentException. With valid inputs it calls HacerTrabajo, which builds the full path,
' queues background playback on UtilMediaPlayer and logs the outcome. HacerTrabajo's outcome then
' replaces ResultadoValidacion, so IsValid reflects the last run until validation runs again.
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Ensamblado

Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Lanzar

Namespace LayerAccesoDatos
  ''' <summary>
  ''' Este Comando NO PUEDE ejecutar
  ''' Necesita un padre, que le gestione algunas cosas, y le pase la info necesaria
  ''' </summary>
  Public Class ReproducirUnSonidoCQS
    Implements ICommandSencilla
    Implements IDisposable

    ''' <summary>
    ''' Signature of the empty callback that DoEventsLandavel posts to the dispatcher.
    ''' </summary>
    Private Delegate Sub EmptyDelegate()

    ''' <summary>
    ''' Set by the first Dispose(True) and reported by IsDisposed.
    ''' </summary>
    Private campoDisposedValue As Boolean

#Disable Warning CA1416 ' Validar la compatibilidad de la plataforma
    Private Shared Sub DoEventsLandavel()
      System.Windows.Threading.Dispatcher.CurrentDispatcher.Invoke(
       System.Windows.Threading.DispatcherPriority.Background,
       New EmptyDelegate(Sub()

                         End Sub))
    End Sub

#Region "Validaciones por parámetros"
    ''' <summary>
    ''' DA IGUAL el nombre
    ''' Va ser llamado desde varios sitios con distintas rutas
    ''' </summary>
    Public Property EntradaRutaLocalLayerEnSolucion() As String

    ''' <summary>
    ''' File name with extension, combined after the relative folder; both it and the folder
    ''' property must be non-blank to pass validation.
    ''' </summary>
    Public Property EntradaSoloNombreMasExtensionficheroMusicaString() As String
#End Region

    ''' <summary>
    ''' Latest validation outcome, replaced by HacerTrabajo's outcome after a run; IsValid and the
    ''' error path both read it.
    ''' </summary>
    Public Property ResultadoValidacion As ValidationResult2026

    Public Function Validate() As ValidationResult2026
      Me.ResultadoValidacion = AuxFuncionValidadora()
      Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' False when no result is stored; otherwise it returns the stored result's IsValid.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        If Me.ResultadoValidacion Is Nothing Then
          Return False
        Else
          Return Me.ResultadoValidacion.IsValid
        End If
      End Get
    End Property


    ''' <summary>
    ''' No tiene estados. Es fija!
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult2026
      ' Each blank input adds one message. With both inputs left at the constructor's
      ' String.Empty, the list holds two entries; with only the file name set, it holds one, for
      ' the folder.
      Dim listaErroresValidation As New List(Of String)

      If String.IsNullOrWhiteSpace(Me.EntradaRutaLocalLayerEnSolucion) Then
        listaErroresValidation.Add($"Parámetro - Texto a [RutaLocal] -- ERROR - Regla de negocio, El texto [RutaLocal] No puede tener un valor [NULL], [Empty], o [WhiteSpace] ")
      End If

      If String.IsNullOrWhiteSpace(Me.EntradaSoloNombreMasExtensionficheroMusicaString) Then
        listaErroresValidation.Add($"Parámetro - Texto [Reemplazar Por] -- ERROR - Regla de negocio, El texto [NombreMasExtension] No puede tener un valor [NULL], [Empty], o [WhiteSpace] ")
      End If
      Dim r As ValidationResult2026 = ValidationResult2026.ValidResult

      If listaErroresValidation.Count > 0 Then
        Dim sError As String
        Using sw As New StringWriter(CultureInfo.CurrentCulture)
          sw.WriteLine("----")
          sw.WriteLine("[{0}]/[{1}]", MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
          sw.WriteLine("{0,-11} [{1}]", "Fecha local", DateTime.Now.ToString("F"))
          sw.WriteLine("----")
          sw.WriteLine("PROBLEMAS DE VALIDACION ")
          ' The count line is written only for two or more errors.
          If listaErroresValidation.Count > 1 Then
            sw.WriteLine("Encontrados  {0}", listaErroresValidation.Count)
          End If
          For Each e As String In listaErroresValidation
            sw.WriteLine(e)
          Next
          ' No vaciamos los buffers. Dejamos la tarea en manos del GC.  :-) 
          sw.Flush()
          sError = sw.ToString
        End Using
        ' Any error yields an invalid result whose content is the whole report; otherwise the
        ' shared ValidResult is returned.
        r = New ValidationResult2026(False, sError)
      End If
      Return r
    End Function


    ''' <summary>
    ''' Starts with an invalid result saying Validate has not run, so IsValid is False before the
    ''' first validation, and with empty inputs that fail validation until both are set.
    ''' </summary>
    Protected Sub New()

      Me.ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")
      Me.EntradaRutaLocalLayerEnSolucion = String.Empty
      Me.EntradaSoloNombreMasExtensionficheroMusicaString = String.Empty
    End Sub
    ''' <summary>
    ''' The constructor is Protected, so outside code gets instances here and must then set both
    ''' input properties.
    ''' </summary>
    Public Shared Function CreateNew() As ReproducirUnSonidoCQS
      Dim r As New ReproducirUnSonidoCQS
      Return r
    End Function

    Public Event CanExecuteChanged As EventHandler

#Region "Can Execute Siempre"
    ''' <summary>
    ''' Starts True, so a first CanExecute with blank inputs (result False) raises
    ''' CanExecuteChanged, while a first call with valid inputs raises nothing; after that, the
    ''' event fires only on each change between True and False.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Validation reruns on every call, so CanExecute also overwrites any result that a previous
    ''' HacerTrabajo stored in ResultadoValidacion.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
      Dim r As Boolean = True
      '===
      Me.Validate()
      r = Me.IsValid
      '===
      If Not Object.Equals(Me.campoCanExecuteAnterior, r) Then
        Me.campoCanExecuteAnterior = r
        RaiseEvent CanExecuteChanged(Me, New EventArgs())
      End If
      Return r
    End Function
#End Region

    ''' <summary>
    ''' Relies on CanExecute having just refreshed ResultadoValidacion, since the error path reads
    ''' its ErrorContent.
    ''' </summary>
    Public Sub Execute() Implements ICommandSencilla.Execute
      If Not Me.CanExecute() Then
        ' No cumplo los requisitos  para ejecutar. Seguramente porque me han llamado mal
        ' Se graba en el log y se lanza una Exception Controlada
        AuxDisparararErrorExecute()
      Else
        ' Cumplo los requisitos para ejecutar. Parámetros bien cargados. 
        Me.HacerTrabajo()
      End If
    End Sub

    ''' <summary>
    ''' Logs the validation report, passes the same text to WpfLanzarNotepad.MostarTextoToNotePad
    ''' for display, then throws an ArgumentException carrying it, so invalid inputs always surface
    ''' to the caller of Execute.
    ''' </summary>
    Private Sub AuxDisparararErrorExecute()
      Dim sError As String = ResultadoValidacion.ErrorContent.ToString

      Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
        log.WriteEntryError(sError, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirUnSonidoCQS.vb")
      End Using
      'Muestro por pantalla lo que no ha ido bien....
      Dll_Infraestructura2026.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(sError)
      Throw New ArgumentException(sError)
    End Sub


    Private Function HacerTrabajo() As ValidationResult2026
      ' Starts as a failure, so only branches that replace it report success.
      Dim resultadoDeHacerTrabajo As New ValidationResult2026(False, "Proceso Hacer el trabajo Iniciado")
      ' Declared outside the Try so the Catch can report the computed path.
      Dim nomFichero As String = String.Empty
      Dim soundPlayerFichero As FileInfo = Nothing

      Try
        Dim rutaOrigen As String = Me.EntradaRutaLocalLayerEnSolucion
        Dim nombreConExtension As String = Me.EntradaSoloNombreMasExtensionficheroMusicaString

        Dim s As String
        Using generadorRutaFichero2024 = New GeneradorRutaFichero2024()
          s = generadorRutaFichero2024.FabricaRutas(GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable)
        End Using

        ' Path.Combine joins the executable folder, the relative folder and the file name; for
        ' example, C:\App, Sonidos and a.wav give C:\App\Sonidos\a.wav. A rooted relative folder
        ' would replace the base folder, as Path.Combine does.
        Dim rutaAbs As String = System.IO.Path.Combine(s, rutaOrigen)
        nomFichero = System.IO.Path.Combine(rutaAbs, nombreConExtension)

        soundPlayerFichero = New FileInfo(nomFichero)

        If soundPlayerFichero.Exists Then
          Dim soundPlayer As UtilMediaPlayer = UtilMediaPlayer.CreateNew
          ' The lambda reads this separate local because the Finally block sets soundPlayerFichero
          ' to Nothing, which can happen before the background task starts.
          Dim ficheroParaTocar As FileInfo = soundPlayerFichero
          ' The task is not awaited, so HacerTrabajo continues and builds its result while
          ' playback is still queued or running; exceptions inside the task do not reach the Catch
          ' below.
          System.Threading.Tasks.Task.Run(
        Sub()

          ' The lambda assigns a fresh player to the captured soundPlayer variable, which is the
          ' same variable the IsValid check below reads.
          soundPlayer = UtilMediaPlayer.CreateNew
          soundPlayer.NombreCompletoFicheroFI = ficheroParaTocar
          soundPlayer.Play()
          ' Polls HaTerminado with an empty body, without pumping a dispatcher as the Help command
          ' does.
          Do
          Loop While Not soundPlayer.HaTerminado
        End Sub)

          Dim textoResultado As String
          ' Chooses the outcome from the player's IsValid: the success text names the file, and
          ' the failure text is the player's own ErrorContent.
          If soundPlayer.IsValid Then
            textoResultado = $"Ha sonado sin problemas [{soundPlayerFichero.Name}]"
            resultadoDeHacerTrabajo = New ValidationResult2026(True, textoResultado)
          Else
            'Problema con el reproductor de librería.
            'Aqui ya es su problema
            textoResultado = soundPlayer.ResultadoValidacion.ErrorContent.ToString
            resultadoDeHacerTrabajo = New ValidationResult2026(False, textoResultado)
          End If

          ' Both outcomes of this branch are written as info entries.
          Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
            log.WriteEntryInfo(textoResultado, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirUnSonidoCQS.vb")
          End Using

        Else
          'Problema no encontrado. [DebuggerHere] <-------   
          Dim errorString As String
          Using sw As StringWriter = New StringWriter
            sw.WriteLine("----")
            sw.WriteLine("PROBLEMA")
            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
            sw.WriteLine("PROBLEMA {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
            sw.WriteLine("----")
            sw.WriteLine("Ha habido algún PROBLEMA al tocar El sonido ")
            sw.WriteLine("El sonido no se toca y no se genera ningún error")
            sw.WriteLine("Pero se apunta en el LOG de la aplicación")
            sw.WriteLine("----")
            sw.WriteLine(" Observación")
            sw.WriteLine(" Al distribuir elementos multimedia con la aplicación, NO se puede usar un archivo multimedia como recurso del proyecto.")
            sw.WriteLine(" En el archivo de proyecto, debe establecer en su lugar el tipo de elemento multimedia en [Contenido] ")
            sw.WriteLine(" y establecer  [Copiar en el directorio de salida] como [Copiar siempre] o [Copiar si es posterior]")
            sw.WriteLine("----")
            sw.WriteLine("PROBLEMA, NO HE ENCONTRADO EL FICHERO EN EL DISCO")
            sw.WriteLine("----")
            sw.WriteLine("Datos del error")
            sw.WriteLine("Ruta local en la aplicación [{0}]", Me.EntradaRutaLocalLayerEnSolucion)
            sw.WriteLine("Nombre y extension fichero [{0}]", Me.EntradaSoloNombreMasExtensionficheroMusicaString)

            If soundPlayerFichero Is Nothing Then
              sw.WriteLine("Problemas. No se calculo la ruta del fichero (valor NULL)")
            Else
              sw.WriteLine("Ruta final calculada [{0}]", soundPlayerFichero.FullName)
              sw.WriteLine("Ese fichero NO EXISTE en el disco [FileNotFoundException]")
            End If

            sw.WriteLine("/Eof")

            'No vaciamos los buffers. Es un método Null. QUE NO HACE NADA. :-)
            sw.Flush()
            errorString = sw.ToString
          End Using

          ' A missing file is logged as an error and returned as an invalid result; nothing is
          ' thrown to the caller.
          Using log As LogAplicacion2020 = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
            log.WriteEntryError(errorString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirUnSonidoCQS.vb")
          End Using
          resultadoDeHacerTrabajo = New ValidationResult2026(False, errorString)
        End If

      Catch ex As Exception
        Dim errorString As String
        ' The report repeats the inputs and the computed path, which is known only if the FileInfo
        ' was built before the exception, plus the exception's type and message.
        Using sw As StringWriter = New StringWriter
          sw.WriteLine()
          sw.WriteLine("----")
          sw.WriteLine("ERROR")
          sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
          sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
          sw.WriteLine("----")
          sw.WriteLine("Ha habido algún ERROR al tocar El sonido ")
          sw.WriteLine("El sonido no se toca y no se genera ningún error")
          sw.WriteLine("Pero se apunta en el LOG de la aplicación")
          sw.WriteLine("----")
          sw.WriteLine(" Observación")
          sw.WriteLine(" Al distribuir elementos multimedia con la aplicación, NO se puede usar un archivo multimedia como recurso del proyecto.")
          sw.WriteLine(" En el archivo de proyecto, debe establecer en su lugar el tipo de elemento multimedia en [Contenido] ")
          sw.WriteLine(" y establecer  [Copiar en el directorio de salida] como [Copiar siempre] o [Copiar si es posterior]")
          sw.WriteLine("----")
          sw.WriteLine("Datos del error")
          sw.WriteLine("Ruta local en la aplicación [{0}]", Me.EntradaRutaLocalLayerEnSolucion)
          sw.WriteLine("Nombre y extension fichero [{0}]", Me.EntradaSoloNombreMasExtensionficheroMusicaString)
          If soundPlayerFichero Is Nothing Then
            sw.WriteLine("Problemas. No se calculo la ruta del fichero (valor NULL)")
          Else
            sw.WriteLine("Ruta final calculada [{0}]", soundPlayerFichero.FullName)
          End If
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
          log.WriteEntryError(errorString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\01_AccesoDatos_Layer\01_10_Help\ReproducirUnSonidoCQS.vb")
        End Using
        resultadoDeHacerTrabajo = New ValidationResult2026(False, errorString)

      Finally
        'Permitimos que futuras ejecuciones sobre las mismas propiedades.
        Me.ResultadoValidacion = New ValidationResult2026(resultadoDeHacerTrabajo.IsValid, resultadoDeHacerTrabajo.ErrorContent)
        nomFichero = Nothing
        soundPlayerFichero = Nothing
      End Try

      ' Execute ignores this return value; the outcome stays visible through ResultadoValidacion
      ' and IsValid, which the Finally block sets from it.
      Return resultadoDeHacerTrabajo
    End Function

    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property

    ''' <summary>
    ''' Only the first call with True acts: it sets the flag and clears both inputs to Nothing, so a
    ''' later Validate fails. Calls with False, and repeat calls, do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      If Not campoDisposedValue Then
        If paramQuienMeLLama Then
          Me.campoDisposedValue = True
          ' Parametero pasado a null en el pattern
          Me.EntradaRutaLocalLayerEnSolucion = Nothing
          Me.EntradaSoloNombreMasExtensionficheroMusicaString = Nothing
        Else

        End If
      End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Coloque el código de limpieza en el método "Dispose(bool disposing)".
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

  End Class

End Namespace
