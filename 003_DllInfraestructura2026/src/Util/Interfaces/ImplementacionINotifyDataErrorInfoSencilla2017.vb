' Holds one validation error for an object and exposes it through INotifyDataErrorInfo, so a WPF
' binding with ValidatesOnNotifyDataErrors can show it. Five stored values (key, multiline text,
' short line, event-log entry type and valid flag) have non-public setters and change only through
' the constructors, ErrorAdd, Reset and Dispose. ErrorAdd compares each incoming value with the
' stored one and raises ErrorsChanged once if any of them differ. FabricaTextoErrores turns a
' KeyMensajesErrorE value plus product, file and exception data into a filled instance: it builds
' the multiline report, gets a one-line summary from ComponerTextoLineaCortaError, and stores both
' through ErrorAdd. HasErrors and HasWarning are worked out from the stored key and entry type,
' not from IsValid.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Windows.Interop

Namespace Util.Interfaces
  ''' <summary>
  ''' La clase en donde se implementan los métodos, funciones y propiedades de la Interface
  ''' </summary>
  Public Class ImplementacionINotifyDataErrorInfoSencilla2017
    Implements System.IDisposable
    Implements System.ComponentModel.INotifyDataErrorInfo

#Region "Implementacion de la Interface INotifyDataErrorInfo"
    ''' <summary>
    ''' Raised only by ErrorAdd, and only when at least one stored value actually changed; the event
    ''' argument carries the new error key as the property name.
    ''' </summary>
    Public Event ErrorsChanged(pSender As System.Object, e As System.ComponentModel.DataErrorsChangedEventArgs) _
                     Implements System.ComponentModel.INotifyDataErrorInfo.ErrorsChanged


    ''' <summary>
    ''' Error key that HasErrors inspects; FabricaTextoErrores stores the enum member name here, so
    ''' KeyMensajesErrorE.None becomes the text "None".
    ''' </summary>
    Private campoErrorClave As String = String.Empty
    ''' <summary>
    ''' La clave que indica el tipo de error
    ''' </summary>
    Public Property ErrorClave As String
      Get
        Return Me.campoErrorClave
      End Get
      Private Set(value As String)
        Me.campoErrorClave = value
      End Set
    End Property

    ''' <summary>
    ''' Full report text; GetErrors returns it as its only element, so whatever is stored here is
    ''' what the bound view displays.
    ''' </summary>
    Private campoErrorDescripcionMultilinea As String = String.Empty
    ''' <summary>
    ''' La descripción Multilinea del Error
    ''' </summary>
    Public Property ErrorDescripcionMultilinea As String
      Get
        Return Me.campoErrorDescripcionMultilinea
      End Get
      Private Set(value As String)
        Me.campoErrorDescripcionMultilinea = value
      End Set
    End Property


    ''' <summary>
    ''' One-line summary, normally produced by ComponerTextoLineaCortaError, kept apart from the
    ''' multiline report.
    ''' </summary>
    Private campoErrorDescripcionCorta As String = String.Empty
    ''' <summary>
    ''' La descripción (Corta) Del mensaje de error
    ''' </summary>
    Public Property ErrorDescripcionCorta As String
      Get
        Return Me.campoErrorDescripcionCorta
      End Get
      Private Set(value As String)
        Me.campoErrorDescripcionCorta = value
      End Set
    End Property

    ''' <summary>
    ''' Severity that HasWarning reads; starts as Information, which is also the value Reset
    ''' restores.
    ''' </summary>
    Private campoEventLogEntryType As EventLogEntryType = EventLogEntryType.Information
    ''' <summary>
    ''' <see cref="EventLogEntryType"/>
    ''' </summary>
    Public Property EventLogEntryType As EventLogEntryType
      Get
        Return Me.campoEventLogEntryType
      End Get
      Private Set(value As EventLogEntryType)
        Me.campoEventLogEntryType = value
      End Set
    End Property


    ''' <summary>
    ''' Has a protected setter, unlike the other stored values, so derived classes can change it
    ''' without going through ErrorAdd and without raising ErrorsChanged.
    ''' </summary>
    Private campoIsValid As Boolean = False
    ''' <summary>
    ''' Indica si es TRUE si la propiedad se ha podido Convertir al Tipo Especificado
    ''' </summary>
    Public Property IsValid As Boolean
      Get
        Return Me.campoIsValid
      End Get
      Protected Set(value As Boolean)
        Me.campoIsValid = value
      End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its initializer: empty strings, Information and not valid, which is
    ''' the same state Reset produces.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' En vez de utilizar los parámetros, uso la Clase "ImplementacionINotifyDataErrorInfoSencilla2017"
    ''' </summary>
    ''' <param name="paramDatosBaseParaINotifyDataErrorInfo">Datos nuevos</param>
    Public Sub New(paramDatosBaseParaINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017)
      ' Copies the five values straight into the private fields, so no ErrorsChanged is raised;
      ' the argument must not be Nothing because its members are read without a check.
      Me.ErrorClave = paramDatosBaseParaINotifyDataErrorInfo.ErrorClave
      Me.ErrorDescripcionMultilinea = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionMultilinea
      Me.ErrorDescripcionCorta = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionCorta
      Me.EventLogEntryType = paramDatosBaseParaINotifyDataErrorInfo.EventLogEntryType
      Me.IsValid = paramDatosBaseParaINotifyDataErrorInfo.IsValid
    End Sub

    ''' <summary>
    ''' Sets all five values at once and treats them as one change: several differing values still
    ''' produce a single ErrorsChanged notification.
    ''' </summary>
    Public Sub ErrorAdd(paramEventLogEntryType As EventLogEntryType,
                        paramClaveError As String,
                        paramDescripcionMultilineaDelError As String,
                        paramDescripcionCortaDelError As String,
                        paramIsValid As Boolean)

      ' Becomes True as soon as any comparison below finds a difference; it decides whether the
      ' event fires at the end.
      Dim solicitarEvento As Boolean = False

      ' Each block assigns only when the value differs, so calling twice with identical arguments
      ' raises the event on the first call only. String comparison uses VB equality, which treats
      ' Nothing and an empty string as equal.
      If Me.EventLogEntryType <> paramEventLogEntryType Then
        Me.EventLogEntryType = paramEventLogEntryType
        solicitarEvento = True
      End If

      If Me.ErrorClave <> paramClaveError Then
        Me.ErrorClave = paramClaveError
        solicitarEvento = True
      End If

      If Me.ErrorDescripcionMultilinea <> paramDescripcionMultilineaDelError Then
        Me.ErrorDescripcionMultilinea = paramDescripcionMultilineaDelError
        solicitarEvento = True
      End If

      If Me.ErrorDescripcionCorta <> paramDescripcionCortaDelError Then
        Me.ErrorDescripcionCorta = paramDescripcionCortaDelError
        solicitarEvento = True
      End If

      ' IsValid takes part in the change check too, so switching only the valid flag is enough to
      ' notify listeners.
      If Me.IsValid <> paramIsValid Then
        Me.IsValid = paramIsValid
        solicitarEvento = True
      End If

      ' The event is raised after all fields are updated, so a handler that reads the properties
      ' sees the new, consistent state.
      If (solicitarEvento = True) Then
        RaiseEvent ErrorsChanged(Me,
                                 New System.ComponentModel.DataErrorsChangedEventArgs(paramClaveError))

      End If  ' Hay que propagar el Error

    End Sub

    ''' <summary>
    ''' En vez de utilizar los parámetros, uso la Clase "ImplementacionINotifyDataErrorInfoSencilla2017"
    ''' </summary>
    ''' <param name="paramDatosBaseParaINotifyDataErrorInfo">Datos nuevos</param>
    Public Sub ErrorAdd(
      paramDatosBaseParaINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017)

      ' Forwards the other instance's five values, so the change check and event rules above apply
      ' unchanged; the argument must not be Nothing.
      ErrorAdd(paramDatosBaseParaINotifyDataErrorInfo.EventLogEntryType,
               paramDatosBaseParaINotifyDataErrorInfo.ErrorClave,
               paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionMultilinea,
               paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionCorta,
               paramDatosBaseParaINotifyDataErrorInfo.IsValid)

    End Sub

    ''' <summary>
    ''' Restores the constructor defaults by writing through the private setters, which does not
    ''' raise ErrorsChanged; a bound view is not told about the reset.
    ''' </summary>
    Public Sub Reset()
      Me.ErrorClave = String.Empty
      Me.ErrorDescripcionMultilinea = String.Empty
      Me.ErrorDescripcionCorta = String.Empty
      Me.EventLogEntryType = EventLogEntryType.Information
      Me.IsValid = False
    End Sub


    ''' <summary>
    ''' Decides from the key only: Nothing, empty, whitespace or the exact text "None" count as no
    ''' error. For example, FabricaTextoErrores with FileAttributesReadOnly stores IsValid = True
    ''' but key "FileAttributesReadOnly", so HasErrors is still True.
    ''' </summary>
    Public ReadOnly Property HasErrors As Boolean Implements System.ComponentModel.INotifyDataErrorInfo.HasErrors
      Get
        ' La funcion  Return Not IsValid  es más correcta , pero aquí la estoy usando de otra manera 
        If (String.IsNullOrWhiteSpace(Me.ErrorClave)) OrElse ((Me.ErrorClave = "None")) Then
          Return False ' no hay error
        Else
          Return True  ' Hay ERROR
        End If
      End Get
    End Property

    ''' <summary>
    ''' True only for the Warning entry type; Error and Information both give False, so errors and
    ''' warnings have to be checked separately.
    ''' </summary>
    Public ReadOnly Property HasWarning As Boolean
      Get
        If (Me.EventLogEntryType = EventLogEntryType.Warning) Then
          Return True
        Else
          Return False
        End If
      End Get
    End Property


    ''' <summary>
    ''' Coloca esto en el XAML del Enlace
    ''' <code>ValidatesOnNotifyDataErrors=True</code>
    ''' </summary>
    ''' <param name="paramPropertyName">El valor sera null (nothing) para todas las propiedades</param>
    ''' <returns>Un objeto IEnumerable de errores para la propiedad  o  para todas las propiedades(Entity - level errors) si el valor del parámetro paramPropertyName == null</returns>
    Public Function GetErrors(paramPropertyName As String) As System.Collections.IEnumerable Implements System.ComponentModel.INotifyDataErrorInfo.GetErrors
      ' The property name is not looked at, so every property, and the entity-level request with
      ' Nothing, gets the same list: empty when there is no report, otherwise the single multiline
      ' text.
      If String.IsNullOrEmpty(Me.ErrorDescripcionMultilinea) Then
        Return New String() {}
      End If
      Return New String() {Me.ErrorDescripcionMultilinea}
    End Function

    ''' <summary>
    ''' La fabrica de objetos de tipo <see cref="ImplementacionINotifyDataErrorInfoSencilla2017">ImplementacionINotifyDataErrorInfoSencilla2017</see>
    ''' </summary>
    Public Shared Function FabricaTextoErrores(
                                       paramProductName As String,
                                       paramProductVersion As String,
                                       paramDescripcion As String,
                                       paramClaveDelError As KeyMensajesErrorE,
                                       paramFileInfo As FileInfo,
                                       paramExcepcion As System.Exception) As ImplementacionINotifyDataErrorInfoSencilla2017

      ' All working values are set to neutral defaults below before the Select Case, so an enum
      ' value that matches no Case leaves an empty description, Information and not valid.
      Dim textoSeparador As String
      Dim claveTextoError As String
      Dim descripcionCortaError As String
      Dim tipoEntradaLog As EventLogEntryType
      Dim isValidEsValido As Boolean
      Dim objImplementacionINotifyDataErrorInfoSencilla2017 As ImplementacionINotifyDataErrorInfoSencilla2017

      ' Product name, version and description must be non-blank; a blank one throws
      ' ArgumentException before any text is built. The file and exception parameters may be
      ' Nothing.
      If (String.IsNullOrWhiteSpace(paramProductName)) Then
        Throw New System.ArgumentException("Problemas con el valor del parámetro [paramProductName]")
      End If

      If (String.IsNullOrWhiteSpace(paramProductVersion)) Then
        Throw New System.ArgumentException("Problemas con el valor del parámetro [paramProductVersion]")
      End If

      If (String.IsNullOrWhiteSpace(paramDescripcion)) Then
        Throw New System.ArgumentException("Problemas con el valor del parámetro [paramDescripcion]")
      End If

      ' A line of 35 hyphens that opens the report, separating it from any earlier output.
      textoSeparador = New String("-", 35)
      claveTextoError = String.Empty
      descripcionCortaError = String.Empty
      tipoEntradaLog = EventLogEntryType.Information
      isValidEsValido = False
      objImplementacionINotifyDataErrorInfoSencilla2017 = Nothing

      ' The report is built in memory; the writer's text must be read before the end of Using,
      ' which is why ErrorAdd is called inside this block.
      Using strWriteResult As New StringWriter

        strWriteResult.WriteLine(textoSeparador)
        strWriteResult.WriteLine("Clase [{0}] - [{1}]", paramProductName, paramProductVersion)
        strWriteResult.WriteLine(paramDescripcion)
        strWriteResult.WriteLine("Error [{0}] ", paramClaveDelError.ToString)

        ' The file name line is written only when a FileInfo is given; only Name is used, not the
        ' full path.
        If (Not paramFileInfo Is Nothing) Then
          strWriteResult.WriteLine("Nombre del fichero [{0}]", paramFileInfo.Name)
        End If

        ' Each case writes its explanatory lines and sets the short description, entry type and
        ' valid flag. Only None and FileAttributesReadOnly end as valid; ArgumentException,
        ' FormatException, FileNotFound, DirectoryNotFound, FileVacioWarning, FileAttributesSystem
        ' and FileAttributesHidden are warnings; the remaining cases are errors.
        Select Case paramClaveDelError

          ' The success case still produces a full report and a short line, so callers can log a
          ' positive result the same way as a failure.
          Case KeyMensajesErrorE.None
            strWriteResult.WriteLine("No hay problemas")
            claveTextoError = "No hay problemas"
            tipoEntradaLog = EventLogEntryType.Information
            isValidEsValido = True

          Case KeyMensajesErrorE.CadenaFileStringNullEmptyWhiteSpace
            strWriteResult.WriteLine("La función recibe una CADENA como nombre de fichero")
            strWriteResult.WriteLine("Problema, La cadena tiene un valor [Nothing], [Empty] o [WhiteSpace]")
            claveTextoError = "La cadena recibida como nombre de fichero tiene un valor [Nothing], [Empty] o [WhiteSpace]"
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.ArgumentNullException
            strWriteResult.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
            claveTextoError = " El objeto fileinfoEntrada tiene un valor [Nothing] "
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.ArgumentException
            strWriteResult.WriteLine("La cadena de entrada tiene un valor [empty] o [WhiteSpace] ")
            strWriteResult.WriteLine("El nombre de archivo está vacío, solo contiene espacios en blanco o incluye caracteres no válidos ")
            claveTextoError = "La cadena de entrada tiene un valor [empty] o [WhiteSpace] "
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.FileNotFoundException
            strWriteResult.WriteLine("El fichero  NO EXISTE en el disco")
            claveTextoError = "El fichero  NO EXISTE en el disco."
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.DirectoryNotFoundException
            strWriteResult.WriteLine("El directorio  NO EXISTE en el disco")
            claveTextoError = "El directorio  NO EXISTE en el disco."
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.FileVacioWarning
            strWriteResult.WriteLine("El fichero SI que existe en el disco, pero esta vacío")
            claveTextoError = "El fichero SI que existe en el disco, pero esta vacío"
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.FileAttributesSystem
            strWriteResult.WriteLine("Es un fichero de SISTEMA")
            claveTextoError = "Es un fichero de SISTEMA."
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.FileAttributesHidden
            strWriteResult.WriteLine("Es un fichero de OCULTO (Hidden)")
            claveTextoError = "Es un fichero  OCULTO (Hidden)."
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          ' Read-only files are reported but treated as usable: Information severity with IsValid
          ' = True.
          Case KeyMensajesErrorE.FileAttributesReadOnly
            strWriteResult.WriteLine("Es un fichero de imagen de SOLO LECTURA (ReadOnly)")
            strWriteResult.WriteLine("Si se puede leer, se puede cambiar el Tratar")
            claveTextoError = "Es un fichero de imagen de SOLO LECTURA (ReadOnly)"
            tipoEntradaLog = EventLogEntryType.Information
            isValidEsValido = True

          Case KeyMensajesErrorE.UnauthorizedAccessException
            strWriteResult.WriteLine("Acceso a fileName denegado")
            claveTextoError = "Acceso a fileName denegado"
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.SecurityException
            strWriteResult.WriteLine("El llamador no dispone del permiso requerido")
            claveTextoError = "El llamador no dispone del permiso requerido"
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.PathTooLongException
            strWriteResult.WriteLine("La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.")
            strWriteResult.WriteLine("Por ejemplo, en plataformas basadas en Windows, las rutas de acceso deben tener menos de 248 caracteres y los nombres de archivo deben tener menos de 260 caracteres.")
            claveTextoError = "La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema."
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.IOException
            strWriteResult.WriteLine("Ha ocurrido un error indeterminado de entrada / salida.")
            claveTextoError = "Error indeterminado de entrada / salida."
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.NotSupportedException
            strWriteResult.WriteLine("fileName contiene un carácter de dos puntos (:) dentro de la cadena.")
            claveTextoError = "fileName contiene un carácter de dos puntos (:) dentro de la cadena."
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

          Case KeyMensajesErrorE.FormatException
            strWriteResult.WriteLine("La extensión NO esta registrada como un tipo (valido) MymeTipe")
            claveTextoError = "El fichero tiene una extensión que NO esta registrada como un tipo (valido) MymeTipe. NO es una imagen"
            tipoEntradaLog = EventLogEntryType.Warning
            isValidEsValido = False

          Case KeyMensajesErrorE.Exception
            strWriteResult.WriteLine("Ha ocurrido un error indeterminado analizando el fichero")
            claveTextoError = "Error indeterminado"
            tipoEntradaLog = EventLogEntryType.Error
            isValidEsValido = False

        End Select

        ' The exception message is appended only to the multiline report; the short line below is
        ' built with Nothing for the exception, so it never includes this message.
        If (Not paramExcepcion Is Nothing) Then
          strWriteResult.WriteLine("Mensaje del sistema:")
          strWriteResult.WriteLine(paramExcepcion.Message)
        End If

        ' Closing marker naming the severity, for example "/Eof Warning" for
        ' FileNotFoundException.
        strWriteResult.WriteLine("/Eof {0}", tipoEntradaLog.ToString)
        strWriteResult.Flush()

        ' The short description chosen by the Select Case becomes the text segment of the one-line
        ' summary.
        descripcionCortaError = ComponerTextoLineaCortaError(paramClaveDelError,
                                                            paramProductName,
                                                            isValidEsValido,
                                                            claveTextoError,
                                                            paramFileInfo,
                                                            Nothing)

        ' A fresh instance is filled through ErrorAdd; since its defaults differ from the new
        ' values, its ErrorsChanged fires here before any caller could subscribe, so nobody
        ' receives that notification.
        objImplementacionINotifyDataErrorInfoSencilla2017 = New ImplementacionINotifyDataErrorInfoSencilla2017()
        objImplementacionINotifyDataErrorInfoSencilla2017.ErrorAdd(tipoEntradaLog,
                                                                   paramClaveDelError.ToString,
                                                                   strWriteResult.ToString,
                                                                   descripcionCortaError,
                                                                   isValidEsValido)
      End Using

      ' Never Nothing once the argument checks pass, because the instance is always created inside
      ' the Using block.
      Return objImplementacionINotifyDataErrorInfoSencilla2017


    End Function

    ''' <summary>
    ''' None is 0 and the rest follow in declaration order, so inserting or reordering members
    ''' changes their numeric values; their names are also stored as error keys through ToString.
    ''' </summary>
    Public Enum KeyMensajesErrorE
      ''' La cadena de entrada es un valor de tipo <see cref="String">String</see>, no nulo y NO esta "vacio" o "WhiteSpace"
      None = 0
      ''' La cadena de entrada tiene un valor Nothing, "vacio" o "WhiteSpace"
      CadenaFileStringNullEmptyWhiteSpace
      ''' <see cref="ArgumentNullException"/>
      ArgumentNullException
      ''' <see cref="ArgumentException(string)"/>
      ''' <see cref="ArgumentException.StackTrace">StackTrace property Value  </see>
      ArgumentException
      ''' <see cref="FormatException"/>
      FormatException

      ''' <see cref="PathTooLongException"/>
      ''' 
      PathTooLongException
      ''' <see cref="NotSupportedException"/>
      ''' <seealso cref="DriveInfo">DriveInfo Class</seealso>
      NotSupportedException

      ''' <seealso cref="File.Exists"/>
      ''' <seealso cref="File.OpenRead(String)"/>
      ''' <seealso cref="FileNotFoundException"/>
      FileNotFoundException

      ''' <seealso cref="Directory.Exists"/>
      ''' <seealso cref="File.OpenRead(String)"/>
      ''' <seealso cref="DirectoryNotFoundException"/>
      DirectoryNotFoundException


      ''' <seealso cref="IOException"/>
      ''' <seealso cref="File.OpenRead(String)"/>
      IOException


      ''' <summary>
      ''' This member and the three after it are file-condition results rather than exception types;
      ''' FabricaTextoErrores reports them as warnings except FileAttributesReadOnly, which it
      ''' treats as valid.
      ''' </summary>
      FileAttributesSystem

      FileAttributesHidden

      FileVacioWarning

      FileAttributesReadOnly

      ''' <seealso cref="SecurityException"/>
      SecurityException

      ''' <seealso cref="UnauthorizedAccessException"/>
      UnauthorizedAccessException

      ''' <summary>
      ''' General fallback for failures not covered by a more specific member; it is reported with
      ''' Error severity.
      ''' </summary>
      Exception

    End Enum

    ''' <summary>
    ''' Builds a single pipe-separated line with fixed-width columns so that lines from many calls
    ''' line up when logged one below another.
    ''' </summary>
    Public Shared Function ComponerTextoLineaCortaError(
                                       paramClaveDelError As KeyMensajesErrorE,
                                       paramProductName As String,
                                       paramEsValido As Boolean,
                                       paramDescripcionCorta As String,
                                       paramFileInfo As FileInfo,
                                       paramExcepcion As System.Exception) As String

      Dim resultadoCadena As String

      ' Only the product name is required; every other argument may be empty or Nothing and simply
      ' drops its segment.
      If (String.IsNullOrWhiteSpace(paramProductName)) Then
        Throw New System.ArgumentNullException("Falta el nombre de la clase")
      End If

      Using strWriteResult As New StringWriter

        ' The name is left-aligned and padded to 30 characters; longer names are not cut and will
        ' push the following columns to the right.
        strWriteResult.Write(" {0, -30}", paramProductName)

        ' Both branches produce columns of similar width: the valid branch pads with 36 spaces
        ' where the invalid branch writes "Error = " and the key padded to 27. For example,
        ' FileNotFoundException (21 characters) gets 6 trailing spaces.
        If (paramEsValido = True) Then
          strWriteResult.Write(" | IsValid = {0,-5} ; {1, 36}", paramEsValido, String.Empty)

        Else ' El Estado NO es valido
          strWriteResult.Write(" | IsValid = {0,-5} ; Error = {1, -27} ", paramEsValido, paramClaveDelError.ToString)
        End If

        ' The file name is padded to 36 characters inside brackets, which keeps the description
        ' column aligned.
        If (Not paramFileInfo Is Nothing) Then

          strWriteResult.Write(" | [{0, -36}]", paramFileInfo.Name)
        End If

        ' Blank descriptions are omitted entirely instead of writing an empty column.
        If (Not String.IsNullOrWhiteSpace(paramDescripcionCorta)) Then
          strWriteResult.Write(" | {0}", paramDescripcionCorta)

        End If

        ' Appended last, with a trailing separator; FabricaTextoErrores passes Nothing here, so
        ' this segment appears only for direct callers.
        If (Not paramExcepcion Is Nothing) Then
          strWriteResult.Write(" | {0} | ", paramExcepcion.Message)
        End If

        strWriteResult.Flush()
        ' The text is captured before the writer is disposed at the end of Using.
        resultadoCadena = strWriteResult.ToString

      End Using


      Return resultadoCadena

    End Function

#End Region

#Region "Implementacion Disposable Object"

    ' Patron "skeleton" para disponer (Dispose) de un Objeto IDisposable
    ' detectar llamdas redundantes
    Private campoDisposedValue As Boolean ' = False

    ''' <summary>
    ''' True once Dispose has run; the other members do not check it and keep working on the cleared
    ''' fields.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue

      End Get
    End Property

    ' Patron recomendado para la implementacion de  "Non-Finalizable Disposable Classes with No Unmanaged Resources"
    ' y las clases derivadas no deberían sobrescribir el método finalizador (Finalize).
    ' Protegido: Esta Clase no posee campos NO administrados, si los hubiera aqui deberían estar los destructores

    ' Se añade este Codigo para implementar correctamente el método <dispose> para que el pattern  de Disposable pueda funcionar bien.
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

      ' Comprobar si ya se ha llamado al método Dispose
      If Not Me.campoDisposedValue Then
        ' Indica si ya se ha llamado al método Dispose
        Me.campoDisposedValue = True

        If (paramQuienMeLLama) Then


        End If ' FinIf: (disposing)

        '  Liberar otros recursos no administrados aqui

        ' Liberar instancias de objetos  aqui

        Me.campoErrorClave = Nothing
        ' Setting the fields to Nothing gives Nothing strings, the enum's default value and False.
        ' After disposal HasErrors returns False, because a Nothing key counts as no error, and
        ' GetErrors returns an empty list.
        Me.campoErrorDescripcionMultilinea = Nothing
        Me.campoErrorDescripcionCorta = Nothing
        Me.campoEventLogEntryType = Nothing
        Me.campoIsValid = Nothing

      End If ' FinIf: (Not Me.disposedValue)

    End Sub

    ' Este codigo es añadido por Visual Basic para implementar correctamente el método "Disposable". 
    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código.  Ponga el código de limpieza (Dispose) en el método Dispose(ByVal paramQuienMeLLama As Boolean).
      Dispose(True)
      ' Tells the garbage collector that this object needs no finalization once Dispose has
      ' completed.
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

End Namespace
