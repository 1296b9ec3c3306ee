Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports Dll_Infraestructura2026.Util.NomFic
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Directorios

Namespace Util.IO.Varios


    ''' <summary>
    ''' Takes a FileInfo and leaves in SalidaNombreFicheroGeneradoFI a name that is not on disk.
    ''' That is the original itself if it does not exist, otherwise "name - copia.ext", then "name -
    ''' copia (2).ext", "(3)" and upward. Nothing is written to disk. Errors are written to the
    ''' event log and thrown as ArgumentException.
    ''' </summary>
    Public Class FileGenerarNombreUnicoCqs2025
        Inherits ImplementacionValidationResult
        Implements ICommandSencilla


#Region "VARIABLES DE TRABAJO"

        ''' <summary>
        ''' The separator plus this text give " - copia". The counter search uses " copia (" without
        ''' the dash, so it also matches a name like "plan copia (4)" that never had the dash.
        ''' </summary>
        Private Const TEXTO_COPIA As String = " copia"
        Private Const SEPARADOR_TEXTO_COPIA As String = " -"

        Private Const TEXTO_COPIA_MAS_ABRE_PARENTESIS As String = " copia ("
        Private Const CIERRA_PARENTESIS As String = ")"

#End Region


#Region "CONSTRUCTORES Y DESTRUCTORES"


        ''' <summary>
        ''' PROTEGEMOS el CONSTRUCTOR PARA FORZAR EL USO DEL MÉTODO FACTORÍA ELIMINANDO EL PUBLIC DEL 
        ''' CREADOR DEL PATRÓN DE DISEÑO
        ''' </summary>
        Protected Sub New()
            'Campos de las clases derivadas
            Me.campoNombreFicheroOriginalFI = Nothing
            ' Both fields start as Nothing, so Validate fails until an original FileInfo is
            ' supplied.
            Me.campoNombreFicheroGeneradoFI = Nothing
        End Sub

        ''' <summary>
        ''' PATRÓN GENERATOR
        ''' FACTORÍA - Es lo mismo que Factory
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As FileGenerarNombreUnicoCqs2025
            ' Returns an instance that stays invalid until EntradaNombreOriginalFI is set.
            Return New FileGenerarNombreUnicoCqs2025
        End Function

        ''' <summary>
        ''' PATRON GENERATOR
        ''' FACTORÍA - ES IGUAL.. Factory= Factoría
        ''' Es un constructor que además hace una primera validación estructural
        ''' si devuelve el fichero, es que es estructuralmente válido
        ''' si devuelve NOTHING si NO es estructuralmente válido
        ''' </summary>
        ''' <param name="paramEntradaNombreOriginal"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramEntradaNombreOriginal As FileInfo) As FileGenerarNombreUnicoCqs2025
            ' Unlike the constructor that takes a FileInfo, this accepts Nothing without throwing.
            ' The problem only shows up when Validate or CanExecute runs.
            Dim aux As New FileGenerarNombreUnicoCqs2025

            aux.campoNombreFicheroOriginalFI = paramEntradaNombreOriginal
            aux.campoNombreFicheroGeneradoFI = paramEntradaNombreOriginal

            'No hago ninguna validación estructural saco el objeto si hacer nada.
            'Solo saca un objeto, lo rellena sin validarlo
            Return aux

        End Function

        ''' <summary>
        ''' El que pongas, no tiene validación estructural
        ''' si quieres validar estructuralmente, usar el método FACTORÍA
        ''' </summary>
        ''' <param name="paramEntradaNombreOriginal"></param>
        Public Sub New(paramEntradaNombreOriginal As FileInfo)
            'Proceso la demás información genérica
            Me.New()
            'Valido estructuralmente los datos recibidos y los convierto si es necesario y
            'guardo todo en campos-propiedades
            ArgumentNullException.ThrowIfNull(paramEntradaNombreOriginal, paramName:=NameOf(paramEntradaNombreOriginal))

            'Guardo y estructuro los datos necesarios en la clase
            campoNombreFicheroOriginalFI = paramEntradaNombreOriginal
            ' Original and generated point to the same FileInfo until a search finds a different
            ' name.
            campoNombreFicheroGeneradoFI = paramEntradaNombreOriginal

        End Sub

        ''' <summary>
        ''' PATRON GENERATOR
        ''' Devuelve esta clase a su valor inical
        ''' No podrá validarse hasta que no se vuelva a inyectar la información con las entradas o con el setter
        ''' </summary>
        Public Shadows Sub Reset()
            'Llamo a Reset de la clase base
            MyBase.Reset()

            'clases derivadas
            Me.campoNombreFicheroOriginalFI = Nothing
            ' Reset is declared Shadows, so a call through a base-class reference runs only the
            ' base Reset and leaves these two fields set.
            Me.campoNombreFicheroGeneradoFI = Nothing

        End Sub


        ''' <summary>
        ''' Devuelve la clase a su estado inicial -El primero que se usó la llamaba DEFAULT-
        ''' No podrá validarse hasta que no se vuelva a inyectar la información con las entradas o con el setter
        ''' </summary>
        Public Shared Function Empty() As FileGenerarNombreUnicoCqs2025
            'Llamo a Reset de la clase base como si fuese mi propio método por que no hago uso de los datos
            Return CreateNew()
        End Function


#End Region


#Region "PROPIEDADES"


        ''' <summary>
        ''' ENTRADA
        '''
        ''' Recibe un nombre completo de fichero. Siempre nuevo, siempre inexistente..
        ''' lo incremento con el widget -copia- y le voy añadiendo más números hasta que encuentre una
        ''' con nombre libre
        ''' En esta clase SIEMRE viene relleno. Solo se rellena con el nuevo
        ''' y si ya trabajo sobre ese nuevo nombre no permito modificarlo
        ''' 
        ''' Te entra con el fichero ORiginal y lo guarda para no tocarlo
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EntradaNombreOriginalFI As FileInfo
            Get
                Return campoNombreFicheroOriginalFI
            End Get
            Set(value As FileInfo)
                ' Setting a new original does not clear the generated name; it keeps the previous
                ' result until Execute runs again.
                campoNombreFicheroOriginalFI = value
            End Set
        End Property

        ''' <summary>
        ''' Salida - ResultadoNombreFichero
        ''' 
        ''' Jueves 18 de Septiembre de 2014
        ''' es una propiedad de SOLO SALIDA. Solo se puede modifciar
        ''' en este código y solo se obtiene una nueva instancia completa cuando hay una nueva
        ''' información
        ''' </summary>
        ''' <value></value>
        Public ReadOnly Property SalidaNombreFicheroGeneradoFI As FileInfo
            Get
                Return campoNombreFicheroGeneradoFI
            End Get
        End Property

        Private WriteOnly Property SetSalidaNombreFicheroGeneradoFI As FileInfo
            Set(paramNombreFicheroDestino As FileInfo)
                If (NombreDeFichero2020.Equals(CType(campoNombreFicheroGeneradoFI, NombreDeFichero2020), CType(paramNombreFicheroDestino, NombreDeFichero2020))) Then
                    'Son iguales no hago nada
                Else
                    Me.campoNombreFicheroGeneradoFI = paramNombreFicheroDestino
                    'Si hay una nueva informaciïn, se modifica el valor. El get va vinculado al set
                End If
            End Set
        End Property

        '''<summary>
        ''' Campo de solo uso interno que se modificará con la Propiedad "NombreDeFicheroCopia" 
        ''' Debe ser el mismo valor que SalidaNombreFicheroGeneradoFI
        ''' </summary>
        Private campoNombreFicheroGeneradoFI As FileInfo
        Private campoNombreFicheroOriginalFI As FileInfo

#End Region


#Region "COMMAND SENCILLO"

        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Starts as True, so only a first False result raises CanExecuteChanged.
        ''' </summary>
        Dim campoCanExecuteAnterior As Boolean = True

        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim resultado As Boolean = True

            ' Every CanExecute call re-runs Validate and replaces ResultadoValidacion, which
            ' overwrites the success message left by a previous Execute.
            Me.Validate()

            resultado = Me.IsValid

            'Se van cambiando los estados que capturan el cambio de situación para WPF.
            'Lanzo el evento CanExecuteChanged solo en caso de QUE HAYA CAMBIADO.
            'La clase que implemente el evento y quien lo provoque deben ser el mismo objeto
            If (Not (campoCanExecuteAnterior.Equals(resultado))) Then 'si cambia actualizo el valor
                campoCanExecuteAnterior = resultado
                'Levanto el evento solo en caso de que haya cambiado
                RaiseEvent CanExecuteChanged(Me, New System.EventArgs)
            End If

            Return resultado

        End Function


        ''' <summary>
        ''' Ejecuta las acciones definidas y si hay -Overload- fijar los parámetros a los que pueda
        ''' ser invocados por otros objetos
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            ' When the state is not valid, nothing happens and no exception is thrown. The caller
            ' has to read IsValid or ResultadoValidacion.
            If CanExecute() Then
                'Ejecuto lo que tengo que hacer
                ObtenerNombreUnicoFicheroCopia()
            End If

        End Sub

#End Region

#Region "PRINCIPAL "


#Region "VALIDACION Y ERRORES"


        ''' <summary>
        ''' Valida el estado y deja cargado el resultado de la validación
        ''' </summary>
        Public Function Validate() As ValidationResult2026
            ' The result is stored before it is returned, so ResultadoValidacion reflects this
            ' call.
            Me.SetResultadoValidacion = AuxFuncionValidadora()
            Return Me.ResultadoValidacion
        End Function

        ''' <summary>
        ''' Tras recibir los datos y hacer los calculos procede a validar. Los datos que tiene
        ''' se extaen DEL NOMBRE DE FICHERO GENERADO
        ''' 
        ''' Valida estructuralmente - No mira valor interno
        ''' </summary>
        Private Function AuxFuncionValidadora() _
            As ValidationResult2026


            'Acumulador de mensajes de error
            Dim listaErrores As New List(Of String)
            'Resultado de la función
            Dim SalidaFuncionError = ValidationResult2026.ValidResult
            Dim sobreSalida As String

            ' This is a structural check only. The sole rule is that an original was given; the
            ' disk is not touched.
            If Me.campoNombreFicheroOriginalFI Is Nothing Then
                listaErrores.Add(String.Format("{0} -- {1}", "Parámetro - EntradaNombreFicheroOriginal", "ERROR - Regla de negocio, El [EntradaNombreFicheroOriginal] No puede tener un valor [NULL]"))
            End If

            'Hay errores capturados. Llenos la lista de salida.
            If listaErrores.Count > 0 Then
                'Preparo el mensaje de salida
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    ' GetCurrentMethod names AuxFuncionValidadora and this class, not the caller.
                    ' "F" is the full date and time pattern of the current culture.
                    sw.WriteLine("{0,-11} [{1}]", "Clase", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine("{0,-11} [{1}]", "Función", MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                    sw.WriteLine("----")
                    sw.WriteLine("PROBLEMAS DE VALIDACION ")
                    For Each item In listaErrores
                        sw.WriteLine(item)
                    Next
                    sw.Flush()
                    sobreSalida = sw.ToString

                End Using

                'Llamo a la clase usando -Overload- introduciendo EL MENSAJE DE ERROR.
                SalidaFuncionError = New ValidationResult2026(False, sobreSalida)

            End If
            ' With no errors, the shared ValidResult is returned.
            Return SalidaFuncionError


        End Function

        ''' <summary>
        ''' Builds the text that DispararError logs and stores: both FileInfo names, the current
        ''' validation result, the extra message, and the exception type and message. Either
        ''' FileInfo field may be Nothing here, and both are checked.
        ''' </summary>
        Private Function ComponerMensajeConElError(Optional paramEX As Exception = Nothing, Optional paramMensajeComplementario As String = Nothing) _
            As String

            Dim mensajeError As String
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod here reports ComponerMensajeConElError, not the method where
                ' the error happened.
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)

                'Informar de la función y la clase
                sw.WriteLine("Esta clase recibe por parámetro:")
                sw.WriteLine("Un objeto FileInfo")
                sw.WriteLine("La clase comprueba que NO exista en disco")
                sw.WriteLine("y genera un nuevo nombre de fichero )con la palabra [copia] si es necesario")
                sw.WriteLine("No se graba nada, solo se comprueba si existe el fichero inicial o no")
                sw.WriteLine("el fichero (que no existe en disco) se puede usar para hace.")
                sw.WriteLine("(por ejemplo) una copia sin sobre escribir información.")

                sw.WriteLine("PROBLEMAS")

                'Detalle de los errores de la clase
                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")
                If campoNombreFicheroOriginalFI Is Nothing Then
                    sw.WriteLine("El objeto FileInfo con el nombre del fichero INICIAL tiene un valor [NULL]")
                Else
                    sw.WriteLine("El fichero Original: [{0}]", campoNombreFicheroOriginalFI.FullName)
                End If
                If campoNombreFicheroGeneradoFI Is Nothing Then
                    sw.WriteLine("El Objeto FileInfo con el nombre del fichero generado tiene un valor [NULL]")
                Else
                    sw.WriteLine("El fichero Generado: [{0}]", campoNombreFicheroGeneradoFI.FullName)
                End If

                sw.WriteLine("El [ResultadoValidacion]")
                sw.WriteLine("Is valid ....[{0}] ", Me.ResultadoValidacion.IsValid)
                If (Me.ResultadoValidacion.ErrorContent Is Nothing) Then
                    sw.WriteLine("ErrorContent [{0}] ", "NULL")
                Else
                    If String.IsNullOrWhiteSpace(Me.ResultadoValidacion.ErrorContent.ToString) Then
                        sw.WriteLine("ErrorContent [{0}] ", "Empty o WhiteSpace")
                    Else
                        sw.WriteLine("ErrorContent [{0}] ", Me.ResultadoValidacion.ErrorContent.ToString)
                    End If
                End If

                'Detalle del error o errores a registar
                If Not (String.IsNullOrWhiteSpace(paramMensajeComplementario)) Then
                    sw.WriteLine("----")
                    sw.WriteLine("Información Complementaria")
                    sw.WriteLine(paramMensajeComplementario)
                End If

                If paramEX Is Nothing Then
                    sw.WriteLine("No hay errores del sistema")
                Else
                    sw.WriteLine("----")
                    sw.WriteLine("Datos del error")
                    sw.WriteLine("Mensaje de error del sistema:")
                    If paramEX Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If paramEX.GetType Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción [paramEX.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", paramEX.GetType.ToString)
                        End If
                        sw.WriteLine("Message: [{0}]", paramEX.Message)

                    End If

                End If

                sw.WriteLine()
                sw.WriteLine("/ Eof")
                sw.Flush()
                mensajeError = sw.ToString
            End Using

            Return mensajeError

        End Function

        ''' <summary>
        ''' Se ha detectado un error que debe ser tratado en la clase y registrado tanto en
        ''' la salida de la validación como en el Error en el Visor de errores de Windows
        ''' </summary>
        ''' <param name="paramEX"></param>
        ''' <param name="paramMensajeComplementario"></param>
        Friend Sub DispararError(Optional paramEX As Exception = Nothing, Optional paramMensajeComplementario As String = Nothing)

            ' The message is built first, so it shows ResultadoValidacion as it was before the
            ' failure; only afterwards is the result set to not valid. This method always ends by
            ' throwing an ArgumentException that carries the full message, with DispararError as
            ' the parameter name.
            Dim mensajeError = ComponerMensajeConElError(paramEX, paramMensajeComplementario)

            'Siempre debo de dejar registro de lo que este haciendo
            'en el log de windows los errores graves

            Using logError = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                ' The log is opened with the module name of this assembly. The entry is written
                ' before the throw, so it is recorded even if the caller catches the exception.
                logError.WriteEntryError(mensajeError)
            End Using


            'Indico la validación
            Me.SetResultadoValidacion = New ValidationResult2026(False, mensajeError)


            'Muestro la excepción el control de errores
            Throw New ArgumentException(mensajeError, MethodBase.GetCurrentMethod().Name)


        End Sub


#End Region


        ''' <summary>
        ''' PROCESO FINAL - Obtine un nombre de fichero
        ''' </summary>
        Private Sub ObtenerNombreUnicoFicheroCopia()

            'Valido el estado por defecto
            Me.Validate()
            If Not (Me.IsValid) Then
                DispararError()
                Exit Sub
            End If

            ' If the caller's FileInfo had already read its state, Exists reports the state cached
            ' at that time. Only the candidate names below are refreshed before they are checked.
            If Not (Me.campoNombreFicheroOriginalFI.Exists) Then
                'El valor del campo No existe como campo, validaciones, excepciones ni nada
                'NO esta en el disco. SE guarda el objeto FI modificado
                Me.campoNombreFicheroGeneradoFI = Me.campoNombreFicheroOriginalFI
                ' The generated name becomes the very same FileInfo instance as the original.
                Me.SetResultadoValidacion = New ValidationResult2026(True, "El fichero no esta en disco, se puede usar sin problemas")
                Exit Sub
            End If

            '*********************************************************************
            ' Está en el fichero ORIGINAL y lo generado será un fichero  - copia
            ' si no esta - copia
            ' si estubiese lo que pienso es:
            ' Mirar si existe - copia (2)
            ' Mirar si existe - copia (3)
            '.......
            '.......
            ' Mirar si existe - copia (999)
            '*********************************************************************


            '... voy a ver que puedo sacar del nombre completo

            'Obtengo la ruta de la carpeta original - el nombre de la carpeta

            '18 de Julio de 2023 Esta llamada obliga afinar mucho más el valor de la ruta
            Dim ruta As String = Me.campoNombreFicheroOriginalFI.Directory.FullName
            ' Directory.FullName has no trailing separator. Appending one lets the name be joined
            ' directly below.
            ruta = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(ruta)

            '... la obtengo TAMBIEN
            Dim nombreDeFichero = campoNombreFicheroOriginalFI.Name
            'Obtengo el nombre de fichero SIN EXTENSION
            Dim nombreFicheroSinExtension As String = Path.GetFileNameWithoutExtension(campoNombreFicheroOriginalFI.Name)
            '... y tambien me tengo que quedar con el CORRECTO.... con este evito el . de la extensión
            Dim extension = campoNombreFicheroOriginalFI.Extension

            '... vuelvo a concatenar el nombre
            nombreFicheroSinExtension = String.Format("{0}{1}{2}", nombreFicheroSinExtension, SEPARADOR_TEXTO_COPIA, TEXTO_COPIA)

            ' Extension comes from FileInfo.Extension with its dot, or is empty when there is
            ' none, so the formats below add no dot. For example, "C:\datos\informe.txt" gives
            ' "C:\datos\informe - copia.txt".
            Dim nombreFicheroTotal As String
            Dim myFileInfo As System.IO.FileInfo

            '************************************************************************
            'Nombre potencial de fichero y creo un objeto fileinfo
            '************************************************************************
            nombreFicheroTotal = String.Format("{0}{1}{2}",
                                               ruta,
                                               nombreFicheroSinExtension,
                                               extension)
            myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
            ' Refresh makes Exists reflect the disk at this moment.
            myFileInfo.Refresh()


            'Si - copia no existe...se acabó...
            If Not (myFileInfo.Exists) Then
                Me.campoNombreFicheroGeneradoFI = myFileInfo
                Me.SetResultadoValidacion = New ValidationResult2026(True, $"Se ha generado el NOMBRE de fichero [{Me.campoNombreFicheroGeneradoFI.FullName}]")
                Exit Sub
            Else
                '************************************************************************
                'Si esta - copia SI existe
                '************************************************************************
                'Compruebo si existe
            End If

            '************************************************************************
            'ESTA -COPIA
            '************************************************************************
            '... si llegamos hasta aquí existe....buscare - copia (2)


            '************************************************************************
            'Nombre potencial de fichero y creo un objeto fileinfo
            '************************************************************************
            Dim posicionApertura = nombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, StringComparison.CurrentCulture)
            ' Parentheses already in the original count only when they close on a number; otherwise
            ' the search starts after the original base name.
            Dim inicioBusqueda As Integer = 0
            Dim cierreOriginal As Integer = If(posicionApertura = -1, -1, nombreFicheroSinExtension.IndexOf(CIERRA_PARENTESIS, posicionApertura))
            Dim numeroOriginal As Integer
            If posicionApertura <> -1 AndAlso (cierreOriginal = -1 OrElse Not Integer.TryParse(nombreFicheroSinExtension.Substring(posicionApertura + TEXTO_COPIA_MAS_ABRE_PARENTESIS.Length, cierreOriginal - posicionApertura - TEXTO_COPIA_MAS_ABRE_PARENTESIS.Length), numeroOriginal)) Then
                inicioBusqueda = Path.GetFileNameWithoutExtension(campoNombreFicheroOriginalFI.Name).Length
                posicionApertura = nombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, inicioBusqueda, StringComparison.CurrentCulture)
            End If

            ' Found only if the original base name already held " copia (". For example, "plan
            ' copia (4).txt" gives "plan copia (4) - copia". The (2) step is then skipped and the
            ' loop counts on inside the first parentheses, giving "plan copia (5) - copia.txt".
            If posicionApertura = -1 Then
                nombreFicheroSinExtension = String.Format("{0} (2)",
                                                          nombreFicheroSinExtension)
                nombreFicheroTotal = String.Format("{0}{1}{2}",
                                                   ruta,
                                                   nombreFicheroSinExtension,
                                                   extension)
                myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
                myFileInfo.Refresh()

                '************************************************************************
                'Si esta - copia (2) no existe...se acabó...
                '************************************************************************

                If Not (myFileInfo.Exists) Then
                    Me.campoNombreFicheroGeneradoFI = myFileInfo
                    Me.SetResultadoValidacion = New ValidationResult2026(True, $"Se ha generado el NOMBRE de fichero [{Me.campoNombreFicheroGeneradoFI.FullName}]")
                    Exit Sub
                End If
            End If

            '************************************************************************
            'Esta -copia (2) ... voy a ver si existe (3)
            '************************************************************************

            'Si llegamos a este punto, es por que existe copia (2)
            'Antes de nada miremo la posición de inicio
            Dim PI As Integer = nombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, inicioBusqueda, StringComparison.CurrentCulture)
            'Avanzo las del texto final para que me quede el verdadero texto
            PI = PI + TEXTO_COPIA_MAS_ABRE_PARENTESIS.Length 'Ademas de los dos espacios en blanco

            'FIN extracción
            Dim PF As Integer = nombreFicheroSinExtension.IndexOf(CIERRA_PARENTESIS, PI)

            'Miramos si es extraño 
            If PI = -1 Then
                Dim MensajeError As String
                Using sw As New StringWriter
                    sw.WriteLine("---")
                    sw.WriteLine("A)")
                    sw.WriteLine("Nombre de fichero ORIGINAL [{0}]", campoNombreFicheroOriginalFI.Name)
                    sw.WriteLine("Nombre de fichero GENERADO [{0}]", campoNombreFicheroGeneradoFI.Name)
                    sw.WriteLine("Nombre de fichero GENERADO no tiene la cadena [{0}]", TEXTO_COPIA_MAS_ABRE_PARENTESIS)
                    sw.WriteLine("Nombre de fichero GENERADO Extraño, NO puedo tratarlo")
                    sw.WriteLine("---")
                    sw.Flush()
                    MensajeError = sw.ToString
                End Using

                Dim ex As New FormatException(MensajeError)
                DispararError(ex, MensajeError)
            End If
            ' DispararError always throws, so each of these checks ends the search and nothing
            ' after it runs.
            If PF = -1 Then
                Dim MensajeError As String
                Using sw As New StringWriter
                    sw.WriteLine("---")
                    sw.WriteLine("B)")
                    sw.WriteLine("Nombre de fichero ORIGINAL [{0}]", campoNombreFicheroOriginalFI.Name)
                    sw.WriteLine("Nombre de fichero GENERADO [{0}]", campoNombreFicheroGeneradoFI.Name)
                    sw.WriteLine("Nombre de fichero GENERADO no tiene la cadena [{0}]", CIERRA_PARENTESIS)
                    sw.WriteLine("Nombre de fichero GENERADO Extraño, NO puedo tratarlo")
                    sw.WriteLine("---")
                    sw.Flush()
                    MensajeError = sw.ToString
                End Using

                Dim ex As New FormatException(MensajeError)
                DispararError(ex, MensajeError)
            End If
            ' PF is searched from PI, so it equals PI only with empty parentheses, as in " copia
            ' ()". The case PF = -1 has already thrown above.
            If PI >= PF Then
                Dim MensajeError As String
                Using sw As New StringWriter
                    sw.WriteLine("---")
                    sw.WriteLine("C)")
                    If (campoNombreFicheroOriginalFI Is Nothing) Then
                        sw.WriteLine("Nombre de fichero ORIGINAL es NULL")
                    Else
                        sw.WriteLine("Nombre de fichero ORIGINAL [{0}]", campoNombreFicheroOriginalFI.Name)
                    End If

                    If (campoNombreFicheroGeneradoFI Is Nothing) Then
                        sw.WriteLine("Nombre de fichero GENERADO es NULL")
                    Else
                        sw.WriteLine("Nombre de fichero GENERADO [{0}]", campoNombreFicheroGeneradoFI.Name)
                    End If

                    sw.WriteLine("Posición Inicio extracción [{0}] es la posición de la cadena [{1}] ", PI, TEXTO_COPIA_MAS_ABRE_PARENTESIS)
                    sw.WriteLine("Posición Final  extracción [{0}] es la posición de la cadena [{1}] ", PF, CIERRA_PARENTESIS)
                    sw.WriteLine("Posición Inicio extracción es posterior a la posición final de extracción [{0}>{1}]", PI, PF)
                    sw.WriteLine("Nombre de fichero GENERADO Extraño, NO puedo tratarlo")
                    sw.WriteLine("---")

                    sw.Flush()
                    MensajeError = sw.ToString
                End Using

                Dim ex As New FormatException(MensajeError)
                DispararError(ex, MensajeError)
            End If

            'Si llegó hasta aquí significa que es un número dentro del parentesis seguro NO
            'Preparo las variables de trabajo
            Dim numero As Integer = 1
            ' For "informe - copia (2)", " copia (" is at 9, so PI = 9 + 8 = 17 and PF = 18,
            ' giving "informe - copia (", "2" and ")".
            Dim posicion As String = nombreFicheroSinExtension.Substring(0, PI)
            Dim posicionFinal As String
            Dim posicionDentroParentesis As String = nombreFicheroSinExtension.Substring(PI, PF - PI)
            posicionFinal = nombreFicheroSinExtension.Substring(PF, nombreFicheroSinExtension.Length - PF)

            'Miro si es un valor real
            If Not (Integer.TryParse(posicionDentroParentesis, numero)) Then
                Dim MensajeError As String
                Using sw As New StringWriter
                    sw.WriteLine("---")
                    sw.WriteLine("C)")
                    sw.WriteLine("Nombre de fichero ORIGINAL [{0}]", campoNombreFicheroOriginalFI.Name)
                    sw.WriteLine("Nombre de fichero GENERADO [{0}]", campoNombreFicheroGeneradoFI?.Name)
                    sw.WriteLine("Formato numérico extraño ")
                    sw.WriteLine("No se ha podido convertir en un numero ")
                    sw.WriteLine("Por ejemplo hay una letra dentro del paréntesis")
                    sw.WriteLine("Nombre de fichero GENERADO Extraño, NO puedo tratarlo")
                    sw.WriteLine("---")
                    sw.Flush()
                    MensajeError = sw.ToString
                End Using

                Dim ex As New FormatException(MensajeError)
                DispararError(ex, MensajeError)
            End If

            'Hago el bucle para que salga del número 3 en adelante
            Do
                ' The first pass probes the parsed number again, for example (2), which is already
                ' known to exist. There is no upper limit: it counts until a free name appears.
                nombreFicheroSinExtension = String.Format("{0}{1}{2}", posicion, numero, posicionFinal)

                nombreFicheroTotal = String.Format("{0}{1}{2}",
                                                   ruta,
                                                   nombreFicheroSinExtension,
                                                   extension)
                myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
                myFileInfo.Refresh()
                'Incremento el numero en uno
                numero = numero + 1
            Loop While myFileInfo.Exists


            '************************************************************************
            'Si nombre no existe...se acabó...No hace falta mas comprobaciones
            '************************************************************************
            Me.campoNombreFicheroGeneradoFI = myFileInfo
            ' Only success paths reach here and set a valid result with the full path.
            Me.SetResultadoValidacion = New ValidationResult2026(True, $"Se ha generado el NOMBRE de fichero [{Me.campoNombreFicheroGeneradoFI.FullName}]")


        End Sub


#End Region

#Region "DISPOSE"


        ''' <summary>
        ''' Cleanup and the base Dispose run only for an explicit Dispose and only while IsDisposed
        ''' is False. A call with False does nothing here, not even the base call.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' RECUERDA Invocar al Dispose de la clase base en este (Me.Dispose(disposing))
            If Not IsDisposed Then
                If paramQuienMeLLama Then
                    'Directos
                    If Me.campoNombreFicheroOriginalFI IsNot Nothing Then Me.campoNombreFicheroOriginalFI = Nothing
                    If Me.campoNombreFicheroGeneradoFI IsNot Nothing Then Me.campoNombreFicheroGeneradoFI = Nothing

                    'Llamadas indirectas
                    'RECUERDA Invocar al Dispose de la clase base en este (Me.Dispose(disposing))
                    MyBase.Dispose(True) 'Libera los recursos de las clases madre de esta clase
                End If
            End If
        End Sub


#End Region

    End Class

End Namespace
