Namespace Util.Ficheros.Busquedas

   ''' <summary>
   ''' La clase que se utiliza para realizar la validación de la cadena de búsqueda
   ''' que han introducido por medio de un control texbox
   ''' </summary>
   Public Class DirectorioStringValidationRule : Implements IDisposable

      ''' <summary> El resultado de la validación </summary>
      ''' <remarks>
      ''' Es un campo de instancia, es decir, cada vez que se crea una instancia de la
      ''' clase <c>DirectorioStringValidationRule</c> se crea otra instancia que almacena el resultado de
      ''' la validación
      ''' </remarks>
      Private _ResultadoValidacion As ResultadoValidacionPersonalizada

      ''' <summary> ¿Es válido el resultado?</summary>
      Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
         Get
            ' Returns the same object that the most recent Validate call built. Before any
            ' Validate call, it holds the default instance created by the parameterless
            ' constructor. After Dispose it holds Nothing.
            Return _ResultadoValidacion
         End Get
      End Property
      ''' <summary>¿Es válido el resultado?</summary>
      Public ReadOnly Property IsValid As Boolean
         Get
            ' Reads through ResultadoValidacion, so after Dispose has cleared the stored result
            ' this raises NullReferenceException. Callers should read it only between a Validate
            ' call and disposal.
            Return ResultadoValidacion.IsValid
         End Get
      End Property

      ''' <summary>Contiene las opciones de búsqueda configuradas por el usuario del componente</summary>
      ''' <value>Tipo <c>OpcionesDeBusquedaVO</c> con las opciones que ha establecido el usuario </value>
      Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

      ''' <summary>Contiene la cadena de directorio que se va validar</summary>
      ''' <value>Tipo <c>String</c> que representa la cadena de directorio que se va validar </value>
      Public Property DirectorioQueSeAnalizaString As String

      ''' <summary>Representa el directorio que se ha validado que se puede utilizar para realizar 
      ''' el proceso de recuperación de ficheros o carpetas </summary>
      ''' <value>Tipo <c>DirectoryInfo</c> que representa el directorio sobre el que se van a buscar 
      ''' Ficheros o Carpetas </value>
      Public ReadOnly Property DirectorioQueSeAnalizaDI As System.IO.DirectoryInfo

      ''' <summary>
      ''' Every other constructor chains here, so the stored result is never Nothing before
      ''' disposal. OpcionesDeBusqueda and the path string stay unset until the caller assigns them
      ''' or uses another constructor.
      ''' </summary>
      Public Sub New()
         _ResultadoValidacion = New ResultadoValidacionPersonalizada()
      End Sub

      ''' <summary>
      ''' The options object passed in becomes owned by this validator, because Dispose calls
      ''' Dispose on it. A caller that shares one options instance between several validators must
      ''' not dispose any of them while the others still need it.
      ''' </summary>
      Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO, ByVal paramDirectorioQueSeAnalizaString As String)
         ' MyClass.New calls this class's own parameterless constructor, which creates the initial
         ' result object before the two properties are filled in.
         MyClass.New()
         OpcionesDeBusqueda = paramOpcionesBusqueda
         DirectorioQueSeAnalizaString = paramDirectorioQueSeAnalizaString
      End Sub

      Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO)
         ' Leaves the path as an empty string. A bare Validate() call on such an instance
         ' therefore stops at the blank-path check, until a path is given through Validate(String)
         ' or the property.
         MyClass.New(paramOpcionesBusqueda, String.Empty)
      End Sub

      ''' <summary>Crea un string con contenido que guardaremos en la propiedad <c>Content</c> de la clase
      ''' <c>ValidationResult</c> </summary>
      ''' <param name="paramIsValid">¿Es válida la cadena de búsqueda?</param>
      ''' <param name="paramNombreDirectorio"> Contiene la cadena de directorio que se va a validar </param>
      ''' <param name="paramTipoProblema">Si la cadena que queremos vvalidar no es válida, aquí debe ir el error</param>
      ''' <param name="paramDescripcionDelProblema"> El texto descriptivo del error</param>
      Private Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean _
                                                       , ByVal paramNombreDirectorio As String _
                                                       , ByVal paramTipoProblema As TipoProblemaValidacionE _
                                                       , ByVal paramDescripcionDelProblema As String) As String
         ' Builds one message line from fixed pieces separated by vertical bars. The StringWriter
         ' is disposed by Using once ToString has produced the text.
         Using mensajeSW As New System.IO.StringWriter()
            ' The {0,-5} format left-aligns the Boolean text in five characters. "True" becomes
            ' "True " and "False" fills the width exactly, so the bar after it always sits in the
            ' same column.
            mensajeSW.Write(" ** Ruta IsValid {0,-5} |", Convert.ToString(paramIsValid))
            ' When a problem kind is given, it replaces the directory name, so the name is written
            ' only for TipoProblemaValidacionE.None. Every caller that passes the method name also
            ' passes a non-None kind, so that name never reaches the text. Example: False,
            ' "C:\Datos", DirectoryEmpty, "ERROR - El directorio esta vacío" yields " ** Ruta
            ' IsValid False | DirectoryEmpty | ERROR - El directorio esta vacío  ".
            If paramTipoProblema <> TipoProblemaValidacionE.None Then
               mensajeSW.Write(" {0} |", paramTipoProblema.ToString)
            Else
               If Not String.IsNullOrWhiteSpace(paramNombreDirectorio) Then
                  mensajeSW.Write(" {0} |", paramNombreDirectorio)
               End If
            End If
            ' A Nothing or blank description is left out entirely. The success call in Validate
            ' passes Nothing, which gives " ** Ruta IsValid True  | C:\Datos | " for a valid
            ' "C:\Datos".
            If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
               mensajeSW.Write(" {0} ", paramDescripcionDelProblema)
            End If
            ' Every composed line ends with this trailing space, whatever branch was taken above.
            mensajeSW.Write(" ")
            mensajeSW.Flush()
            Return mensajeSW.ToString()
         End Using
      End Function

      ''' <summary>Realiza la validación de una cadena o de un objeto <c>DirectoryInfo</c> en función de las opciones utilizadas 
      ''' para realizar la búsqueda de ficheros o carpetas </summary>
      ''' <param name="paramNombreDirectorioString">Contiene la una cadena con información con un nombre de directorio </param>
      ''' <remarks>Cuando el control utiliza <c>Binding</c> aunque nosotros no lo usamos, nos llega una cadena vacía, no un 
      ''' valor nulo</remarks>
      Public Function Validate(ByVal paramNombreDirectorioString As String) As ResultadoValidacionPersonalizada
         ' The argument is stored in the property rather than passed on, so a later parameterless
         ' Validate() re-checks the same path. Reading DirectorioQueSeAnalizaString afterwards
         ' also shows the last value checked.
         DirectorioQueSeAnalizaString = paramNombreDirectorioString
         Return Validate()
      End Function

      ''' <summary>Realiza la validación de una cadena o de un objeto <c>DirectoryInfo</c> en función de las opciones utilizadas 
      ''' para realizar la búsqueda de ficheros o carpetas </summary>
      ''' <param name="paramNombreDirectorioFileInfo">Contiene la una cadena con información con un nombre de directorio </param>
      ''' <remarks>Cuando el control utiliza <c>Binding</c> aunque nosotros no lo usamos, nos llega una cadena vacía, no un 
      ''' valor nulo</remarks>
      Public Function Validate(ByVal paramNombreDirectorioFileInfo As System.IO.DirectoryInfo) As ResultadoValidacionPersonalizada
         ' FullName is read before any check, so a Nothing argument raises NullReferenceException
         ' here instead of producing an invalid result. The full path, not the name as typed, is
         ' what gets validated and written into the messages.
         Return Validate(paramNombreDirectorioFileInfo.FullName)
      End Function

      ''' <summary>Realiza la validación de una cadena o de un objeto <c>DirectoryInfo</c> en función de las opciones utilizadas 
      ''' para realizar la búsqueda de ficheros o carpetas </summary>
      ''' <returns>Contiene los miembros que nos indican si la cadena es válida y los errores obtenidos. Además 
      ''' guarda el tipo <see cref="TipoProblemaValidacionE"/> que nos indica de que tipo es el problema si en el análisis
      ''' se ha producido una excepción o problema que hace que la cadena de fichero no sea válida>
      ''' </returns>
      ''' <remarks>Cuando el control utiliza <c>Binding</c> aunque nosotros no lo usamos, nos llega una cadena vacía, no un 
      ''' valor nulo</remarks>
      Public Function Validate() As ResultadoValidacionPersonalizada
         ' Replaces the previous result at the start, so an early Return never hands back the
         ' outcome of an earlier call.
         _ResultadoValidacion = New ResultadoValidacionPersonalizada()
         ' Inicialmente no ha problemas, cambiarán cuando se detecten
         Dim ResultadoIsValidValue As Boolean = True
         ' Each later check overwrites this kind, so when several conditions apply, the result
         ' reports the last one matched. On a valid outcome it is forced back to None further
         ' down. Any observations then survive only in the message text.
         Dim tipoAnomaliaEncontrada As TipoProblemaValidacionE = TipoProblemaValidacionE.None
         ' This holds one composed line at a time inside the checks. In the Finally block it is
         ' reused to hold all lines joined together.
         Dim mensajeRetornoValidacion As String = String.Empty

         ' Lista con los mensajes que se van a mostrar como resultado de la validación
         Dim listaMensajesAMostrar As New List(Of String)

         ' Verificar que el valor pasado no sea nulo o una cadena vacía o en blanco
         ' la propiedad ShowClearButton del textBox es la única manera de poner a 
         ' vacío la cadena desde el textBox, pero no utilizamos esta técnica porque
         ' todavía esta en desarrollo.
         If String.IsNullOrWhiteSpace(DirectorioQueSeAnalizaString) Then
            ' The blank-path test comes before the options test. A blank path with Nothing options
            ' therefore reports ArgumentException, not ArgumentNullException.
            ResultadoIsValidValue = False
            tipoAnomaliaEncontrada = TipoProblemaValidacionE.ArgumentException
            ' The current method name goes in as the directory argument.
            ' ComponerMensajeParaErrorContent drops it because the kind is not None, so the line
            ' shows only the validity flag, the kind and the description.
            mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                     , System.Reflection.MethodInfo.GetCurrentMethod().Name _
                                                                     , tipoAnomaliaEncontrada _
                                                                     , "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
            ' This early return skips the Try block entirely. The result carries a single message
            ' line, and DirectorioQueSeAnalizaDI keeps whatever an earlier successful call stored.
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(ResultadoIsValidValue, tipoAnomaliaEncontrada, mensajeRetornoValidacion)
            Return _ResultadoValidacion
         ElseIf OpcionesDeBusqueda Is Nothing Then

            ' Each option flag is read from OpcionesDeBusqueda inside the Try. Without this guard,
            ' every check below would raise NullReferenceException, which would land in the
            ' generic Exception catch.
            ResultadoIsValidValue = False
            tipoAnomaliaEncontrada = TipoProblemaValidacionE.ArgumentNullException
            mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                     , System.Reflection.MethodInfo.GetCurrentMethod().Name _
                                                                     , tipoAnomaliaEncontrada _
                                                                     , "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
            ' As with the blank-path branch, only one message line is stored, and no file-system
            ' access has happened yet.
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(ResultadoIsValidValue, tipoAnomaliaEncontrada, mensajeRetornoValidacion)
            Return _ResultadoValidacion

         Else
            Try
               ' Constructing DirectoryInfo only parses the path. Disk access starts with Exists
               ' and the listing calls below, and those are what raise most of the exceptions
               ' caught at the end of this block.
               Dim directorioQueSeAnaliza As New System.IO.DirectoryInfo(DirectorioQueSeAnalizaString)

               ' Es un directorio que no existe ¿esto lo permitimos?
               If directorioQueSeAnaliza.Exists = False Then
                  ' The kind is recorded even when missing folders are allowed. In that case the
                  ' text gets an OBSERVACION line marked True, and the flag is left unchanged.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectoryNotFoundException
                  If OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False Then
                     ResultadoIsValidValue = False
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "ERROR - El directorio no existe en el disco")
                     ' After this line, the GoTo leaves the Try block. VB still runs the Finally
                     ' block first, so the stored result is built from this single message before
                     ' control reaches the label and returns it.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     ' Ya sabemos que está mal, y no continuamos con mas verificaciones
                     GoTo Bucles_Sin_FIFO_Me_quedo_Loco
                  Else
                     ' Para avisar que no lo encuentra la OPCION no esta permitida que para avisar que no lo encuentra
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "OBSERVACION - Se permiten nombres de directorio que no existen en disco, pero este directorio no existe en el disco")
                     ' Missing folders are allowed here, so only a note is added and the remaining
                     ' checks, which need the folder on disk, are skipped.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  End If
               End If

               ' Verificar si es un directorio vacío, luego en función de que esté o no permitido 
               ' para analizar vamos establecer si continuamos o no con la exploración
               If directorioQueSeAnaliza.Exists AndAlso directorioQueSeAnaliza.GetDirectories().Count = 0 AndAlso directorioQueSeAnaliza.GetFiles().Count = 0 Then
                  ' A folder counts as empty only when both listings return zero entries. Each
                  ' call reads the whole listing of the folder just to count it. A folder that
                  ' cannot be listed raises UnauthorizedAccessException, which is caught below.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectoryEmpty
                  If OpcionesDeBusqueda.PermitirDirectoriosVacios = False Then
                     ResultadoIsValidValue = False
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "ERROR - El directorio esta vacío")
                     ' Unlike a missing folder, a disallowed empty folder does not stop the
                     ' checks. The attribute tests still run and can add further lines to the same
                     ' message.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  Else
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "OBSERVACION - Se permiten directorios vacíos, pero este directorio esta vacío")
                     ' Empty folders are allowed, so only a note marked True is added and the flag
                     ' stays as it was.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  End If
               End If

               ' El directorio se puede explorar en función de que tenga o no el atributo ReadOnly
               If directorioQueSeAnaliza.Exists AndAlso (directorioQueSeAnaliza.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                  ' The test masks Attributes with ReadOnly, so the flag is detected whatever
                  ' other attribute bits are set alongside it.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectoryReadOnly
                  If OpcionesDeBusqueda.PermitirDirectoriosReadOnly = False Then
                     ResultadoIsValidValue = False
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "ERROR - El directorio es ReadOnly")
                     ' A read-only folder that is not allowed marks the result invalid, but the
                     ' checks continue, so the message can list more than one problem.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  Else
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                               , DirectorioQueSeAnalizaString _
                                                                               , tipoAnomaliaEncontrada _
                                                                               , "OBSERVACION - Se permiten usar directorios ReadOnly, pero el directorio es ReadOnly")
                     ' Read-only folders are allowed, so only a note marked True is recorded and
                     ' the validity flag is not touched.
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  End If
               End If

               ' El directorio se puede explorar en función de que tenga o no el atributo Hidden
               ' Los directorio que son raíz de una unidad o un directorio del sistema puede tener o el atributo ReadOnly,
               ' o Hidden + System
               Dim esHidden_y_System As Boolean = False
               ' Hidden folders split two ways. Hidden plus System is handled as a possible drive
               ' root, while Hidden alone is governed by PermitirDirectoriosOcultos.
               If directorioQueSeAnaliza.Exists AndAlso (directorioQueSeAnaliza.Attributes And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden Then

                  ' DirectorySystem is set first and is kept only when the System bit is also
                  ' present. Otherwise it is replaced by DirectoryHidden in the Else branch.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectorySystem

                  ' Hidden and System together mark the folders that the System-only check below
                  ' would also catch. That check is skipped in this case through
                  ' esHidden_y_System.
                  If (directorioQueSeAnaliza.Attributes And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then

                     ' Setting this flag keeps the later System-only check from judging the same
                     ' folder a second time and adding a duplicate line.
                     esHidden_y_System = True
                     ' Está permitidos los directorios que son raíz de una unidad
                     Dim unidad As New System.IO.DriveInfo(DirectorioQueSeAnalizaString)
                     ' The path counts as a drive root only when it equals the drive name,
                     ' ignoring case. DriveInfo names a root like "C:\", so "c:\" matches while
                     ' "C:" or "C:\Datos" does not. A path that DriveInfo cannot map to a drive
                     ' raises ArgumentException, caught below.
                     If OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso
                            String.Equals(unidad.Name.ToUpper, DirectorioQueSeAnalizaString.ToUpper) Then
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                                 , DirectorioQueSeAnalizaString _
                                                                                 , tipoAnomaliaEncontrada _
                                                                                 , "Se permite la exploración de directorio raíz de unidades (Hidden + System)")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     Else
                        ' A Hidden plus System folder that is not an allowed drive root is always
                        ' rejected, whatever PermitirDirectoriosOcultos says.
                        ResultadoIsValidValue = False
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                                 , DirectorioQueSeAnalizaString _
                                                                                 , tipoAnomaliaEncontrada _
                                                                                 , "No se permite la exploración de directorios de sistema ")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     End If
                     ' Pasamos todas las propiedades System + Hidden como propiedad Hidden
#Disable Warning IDE0055 ' El formato general no cumple las reglas
                  Else
                     ' The folder is Hidden but not System, so only the option for hidden folders
                     ' decides the outcome.
                     tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectoryHidden
                     If OpcionesDeBusqueda.PermitirDirectoriosOcultos = False Then
                        ResultadoIsValidValue = False
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                                 , DirectorioQueSeAnalizaString _
                                                                                 , tipoAnomaliaEncontrada _
                                                                                 , "ERROR - El directorio es oculto (Hidden)")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     Else
                        ' Hidden folders are allowed in this branch. It records an OBSERVACION
                        ' line marked True and leaves the flag as it was.
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                                , DirectorioQueSeAnalizaString _
                                                                                , tipoAnomaliaEncontrada _
                                                                                , "OBSERVACION - Se permiten directorios ocultos, y El directorio es oculto (Hidden)")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     End If
                  End If
#Enable Warning IDE0055 ' El formato general no cumple las reglas
               End If

               ' El directorio se puede explorar en función de que tenga o no el atributo System
               ' Los directorio que son raíz de una unidad o un directorio del sistema puede tener o el atributo ReadOnly,
               ' o Hidden + System
               If esHidden_y_System = False AndAlso directorioQueSeAnaliza.Exists AndAlso (directorioQueSeAnaliza.Attributes And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then
                  ' This is reached only for folders with the System bit and without the Hidden
                  ' bit, because the Hidden plus System case already set esHidden_y_System.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.DirectorySystem
                  ' When drive roots are not allowed, every System folder is rejected. When they
                  ' are allowed, only the exact drive root passes.
                  If OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades Then
                     ' Está permitidos los directorios que son raíz de una unidad
                     Dim unidad As New System.IO.DriveInfo(DirectorioQueSeAnalizaString)
                     ' The comparison is the same case-insensitive drive-name test used in the
                     ' Hidden plus System branch.
                     If String.Equals(unidad.Name.ToUpper, DirectorioQueSeAnalizaString.ToUpper) Then
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(True _
                                                                                 , DirectorioQueSeAnalizaString _
                                                                                 , tipoAnomaliaEncontrada _
                                                                                 , "Se permite la exploración de directorio raíz de unidades")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     Else
                        ' A System folder that is not the drive root is rejected even when drive
                        ' roots are allowed.
                        ResultadoIsValidValue = False
                        mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                                 , DirectorioQueSeAnalizaString _
                                                                                 , tipoAnomaliaEncontrada _
                                                                                 , "No se permite la exploración de directorio raíz de unidades" _
                                                                                 & " ERROR - El directorio es oculto (Hidden)")
                        listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                     End If
                  Else
                     ' Drive roots are not allowed, so any System folder fails here without the
                     ' DriveInfo lookup.
                     ResultadoIsValidValue = False
                     mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                              , DirectorioQueSeAnalizaString _
                                                                              , tipoAnomaliaEncontrada _
                                                                              , "No se permite la exploración de directorio de sistema")
                     listaMensajesAMostrar.Add(mensajeRetornoValidacion)
                  End If
               End If

               ' The flag at this point is whatever the last check that wrote it left.
               ' DirectorioQueSeAnalizaDI is replaced only on success, so after a failed call it
               ' still holds the directory from the last successful one.
               If ResultadoIsValidValue Then
                  ' si llegamos aquí es que el FileName es válido y el programa está en condiciones de poder
                  ' formar el repositorio para hacer la exploración
                  _DirectorioQueSeAnalizaDI = directorioQueSeAnaliza

                  ' A valid result always reports None, discarding any observation kind set above.
                  ' The closing line then prints the directory path, because the kind is None.
                  tipoAnomaliaEncontrada = TipoProblemaValidacionE.None
                  mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                           , DirectorioQueSeAnalizaString _
                                                                           , tipoAnomaliaEncontrada _
                                                                           , Nothing)
                  ' On success this closing line comes after any OBSERVACION lines, so it is the
                  ' last line of the joined message.
                  listaMensajesAMostrar.Add(mensajeRetornoValidacion)
               End If

               ' Vaya por Dios, un control de excepciones solo para un path
            Catch ex As ArgumentNullException
               ' ArgumentNullException derives from ArgumentException, so this catch must stay
               ' before the next one or it would never be reached.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.ArgumentNullException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , System.Reflection.MethodInfo.GetCurrentMethod().Name _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "ERROR - La cadena de entrada tiene un valor [Nothing]")
               ' Each catch adds one line after any lines collected before the exception. The
               ' message can therefore mix earlier observations with the error.
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As ArgumentException
               ' This also receives the ArgumentException that DriveInfo raises for a path it
               ' cannot turn into a drive.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.ArgumentException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , System.Reflection.MethodInfo.GetCurrentMethod().Name _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "ERROR - La cadena de entrada tiene un valor [Empty] o [WhiteSpace]")
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As UnauthorizedAccessException
               ' Raised when a folder cannot be listed or its attributes cannot be read because of
               ' access rights. The exception text is appended after the fixed description.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.UnauthorizedAccessException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "Acceso a FileName denegado " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As Security.SecurityException
               ' Security.SecurityException is reported with its own kind so callers can tell it
               ' apart from an access-rights failure.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.SecurityException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "El llamador no dispone del permiso requerido " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As IO.PathTooLongException
               ' PathTooLongException derives from IOException, so it must be caught before the
               ' IOException clause below.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.PathTooLongException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "Ruta demasiado larga " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As IO.IOException
               ' This catches every IOException not handled above, including
               ' DirectoryNotFoundException, which also derives from it.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.IOException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "Error no determinado de entrada / salida " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As NotSupportedException
               ' NotSupportedException gets its own kind,
               ' TipoProblemaValidacionE.NotSupportedException, with the exception text appended.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.NotSupportedException
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "FileName con cráteres extraños " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Catch ex As Exception
               ' This is the last catch, so any exception type not listed above is reported with
               ' the generic kind.
               ResultadoIsValidValue = False
               tipoAnomaliaEncontrada = TipoProblemaValidacionE.Exception
               mensajeRetornoValidacion = ComponerMensajeParaErrorContent(ResultadoIsValidValue _
                                                                        , DirectorioQueSeAnalizaString _
                                                                        , tipoAnomaliaEncontrada _
                                                                        , "Error indeterminado " & ex.Message)
               listaMensajesAMostrar.Add(mensajeRetornoValidacion)

            Finally
               ' Un StringWriter para formar el mensaje de error
               Dim contador As Integer
               ' The counter puts a line break before every line except the first. Two lines A and
               ' B become "A", a newline, then "B", with no break at the start or end.
               contador = 0
               Using mensajeSW As New System.IO.StringWriter()
                  For Each linea In listaMensajesAMostrar
                     contador += 1
                     If contador > 1 Then
                        mensajeSW.WriteLine()
                     End If
                     mensajeSW.Write(linea)
                  Next
                  mensajeSW.Flush()
                  mensajeRetornoValidacion = mensajeSW.ToString()
               End Using
               ' If the joined text ends with Environment.NewLine, the final two characters are
               ' removed. That is the carriage return and line feed pair used on Windows.
               If mensajeRetornoValidacion.EndsWith(Environment.NewLine) Then
                  mensajeRetornoValidacion = (mensajeRetornoValidacion.Remove(mensajeRetornoValidacion.Length - 2))
               End If
               ' Finally runs on every exit from the Try block, including exceptions and the GoTo.
               ' Every path past the two early returns therefore ends with a freshly built result
               ' holding the flag, the last kind and all lines joined.
               _ResultadoValidacion = New ResultadoValidacionPersonalizada(ResultadoIsValidValue, tipoAnomaliaEncontrada, mensajeRetornoValidacion)

            End Try
         End If

' Reached either by falling out of the If block or by the GoTo for a disallowed missing folder.
' Both ways arrive after the Finally block has stored the result.
Bucles_Sin_FIFO_Me_quedo_Loco:

         Return _ResultadoValidacion
      End Function


#Region "IDisposable Support"
      ''' <summary>
      ''' Set once by Dispose(Boolean) and never cleared, so repeated Dispose calls do nothing after
      ''' the first.
      ''' </summary>
      Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

      Public ReadOnly Property IsDisposed As Boolean
         Get
            ' Lets callers check this before reading IsValid, which fails once disposal has
            ' cleared the stored result.
            Return campoDisposedValue
         End Get
      End Property

      ' IDisposable
      Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
         ' The guard runs the cleanup only once. The flag is set before any cleanup, so a second
         ' call returns at once.
         If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
               If ResultadoValidacion IsNot Nothing Then
                  _ResultadoValidacion = Nothing
               End If
               If OpcionesDeBusqueda IsNot Nothing Then
                  ' The options object is disposed here, not merely released, so it must not be
                  ' used by anyone else after this validator is disposed.
                  OpcionesDeBusqueda.Dispose()
                  OpcionesDeBusqueda = Nothing
               End If
               If DirectorioQueSeAnalizaDI IsNot Nothing Then
                  _DirectorioQueSeAnalizaDI = Nothing
               End If
            End If
            ' This runs whether or not the call came from Dispose(), since clearing a string
            ' reference needs no managed cleanup.
            DirectorioQueSeAnalizaString = Nothing
         End If
      End Sub

      ' Visual Basic agregó este código para implementar correctamente el modelo descartable.
      Public Sub Dispose() Implements IDisposable.Dispose
         ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
         Dispose(True)
         ' Tells the garbage collector not to call a finalizer for this instance, because
         ' Dispose(True) has already done the cleanup.
         GC.SuppressFinalize(Me)
      End Sub
#End Region

   End Class

End Namespace
