Imports Dll_Infraestructura2026.Util.Interfaces
Imports System.Reflection
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Log
Imports System.Globalization

''' <summary>
''' A command object. It takes a key and encrypted text, validates them, and on Execute writes
''' the restored text to SalidaTextoClaro.
''' </summary>
Public Class DescifraTextoCQS
    Implements IDisposable, ICommandSencilla


#Region "1. Propiedades, Campos y Atributos del Objeto"
    ''' <summary>
    ''' Un objeto clave que nos servirá para cifrar y descifrar el texto
    ''' </summary>
    Public Property EntradaClave As Clave

    ''' <summary>
    ''' Es el texto donde guardaremos el texto descifrado
    ''' </summary>
    Public ReadOnly Property SalidaTextoClaro As String

    ''' <summary>
    ''' Es el texto especial que ha sido cifrado previamente
    ''' </summary>
    Public Property EntradaTextoCifrado As String

#End Region
#Region "2. Métodos"
    ''' <summary>
    ''' Defino el constructor "por defecto"
    ''' </summary>
    Protected Sub New()
        ' Nothing means "not validated yet". In this class IsValid then runs Validate itself.
        ResultadoValidacion = Nothing
        ' Starting at True means the first invalid CanExecute raises CanExecuteChanged, while
        ' a first valid one does not.
        campoCanExecuteAnterior = True

        Me.EntradaClave = Nothing
        Me._SalidaTextoClaro = String.Empty
        Me.EntradaTextoCifrado = String.Empty
    End Sub

#Region "2.1 - Propios del Objeto"

    ''' <summary>
    ''' Genera una instancia del objeto [DescifraTextoCQS]. Inicializado para validar los parámetros y dejarlos preparados para un descifrado
    ''' oTextoClaro = DescifraTextoCQS.Create(MiClave, EntradaTextoCifrado)
    ''' Resuelve el parámetro Factory que necesita el patrón [AsistenteFactory]
    ''' </summary>
    ''' <returns>Devolverá una instancia del objeto con las estructuras de datos reseteadas</returns>
    Public Shared Function CreateNew() As DescifraTextoCQS
        ' This leaves EntradaClave as Nothing, so validation fails until a key is assigned.
        Return New DescifraTextoCQS
    End Function

    ''' <summary>
    ''' Genera una instancia del objeto [DescifraTextoCQS], inicializada con los parámetros que pasaremos para realizar el proceso de descifrado 
    ''' </summary>
    ''' <param name="paramEntradaClave">Un objeto clave que nos servirá para cifrar y descifrar el texto</param>
    ''' <param name="paramEntradaTextoCifrado">Pondremos el texto que queramos descifrar</param>
    ''' <returns>Devolverá un objeto inicializado con los parámetros que pasaremos para realizar el proceso de descifrado </returns>
    Public Shared Function Create(paramEntradaClave As Clave,
                                  paramEntradaTextoCifrado As String) As DescifraTextoCQS
        Return New DescifraTextoCQS(paramEntradaClave, paramEntradaTextoCifrado)
    End Function

    ''' <summary>
    ''' Defino un constructor para inicializar la instancia en un único paso
    ''' </summary>
    ''' <param name="paramEntradaClave">Un objeto clave que nos servirá para cifrar y descifrar el texto</param>
    ''' <param name="paramEntradaTextoCifrado">Pondremos el texto que queramos descifrar</param>
    Public Sub New(paramEntradaClave As Clave,
                   paramEntradaTextoCifrado As String)
        ' Defaults are set first. The checks below throw before any property is replaced by a
        ' bad argument.
        Me.New()
        ' A null key throws ArgumentNullException. A null text throws ArgumentNullException,
        ' and an empty or whitespace-only text throws ArgumentException.
        ArgumentNullException.ThrowIfNull(paramEntradaClave, NameOf(paramEntradaClave))
        Me.EntradaClave = paramEntradaClave

        ArgumentException.ThrowIfNullOrWhiteSpace(paramEntradaTextoCifrado, NameOf(paramEntradaTextoCifrado))
        Me.EntradaTextoCifrado = paramEntradaTextoCifrado
    End Sub

#End Region

#Region "2.2 - Interfaces Implementadas"
#Region "Implementación de IDataErrorInfo2020"
    'Debo de tener invalidado el objeto mientras no lo obliguemos a validar
    'Establezco lo contrario para que cuando lo asignen por primera vez me obligue a validar sí o sí
    Public Property ResultadoValidacion As ValidationResult2026

    Public Function Validate() As ValidationResult2026
        ' The result is stored so that IsValid and AuxDisparararErrorExecute read the latest
        ' run.
        Me.ResultadoValidacion = AuxFuncionValidadora()
        Return Me.ResultadoValidacion
    End Function

    ReadOnly Property IsValid As Boolean
        Get
            ' Unlike CifraTextoCQS, reading IsValid before any Validate triggers validation
            ' here instead of returning False.
            If Me.ResultadoValidacion Is Nothing Then
                Me.Validate()
            End If
            Return Me.ResultadoValidacion.IsValid
        End Get
    End Property

    ''' <summary>
    ''' Every broken rule is collected instead of stopping at the first, so the user sees all
    ''' problems in one message.
    ''' </summary>
    Private Function AuxFuncionValidadora() As ValidationResult2026
        Dim resultadoValidacion As ValidationResult2026 = Nothing
        Dim listaMensajesError As New List(Of String)   'Crearemos una lista con todos los mensajes de error

        '/********************************************************************************
        '* La Propiedad [Clave] tiene Reglas de Validación (valor no NULL)
        Const CONST_KEY_CLAVE_BD As String = "Parámetro Clave"

        '* Validar la regla de Validación del Campo
        If Me.EntradaClave Is Nothing Then
            listaMensajesError.Add($"{CONST_KEY_CLAVE_BD} -- {"ERROR - Regla de negocio, La [Clave] No puede tener un valor [NULL]"}")
        Else
            'Usaremos [String.Empty] porque no sabremos si me han mandado una cadena vacía o null...
            'De cualquiera de las dos formas intentará acceder a un elemento interior en mi objeto Compuesto ...
            resultadoValidacion = Me.EntradaClave.Validate()
            If resultadoValidacion.IsValid = False Then
                listaMensajesError.Add($"{CONST_KEY_CLAVE_BD & " "} -- {resultadoValidacion.ErrorContent.ToString()}")
            End If
        End If
        '* Validar la regla de Validación del Campo (con el método Validate() de la clase elemento)
        '********************************************************************************/

        '/********************************************************************************
        '* La Propiedad [TextoCifrado] tiene Reglas de Validación (valor no NULL)
        Const CONST_KEY_TEXTO_CLARO_BD As String = "Parámetro - Texto [EntradaTextoCifrado]"

        '* Validar la regla de Validación del Campo
        '* Validar la regla de Validación del Campo (con el método Validate() de la clase elemento)
        'Usaremos [String.Empty] porque no sabremos si me han mandado una cadena vacía o null...
        'De cualquiera de las dos formas intentará acceder a un elemento interior en mi cadena ...
        If String.IsNullOrWhiteSpace(Me.EntradaTextoCifrado) Then
            listaMensajesError.Add($"{CONST_KEY_TEXTO_CLARO_BD} -- {"ERROR - Regla de negocio, El texto [EntradaTextoCifrado] No puede tener un valor [NULL]"}")
        End If
        '********************************************************************************/

#Region "Aquí podemos añadir el resto de REGLAS DE VALIDACIÓN"

#End Region


        '/********************************************************************************
        '* Validar el OBJETO por SUS REGLAS DE NEGOCIO
        'Cambiaremos el resultado de la validación a [ValidacionOK]
        resultadoValidacion = ValidationResult2026.ValidResult

        '* En caso de "problema" Devolvemos el MENSAJE DE ERROR
        If listaMensajesError.Count > 0 Then
            ' Only listaMensajesError decides validity. The key's own result was used above
            ' just to copy its message.
            Dim texto_de_problemas As String
            Using sw As New IO.StringWriter(CultureInfo.CurrentCulture)

                '-----
                'Clase                       [DescifraTextoCQS]
                'Función                     [AuxFuncionValidadora]

                'PROBLEMAS DE VALIDACION 
                'listaMensajesError
                sw.WriteLine("----")

                ' Called inside this method, GetCurrentMethod names AuxFuncionValidadora and
                ' DescifraTextoCQS, so the header follows any renaming.
                sw.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sw.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod().Name)
                ' The date uses the current culture's full date and time pattern.
                sw.WriteLine("{0,-11} [{1}]", "Fecha local", DateTime.Now.ToString("F"))

                sw.WriteLine("----")

                sw.WriteLine("PROBLEMAS DE VALIDACION ")
                ' The count line appears only when there are two or more messages.
                If listaMensajesError.Count > 1 Then
                    sw.WriteLine("Encontrados  {0}", listaMensajesError.Count)
                End If
                For Each mensajeError In listaMensajesError
                    sw.WriteLine(mensajeError)
                Next

                sw.Flush()

                texto_de_problemas = sw.ToString

            End Using

            'Cambiaremos el resultado de la validación a [ValidacionKO]
            resultadoValidacion = New ValidationResult2026(False, texto_de_problemas)

        End If

        Return resultadoValidacion
    End Function
#End Region
#End Region

#Region "2.3 Generales del Objeto"
    Public Event CanExecuteChanged As EventHandler

    Private campoCanExecuteAnterior As Boolean

    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim resultadoTest As Boolean = True

        'Antes de retornar el resultado de la validación del comando
        'Comprobamos si ha cambiado y cuando es así
        'Lo notificamos para que se actualice el estado de los comandos que usan CanExecute
        Validate()
        ' Validate has just run, so IsValid reads that result and does not validate a second
        ' time.
        resultadoTest = IsValid
        ' The event is raised only when the result flips compared with the previous call.
        If Object.Equals(campoCanExecuteAnterior, resultadoTest) = False Then
            campoCanExecuteAnterior = resultadoTest
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        Return resultadoTest
    End Function

    Public Sub Execute() Implements ICommandSencilla.Execute
        If Not CanExecute() Then
            ' AuxDisparararErrorExecute always throws ArgumentException, so Descifra runs only
            ' after validation passed.
            AuxDisparararErrorExecute()
            Return
        End If

        Descifra()
    End Sub

    Private Sub AuxDisparararErrorExecute()
        'Usaremos una función auxiliar AuxDisparararErrorExecute porque no es la función [Execute], si no una función llamada desde ella
        'Misma idioma para mensajes al usuario y mensajes de log
        Dim textoLogEventosAEscribir As String = Me.ResultadoValidacion.ErrorContent.ToString

        'Grabamos el ERROR en el [log de ERRORES]
        Using MyLogger = New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
            ' ErrorContent is read from the result that CanExecute has just stored, so it is
            ' never stale here.
            MyLogger.WriteEntryError(textoLogEventosAEscribir, "D:\NET\Definitivos2026\H_CifraAfin2026\02_Modelo_Layer\02_06_Modelo\DescifraTextoCQS.vb")
        End Using

        'Muestra el mensaje al usuario
        Dim MiVisor As New Wpf_Dll_Libreria_2026.WindowsVisorDeUnTexto
        MiVisor.ZText = textoLogEventosAEscribir
        ' Show opens a non-modal window, so it stays open after the exception below is thrown.
        ' Logging and display both happen even if the caller catches that exception.
        MiVisor.Show()

        Throw New ArgumentException(textoLogEventosAEscribir)
    End Sub

    ''' <summary>
    ''' Descifra el texto cifrado que le pasemos, con la clave pasada, usando el diccionario original y el crifrado
    ''' El diccionariocifrado solo se genera una vez y luego se puede consultar como una propiedad de la instancia del objeto [Clave]
    ''' Solo se puede calcula una vez, ya que si modificamos la clave, el diccionario se ponlet a [NULL]
    ''' </summary>
    Public Sub Descifra()
        'Doy por hecho que la clave si tiene un valor, es un dato INTOCABLE, (está validado y cargado dentro de la instancia del objeto [Clave] en la propiedad [Clave])
        If Me.EntradaClave Is Nothing OrElse Me.EntradaClave.Clave = 0 Then
            ' This is reached when Descifra is called directly, without Execute. Failures are
            ' written into SalidaTextoClaro as text rather than thrown, and a zero in
            ' EntradaClave.Clave is treated like a missing key.
            Me._SalidaTextoClaro = " - ERROR - Regla de negocio - La [Clave] No puede tener un valor NULL, Empty o WhiteSpace"
            Return
        End If

        If String.IsNullOrWhiteSpace(Me.EntradaTextoCifrado) Then
            Me._SalidaTextoClaro = " - ERROR - Regla de negocio - El [TextoCifrado] No puede tener un valor NULL, Empty o WhiteSpace"
            Return
        End If

        Dim encontrado As Boolean
        Dim caracterADevolver As Char
        Dim indice As Integer
        Using sw As New IO.StringWriter
            ' Each Char is handled on its own. Characters that Cifra left unchanged are
            ' outside the alphabet, so they pass through unchanged here as well.
            For Each caracter In Me.EntradaTextoCifrado
                encontrado = False

                'Buscamos el carácter en el diccionario cifrado
                indice = -1
                ' The lookup runs in reverse, through the encrypted list. If that list holds a
                ' character twice, the first index wins, so the text round-trips only when
                ' clave shares no factor with the alphabet size.
                For Each caracter_del_diccionario In Me.EntradaClave.DiccionarioCifrado.DiccionarioCifrado
                    indice += 1
                    If caracter = caracter_del_diccionario Then
                        encontrado = True
                        Exit For
                    End If
                Next

                If encontrado Then
                    ' El carácter buscado, está en el diccionario cifrado con un índice exacto
                    'Lo cambiamos por el que le toque en el diccionario original, para ello ya tengo el indice, en vez de buscarlo 2 veces
                    caracterADevolver = Me.EntradaClave.DiccionarioOriginal.DiccionarioOriginal(indice)
                    '^Y basta con escribirlo en el stream
                    sw.Write(caracterADevolver)
                Else
                    'Mi diccionario cifrado no contiene el carácter, ¡"lo vuelvo a escribir porque seguramente es un carácter especial... Esos los dejo pasar!"!
                    'Lo escribo tal cual porque es la forma más multa
                    sw.Write(caracter)
                End If

            Next
            sw.Flush()
            Me._SalidaTextoClaro = sw.ToString

        End Using
    End Sub

#End Region
#End Region

#Region "3. Eventos del Objeto"

#End Region

#Region "4. Colecciones Personalizadas del Objeto"

#End Region

#Region "Constructores/Destructor del Objeto"

    ''' <summary>
    ''' The Clave passed in is disposed here. A caller that shares one Clave between commands
    ''' must not use it after disposing this one.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True

                'En el caso de Dispose de un objeto CQS... Tendré que borrar todas las estructuras , para descartar al objeto
                If Me.EntradaClave IsNot Nothing Then
                    Me.EntradaClave.Dispose()
                    Me.EntradaClave = Nothing
                End If

                '¿más cosas por liberar?
                Me._SalidaTextoClaro = Nothing
                ' After Dispose, all three properties return Nothing instead of text.
                Me.EntradaTextoCifrado = Nothing
            End If
        End If
    End Sub ' IDisposable

    ''' <summary>
    ''' Privado para evitar problemas con las interacciones entre sesiones
    ''' </summary>
    ''' <remarks></remarks>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Devuelve TRUE cuando el objeto ha sido [Disposed]
    ''' </summary>
    ''' <value>Sólo-lectura</value>
    ''' <returns>Devuelve TRUE cuando el objeto ha sido [Disposed]</returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ' Visual Basic agrega este código para implementar correctamente el patrón descartable.
    ''' <summary>
    ''' Sub que implementa la 
    ''' </summary>
    ''' <remarks>Este código lo genera .NET para el patrón [Disposable]
    ''' No vamos a cambiar el comportamiento.
    ''' </remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
