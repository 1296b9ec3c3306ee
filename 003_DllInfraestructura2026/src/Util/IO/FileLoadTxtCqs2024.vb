Namespace Util.IO

  ''' <summary>
  ''' Cargar en texto un fichero del disco
  ''' </summary>
  Public Class FileLoadTxtCqs2024
    Implements IDisposable

#Region " Evento asociado a leer un fichero "


    ''' <summary>
    ''' Evento que avisa cuándo se cambia el nombre de fichero para leer
    ''' </summary>
    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Lanza el evento cambio de fichero leer. 
    ''' SOLO DEBEN REALIZAR EL LANZAMIENTO AQUELLAS CLASES QUE SE CONSIDERAN ¨CONSOLIDADAS¨
    ''' </summary>
    ''' <param name="sender">Quien llama</param>
    ''' <param name="e">Parámetros del EventArgs</param>
    ''' <remarks>No usar la regla Filelength. Sólo los emplean en este momento las clases que se consideran consolidades</remarks>
    Protected Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)
      ' The sender is forwarded as given, so a subclass can report another object as the source.
      ' With no subscribers RaiseEvent does nothing.
      RaiseEvent NombreFicheroChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Lanza el evento cambio de fichero leer. 
    ''' SOLO DEBEN REALIZAR EL LANZAMIENTO AQUELLAS CLASES QUE SE CONSIDERAN ¨CONSOLIDADAS¨
    ''' </summary>
    ''' <remarks>No usar la regla Filelength. Sólo los emplean en este momento las clases que se consideran consolidades</remarks>
    Protected Sub OnNombreFicheroChanged()
      ' Always reports this instance as sender, with a new empty EventArgs.
      RaiseEvent NombreFicheroChanged(Me, New EventArgs)
    End Sub

#End Region ' Evento asociado a cargar un fichero de texto para trabajar

#Region " Propiedades publicas "

    ''' <summary>
    ''' Propiedad que tiene el nombre de fichero del que se leerá
    ''' </summary>
    Private campoNombreFicheroFI As System.IO.FileInfo
    ''' <summary>
    ''' The getter and setter never share a FileInfo with the caller. Each side builds a new
    ''' instance from FullName, so the caller's object and this one do not share any cached
    ''' attributes.
    ''' </summary>
    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
      Get
        If Me.campoNombreFicheroFI Is Nothing Then
          Return Nothing
        Else
          Return New System.IO.FileInfo(Me.campoNombreFicheroFI.FullName)
        End If
      End Get
      Set(paramValor As System.IO.FileInfo)
        ' Clearing to Nothing never raises NombreFicheroChanged, not even when a name was set
        ' before.
        If paramValor Is Nothing Then
          Me.campoNombreFicheroFI = paramValor
        Else
          ' The first non-null name always raises the event.
          If Me.campoNombreFicheroFI Is Nothing Then
            Me.campoNombreFicheroFI = New System.IO.FileInfo(paramValor.FullName)
            Me.OnNombreFicheroChanged()
          Else
            ' String.Equals compares ordinally and case-sensitively. "C:\a.txt" and "c:\A.txt"
            ' count as a change and raise the event. Assigning the same path again raises nothing.
            If Not String.Equals(Me.campoNombreFicheroFI.FullName, paramValor.FullName) Then
              Me.campoNombreFicheroFI = New System.IO.FileInfo(paramValor.FullName)
              Me.OnNombreFicheroChanged()
            End If
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Propiedad que tiene el texto leído del disco
    ''' </summary>
    Public Property ValorSalidaTextoLeidoDelFichero As String

    ''' <summary>
    ''' Codificacion con la cual se leerá el texto que se carga en el fichero
    ''' </summary>
    Public Property Codificacion As System.Text.Encoding

#End Region ' Propiedades públicas

#Region " Constructores "

    Public Sub New()
      ' Valores por defecto
      Me.ValorEntradaNombreFicheroFI = Nothing
      Me.ValorSalidaTextoLeidoDelFichero = Nothing
      ' On .NET 10 Encoding.Default is UTF-8, not the system ANSI code page.
      Me.Codificacion = System.Text.Encoding.Default
    End Sub
    Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
      ' The defaults are applied first and the argument overrides them. A non-null name raises
      ' NombreFicheroChanged during construction, before any handler can be attached.
      Me.New()
      Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
    End Sub
    Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo, paramCodificacion As System.Text.Encoding)
      Me.New()
      Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
      ' Nothing is accepted here. CanExecute then returns False, and LoadFile without an encoding
      ' argument throws.
      Me.Codificacion = paramCodificacion
    End Sub

#End Region ' Constructores

#Region " Varias maneras de crear la clase "

    ''' <summary>
    ''' Región para tener diferentes maneras de crear la clase
    ''' </summary>
    Public Shared Function CreateNew() As FileLoadTxtCqs2024
      Return New FileLoadTxtCqs2024
    End Function

#End Region ' Varias maneras de crear la clase

#Region " Cargar ficheros en formato texto, modo síncrono "

    ''' <summary>
    ''' Método que carga un fichero de texto en la propiedad ValorSalidaTextoLeidoDelFichero
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero a leer</param>
    ''' <returns>Todo va bien --> Devuelve la cadena que se leerá del disco
    ''' Error -->    Excepción con el error, o devuelve un string.Empty y un mensaje de error a la salida</returns>
    Public Function LoadFile(paramNombreFicheroFileInfo As System.IO.FileInfo) As String
      Try
        ' Uses the Codificacion property as it is at call time. The Catch only rethrows, so the
        ' FileLoadException from the overload reaches the caller unchanged.
        Return LoadFile(paramNombreFicheroFileInfo, Me.Codificacion)
      Catch ex As Exception
        ' Lanzamiento de la excepción
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Método que carga un fichero de texto en la propiedad ValorSalidaTextoLeidoDelFichero
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero a leer</param>
    ''' <param name="paramCodificacion">Juego de caracteres en el que se grabará el texto que se quiere escribir</param>
    ''' <returns>Todo va bien --> Devuelve la cadena que se leerá del disco
    ''' Error -->    Excepción con el error, o devuelve un string.Empty y un mensaje de error a la salida</returns>
    Public Function LoadFile(paramNombreFicheroFileInfo As System.IO.FileInfo, paramCodificacion As System.Text.Encoding) As String
      ' This check sits outside the Try, so its FileLoadException is not wrapped a second time.
      ' The inner exception names paramNombreFicheroFileInfo whichever argument was null.
      If paramNombreFicheroFileInfo Is Nothing OrElse paramCodificacion Is Nothing Then
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, "Los parámetros de entrada no pasan el control", New ArgumentNullException("paramNombreFicheroFileInfo", "Error en la lectura síncrona de un texto de un fichero"))
      End If
      ' Quiero cargar un fichero de texto PLANO en la aplicación.
      Dim auxCadenaTextoTotal As String = String.Empty
      ' Both properties are written only after the whole file is read. Any open or read failure
      ' leaves them untouched and arrives as a FileLoadException with the original exception
      ' inside.
      Try
        ' FileMode.Open throws if the file does not exist. FileShare.Read lets other readers in
        ' but fails when another handle is open for writing.
        Using fsFIChero As New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
          ' With BOM detection on, a UTF-8 or UTF-16 byte order mark in the file takes precedence
          ' over paramCodificacion. An empty file yields an empty string.
          Using streamDeReader As New System.IO.StreamReader(fsFIChero, paramCodificacion, True)
            ' Asigno valores
            auxCadenaTextoTotal = streamDeReader.ReadToEnd
          End Using
        End Using
        ' Actualizo los datos que puedo cargar ya
        Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        ' The name was set just above, so NombreFicheroChanged handlers run while this property
        ' still holds the previous text.
        Me.ValorSalidaTextoLeidoDelFichero = auxCadenaTextoTotal
        Return auxCadenaTextoTotal
      Catch ex As Exception
        ' Mensaje de SOPORTE del error
        ' Lanzamiento de la excepción
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, ex.Message, ex)
      End Try
    End Function

#End Region ' Cargar ficheros en formato texto, modo síncrono

#Region " ICommand "

    ''' <summary>
    ''' Evento que avisa cuándo cambia la posibilidad de ejecutar el comando
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Guardo el último estado PUBLICADO - AVISADO AL EXTERIOR en un campo privado
    ''' </summary>
    ''' <remarks>Uso .Equals para ver si el valor es cambiado y .Equals, por si una clase hereda y se cambia, que lance lo que se cambie</remarks>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Evalúa que la clase se puede ejecutar.
    ''' Simula la ejecución de 'ejecutar', 
    ''' en el caso de que pueda ejecutarse, lanza el evento que así lo indica.
    ''' </summary>
    ''' <returns>Boolean que dice si el objeto se puede ejecutar o no</returns>
    ''' <remarks>Habitualmente lo consumen componentes de la interfz gráfica para habilitar
    ''' o deshabilitar un botón, activar 'visible' un MenuButton, o similar</remarks>
    Public Function CanExecute() As Boolean
      ' Asumo que sí se puede ejecutar.
      Dim auxCanExecute As Boolean = True
      ' Control de errores
      If Me.ValorEntradaNombreFicheroFI Is Nothing OrElse Me.Codificacion Is Nothing Then
        auxCanExecute = False
      End If
      ' Hay comparación, para ver si ha cambiado y lanza el evento de ejecución.
      If Not Object.Equals(Me.campoCanExecuteAnterior, auxCanExecute) Then
        ' Ha habido cambio
        Me.campoCanExecuteAnterior = auxCanExecute
        ' The event is raised only when the result differs from the last published one. The field
        ' starts True, so a first call with valid state raises nothing, and a first call without a
        ' file raises it.
        RaiseEvent CanExecuteChanged(Me, New EventArgs)
      End If
      ' Retorno lo que haya...
      Return auxCanExecute
    End Function

    ''' <summary>
    ''' TRABAJO: Ejecuta el comando de leer el texto completo de un disco
    ''' </summary>
    Public Sub ExecuteTrabajo()
      ' Compruebo si se puede ejecutar
      If Me.CanExecute Then

        ' The Catch first stores the error text in ValorSalidaTextoLeidoDelFichero, where it stays
        ' after the throw. Errors from Result arrive wrapped in AggregateException, so ex.Message
        ' is that wrapper's text.
        Try

          ' Version con Task and Action(Of)
          Dim auxTareaLoad As Task(Of String) = Nothing
          ' LoadFileAsync is started on a pool thread. Its awaits then capture no WPF dispatcher
          ' context, and blocking on Result from the UI thread waits for the read instead of
          ' waiting on the dispatcher.
          Dim auxTareaParaEsperarCierre As New System.Threading.Tasks.Task( _
            Sub()
              auxTareaLoad = Me.LoadFileAsync( _
                 Me.ValorEntradaNombreFicheroFI, _
                 Me.Codificacion _
              )
            End Sub)
          auxTareaParaEsperarCierre.Start()
          ' Wait returns once LoadFileAsync has handed back its Task, not when reading ends.
          ' Result below does the blocking wait.
          auxTareaParaEsperarCierre.Wait()

          ' Actualización de valores
          Me.ValorSalidaTextoLeidoDelFichero = auxTareaLoad.Result

        Catch ex As Exception
          ' Mensaje de SOPORTE del error
          Me.ValorSalidaTextoLeidoDelFichero = ex.Message
          ' Lanzamiento de la excepción si cabe, de lo contrario retorno el fichero a null, un string de error, etc...
          Dim auxExcepcion = New FileLoadException(Me.campoNombreFicheroFI, Me.ValorSalidaTextoLeidoDelFichero, Me.Codificacion, ex.Message, ex)
          ' Retorno la excepción a la salida
          Throw auxExcepcion
        End Try
      Else
        ' MENSAJE DE ERROR, AL NO HABER PODIDO EJECUTARSE EL COMANDO

        Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
          ' When CanExecute is False nothing is thrown. This report replaces
          ' ValorSalidaTextoLeidoDelFichero, so the property then holds diagnostic text, not file
          ' content.
          sw.WriteLine("----")
          ' DeclaringType names the class that declares this method, even when the instance is a
          ' subclass.
          sw.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
          ' {0,-16} left-aligns the label in 16 columns. "F" is the current culture's full date
          ' and time pattern.
          sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
          sw.WriteLine("Se ha producido un error al realizarse una operación LOAD de ficheros")
          sw.WriteLine("----")
          sw.WriteLine("Valores de trabajo de la clase")
          If Me.ValorEntradaNombreFicheroFI Is Nothing Then
            sw.WriteLine("Nombre FI original [{0}]", "PROBLEMA GORDO - Nombre de fichero donde se lee tiene un valor NULL")
          Else
            sw.WriteLine("Nombre FI original [{0}]", Me.ValorEntradaNombreFicheroFI.FullName)
          End If
          ' The text shown is whatever a previous load or report left in the property.
          If Not String.IsNullOrWhiteSpace(Me.ValorSalidaTextoLeidoDelFichero) Then
            ' Caps the excerpt at 120 characters. For example, 300 characters of text show 120 and
            ' 45 show 45, so Substring never goes out of range.
            Dim auxNumeroCaracteresMaximoSoporte As Integer = 120 ' Número a recortar, es lo que voy a sacar en el mensaje
            If Me.ValorSalidaTextoLeidoDelFichero.Length < 120 Then
              auxNumeroCaracteresMaximoSoporte = Me.ValorSalidaTextoLeidoDelFichero.Length
            End If
            sw.WriteLine("Recorte del texto que se LEE del disco:")
            sw.WriteLine("El texto tiene un tamaño de [{0}] caracteres", Me.ValorSalidaTextoLeidoDelFichero.Length)
            sw.WriteLine("Se muestran únicamente [{0}]", auxNumeroCaracteresMaximoSoporte)
            sw.WriteLine("{0}", Me.ValorSalidaTextoLeidoDelFichero.Substring(0, auxNumeroCaracteresMaximoSoporte))
            sw.WriteLine("/ Eof recorte")
          Else
            sw.WriteLine("El texto que se lee del disco tiene un valor [Null], [Empty ] o [WhiteSpace].")
          End If
          If Me.Codificacion Is Nothing Then
            sw.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
          Else
            ' Encoding does not override ToString, so this prints the runtime type name, not the
            ' encoding's WebName.
            sw.WriteLine("Codificación : [{0}] ", Me.Codificacion.ToString)
          End If
          ' No he podido ejecutar
          ' Flusheo y cierre de la clase
          sw.WriteLine("/ Eof")
          sw.Flush()
          Me.ValorSalidaTextoLeidoDelFichero = sw.ToString
        End Using

      End If
    End Sub

#End Region ' ICommand

#Region "IDisposable "

    ''' <summary>
    ''' Propiedad que me indica si se ha liberado correctamente la clase
    ''' </summary>
    ''' <value>True, la clase ya ha sido descartada. False resto de casos.</value>
    ''' <returns>True, la clase ya ha sido descartada. False resto de casos.</returns>
    Public ReadOnly Property IsDisposed() As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property
    ''' <summary>
    ''' Campo privado para meter un carácter de control para ver si la clase ha sido ya descartada
    ''' </summary>
    ''' <remarks>Es necesario comprobarlo para ver que no se llama más de una vez</remarks>
    Private campoDisposedValue As Boolean
    ''' <summary>
    ''' Miembro de la interfaz IDisposable
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      ' The guard turns every call after the first Dispose(True) into a no-op.
      If Not campoDisposedValue Then
        ' Only Dispose(True) clears state. With False nothing happens and IsDisposed stays False.
        ' After disposal Codificacion is Nothing, so CanExecute returns False.
        If paramQuienMeLLama Then
          ' IDisposable
          Me.campoDisposedValue = True
          If Me.campoNombreFicheroFI IsNot Nothing Then
            Me.campoNombreFicheroFI = Nothing
          End If
          If Me.Codificacion IsNot Nothing Then
            Me.Codificacion = Nothing
          End If
          Me.ValorSalidaTextoLeidoDelFichero = Nothing
          ' No uso nada
        Else
          ' Se ha llamado al destructos, pero aún no he pensado que voy a hacer.

        End If
        ' Libero los posibles recursos no administrados compartidos

        ' Libero los posibles recursos no administrados no compartidos

        ' Pongo estos objetos a Nothing


      End If
    End Sub
    ''' <summary>
    ''' Manera en la que se va a liberar esta memoria. 
    ''' La llamada la gestiona el framework.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambiar este código. Colocar el código de limpieza en el método "Dispose(ByVal disposing As Boolean)".
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub


#End Region ' IDisposable

#Region " Carga en formato ASYNC de un texto "


    ''' <summary>
    ''' Lee todo el texto de un fichero de texto. 
    ''' Al utilizarse texto, es necesario pasarle el paramCodificacion con la que se va a leer el texto
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero que se quiere leer completo con su ruta.</param>
    ''' <returns>Todo va bien --> Devuelve la cadena que se leerá del disco
    ''' Error -->    Excepción con el error, o devuelve un string.Empty y un mensaje de error a la salida</returns>
    ''' <remarks>Habitualmente al llamarlo se crea el fichero de texto, y se le pasa lo que se quiere escribir.
    ''' Dentro del código del método todo lo que esté antes de : Try se ejecutará de forma síncrona
    ''' Todo lo restante, se ejecutará ya en una tarea asíncrona, permitiendo que sea asíncrono el método</remarks>
    Public Async Function LoadFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo) As Task(Of String)

      ' Comprobación de error en parámetros
      If paramNombreFicheroFileInfo Is Nothing OrElse Me.Codificacion Is Nothing Then
        ' In an Async Function this exception is still delivered through the returned Task. It
        ' surfaces when the Task is awaited or Result is read, not at call time.
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, Me.Codificacion, "Los parámetros de entrada no pasan el control", New ArgumentNullException("paramNombreFicheroFileInfo", "Problemas con los parámetros"))
      End If
      ' Quiero cargar un fichero de texto PLANO en la aplicación.
      Dim auxCadenaTextoTotal As String = String.Empty

      ' The reader takes Codificacion once at start. The Catch reads the property again and can
      ' report a different encoding if it changed during the await.
      Try
        ' Abro el fichero en modo síncrono para transformarlo en strings y manejarlo
        Using fsFichero As New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
          ' BOM detection applies here too, so a byte order mark in the file wins over
          ' Codificacion.
          Using streamDeReader As New System.IO.StreamReader(fsFichero, Me.Codificacion, True)
            ' Asigno valores en forma síncrona.
            ' ATENCIÓN:
            ' Una lectura asíncrona o Read to END --> Es paralela y devuelve un control a la aplicación IMPOSIBLE COMPOSICIÓN, DE LECTURA y LECTURA
            ' Se pueden usar COMPONER con async y await, pero no es paralela, y se queda a la espera a que el método que va asíncrono acabe
            ' CONCLUSIÓN clara:
            ' El método interesante para llamar asíncronamente dentro de un flujo de ATRAPAR --> PROCESAR --> COMPONER es con Await JoinAll = List(Of Task(Of String))
            ' *****************************************************
            auxCadenaTextoTotal = Await streamDeReader.ReadToEndAsync
          End Using
        End Using


        ' Actualización de datos
        Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        ' This runs after the await, on the context captured at call time. From the WPF UI thread,
        ' property writes and NombreFicheroChanged happen on the UI thread. From ExecuteTrabajo
        ' they happen on a pool thread.
        Me.ValorSalidaTextoLeidoDelFichero = auxCadenaTextoTotal
        Return auxCadenaTextoTotal
      Catch ex As Exception
        ' Mensaje de SOPORTE del error
        ' Lanzamiento de la excepción
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, Me.Codificacion, ex.Message, ex)

      End Try
    End Function

    ''' <summary>
    ''' Lee todo el texto de un fichero de texto. 
    ''' Al utilizarse texto, es necesario pasarle el paramCodificacion con la que se va a leer el texto
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero que se quiere leer completo con su ruta.</param>
    ''' <param name="paramCodificacion">Juego de caracteres en el que se grabará el texto que se quiere escribir</param>
    ''' <returns>Todo va bien --> Devuelve la cadena que se leerá del disco
    ''' Error -->    Excepción con el error, o devuelve un string.Empty y un mensaje de error a la salida</returns>
    ''' <remarks>Habitualmente al llamarlo se crea el fichero de texto, y se le pasa lo que se quiere escribir.
    ''' Dentro del código del método todo lo que esté antes de : Try se ejecutará de forma síncrona
    ''' Todo lo restante, se ejecutará ya en una tarea asíncrona, permitiendo que sea asíncrono el método
    ''' </remarks>
    Public Async Function LoadFileAsync(paramNombreFicheroFileInfo As System.IO.FileInfo, paramCodificacion As System.Text.Encoding) As Task(Of String)

      ' Comprobación de error en parámetros
      If paramNombreFicheroFileInfo Is Nothing OrElse paramCodificacion Is Nothing Then
        ' The inner exception always names paramNombreFicheroFileInfo, even when only
        ' paramCodificacion was null. As in the other overload, the Task carries it.
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, "Los parámetros de entrada no pasan el control", New ArgumentNullException("paramNombreFicheroFileInfo", "Error en la lectura asíncrona de un texto de un fichero"))
      End If
      ' Quiero cargar un fichero de texto PLANO en la aplicación.
      Dim auxCadenaTextoTotal As String = String.Empty

      Try
        ' Abro el fichero en modo síncrono para transformalo en strings
        Using fsFichero As New System.IO.FileStream(paramNombreFicheroFileInfo.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
          ' A byte order mark in the file overrides paramCodificacion.
          Using streamDeReader As New System.IO.StreamReader(fsFichero, paramCodificacion, True)
            ' Asigno valores en forma asíncrona.
            ' ATENCIÓN:
            ' Una lectura asíncrona o Read to END --> Es paralela y devuelve un control a la aplicación IMPOSIBLE COMPOSICIÓN, DE LECTURA y LECTURA
            ' Se pueden usar COMPONER con async y await, pero no es paralela, y se queda a la espera a que el método que va asíncrono acabe
            ' CONCLUSIÓN clara:
            ' El método interesante para llamar asíncronamente dentro de un flujo de ATRAPAR --> PROCESAR --> COMPONER es con Await JoinAll = List(Of Task(Of String))
            ' *****************************************************
            auxCadenaTextoTotal = Await streamDeReader.ReadToEndAsync
          End Using
        End Using

        ' Actualización de datos en el objeto
        Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        ' Set after the name, so change handlers still see the previous text.
        Me.ValorSalidaTextoLeidoDelFichero = auxCadenaTextoTotal
        Return auxCadenaTextoTotal
      Catch ex As Exception
        ' Mensaje de SOPORTE del error
        ' Lanzamiento de la excepción
        Throw New FileLoadException(paramNombreFicheroFileInfo, Nothing, paramCodificacion, ex.Message, ex)
      End Try
    End Function


#End Region ' Carga en formato ASYNC de un texto

  End Class

End Namespace
