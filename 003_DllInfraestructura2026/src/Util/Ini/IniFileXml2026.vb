' Keeps INI-style settings, values grouped by section and key, in an XML file and serves them
' through the IIniFile interface. Assigning a file name runs CreateIni, either through a
' constructor that takes one or through either name property. CreateIni loads the file into an
' XmlDocument; when the file is missing or lacks a required node, it instead builds a default
' document with Dublin Core metadata, writes companion DTD, schema and help files beside it, and
' saves it. The public WriteValue, Get, DeleteKey and DeleteSection members go through
' EscribirINI, LeerINI, BorrarClave and BorrarSeccion, which encode the names, work only on the
' in-memory DOM and set a pending-save flag on change. Edits reach the disk when SaveXmlIni runs,
' whether called directly, through Flush, or from Dispose while a change is pending.
Imports System.Globalization
Imports System.Text
Imports Dll_Infraestructura2026.Util.IO
Imports Dll_Infraestructura2026.Util.NomFic

Namespace Util.Ini
''' <summary>
''' An instance serves one settings file at a time. The node fields below all point into mXmlDoc,
''' which belongs to the file in ValorEntradaNombreFicheroFI, and they are rebuilt whenever a new
''' name is assigned. Callers should dispose the instance, for example with Using, because Dispose
''' is what saves an edit that was never flushed.
''' </summary>
Public Class IniFileXml2026
    Implements IIniFile
    Implements IDisposable

    '*-------------------------------------------------------------------------*
    '*      Control de Fichero                                                 *
    '*-------------------------------------------------------------------------*
    Private semaforoPendienteDeGrabacion As Boolean
    ''' <summary>
    ''' In-memory copy of the settings file. LoadXmlIni and CrearDocumentoVacio each replace it with
    ''' a new XmlDocument and reassign the node fields they need from that new document. The file on
    ''' disk matches it only after SaveXmlIni.
    ''' </summary>
    Private mXmlDoc As System.Xml.XmlDocument
    ''' <summary>
    ''' Document element of mXmlDoc. LoadXmlIni takes whatever DocumentElement the file has, without
    ''' comparing its name with TEXTO_NODO_RAIZ, and then looks for dc.description and Secciones
    ''' directly beneath it.
    ''' </summary>
    Private mNodoRaiz As System.Xml.XmlNode
    ''' <summary>
    ''' Set only by CrearDocumentoVacio when it builds a fresh document. LoadXmlIni does not look up
    ''' the DublinCore element, so after an existing file is loaded this field keeps whatever it
    ''' held before.
    ''' </summary>
    Private mNodoDublinCore As System.Xml.XmlNode
    ''' <summary>
    ''' Parent of every Sección element, and the starting point of the section search in
    ''' EscribirINI, LeerINI, BorrarClave and BorrarSeccion. Reads and deletes return early when it
    ''' is Nothing, because the lookup helpers return Nothing for a Nothing parent; a write needs it
    ''' set, since a new section is appended to it.
    ''' </summary>
    Private mNodoSecciones As System.Xml.XmlNode
    ''' <summary>
    ''' mNodoSeccion, mNodoClave and mNodoValor are scratch references. Each DOM method overwrites
    ''' them with the nodes it is working on, so their values mean nothing between calls and must
    ''' not be relied on outside the method that set them.
    ''' </summary>
    Private mNodoSeccion As System.Xml.XmlNode
    Private mNodoClave As System.Xml.XmlNode

    ''' <summary>
    ''' Typed as XmlText because a value is the first text child of a Clave element. Callers cast
    ''' the result of LocalizarElPrimerNodoDeTexto, which returns either a node whose type is Text
    ''' or Nothing.
    ''' </summary>
    Private mNodoValor As System.Xml.XmlText
    Private mNodoIdentificacion As System.Xml.XmlNode
    ''' <summary>
    ''' The dcterms.modified element and its text child. SaveXmlIni writes the current time into
    ''' mNodoFechaModificacionTexto before every save and dereferences it without a check. For that
    ''' reason LoadXmlIni treats a missing text node as a broken file and rebuilds it.
    ''' </summary>
    Private mNodoFechaModificacion As System.Xml.XmlNode
    Private mNodoFechaModificacionTexto As System.Xml.XmlText
    ''' <summary>
    ''' CreateIni builds these templates from the current document, and every new section, key and
    ''' value is a copy of one of them, imported into the current document.
    ''' </summary>
    Private mNodoSeccionPlantilla As System.Xml.XmlNode
    Private mNodoClavePlantilla As System.Xml.XmlNode
    Private mNodoValorPlantilla As System.Xml.XmlText

    '*-------------------------------------------------------------------------*
    '*   Constantes para el documento xml                                      *
    '*-------------------------------------------------------------------------*
    Private Const CADENA_VACIA As String = "XXEmptyXX"
    ''' <summary>
    ''' Used both to add a missing leading dot to the extension and to decide whether a requested
    ''' file name already carries an extension that has to be stripped.
    ''' </summary>
    Private Const CADENA_PUNTO As Char = CChar(".")
    ''' <summary>
    ''' Extension given to files whose name comes from a bare string, through the string constructor
    ''' or ValorEntradaSoloNombreFicheroWithoutExtensionString. A FileInfo passed directly keeps its
    ''' own extension.
    ''' </summary>
    Private Const TEXTO_EXTENSION_FICHERO As String = ".IniXml"
    ''' <summary>
    ''' Element and attribute names of the stored format, also used to build the DTD, the schema and
    ''' the main comment. LoadXmlIni requires dc.description, dcterms.modified and Secciones by
    ''' name. Renaming TEXTO_IDENTIFICACION, TEXTO_FECHA_MODIFICACION or TEXTO_SECCIONES therefore
    ''' makes existing files fail those checks, and each is replaced by an empty default document.
    ''' </summary>
    Private Const TEXTO_NODO_RAIZ As String = "ArchivoINIXml"
    Private Const TEXTO_SECCIONES As String = "Secciones"
    Private Const TEXTO_SECCION As String = "Sección"
    ''' <summary>
    ''' IdSeccion and Key are the only attributes put on the section and key templates. In every
    ''' section and key node this class creates, they are therefore attribute 0, which is the
    ''' attribute LocalizarUnNodoPorElPrimerAtributo compares.
    ''' </summary>
    Private Const TEXTO_ID_SECCION As String = "IdSeccion"
    Private Const TEXTO_CLAVE As String = "Clave"
    Private Const TEXTO_ID_CLAVE As String = "Key"
    ''' <summary>
    ''' Dublin Core names for the metadata block written by CrearDocumentoVacio. Of these, only
    ''' dc.description and dcterms.modified are ever looked up again, by LoadXmlIni.
    ''' </summary>
    Private Const TEXTO_IDENTIFICACION As String = "dc.description"
    Private Const TEXTO_AUTOR As String = "dc.creator"
    Private Const TEXTO_NOMBRE_AUTOR As String = "Pedro (Prg01) Ruiz Gomez"
    Private Const TEXTO_WEB_AUTOR As String = "http://www.autor-ejemplo.example"
    Private Const TEXTO_EMAIL_AUTOR As String = "mailto:autor@correo.example"
    Private Const TEXTO_DUBLIN_CORE As String = "DublinCore"
    Private Const TEXTO_LINK As String = "link"
    Private Const TEXTO_TITLE As String = "dc.title"
    Private Const TEXTO_FORMAT As String = "dc.format"
    Private Const TEXTO_LENGUAJE As String = "dc.language"
    Private Const TEXTO_FECHA_CREACION As String = "dcterms.created"
    Private Const TEXTO_FECHA_MODIFICACION As String = "dcterms.modified"
    Private Const TEXTO_SCHEME As String = "scheme"
    ''' <summary>
    ''' Value of the scheme attribute on both date elements, whose text comes from
    ''' XmlConvert.ToString in UTC serialization mode.
    ''' </summary>
    Private Const TEXTO_SCHEME_FECHA_VALUE As String = "dcterms.ISO8601"

    '*-------------------------------------------------------------------------*
    '*      Campos                                               
    '*-------------------------------------------------------------------------*
    Private campoNombreFicheroFI As System.IO.FileInfo = Nothing


    '*-------------------------------------------------------------------------*
    '*      Properties          
    '*-------------------------------------------------------------------------* 
    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo Implements IIniFile.ValorEntradaNombreFicheroFI
        Get
            ' Plain read of the backing field. It stays Nothing for an instance made by CreateNew
            ' until a name is assigned, and again after Dispose.
            If campoNombreFicheroFI Is Nothing Then
                Return Nothing
            Else
                Return Me.campoNombreFicheroFI
            End If
        End Get
        Set(paramValor As System.IO.FileInfo)
            ' Assigning Nothing only clears the name and leaves the loaded document in place. Any
            ' other value runs CreateIni at once, which reads or creates the file and replaces
            ' mXmlDoc, so unsaved edits to the previous document are dropped.
            If paramValor Is Nothing Then
                Me.campoNombreFicheroFI = paramValor
            Else
                Me.campoNombreFicheroFI = paramValor
                Me.CreateIni()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Backing field that only echoes the last string given to the name property; the getter turns
    ''' Nothing or whitespace into String.Empty. It is not updated when the FileInfo property is set
    ''' directly.
    ''' </summary>
    Private campoValorEntradaSoloNombreFicheroWithoutExtensionString As String = String.Empty
    Public Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String Implements IIniFile.ValorEntradaSoloNombreFicheroWithoutExtensionString
        Get
            If String.IsNullOrWhiteSpace(Me.campoValorEntradaSoloNombreFicheroWithoutExtensionString) Then
                Return String.Empty
            Else
                Return Me.campoValorEntradaSoloNombreFicheroWithoutExtensionString
            End If
        End Get
        Set(paramValor As String)
            ' The text is stored before the path is generated. When GenerarNombreFichero throws,
            ' this property already returns the new text while ValorEntradaNombreFicheroFI still
            ' holds the previous file.
            Me.campoValorEntradaSoloNombreFicheroWithoutExtensionString = paramValor
            Try
                Me.ValorEntradaNombreFicheroFI = IniFileXml2026.GenerarNombreFichero(paramValor, IniFileXml2026.TEXTO_EXTENSION_FICHERO)
            Catch ex As Exception
                Throw
            End Try
        End Set
    End Property

    Private Property NombreEjecutableString As String

#Region "constructor-destructor"
    ''' <summary>
    ''' Leaves every field at Nothing or False, with no file and no document. It is reachable from
    ''' CreateNew and from derived classes. Such an instance answers reads with the defaults,
    ''' because LeerINI stops when mXmlDoc is Nothing, and SaveXmlIni throws until a name is
    ''' assigned.
    ''' </summary>
    Protected Sub New()
        '* Inicializar los campos.
        Me.campoNombreFicheroFI = Nothing
        Me.semaforoPendienteDeGrabacion = False

        '* Inicializar los nodos y campos
        '* -----------------------------*
        Me.mXmlDoc = Nothing
        Me.mNodoRaiz = Nothing
        Me.mNodoDublinCore = Nothing
        Me.mNodoSecciones = Nothing

        Me.mNodoSeccion = Nothing
        Me.mNodoClave = Nothing
        Me.mNodoValor = Nothing

        Me.mNodoIdentificacion = Nothing
        Me.mNodoFechaModificacion = Nothing
        Me.mNodoFechaModificacionTexto = Nothing

        Me.mNodoSeccionPlantilla = Nothing
        Me.mNodoClavePlantilla = Nothing
        Me.mNodoValorPlantilla = Nothing

    End Sub

    ''' <summary>
    ''' The FileInfo is used exactly as given, with no folder or extension added. Nothing is
    ''' rejected before anything touches the disk. Any other value goes through the property setter,
    ''' so the constructor returns only after the file has been loaded or created.
    ''' </summary>
    Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
        Me.New()
        If paramNombreFicheroFileInfo Is Nothing Then
            Throw New ArgumentNullException(paramName:=NameOf(paramNombreFicheroFileInfo), message:="Nombre fichero (INI) valor Nothing no esta permitido")
        End If

        '* Establecemos el nombre de fichero con un objeto 
        Me.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo

    End Sub

    ''' <summary>
    ''' Nothing, empty and whitespace names are rejected. A valid name is turned by
    ''' GenerarNombreFichero into a path under the DatosPrograma folder beside the executing
    ''' assembly, and the constructor then loads or creates that file through the FileInfo property.
    ''' </summary>
    Public Sub New(paramFileNameWithoutExtensionString As String)
        Me.New()
        If String.IsNullOrWhiteSpace(paramFileNameWithoutExtensionString) Then
            Throw New ArgumentNullException(paramName:=NameOf(paramFileNameWithoutExtensionString), message:="SOLO Nombre fichero String (INI) valor Nothing o EMPTY no esta permitido")
        End If

        '* Establecemos el nombre de fichero con una cadena
        Try
            Me.ValorEntradaNombreFicheroFI = IniFileXml2026.GenerarNombreFichero(paramFileNameWithoutExtensionString, IniFileXml2026.TEXTO_EXTENSION_FICHERO)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns an instance with no file. One of the name properties must be assigned before values
    ''' can be written or saved.
    ''' </summary>
    Public Shared Function CreateNew() As IniFileXml2026
        Dim rdo As New IniFileXml2026
        Return rdo
    End Function

    ''' <summary>
    ''' Same as New with a FileInfo, including the Nothing check and the immediate loading or
    ''' creation of the file.
    ''' </summary>
    Public Shared Function Create(paramNombreFicheroFileInfo As System.IO.FileInfo) As IniFileXml2026
        Dim rdo As New IniFileXml2026(paramNombreFicheroFileInfo)
        Return rdo
    End Function

    ''' <summary>
    ''' Same as New with a bare name, so the file ends up in the versioned DatosPrograma folder with
    ''' the IniXml extension.
    ''' </summary>
    Public Shared Function Create(paramFileNameWithoutExtensionString As String) As IniFileXml2026
        Dim rdo As New IniFileXml2026(paramFileNameWithoutExtensionString)
        Return rdo
    End Function

#End Region

#Region "Fichero"
    ''' <summary>
    ''' Delegates the name to NombreFicheroGeneradorCqs2026.GenerarNombreFichero and reads the
    ''' ValidationResult2026 it returns. On success the generated file name is taken from
    ''' ErrorContent; on failure ErrorContent is copied into the exception text. The method either
    ''' returns a FileInfo or throws, because a valid result with a blank name also throws.
    ''' </summary>
    Private Shared Function GenerarNombreFichero(paramNombreFicheroEjecutableFI As System.IO.FileInfo, paramSoloNuevoNombreFicheroSinExtensionString As String, paramNuevaExtensionConPuntoString As String, paramIncluirLaVersion As Boolean) As System.IO.FileInfo

        Dim localValidationResult As ValidationResult2026 = ValidationResult2026.ValidResult
        Dim localFileInfo As System.IO.FileInfo = Nothing

        '* Generamos el nombre del fichero
        localValidationResult = NombreFicheroGeneradorCqs2026.GenerarNombreFichero(paramNombreFicheroEjecutableFI, paramSoloNuevoNombreFicheroSinExtensionString, paramNuevaExtensionConPuntoString, paramIncluirLaVersion)

        '* comprobamos el resultado
        '* -----------------------------
        If localValidationResult.IsValid = True Then
            '* Nombre de fichero generado correctamente :)
            Dim localNombreFichero As String = localValidationResult.ErrorContent.ToString
            ' A valid result whose text is empty or whitespace cannot become a FileInfo, so it is
            ' treated as an error rather than returned.
            If String.IsNullOrWhiteSpace(localNombreFichero) Then
                '* no puede ser.
                Throw New ArgumentException(message:="Problemas, el nombre de fichero generado en NULL, Empty o WhiteSpace")
            Else
                '* ok devolvemos el nombre de fichero. :)
                localFileInfo = New System.IO.FileInfo(fileName:=localNombreFichero)
            End If
        End If

        ' Builds a multi-line diagnostic text holding the local time, the module, class and method
        ' names obtained by reflection, and the generator's error text. It then throws that text
        ' as a plain Exception with no inner exception.
        If localValidationResult.IsValid = False Then

            Dim localMensaje As String
            Using localStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                localStringWriter.WriteLine("----")
                localStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                localStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                localStringWriter.WriteLine("Problema en la generación del nombre de fichero para INIXML.")

                localStringWriter.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                localStringWriter.WriteLine("Proceso INI, aquí se genera el nombre de fichero INI y ha dado un error")
                localStringWriter.WriteLine("Se ha llamado a la función [] de la clase [] que se encarga de generar el nombre")

                localStringWriter.WriteLine("----")
                localStringWriter.WriteLine("El texto con el error devuelto es el siguiente:")
                localStringWriter.WriteLine(localValidationResult.ErrorContent.ToString())
                localStringWriter.WriteLine("/ Eof")
                localStringWriter.Flush()

                localMensaje = localStringWriter.ToString()
            End Using
            Throw New Exception(message:=localMensaje)

        End If

        Return localFileInfo

    End Function


    Private Shared Function GenerarNombreFichero(paramSoloNombreClase As String, paramExtensionConPunto As String) As System.IO.FileInfo

        '@01 declaracion de variables
        Dim localEnsambladoEnEjecucion As System.Reflection.Assembly = Nothing '@01
        Dim localFileInfoDelEnsamblado As System.IO.FileInfo = Nothing '@01
        Dim localFileVersionInfo As System.Diagnostics.FileVersionInfo = Nothing '@01
        Dim localVersion As String = String.Empty '@01 texto con los numeros de la version
        Dim LocalNombreFicheroConExtension As String = String.Empty '@01 Texto con el nombre del fichero mas la extension
        Dim localRuta As String = String.Empty '@01 texto con la ruta de trabajo
        Dim localNombreCompleto As String = String.Empty '@01 texto con el nombre completo (ruta+versión+nombreficheroConExtension)

        Try

            '@02 Comprobar los parametros de entrada
            If String.IsNullOrWhiteSpace(paramSoloNombreClase) = True Then Throw New System.ArgumentException(message:="Falta el nombre del fichero (o de la clase)", paramName:=NameOf(paramSoloNombreClase))
            ' Because these checks sit inside the Try, a blank name or extension reaches the
            ' caller as the wrapped Exception, not as the ArgumentException itself.
            If String.IsNullOrWhiteSpace(paramExtensionConPunto) = True Then Throw New System.ArgumentException(message:="Falta la paramExtensionConPunto (con su punto)", paramName:=NameOf(paramExtensionConPunto))

            '@03 Valores por defecto
            If paramExtensionConPunto.StartsWith(CADENA_PUNTO) = False Then paramExtensionConPunto = CADENA_PUNTO & paramExtensionConPunto

            '@04 Datos sobre el ensamblado
            localEnsambladoEnEjecucion = System.Reflection.Assembly.GetExecutingAssembly() '@04
            ' GetExecutingAssembly returns the assembly that holds this class, so the folder and
            ' version come from this library's file. Just before this, an extension without a
            ' leading dot gets one: "IniXml" becomes ".IniXml".
            localFileInfoDelEnsamblado = New System.IO.FileInfo(fileName:=localEnsambladoEnEjecucion.Location) '@04
            ' FileVersionInfo reads the file version resource of the assembly, and its four parts
            ' name the version folder below. A different file version of this library therefore
            ' looks in a different folder, and files written under the earlier version are not
            ' found there.
            localFileVersionInfo = FileVersionInfo.GetVersionInfo(fileName:=localEnsambladoEnEjecucion.Location) '@04

            '@04 Calcular directorio
            Dim localPathName As String = System.IO.Path.GetDirectoryName(paramSoloNombreClase)
            If String.IsNullOrWhiteSpace(localPathName) = False Then
                paramSoloNombreClase = System.IO.Path.GetFileName(paramSoloNombreClase)
            End If

            ' A dot is taken as the start of an extension, and only the last one is removed.
            ' "Opciones.ini" becomes "Opciones", while "a.b.c" becomes "a.b", which then gets
            ' ".IniXml" appended.
            If paramSoloNombreClase.Contains(CADENA_PUNTO) = True Then
                paramSoloNombreClase = System.IO.Path.GetFileNameWithoutExtension(paramSoloNombreClase)
            End If

            '@04 Logica - calcular los valores
            LocalNombreFicheroConExtension = paramSoloNombreClase & paramExtensionConPunto '@04
            localRuta = localFileInfoDelEnsamblado.DirectoryName '@04 El directorio donde se ha ejecutado el programa
            ' The working folder is the assembly's own folder plus a DatosPrograma subfolder, and
            ' the version folder is nested inside it.
            localRuta = System.IO.Path.Combine(localRuta, "DatosPrograma") '@04

            localVersion = String.Format(CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}", localFileVersionInfo.FileMajorPart, localFileVersionInfo.FileMinorPart, localFileVersionInfo.FileBuildPart, localFileVersionInfo.FilePrivatePart)
            localRuta = System.IO.Path.Combine(localRuta, localVersion)

            ' Adds a trailing separator when one is missing. Path.Combine below inserts one when
            ' needed, so the combined path comes out the same either way.
            If localRuta.Substring(localRuta.Length - 1, 1) <> System.IO.Path.DirectorySeparatorChar Then
                localRuta = localRuta & System.IO.Path.DirectorySeparatorChar
            End If

            localNombreCompleto = System.IO.Path.Combine(localRuta, LocalNombreFicheroConExtension)

            '@04 Se ejecuta siempre.
            If String.IsNullOrWhiteSpace(localNombreCompleto) = True Then
                '* no puede ser.
                Throw New ArgumentException(message:="Problemas, el nombre de fichero generado en NULL, Empty o WhiteSpace") '@04
            Else
                Return New System.IO.FileInfo(fileName:=localNombreCompleto) '@04
            End If

        Catch ex As System.Exception '@03
            ' The reported parameters are their values at the moment of failure, so after the
            ' folder or extension stripping above they may differ from what the caller passed.
            ' Working values are listed or flagged as Nothing, which shows how far the computation
            ' got before it failed.
            Dim localMensaje As String
            Using localStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture) '@03
                localStringWriter.WriteLine("----")
                localStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                localStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                localStringWriter.WriteLine("Problema en la generación del nombre de fichero para INI.")

                localStringWriter.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                localStringWriter.WriteLine("Proceso INI, aquí se genera el nombre de fichero INI y ha dado un error")
                localStringWriter.WriteLine("Parámetros.")

                '@03 tratamiento de errores. informar sobre los parametros recibidos
                Dim localLocalParamName1 As String = "Problema - [Tiene un valor NULL]"
                ' A blank parameter is reported with a fixed marker text instead of its value.
                If String.IsNullOrWhiteSpace(paramSoloNombreClase) = False Then
                    localLocalParamName1 = paramSoloNombreClase
                End If
                localStringWriter.WriteLine("Parámetro nombre  [{0}]", localLocalParamName1)

                Dim localParamName2 As String = "Problema - [Tiene un valor NULL]"
                If String.IsNullOrWhiteSpace(paramExtensionConPunto) = False Then
                    localParamName2 = paramExtensionConPunto
                End If
                localStringWriter.WriteLine("Parámetro Extension [{0}]", localParamName2)


                '@03 tratamiento de errores. informar sobre los datos de trabajo
                localStringWriter.WriteLine("Valores de trabajo.")
                If localEnsambladoEnEjecucion Is Nothing Then
                    localStringWriter.WriteLine("localEnsambladoEnEjecucion [Tiene un valor NULL]")
                End If

                If localFileInfoDelEnsamblado Is Nothing Then
                    localStringWriter.WriteLine("localFileInfoDelEnsamblado [Tiene un valor NULL]")
                End If

                If localFileVersionInfo Is Nothing Then
                    localStringWriter.WriteLine("localFileVersionInfo [Tiene un valor NULL]")
                End If

                If String.IsNullOrWhiteSpace(localVersion) Then
                    localStringWriter.WriteLine("localVersion [Tiene un valor NULL o Empty]")
                Else
                    localStringWriter.WriteLine("localVersion [{0}]", localVersion)
                End If

                If String.IsNullOrWhiteSpace(LocalNombreFicheroConExtension) Then
                    localStringWriter.WriteLine("LocalNombreFicheroConExtension [Tiene un valor NULL o Empty]")
                Else
                    localStringWriter.WriteLine("LocalNombreFicheroConExtension [{0}]", LocalNombreFicheroConExtension)
                End If

                If String.IsNullOrWhiteSpace(localRuta) Then
                    localStringWriter.WriteLine("localRuta [Tiene un valor NULL o Empty]")
                Else
                    localStringWriter.WriteLine("localRuta [{0}]", localRuta)
                End If

                If String.IsNullOrWhiteSpace(localNombreCompleto) Then
                    localStringWriter.WriteLine("localNombreCompleto [Tiene un valor NULL o Empty]")
                Else
                    localStringWriter.WriteLine("localNombreCompleto [{0}]", localNombreCompleto)
                End If

                localStringWriter.WriteLine("Error no previsto.")
                localStringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    localStringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        localStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        localStringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    localStringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                localStringWriter.WriteLine("/ Eof")
                localStringWriter.Flush()

                localMensaje = localStringWriter.ToString()
            End Using
            ' The wrapped exception keeps the original as InnerException. The string constructor
            ' and the name property rethrow it unchanged.
            Throw New System.Exception(message:=localMensaje, innerException:=ex) '@03
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Brings mXmlDoc in line with the current file name. A missing file gets its folder created
    ''' and a fresh document built and saved. An existing file is loaded, and LoadXmlIni itself
    ''' replaces it with a fresh document when a required node is missing. In both branches the
    ''' three templates are then rebuilt from the new mXmlDoc; EscribirINI needs them to add
    ''' sections or keys.
    ''' </summary>
    Private Sub CreateIni()

        ' With comprobar fixed at True, the second test below is the same as existe being True, so
        ' an existing file goes to LoadXmlIni.
        Dim comprobar As Boolean = True
        If ValorEntradaNombreFicheroFI Is Nothing Then
            Throw New ArgumentNullException("Nombre fichero (INI) valor Nothing no esta permitido")
        End If
        '* Si (ValorEntradaNombreFicheroFI.Exists == false)
        '*Generar directorio (en caso de que no exista)
        '*  crear un documento vacio orgaizado. y lo carga en el motor de xml
        '* En otro caso, cargar el documento en el motor de xml,
        '*   comprobar que esta todo ok.
        '*       si esta todo ok, no hay que hacer nada mas
        '*       si no esta todo ok, volvemos a generar el documento.
        Try

            ' FileInfo caches file attributes from when it was created or last refreshed. Refresh
            ' makes Exists reflect the disk now, which matters when the same FileInfo is reused
            ' after the file was created or deleted.
            ValorEntradaNombreFicheroFI.Refresh()
            Dim existe As Boolean = ValorEntradaNombreFicheroFI.Exists ' actualiza el indicador y los datos del fichero.

            If existe = False Then

                '* Crear el fichero xml. con los nodos obligatorios aunque aun sin contenido.

                '* Preguntamos si el directorio en el que se va a grabar existe o no. y lo creamos en caso de que no exista.
                If ValorEntradaNombreFicheroFI.Directory.Exists = False Then
                    ' Directory.Create also creates any missing parent folders, such as
                    ' DatosPrograma and the version folder of a generated name.
                    ValorEntradaNombreFicheroFI.Directory.Create()
                End If
                ' Builds the default document and saves it, so the file exists on disk once this
                ' returns.
                CrearDocumentoVacio()
            Else
                If existe = comprobar Then
                    ' si el fichero.Exists == ture
                    ' comprobar nodos obligatorios estan creados. sino crear el documento vacio.
                    LoadXmlIni()
                End If
            End If

            '* Este bloque de codigo se ejecuta siempre.
            '* -----------------------------------------*
            '* Creamos los dos nodos plantilla para que se utilicen posteriormente.
            '* Nodo sección plantilla "<Sección IdSeccion=>
            mNodoSeccionPlantilla = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, TEXTO_SECCION, Nothing)
            ' The element has no other attributes when IdSeccion is appended, so IdSeccion becomes
            ' attribute 0, the one section lookups compare.
            mNodoSeccionPlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_SECCION)) 'adding a new attribute (empty)
            ' The empty value is a placeholder. EscribirINI overwrites it on each imported copy
            ' before the copy is attached.
            mNodoSeccionPlantilla.Attributes(TEXTO_ID_SECCION).Value = String.Empty

            '* Nodo Clave plantilla "<Clave ID=>
            mNodoClavePlantilla = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, TEXTO_CLAVE, Nothing)
            ' Key likewise becomes attribute 0 of every key element created from this template.
            mNodoClavePlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_CLAVE)) 'adding a new attribute (empty)
            mNodoClavePlantilla.Attributes(TEXTO_ID_CLAVE).Value = String.Empty

            '* Nodo valor plantilla "valor"
            mNodoValorPlantilla = mXmlDoc.CreateTextNode(CADENA_VACIA)

        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

#Region "Coders de textos y Encoder e decoder"
    ''' <summary>
    ''' XmlConvert.EncodeName escapes characters that are not allowed in XML names as _xHHHH_, so
    ''' "Se gundo" becomes "Se_x0020_gundo". The encoded form is what is stored and compared. Reads,
    ''' writes and deletes must therefore all encode section names the same way or they will not
    ''' find each other's nodes.
    ''' </summary>
    Private Shared Function EncodeSeccion(UnTexto As String) As String '@xx
        Return System.Xml.XmlConvert.EncodeName(UnTexto)
    End Function

    ''' <summary>
    ''' Used for keys and for string values. EncodeLocalName also escapes characters such as the
    ''' colon, which EncodeName would keep.
    ''' </summary>
    Private Shared Function EncodeValor(UnTexto As String) As String '@xx
        ' Nothing, empty or whitespace input becomes CADENA_VACIA before encoding. An empty string
        ' value is therefore stored as that marker text and still passes EscribirINI's non-blank
        ' check; Decode later turns it back into an empty string.
        If String.IsNullOrWhiteSpace(UnTexto) Then UnTexto = CADENA_VACIA
        Return System.Xml.XmlConvert.EncodeLocalName(UnTexto)
    End Function

    Private Shared Function Decode(UnTexto As String) As String
        ' DecodeName reverses both encoders by turning each _xHHHH_ sequence back into its
        ' character. Text without such sequences, such as numbers written without encoding, comes
        ' back unchanged.
        Dim rdo As String = System.Xml.XmlConvert.DecodeName(UnTexto)
        ' The match ignores case, so a value stored as "xxemptyxx" also reads back as an empty
        ' string.
        If String.Equals(rdo, IniFileXml2026.CADENA_VACIA, StringComparison.InvariantCultureIgnoreCase) = True Then
            rdo = String.Empty
        End If
        Return rdo
    End Function
#End Region

#Region "[Metodos privados] Acciones a realizar desde el DOM (Borrar - Leer - Escribir)"

    ''' <summary>
    ''' Removes one key from the in-memory DOM; the file changes only at the next save. Both names
    ''' go through the same encoders as in EscribirINI and LeerINI, so "Se gundo" is searched as
    ''' "Se_x0020_gundo". It returns True when the key was removed or was not there, and False only
    ''' when RemoveChild throws.
    ''' </summary>
    Private Function BorrarClave(sSeccion As String, sClave As String) As Boolean
        '*-------------------------------------------------------------------------*
        '*  proposito   : Borrar la clave                                          *
        '*  parámetros :                                                           *
        '*      In      : Sección y clave a borrar                                 *
        '*      Out     :                                                          *
        '*  retorno    :                                                           *
        '*      true    : Borrado OK                                               *
        '*    false    : Error en el borrado                                      *
        '*-------------------------------------------------------------------------*
        If String.IsNullOrWhiteSpace(sSeccion) = True Then Throw New ArgumentException(message:="La seccion no puede ser NULL, EMPTY O WhiteSpace", paramName:=NameOf(sSeccion))
        If String.IsNullOrWhiteSpace(sClave) = True Then Throw New ArgumentException(message:="La clave no puede ser NULL, EMPTY O WhiteSpace", paramName:=NameOf(sClave))

        '* corriguiendo nombres de seccion y clase.
        sSeccion = EncodeSeccion(sSeccion)
        sClave = EncodeValor(sClave)
        Dim rdo As Boolean = True

        '* cargando la seccion
        mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)

        ' A missing section or key counts as already deleted. The method returns True without
        ' setting the pending-save flag, so Dispose will not rewrite the file on its account.
        If (IsNothing(mNodoSeccion)) Then
            '* si la seccion no existe, ya esta borrada.
            Return rdo
        End If

        mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
        If IsNothing(mNodoClave) Then
            '* si la clave no existe, ya esta borrada.
            Return rdo
        End If

        Try
            ' When hand-edited content holds several keys whose first attribute matches, only the
            ' first is removed, and a later read finds the next one.
            mNodoSeccion.RemoveChild(mNodoClave)
        Catch
            rdo = False
        End Try
        ' Set even when RemoveChild threw, so Dispose still saves.
        semaforoPendienteDeGrabacion = True
        Return rdo
    End Function

    ''' <summary>
    ''' Removes a whole Sección element, and with it all its keys, from the in-memory DOM. A blank
    ''' name throws. A section that is not there returns True without marking the document as
    ''' changed.
    ''' </summary>
    Private Function BorrarSeccion(sSeccion As String) As Boolean
        '*-------------------------------------------------------------------------*
        '*  proposito   : Borrar la sección                                        *
        '*  parámetros :                                                           *
        '*      In      : Sección a borrar                                         *
        '*      Out     :                                                          *
        '*  retorno    :                                                           *
        '*      true    : Borrado OK                                               *
        '*    false     : Error en el borrado                                      *
        '*-------------------------------------------------------------------------*
        If String.IsNullOrWhiteSpace(sSeccion) = True Then Throw New ArgumentException(message:="La seccion no puede ser NULL, EMPTY O WhiteSpace", paramName:=NameOf(sSeccion))

        '* corriguiendo nombres de seccion y clase.
        sSeccion = EncodeSeccion(sSeccion)
        Dim rdo As Boolean = True

        '* cargando la seccion
        '* ------------------------------------*
        mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
        If (IsNothing(mNodoSeccion)) Then
            '* si la seccion no existe, por tanto ya esta borrada.
            Return rdo
        End If
        Try
            ' Only the first section whose IdSeccion matches is removed.
            mNodoSecciones.RemoveChild(mNodoSeccion)
        Catch
            rdo = False
        End Try
        semaforoPendienteDeGrabacion = True
        Return rdo
    End Function

    ''' <summary>
    ''' Sets a key's value in the DOM, creating the section and key when needed, and marks the
    ''' document for saving. The value itself is not encoded here: WriteValue(String) encodes before
    ''' calling, while the numeric and Boolean overloads and Autotest pass plain text. Any DOM
    ''' exception propagates to the caller; when the method returns normally the result is True.
    ''' </summary>
    Private Function EscribirINI(sSeccion As String, sClave As String, sValor As String) As Boolean
        '*-------------------------------------------------------------------------*
        '*  proposito:   Escribir la clave                                         *
        '*  parámetros :                                                           *
        '*      In      : Seccion      - Sección del fichero                       *
        '*                Clave        - Clave dentro de la sección                *
        '*                Valor        - Valor de la clave                         *
        '*      Out     :                                                          *
        '*  retorno    :                                                           *
        '*      OK      : Escritura correcta                                       *
        '*    No OK     : Error en la escritura                                    *
        '*-------------------------------------------------------------------------*

        ArgumentException.ThrowIfNullOrWhiteSpace(sSeccion, NameOf(sSeccion))
        ArgumentException.ThrowIfNullOrWhiteSpace(sClave, NameOf(sClave))
        ' A blank value throws here. WriteValue(String) avoids this by first turning blank input
        ' into CADENA_VACIA through EncodeValor.
        ArgumentException.ThrowIfNullOrWhiteSpace(sValor, NameOf(sValor))

        '* Escribimos los valores
        '* -----------------------------------------

        '* corriguiendo nombres de seccion y clase.
        sSeccion = EncodeSeccion(sSeccion)
        ' Names are encoded exactly as LeerINI, BorrarClave and BorrarSeccion encode them, so all
        ' four find the same nodes for the same input.
        sClave = EncodeValor(sClave)

        Dim rdo As Boolean = True
        Try

            '======================================================================================================================================== 
            '* [Secciòn 0] Localizamos o creamos la seccion en la cual se guarda el valor. Si no existe se crea la seccion y la clave
            '======================================================================================================================================== 
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
            ' Case 01 builds the whole Sección, Clave and text subtree from imported template
            ' copies and attaches it last, after any existing sections. ImportNode with deep set
            ' to True returns a new node owned by mXmlDoc, so the templates stay unchanged for the
            ' next use.
            If (mNodoSeccion Is Nothing) Then
                '* Caso 01.
                '* ========
                '* Es que no se ha encontrado la sección en la que se guarda el valor.
                '* hay que crear la seccion y la clave, para escribir el valor.
                mNodoSeccion = mXmlDoc.ImportNode(mNodoSeccionPlantilla, True)
                ' IdSeccion is attribute 0 of the copy, so this encoded value is what later
                ' lookups compare.
                mNodoSeccion.Attributes(TEXTO_ID_SECCION).Value = sSeccion

                mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)
                mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave

                ' The template is an XmlText, so the imported copy is one too and the cast
                ' succeeds.
                mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), System.Xml.XmlText)
                mNodoValor.Value = sValor
                mNodoClave.AppendChild(newChild:=mNodoValor)
                mNodoSeccion.AppendChild(newChild:=mNodoClave)
                ' Attaching the finished subtree is the last step, so the section becomes visible
                ' in the document only once its key and value are in place.
                mNodoSecciones.AppendChild(newChild:=mNodoSeccion)
            Else
                '======================================================================================================================================== 
                '* [Secciòn 1] esta se encargar de guardar la clave y/o el valor que se recibe para que se actualice el valor                                                      * 
                '========================================================================================================================================                
                mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
                ' Case 02: the section exists but the key does not, so the new key is appended
                ' after the section's existing keys.
                If (mNodoClave Is Nothing) Then
                    '* Caso 02.
                    '* ========
                    '* Si no se ha encontrado la clave hay que crear la clave y el valor
                    mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)
                    mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave
                    mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), System.Xml.XmlText)
                    mNodoValor.Value = sValor
                    mNodoClave.AppendChild(newChild:=mNodoValor)
                    mNodoSeccion.AppendChild(newChild:=mNodoClave)
                Else
                    '* Caso 03.
                    '* ========
                    '* Si se ha encontrado la clave, hay que grabar el valor de forma local
                    mNodoValor = CType(LocalizarElPrimerNodoDeTexto(NodoPadre:=mNodoClave), System.Xml.XmlText)
                    ' A key element with no text child, such as an empty Clave edited by hand,
                    ' gets a new text node so the value has somewhere to go.
                    If mNodoValor Is Nothing Then
                        mNodoValor = mXmlDoc.CreateTextNode(CADENA_VACIA)
                        mNodoClave.AppendChild(newChild:=mNodoValor)
                    End If
                    ' Case 03 replaces only the first text child; any other children of the key
                    ' element stay as they are.
                    mNodoValor.Value = sValor
                End If
            End If
            ' Reached only when the DOM change succeeded. On an exception the flag keeps its
            ' previous value.
            semaforoPendienteDeGrabacion = True

        Catch
            rdo = False
            Throw
        End Try
        Return rdo
    End Function

    ''' <summary>
    ''' Reports whether the text holds any character outside ASCII by comparing byte counts. ASCII
    ''' counts one byte per character, while UTF-8 counts two to four bytes for non-ASCII
    ''' characters. "ano" gives 3 and 3, so the result is False; "año" gives 3 and 4, so the result
    ''' is True.
    ''' </summary>
    Private Shared Function AuxIsUnicode(input As String) As Boolean

        Dim value1 = Encoding.ASCII.GetByteCount(input) ' return the byte count for that one string
        Dim value2 = Encoding.UTF8.GetByteCount(input) ' return the byte count for that one string

        ' If both are equal then no special characters, if not it has special characters
        Return Not value1 = value2

    End Function

    ''' <summary>
    ''' Returns the decoded value of a key, or the default when the document, section, key or text
    ''' node is missing. The default comes back as given and is not decoded; a blank default is
    ''' replaced by String.Empty. Blank section or key names throw before any lookup.
    ''' </summary>
    Private Function LeerINI(sSeccion As String, sClave As String, sValorPorDefecto As String) As String
        '*-------------------------------------------------------------------------*
        '*  proposito   : Leer la clave                                            *
        '*  parámetros :                                                           *
        '*      In      : Sección del fichero                                      *
        '*                Clave dentro de la sección                               *
        '*                Valor a Devolver si no existe el valor buscado           *
        '*      Out     :                                                          *
        '*  retorno    : Valor de la Clave o el valor por defecto                  *
        '*                 si no se encuentra                                      *
        '================================================================================================================================================
        '==== Control de errores
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        If String.IsNullOrWhiteSpace(sSeccion) = True Then Throw New ArgumentException(message:="La seccion no puede ser NULL, EMPTY O WhiteSpace", paramName:=NameOf(sSeccion))
        If String.IsNullOrWhiteSpace(sClave) = True Then Throw New ArgumentException(message:="La clave no puede ser NULL, EMPTY O WhiteSpace", paramName:=NameOf(sClave))

        '================================================================================================================================================
        '==== Valor por defecto
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        If String.IsNullOrWhiteSpace(sValorPorDefecto) Then sValorPorDefecto = String.Empty

        '* corriguiendo nombres de seccion y clase.
        sSeccion = EncodeSeccion(sSeccion)
        sClave = EncodeValor(sClave)

        '================================================================================================================================================
        '==== Control de errores
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        If mXmlDoc Is Nothing Then Return sValorPorDefecto
        If mNodoRaiz Is Nothing Then Return sValorPorDefecto
        If mNodoSecciones Is Nothing Then Return sValorPorDefecto

        '================================================================================================================================================
        '==== Logica, localizamos la clave y leemos el valor
        '* - Localiza la sección
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
        ' The lookup compares the encoded name with attribute 0 of each Sección child and takes
        ' the first match.
        If (mNodoSeccion Is Nothing) Then Return sValorPorDefecto

        '* - Localiza la clave
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
        ' Within the section, keys are matched the same way, against the encoded key in attribute
        ' 0 of each Clave element.
        If (mNodoClave Is Nothing) Then Return sValorPorDefecto

        '* - Localiza el valor, aunque lo habitual para una clave es que 
        '*                        este el primer hijo, no necesariamente.
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        mNodoValor = CType(LocalizarElPrimerNodoDeTexto(NodoPadre:=mNodoClave), System.Xml.XmlText)
        ' The stored text is passed through Decode. "Muy_x0020_bajito" reads back as "Muy bajito",
        ' the empty marker reads back as String.Empty, and numbers come back unchanged.
        If mNodoValor Is Nothing Then Return sValorPorDefecto

        '================================================================================================================================================
        '==== Devolvemos el valor
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        Return Decode(UnTexto:=mNodoValor.Value)
    End Function

#End Region


    ''' <summary>
    ''' Replaces mXmlDoc with the file's current content and finds the nodes the other methods
    ''' depend on: the root, dc.description, dcterms.modified with its text, and Secciones. Any
    ''' failure, from a load exception to a single missing node, falls back to CrearDocumentoVacio.
    ''' That builds the default document and saves it over the file, discarding what was there.
    ''' Unsaved in-memory edits are lost, and the templates are not rebuilt here.
    ''' </summary>
    Public Sub LoadXmlIni()
        If ValorEntradaNombreFicheroFI Is Nothing Then
            Throw New ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
        End If

        ' Cleared first because the DOM about to be built mirrors the disk. A fallback to
        ' CrearDocumentoVacio ends in a save, which clears it again.
        semaforoPendienteDeGrabacion = False

        mXmlDoc = New System.Xml.XmlDocument
        '* Cargar el documento en el DOM de XMl
        Try
            ' Any exception from Load, such as malformed XML or a missing file, ends in a fresh
            ' default document saved over the same path.
            mXmlDoc.Load(ValorEntradaNombreFicheroFI.FullName)
        Catch
            CrearDocumentoVacio()
            Exit Sub
        End Try
        If (mXmlDoc Is Nothing) Then
            '* Problemas con el xml recibido. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If

        '* Obtener el nodo raíz y comprobar que este bien el documento recibido.
        mNodoRaiz = ObtenerNodoRaiz(Documento:=mXmlDoc)
        ' DocumentElement is Nothing for a document with no element, which is also treated as a
        ' broken file.
        If (mNodoRaiz Is Nothing) Then
            '* Problema con el nodo raíz. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If

        '* Se ha cargado el documento. vamos a comprobar que tiene los elementos basicos.
        '* y si no los tiene lo creamos, grabamos y cargamos en el DOM
        '* Se a localizar la informacióndel documento.
        mNodoIdentificacion = LocalizarUnNodoPorSuMarca(mNodoRaiz, TEXTO_IDENTIFICACION)
        ' Only the direct children of the root are searched, by element name.
        If (mNodoIdentificacion Is Nothing) Then
            '* Problema con el nodo Identificación. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If

        '* Se localizan las marcas obligatorias dentro del nodo de Identificación
        '* Localizamos el nodo de fecha de modificacion se utlizará para actualizar su valor automaticamente.
        mNodoFechaModificacion = LocalizarUnNodoPorSuMarca(mNodoIdentificacion, TEXTO_FECHA_MODIFICACION)
        ' The modification date element has to sit directly under dc.description.
        If IsNothing(mNodoFechaModificacion) Then
            '* Problema con el nodo Identificación. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If
        ' dcterms.modified must hold a Text child, because SaveXmlIni writes the timestamp into it
        ' without checking. An element that is empty or holds only CDATA fails here.
        mNodoFechaModificacionTexto = CType(LocalizarElPrimerNodoDeTexto(NodoPadre:=mNodoFechaModificacion), System.Xml.XmlText)
        If IsNothing(mNodoFechaModificacionTexto) Then
            '* Problema con el nodo Identificación. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If

        '* Localiza la sección en la que se guarda la información.

        '* Secciones
        mNodoSecciones = LocalizarUnNodoPorSuMarca(NodoPadre:=mNodoRaiz, EtiquetaABuscar:=TEXTO_SECCIONES)
        ' Only the presence of Secciones is checked. Its Sección and Clave children are not
        ' validated; elements without attributes or with unmatched first attributes are simply
        ' never found by the lookups.
        If (IsNothing(mNodoSecciones)) Then
            '* Problema con el nodo Secciones. grabamos uno vacio.
            CrearDocumentoVacio()
            Exit Sub
        End If

        '* Llegados a este punto, tenemos cargado el document y tenemos los nodos principales, con eso, ya podemos seguir.

    End Sub

    ''' <summary>
    ''' Stamps dcterms.modified with the current time, serialized as UTC by XmlConvert, then writes
    ''' the whole document over the file. It needs both a file name and a loaded document. It runs
    ''' on every Flush, from Dispose when a change is pending, and at the end of
    ''' CrearDocumentoVacio.
    ''' </summary>
    Public Sub SaveXmlIni()
        If ValorEntradaNombreFicheroFI Is Nothing Then
            Throw New ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
        End If


        '================================================================================================================================================
        '==== Actualiamos la fecha de modificacion
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        mNodoFechaModificacionTexto.Value = System.Xml.XmlConvert.ToString(DateAndTime.Now, System.Xml.XmlDateTimeSerializationMode.Utc)

        '================================================================================================================================================
        '==== Guardamos el documento en un objeto XmlTextWriter.
        '* ------------------------------------------------------------------------------------------------------------------------------------------------
        Try
            ' An XmlTextWriter opened on a path creates or truncates the file and writes UTF-16,
            ' because Encoding.Unicode is passed. The folder must already exist; CreateIni and
            ' CrearDTDDocumentoDos create it when missing.
            Using xw = New System.Xml.XmlTextWriter(ValorEntradaNombreFicheroFI.FullName, System.Text.Encoding.Unicode)
                '* - Para identar el documento
                xw.Formatting = System.Xml.Formatting.Indented '@01
                ' Indented output with four spaces per level. The dc.creator text built in
                ' CrearDocumentoVacio is padded by hand to fit this layout.
                xw.Indentation = 4 '@01
                xw.Flush() '@01
                ' WriteContentTo writes the document's children in order: declaration, comments
                ' and root element.
                mXmlDoc.WriteContentTo(xw) '@01
                xw.Flush() '@01
                xw.Close() '@01
            End Using
            ' Cleared only after a successful write. If the write throws, the flag stays set and
            ' the exception reaches the caller.
            semaforoPendienteDeGrabacion = False
        Catch
            Throw
        End Try

    End Sub


#Region "[Metodos privados] Cargando Información de los  Nodos desde el Documento xml Cargado"

    ''' <summary>
    ''' Returns DocumentElement, which is Nothing when the document holds no element.
    ''' </summary>
    Private Shared Function ObtenerNodoRaiz(ByRef Documento As System.Xml.XmlDocument) As System.Xml.XmlNode
        '*-------------------------------------------------------------------------*
        '*  proposito :    Obtener el nodo raíz del documento                                                *
        '*-------------------------------------------------------------------------*
        Return Documento.DocumentElement
    End Function

    ''' <summary>
    ''' Returns the first direct child element whose Name equals the tag, or Nothing. Grandchildren
    ''' are not searched, and text, comment and whitespace children are skipped.
    ''' </summary>
    Private Shared Function LocalizarUnNodoPorSuMarca(ByRef NodoPadre As System.Xml.XmlNode, EtiquetaABuscar As String) As System.Xml.XmlNode
        '*-------------------------------------------------------------------------*
        '*  proposito  : Localiza el un nodo hijo segun el paramEtiquetaABuscarBuscada.    *
        '*  parámetros :                                                           *
        '*      In      : NodoPadre      - Nodo inicio de la búsqueda              *
        '*                NodeName - String con el paramEtiquetaABuscar del nodo buscado              *
        '*      Out     :                                                          *
        '*  Retorno    : Devuelve el Nodo Especificado o Nothing si no lo halla.  *
        '*-------------------------------------------------------------------------*
        Dim rdo As System.Xml.XmlNode
        '==== Comprobando
        If NodoPadre Is Nothing Then Return Nothing
        ' In Visual Basic, comparing a String with Nothing using = is also True for "", so an
        ' empty tag returns Nothing as well.
        If EtiquetaABuscar = Nothing Then Return Nothing

        If (NodoPadre.ChildNodes.Count = 0) Then Return Nothing

        '==== Logica, buscando la marca
        Dim incr As Integer
        Dim esta As Boolean = False
        rdo = Nothing
        For incr = 0 To NodoPadre.ChildNodes.Count - 1
            rdo = NodoPadre.ChildNodes.Item(incr)
            If rdo.NodeType = System.Xml.XmlNodeType.Element Then
                If rdo.Name = EtiquetaABuscar Then
                    esta = True
                    Exit For
                End If
            End If
        Next
        ' When the loop ends without a match, rdo still holds the last child examined, so the flag
        ' is needed to return Nothing instead of that child.
        If esta = False Then rdo = Nothing
        Return rdo
    End Function

    ''' <summary>
    ''' Walks the direct children through FirstChild and NextSibling and returns the first element
    ''' whose attribute at index 0 has exactly the given value. The attribute's name is not checked,
    ''' so a section's IdSeccion and a key's Key are both matched by position.
    ''' </summary>
    Private Shared Function LocalizarUnNodoPorElPrimerAtributo(ByRef NodoPadre As System.Xml.XmlNode, ValorAtributo As String) As System.Xml.XmlNode
        '*-------------------------------------------------------------------------*
        '*  proposito  : Localiza el un nodo hijo segun el paramEtiquetaABuscar buscada.    *
        '*  parámetros :                                                           *
        '*      In      : NodoPadre      - Nodo inicio de la búsqueda              *
        '*                NodeName - String con el paramEtiquetaABuscar del nodo buscado              *
        '*      Out     :                                                          *
        '*  Retorno    : Devuelve el Nodo Especificado o Nothing si no lo halla.  *
        '*-------------------------------------------------------------------------*
        Dim rdo As System.Xml.XmlNode
        Dim esta As Boolean

        '==== Comprobando
        If NodoPadre Is Nothing Then Return Nothing
        ' An empty value returns Nothing too, by the same rule that makes "" equal to Nothing
        ' under =.
        If ValorAtributo = Nothing Then Return Nothing
        '==== Logica, buscando la marca
        esta = False
        rdo = NodoPadre.FirstChild
        Do While Not rdo Is Nothing
            If rdo.NodeType = System.Xml.XmlNodeType.Element Then
                ' Elements without attributes are skipped rather than indexed, so hand-written
                ' elements with no attributes cause no error.
                If rdo.Attributes.Count > 0 Then
                    If rdo.Attributes.Item(0).Value = ValorAtributo Then
                        esta = True : Exit Do
                    End If
                End If
            End If
            rdo = rdo.NextSibling
        Loop
        ' With no match, the loop ends with rdo at Nothing, so this test only confirms that
        ' result.
        If esta = False Then rdo = Nothing
        Return rdo
    End Function

    ''' <summary>
    ''' Returns the first direct child whose node type is Text, or Nothing. CDATA, Whitespace and
    ''' SignificantWhitespace children are other node types and are skipped, so a value stored as
    ''' CDATA is not found.
    ''' </summary>
    Private Shared Function LocalizarElPrimerNodoDeTexto(ByRef NodoPadre As System.Xml.XmlNode) As System.Xml.XmlNode
        '*-------------------------------------------------------------------------*
        '*  proposito  : Localiza el un nodo hijo de tipo texto.                   *
        '*  parámetros :                                                           *
        '*      In      : NodoPadre      - Nodo inicio de la búsqueda              *
        '*      Out     :                                                          *
        '*  Retorno    : Devuelve el Nodo Especificado o Nothing si no lo halla.  *
        '*-------------------------------------------------------------------------*
        Dim rdo As System.Xml.XmlNode

        '==== Comprobando
        If NodoPadre Is Nothing Then Return Nothing

        '==== Logica, buscando la marca
        Dim incr As Integer
        Dim esta As Boolean = False
        rdo = Nothing
        For incr = 0 To NodoPadre.ChildNodes.Count - 1
            rdo = NodoPadre.ChildNodes.Item(incr)
            If rdo.NodeType = System.Xml.XmlNodeType.Text Then
                esta = True
                Exit For
            End If
        Next
        ' rdo still holds the last child examined when no Text node was found, so the flag turns
        ' that case into Nothing.
        If esta = False Then rdo = Nothing
        Return rdo
    End Function

#End Region

    '*-------------------------------------------------------------------------*
    '*      Creando el Documento Vacio en memoria                                             * 
    '*-------------------------------------------------------------------------*
    Private Function CrearDocumentoVacio() As String

        '================================================================================================================================================
        '*  Construye el documento vacio y le mete los comentarios del principio, incluida la definición del DTD. 
        '* ================================================================================================================================================
        '* - Crear el Nuevo Documento
        '* - Incluir su definición
        '* - Salvamos la definición del documento en un fichero, para poder comprobar que esta todo bien.
        mXmlDoc = New System.Xml.XmlDocument ' - Creamos el documento, el documento a cargar

        '* - Añadimos la declaración del documento
        mXmlDoc.AppendChild(newChild:=CrearDeclaracionDocumento(NodoDocumento:=mXmlDoc))

        '* - Añadimos el comentario inicial del fichero
        mXmlDoc.AppendChild(newChild:=IniFileXml2026.CrearComentarioPrincipal(NodoDocumento:=mXmlDoc))

        '* - Añadimos la declaración del DTD del documento (por el momento un comentario).
        mXmlDoc.AppendChild(newChild:=mXmlDoc.CreateComment(data:=" Definición de La DTD del documento "))
        '* (no se agrega como etiqueta para que no me de problemas  
        Dim CajaTmp01 As String
        ' CrearDocumentoVacio has by now started a new XmlDocument with the declaration, the main
        ' comment and a short DTD comment. This writer builds a second comment that names the
        ' external DTD file and shows how a DOCTYPE would refer to it.
        Using Comentario01 As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            Comentario01.WriteLine()
            Comentario01.WriteLine(" ¡¡¡ Atenci&#243;n !!!")
            ' NombreFicheroDTDFI reads ValorEntradaNombreFicheroFI, so a fresh document can only
            ' be built once a file name is known.
            Comentario01.WriteLine(" La DTD de este documento xml esta escrita en un fichero externo llamado [{0}] ", NombreFicheroDTDFI().Name)
            Comentario01.WriteLine(" Forma de llamar a un DTD externo  ")
            ' Character references such as &#243; are not expanded inside an XML comment, so the
            ' saved file shows them as written here.
            Comentario01.WriteLine(" Escribir la siguiente instrucci&#243;n justo debajo de la declaraci&#243;n &#60;?xml version={0}1.0{0} encoding={0}UTF-8{0}?&#62; ", IniFileXml2026.COMILLAS_DOBLES)
            Comentario01.WriteLine(" &#60;!DOCTYPE biblioteca SYSTEM {0}{1}{0}&#62;  ", IniFileXml2026.COMILLAS_DOBLES, NombreFicheroDTDFI().Name)
            Comentario01.WriteLine()
            Comentario01.Flush()
            CajaTmp01 = Comentario01.ToString()
        End Using
        mXmlDoc.AppendChild(newChild:=mXmlDoc.CreateComment(data:=CajaTmp01))

        '* - Escribimos La DTD en fichero. (Me aseguro de que se graba en fichero)
        '* - DTD Simplificado en memoria.
        CrearDTDDocumentoDos()

        '* Añadimos el Nodo Raiz
        '* -----------------------------------------------------------------------------*
        mXmlDoc.AppendChild(newChild:=mXmlDoc.CreateComment(data:=" Nodo Raíz del Documento "))
        ' By this point CrearDTDDocumentoDos has rewritten the DTD and, where missing, the help
        ' and schema files in the settings folder. The root comes after the declaration and
        ' comments. An XmlDocument accepts only one element child, so this is the single root.
        mNodoRaiz = mXmlDoc.CreateNode(type:=System.Xml.XmlNodeType.Element,
                                        prefix:=Nothing,
                                        name:=TEXTO_NODO_RAIZ,
                                        namespaceURI:=Nothing)
        mXmlDoc.AppendChild(newChild:=mNodoRaiz)


        '* Añadimos los elementos Obligatorios del Documento Raíz 
        '* -------------------------------------------------------------------------------*
        '* Añadimos los elementos de Referencias del Dublin Core
        '* -------------------------------------------------------------------------------*
        mNodoRaiz.AppendChild(newChild:=mXmlDoc.CreateComment(data:=" Referencias de Dublin Core "))
        ' The DublinCore block holds six link elements, each with rel and href attributes. Nothing
        ' in this class reads them back.
        mNodoDublinCore = mXmlDoc.CreateNode(type:=System.Xml.XmlNodeType.Element,
                                        prefix:=Nothing,
                                        name:=TEXTO_DUBLIN_CORE,
                                        namespaceURI:=Nothing)
        mNodoRaiz.AppendChild(newChild:=mNodoDublinCore)


        ' Eslabon is reused for each link. Every assignment creates a new element, which is
        ' appended before the variable is reassigned.
        Dim Eslabon As System.Xml.XmlElement

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.dc"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/dc/elements/1.1/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.dcterms"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/dc/terms/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.dcmitype"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/dc/dcmitype/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.cld"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/cld/terms/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.accmeth"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/cld/accmeth/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        Eslabon = mXmlDoc.CreateElement(name:=TEXTO_LINK)
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="rel")) '* Adding a new attribute (empty)
        Eslabon.Attributes("rel").Value = "scheme.accpol"
        Eslabon.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:="href")) '* Adding a new attribute (empty)
        Eslabon.Attributes("href").Value = "http://purl.org/cld/accpol/"
        mNodoDublinCore.AppendChild(newChild:=Eslabon)

        '* Añadimos la Identificación del Documento
        '* -------------------------------------------------------------------------------*
        mNodoRaiz.AppendChild(newChild:=mXmlDoc.CreateComment(data:="  Información sobre este Documento "))
        ' dc.description receives, in this order, title, creator, format, language, created and
        ' modified. That is the order the DTD and schema written for this document declare.
        mNodoIdentificacion = mXmlDoc.CreateNode(type:=System.Xml.XmlNodeType.Element,
                                    prefix:=Nothing,
                                    name:=TEXTO_IDENTIFICACION,
                                    namespaceURI:=Nothing)
        mNodoRaiz.AppendChild(newChild:=mNodoIdentificacion)

        ' Añadimos el título del Fichero de Configuración
        Dim LocalNodoIdentificacion As System.Xml.XmlElement
        Dim LocalNodoIdentificacionTexto As System.Xml.XmlText

        ' Fixed title text, written once when the document is built.
        LocalNodoIdentificacion = mXmlDoc.CreateElement(name:=TEXTO_TITLE)
        LocalNodoIdentificacionTexto = mXmlDoc.CreateTextNode(text:=" Fichero INI bajo formato XML ")
        LocalNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacionTexto)
        mNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacion)

        '* Añade el nodo del autor 
        Dim LocalNodoIdentificacionAutor As System.Xml.XmlElement
        Dim LocalTextoDeLaIdentificacion As System.Xml.XmlText
        ' dc.creator gets the scheme "dcterms.DCSV" and a multi-line text built from the author
        ' constants, with one name = value pair per line and semicolons between the pairs.
        LocalNodoIdentificacionAutor = mXmlDoc.CreateElement(name:=TEXTO_AUTOR)
        LocalNodoIdentificacionAutor.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:=TEXTO_SCHEME)) 'adding a new attribute (empty)
        LocalNodoIdentificacionAutor.Attributes(TEXTO_SCHEME).Value = "dcterms.DCSV"
        Dim LocalTextoAutor = String.Empty
        Using LocalStringWriter As New System.IO.StringWriter
            LocalStringWriter.WriteLine("")
            ' dc.creator sits two levels under the root, eight spaces in at four per level. Twelve
            ' spaces before each line of its text and eight before the closing tag make the
            ' hand-built text line up with the indented output.
            Dim cadenaAuxiliar As String = New String(c:=CChar(" "), count:=12)
            LocalStringWriter.WriteLine("{0}Nombre = {1};", cadenaAuxiliar, TEXTO_NOMBRE_AUTOR)
            LocalStringWriter.WriteLine("{0}Web = {1};", cadenaAuxiliar, TEXTO_WEB_AUTOR)
            LocalStringWriter.WriteLine("{0}Email = {1}", cadenaAuxiliar, TEXTO_EMAIL_AUTOR)
            cadenaAuxiliar = New String(c:=CChar(" "), count:=8)
            LocalStringWriter.Write("{0}", cadenaAuxiliar)
            LocalStringWriter.Flush()
            LocalTextoAutor = LocalStringWriter.ToString()
        End Using
        LocalTextoDeLaIdentificacion = mXmlDoc.CreateTextNode(LocalTextoAutor)
        LocalNodoIdentificacionAutor.AppendChild(newChild:=LocalTextoDeLaIdentificacion)
        mNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacionAutor)

        '* Añade el nodo del Formato
        Dim LocalNodoIdentificacionFormat As System.Xml.XmlElement
        LocalNodoIdentificacionFormat = mXmlDoc.CreateElement(name:=TEXTO_FORMAT)
        ' Fixed format text; like the other metadata, it is written once and never read back.
        LocalTextoDeLaIdentificacion = mXmlDoc.CreateTextNode(text:="Text/XML")
        LocalNodoIdentificacionFormat.AppendChild(newChild:=LocalTextoDeLaIdentificacion)
        mNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacionFormat)

        '* Añade el nodo del lenguage 
        Dim LocalNodoIdentificacionLenguaje As System.Xml.XmlElement
        LocalNodoIdentificacionLenguaje = mXmlDoc.CreateElement(name:=TEXTO_LENGUAJE)
        LocalNodoIdentificacionLenguaje.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:=TEXTO_SCHEME)) 'adding a new attribute (empty)
        ' The language element states its code scheme as ISO 639-3, and its text is "spa".
        LocalNodoIdentificacionLenguaje.Attributes(TEXTO_SCHEME).Value = "dcterms.ISO639-3"
        LocalTextoDeLaIdentificacion = mXmlDoc.CreateTextNode(text:="spa")
        LocalNodoIdentificacionLenguaje.AppendChild(newChild:=LocalTextoDeLaIdentificacion)
        mNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacionLenguaje)

        '* Añade el nodo de creación (inicio) del Documento
        Dim LocalNodoIdentificacionFechaCreacion As System.Xml.XmlElement
        ' The creation time is written once here and never changed; SaveXmlIni updates only
        ' dcterms.modified.
        LocalNodoIdentificacionFechaCreacion = mXmlDoc.CreateElement(name:=TEXTO_FECHA_CREACION)
        LocalNodoIdentificacionFechaCreacion.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:=TEXTO_SCHEME)) 'adding a new attribute (empty)
        LocalNodoIdentificacionFechaCreacion.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
        LocalTextoDeLaIdentificacion = mXmlDoc.CreateTextNode(text:=System.Xml.XmlConvert.ToString(DateAndTime.Now, System.Xml.XmlDateTimeSerializationMode.Utc))
        LocalNodoIdentificacionFechaCreacion.AppendChild(newChild:=LocalTextoDeLaIdentificacion)
        mNodoIdentificacion.AppendChild(newChild:=LocalNodoIdentificacionFechaCreacion)

        '* Añade el nodo de la última modificación del Documento (y de todos).
        mNodoFechaModificacion = mXmlDoc.CreateElement(name:=TEXTO_FECHA_MODIFICACION)
        mNodoFechaModificacion.Attributes.Append(node:=mXmlDoc.CreateAttribute(name:=TEXTO_SCHEME)) 'adding a new attribute (empty)
        mNodoFechaModificacion.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
        ' Both the element and its text node stay in fields, because SaveXmlIni rewrites this text
        ' on every save.
        mNodoFechaModificacionTexto = mXmlDoc.CreateTextNode(text:=System.Xml.XmlConvert.ToString(DateAndTime.Now, System.Xml.XmlDateTimeSerializationMode.Utc))
        mNodoFechaModificacion.AppendChild(newChild:=mNodoFechaModificacionTexto)
        mNodoIdentificacion.AppendChild(newChild:=mNodoFechaModificacion)

        '* Añadimos la sección para meter la información
        '* --------------------------------------------------------------------------------------*
        mNodoRaiz.AppendChild(newChild:=mXmlDoc.CreateComment(data:=" Valores Guardados en este Documento "))
        ' Secciones starts empty, and EscribirINI appends sections to it.
        mNodoSecciones = mXmlDoc.CreateElement(name:=TEXTO_SECCIONES)
        mNodoRaiz.AppendChild(newChild:=mNodoSecciones)


        ' Saving here puts the new document on disk at once and clears the pending flag. When
        ' called from LoadXmlIni's fallback, it overwrites the file that failed to load.
        SaveXmlIni()

        ' The OuterXml string is returned, but CreateIni and LoadXmlIni do not use it.
        Return mXmlDoc.OuterXml

    End Function

    Private Shared Function CrearDeclaracionDocumento(NodoDocumento As System.Xml.XmlDocument) As System.Xml.XmlDeclaration
        '*-************************************************************************************
        '*        Esta función crea la declaración del documento                             *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        ' <!-- Declaracion del documento -->
        '*-************************************************************************************
        Dim rdo As System.Xml.XmlDeclaration
        ' The declaration states version 1.0, standalone yes, and the EncodingName of
        ' Encoding.Unicode as its encoding, matching the UTF-16 writer SaveXmlIni uses.
        rdo = NodoDocumento.CreateXmlDeclaration(version:="1.0", encoding:=System.Text.Encoding.Unicode.EncodingName, standalone:="yes")
        Return rdo
    End Function

    ''' <summary>
    ''' Builds the comment at the top of the file that shows the traditional INI layout next to the
    ''' Sección and Clave layout used here. Labels are padded with dots to 12 characters and then
    ''' left-aligned in 13. "Contenido " is therefore written as "Contenido .. : Fichero INI bajo
    ''' formato XML".
    ''' </summary>
    Private Shared Function CrearComentarioPrincipal(NodoDocumento As System.Xml.XmlDocument) As System.Xml.XmlComment
        '*-************************************************************************************
        '*        Esta función crea el comentario principal del  documento                   *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim LocalTextoComentario As String
        Using LocalStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            LocalStringWriter.WriteLine()
            LocalStringWriter.WriteLine("{0,-13}: {1}", "Autor ".PadRight(totalWidth:=12, paddingChar:="."c), "Pedro Ruiz Gomez")
            ' The class name is read by reflection, so the comment follows the class if it is
            ' renamed.
            LocalStringWriter.WriteLine("{0,-13}: Generado por la clase {1}", "Generado ".PadRight(totalWidth:=12, paddingChar:="."c), System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            LocalStringWriter.WriteLine("{0,-13}: {1}", "Contenido ".PadRight(totalWidth:=12, paddingChar:="."c), "Fichero INI bajo formato XML")
            LocalStringWriter.WriteLine("{0,-13}: {1}", "Estructura ".PadRight(totalWidth:=12, paddingChar:="."c), "La información esta estructurada de la siguiente forma")
            LocalStringWriter.WriteLine()
            LocalStringWriter.WriteLine("    Formato INI Tradicional")
            LocalStringWriter.WriteLine("            [TextoSeccion]")
            LocalStringWriter.WriteLine("            TextoClave = TextoValor")
            LocalStringWriter.WriteLine("            TextoClave = TextoValor")
            LocalStringWriter.WriteLine()
            LocalStringWriter.WriteLine("   Formato INI en este documento")
            ' Element and attribute names in the example come from the constants, so the comment
            ' matches the format actually written.
            LocalStringWriter.WriteLine("   <{0}>", TEXTO_SECCIONES)
            LocalStringWriter.WriteLine("       <{0} {1}=TextoSeccion>", TEXTO_SECCION, TEXTO_ID_SECCION)
            LocalStringWriter.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
            LocalStringWriter.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
            LocalStringWriter.WriteLine("       </{0}> ", TEXTO_SECCION)
            LocalStringWriter.WriteLine("   </{0}>", TEXTO_SECCIONES)
            LocalStringWriter.WriteLine("")
            LocalStringWriter.WriteLine("Observaciones.: ")
            ' {0,60} right-aligns each line in 60 characters; a string of 60 or more characters is
            ' written as is.
            LocalStringWriter.WriteLine("{0,60}", "Como ya sabes, cualquier modificaci&#243;n de los valores de ")
            LocalStringWriter.WriteLine("{0,60}", "este fichero, se realiza bajo tu sola responsabilidad y ")
            LocalStringWriter.WriteLine("{0,60}", "sabiendo que puede originar que se pierda informaci&#243;n o ")
            LocalStringWriter.WriteLine("{0,60}", "que se cuelgue el programa                              ")
            LocalStringWriter.WriteLine("")
            LocalStringWriter.Flush()
            LocalTextoComentario = LocalStringWriter.ToString()
        End Using

        Dim rdo As System.Xml.XmlComment
        rdo = NodoDocumento.CreateComment(data:=LocalTextoComentario.ToString)

        Return rdo
    End Function

    ''' <summary>
    ''' Returns the double-quote character from its code point. The comment, help and schema texts
    ''' use it to write quoted attribute values inside format strings.
    ''' </summary>
    Private Shared Function COMILLAS_DOBLES() As Char
        '*-************************************************************************************
        '*        Esta Propiedad devuelve el caracter comilla doble '"'                      *
        '*            es lo mismo que utilizar vbDobleCuote                                  *
        '*                                                                                   *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim rdo As Char
        rdo = CChar(Char.ConvertFromUtf32(34))
        Return rdo
    End Function

#Region "Ficheros asociados al Documento INI xml (DTD y Schema para xml)"
    ''' <summary>
    ''' The help, DTD and schema files live in the settings file's folder, so each settings folder
    ''' gets its own copies.
    ''' </summary>
    Private Function NombreFicheroDTDExplicacionFI() As System.IO.FileInfo
        '*-************************************************************************************
        '*  proposito   : Esta propiedad devuelve el nombre del fichero que tiene las        *
        '*                  explicaciones del DTD.                                           *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim rdo As System.IO.FileInfo
        rdo = New System.IO.FileInfo(System.IO.Path.Combine(path1:=ValorEntradaNombreFicheroFI.DirectoryName, path2:="IniXmlAyuda.txt"))
        Return rdo
    End Function

    Private Function NombreFicheroDTDFI() As System.IO.FileInfo
        '*-************************************************************************************
        '*  proposito   : Esta propiedad devuelve el nombre del fichero que tiene las        *
        '*                  instrucciones del DTD.                                           *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim rdo As System.IO.FileInfo
        ' The name is a fixed literal rather than one derived from the settings file, so every
        ' settings file in a folder refers to the same DTD file.
        rdo = New System.IO.FileInfo(System.IO.Path.Combine(path1:=ValorEntradaNombreFicheroFI.DirectoryName, path2:="IniSystem.Xml.dtd"))
        Return rdo
    End Function

    Private Function NombreFicheroSchemaFI() As System.IO.FileInfo
        '*-************************************************************************************
        '*  proposito   : Esta propiedad devuelve el nombre del fichero que tiene las        *
        '*                  instrucciones del Schema                                         *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Dim rdo As System.IO.FileInfo
        ' Also a fixed name, shared by all settings files in the same folder.
        rdo = New System.IO.FileInfo(System.IO.Path.Combine(path1:=ValorEntradaNombreFicheroFI.DirectoryName, path2:="IniXmlSchema.xml"))
        Return rdo
    End Function

    ''' <summary>
    ''' Writes the help text that explains the DTD, but only when the file is not there yet, so an
    ''' existing help file is never refreshed.
    ''' </summary>
    Private Sub EscribirFicheroComentario()

        '*-************************************************************************************
        '*  proposito   : Escribe el fichero que tiene las nstrucciones del DTD.             *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        If NombreFicheroDTDExplicacionFI().Exists = True Then Exit Sub

        '* ------------------------------------------------------*
        '*  Obtener el Texto que vamos a grabar.                 *
        '* ------------------------------------------------------*
        Dim CajaTexto As String
        ' The text is a block of explanations followed by the same DTD lines CrearDTDDocumentoDos
        ' writes. Some element names come from the constants and others are literal text.
        Using localStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            localStringWriter.WriteLine()
            localStringWriter.WriteLine("/** ")

            localStringWriter.WriteLine("' Forma de llamar a un DTD externo  ")
            localStringWriter.WriteLine("' Escribir la siguiente instrucción justo debajo de la declaración <?xml version={0}1.0{0} encoding={0}UTF-8{0}?> ", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("'  <!DOCTYPE biblioteca SYSTEM {0}{1}{0}>  ", IniFileXml2026.COMILLAS_DOBLES, NombreFicheroDTDFI().Name)
            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("' Elementos  ")
            localStringWriter.WriteLine("'  Ejemplo :<!ELEMENT {0} ({1}, {2}, {3})>", TEXTO_NODO_RAIZ, TEXTO_DUBLIN_CORE, TEXTO_IDENTIFICACION, TEXTO_SECCIONES)
            localStringWriter.WriteLine("'  Declara que el elemento ({0}) debe contener los elementos  ({1}, {2}, {3})>, y en ese orden específico. ", TEXTO_NODO_RAIZ, TEXTO_DUBLIN_CORE, TEXTO_IDENTIFICACION, TEXTO_SECCIONES)
            localStringWriter.WriteLine("'  El Carácter '*' indica (cero o más repeticiones)   ")
            localStringWriter.WriteLine("'  la palabra clave (EMPTY) se utiliza para declarar elementos que NO pueden contener contenido interno.  ")

            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("' Atributos  ")
            localStringWriter.WriteLine("'  (#PCDATA): Estos elementos están definidos para contener texto sin formato (Parsed Character Data),")
            localStringWriter.WriteLine("'   lo que significa que pueden contener cualquier texto.  ")
            localStringWriter.WriteLine("'  (CDATA) permite cualquier tipo de datos de caracteres, incluyendo ")
            localStringWriter.WriteLine("'  texto, números, símbolos y caracteres especiales.")
            localStringWriter.WriteLine("'   No se aplican restricciones especiales a los valores del atributo.  ")

            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("' Valores de los atributos  ")
            localStringWriter.WriteLine("'  (#REQUIRED). El atributo es de carácter obligatorio.  ")
            localStringWriter.WriteLine("'  (#IMPLIED). El atributo es opcional.  ")
            localStringWriter.WriteLine("'  El atributo (ID) debe ser un identificador único en todo el documento.  ")
            localStringWriter.WriteLine("'  Además, el valor de un atributo de tipo ID debe cumplir con las reglas de los NMTOKENs,  ")
            localStringWriter.WriteLine("'  que son cadenas de caracteres que solo pueden contener  ")
            localStringWriter.WriteLine("'  letras minúsculas, letras mayúsculas, números, puntos(.), ")
            localStringWriter.WriteLine("'  guiones medios (-), guiones bajos (_), o el carácter dos puntos (:). ")
            localStringWriter.WriteLine("'  Ten en cuenta también que un valor de ID debe comenzar con una letra. ")
            localStringWriter.WriteLine("'  El atributo IDREF hace referencia al valor de un atributo ID existente en otro elemento. ")

            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("' ---------------------------------------------------------------------- ")
            localStringWriter.WriteLine("'  La DTD (en fichero independiente")
            localStringWriter.WriteLine("' ----------------------------------------------------------------------")
            localStringWriter.WriteLine("'    <!-- Declara que el elemento (ArchivoINIXml) debe contener los elementos")
            localStringWriter.WriteLine("'         (DublinCore, dc.description, Secciones), y en ese orden específico.-->")
            localStringWriter.WriteLine("'    <!ELEMENT ArchivoINIXml (DublinCore, dc.description, Secciones)>")
            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("'    <!-- ")
            localStringWriter.WriteLine("'    El elemento(DublinCore) puede estar  ('*' cero o más repeticiones) ")
            localStringWriter.WriteLine("'    debe contener el elemento (link) que puede estar  ('*' cero o más repeticiones) ")
            localStringWriter.WriteLine("'    el elemento(link) debe contener el atributo (rel) y el atributo (href) ")
            localStringWriter.WriteLine("'    Modificadores:")
            localStringWriter.WriteLine("'    (EMPTY) El elementos NO puede tener contenido interno. ")
            localStringWriter.WriteLine("'    (CDATA) El atributo permite cualquier tipo de datos de caracteres ")
            localStringWriter.WriteLine("'    (#IMPLIED). El atributo es opcional.")
            localStringWriter.WriteLine("'    -->")
            localStringWriter.WriteLine("'    <!ELEMENT DublinCore (link)*>")
            localStringWriter.WriteLine("'    <!ELEMENT link EMPTY>")
            localStringWriter.WriteLine("'    <!ATTLIST link rel CDATA #IMPLIED>")
            localStringWriter.WriteLine("'    <!ATTLIST link href CDATA #IMPLIED>")

            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("'    <!-- Declara que el elemento (dc.description) debe contener los elementos")
            localStringWriter.WriteLine("'         (dc.title, dc.creator, dc.format, dc.language, dcterms.created, dcterms.modified), y en ese orden específico.-->")
            localStringWriter.WriteLine("'    <!ELEMENT dc.description (dc.title, dc.creator, dc.format, dc.language, dcterms.created, dcterms.modified) >")

            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("'    <!-- El elemento (dc.title) tiene el modificador (#PCDATA):")
            localStringWriter.WriteLine("'         puede contener texto sin formato (Parsed Character Data), lo que significa que pueden contener cualquier texto.-->")
            localStringWriter.WriteLine("'    ")
            localStringWriter.WriteLine("' ")
            localStringWriter.WriteLine("'    <!ELEMENT dc.title (#PCDATA)>")
            localStringWriter.WriteLine("'    <!-- El elemento (dc.creator) esta definido como (#PCDATA): lo que significa que pueden contener cualquier texto. ")
            localStringWriter.WriteLine("'         Tiene un atributo (scheme) con los modificadores ")
            localStringWriter.WriteLine("'         (CDATA) El atributo permite cualquier tipo de datos de caracteres ")
            localStringWriter.WriteLine("'         (#IMPLIED). El atributo es opcional.")
            localStringWriter.WriteLine("'     -->")
            localStringWriter.WriteLine("'    <!ELEMENT dc.creator (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST dc.creator scheme CDATA #IMPLIED>")
            localStringWriter.WriteLine("'    <!-- Las mismas consideraciones que para el elemento  ((dc.creator)) -->")
            localStringWriter.WriteLine("'    <!ELEMENT dc.format (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST dc.format scheme CDATA #IMPLIED>")
            localStringWriter.WriteLine("'    <!ELEMENT dc.language (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST dc.language scheme CDATA #IMPLIED>")
            localStringWriter.WriteLine("'    <!ELEMENT dcterms.created (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST dcterms.created scheme CDATA #IMPLIED>")
            localStringWriter.WriteLine("'    <!ELEMENT dcterms.modified (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST dcterms.modified scheme CDATA #IMPLIED>")
            localStringWriter.WriteLine("' ")

            localStringWriter.WriteLine("'    <!-- ")
            localStringWriter.WriteLine("'    El elemento(Secciones) puede estar  ('*' cero o más repeticiones) ")
            localStringWriter.WriteLine("'    debe contener el elemento (Sección) que puede estar  ('*' cero o más repeticiones) ")
            localStringWriter.WriteLine("'    El elemento(Sección), tiene el atributo (IdSeccion) que identifica de quien son los datos")
            localStringWriter.WriteLine("'    El atributo(IdSeccion) tiene los modificadores ")
            localStringWriter.WriteLine("'    (#REQUIRED). El atributo es de carácter obligatorio.  ")
            localStringWriter.WriteLine("'    (ID) debe ser un identificador único en todo el documento")
            localStringWriter.WriteLine("'    El elemento(Sección) debe contener el elemento (Clave)")
            localStringWriter.WriteLine("'    El elemento(Clave) Tiene un atributo llamado (Key)")
            localStringWriter.WriteLine("'    que identifica el tipo de dato que se guarda")
            localStringWriter.WriteLine("'    -->")
            localStringWriter.WriteLine("'    <!ELEMENT Secciones (Sección)*>")
            localStringWriter.WriteLine("'    <!ELEMENT Sección (Clave)*>")
            localStringWriter.WriteLine("'    <!ATTLIST Sección IdSeccion ID #REQUIRED>")
            localStringWriter.WriteLine("'    <!ELEMENT Clave (#PCDATA)>")
            localStringWriter.WriteLine("'    <!ATTLIST Clave Key CDATA #REQUIRED>")
            localStringWriter.WriteLine("'")
            localStringWriter.WriteLine("'")
            localStringWriter.WriteLine("'/Eof ")
            localStringWriter.WriteLine("*/ ")
            localStringWriter.WriteLine()
            localStringWriter.Flush()
            CajaTexto = localStringWriter.ToString()
        End Using

        '* ------------------------------------------------------*
        '* grabar la informacion en el fichero.
        '* ------------------------------------------------------*
        Using localFileSaveTxtCqs2024 As New Dll_Infraestructura2026.Util.IO.FileSaveTxtCqs2024()
            ' Writing is handed to FileSaveTxtCqs2024, which receives the target file and the
            ' text; ExecuteTrabajo does the work, and the Using block disposes the writer
            ' afterwards.
            localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroDTDExplicacionFI()
            localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = CajaTexto
            localFileSaveTxtCqs2024.ExecuteTrabajo()
        End Using

    End Sub

    ''' <summary>
    ''' Writes an XML Schema describing the same structure as the DTD, again only when the schema
    ''' file does not exist yet.
    ''' </summary>
    Private Sub EscribirSchema()
        '* comprobar que no existe.
        If NombreFicheroSchemaFI().Exists = True Then Exit Sub

        '* ------------------------------------------------------*
        '*  Obtener el Texto que vamos a grabar.                 *
        '* ------------------------------------------------------*
        Dim CajaTexto As String = String.Empty
        Using localStringWriter As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            ' COMILLAS_DOBLES is passed as argument 0, so each {0} in these lines becomes a double
            ' quote around an attribute value.
            localStringWriter.WriteLine("  <?xml version={0}1.0{0} encoding={0}UTF-8{0}?> ", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("  <xs:schema xmlns:xs = {0}http://www.w3.org/2001/XMLSchema{0} elementFormDefault={0}qualified{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("   <xs:element name = {0}ArchivoINIXml{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType>")
            localStringWriter.WriteLine("         <xs:sequence>")
            localStringWriter.WriteLine("             <xs:element ref={0}DublinCore{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("             <xs:element ref={0}dc.description{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("             <xs:element ref={0}Secciones{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         </xs:sequence>")
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name={0}DublinCore{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       <xs:complexType>")
            localStringWriter.WriteLine("           <xs:sequence>")
            localStringWriter.WriteLine("               <xs:element ref={0}link{0} maxOccurs={0}unbounded{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("           </xs:sequence>")
            localStringWriter.WriteLine("       </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name = {0}link{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType>")
            localStringWriter.WriteLine("         <xs:attribute name={0}href{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         <xs:attribute name={0}rel{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name={0}dc.description{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       <xs:complexType>")
            localStringWriter.WriteLine("           <xs:sequence>")
            localStringWriter.WriteLine("               <xs:element name={0}dc.title{0} type={0}xs:string{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("               <xs:element ref={0}dc.creator{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("               <xs:element name={0}dc.format{0} type={0}xs:string{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("               <xs:element ref={0}dc.language{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("               <xs:element ref={0}dcterms.created{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("               <xs:element ref={0}dcterms.modified{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("           </xs:sequence>")
            localStringWriter.WriteLine("       </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name = {0}dc.creator{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name={0}dc.language{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       <xs:complexType mixed={0}true{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("           <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name = {0}dcterms.created{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name={0}dcterms.modified{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       <xs:complexType mixed={0}true{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("           <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name = {0}Secciones{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType>")
            localStringWriter.WriteLine("         <xs:sequence>")
            ' Sección inside Secciones, and Clave inside Sección, are declared with maxOccurs
            ' unbounded, matching the repeated elements EscribirINI appends.
            localStringWriter.WriteLine("             <xs:element ref={0}Sección{0} maxOccurs={0}unbounded{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         </xs:sequence>")
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name={0}Sección{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       <xs:complexType>")
            localStringWriter.WriteLine("           <xs:sequence>")
            localStringWriter.WriteLine("               <xs:element ref={0}Clave{0} maxOccurs={0}unbounded{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("           </xs:sequence>")
            localStringWriter.WriteLine("           <xs:attribute name={0}IdSeccion{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("       </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine("   <xs:element name = {0}Clave{0} >", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("         <xs:attribute name={0}Key{0} type={0}xs:string{0} use={0}required{0}/>", IniFileXml2026.COMILLAS_DOBLES)
            localStringWriter.WriteLine("     </xs:complexType>")
            localStringWriter.WriteLine("   </xs:element>")
            localStringWriter.WriteLine(" </xs:schema>")
            localStringWriter.WriteLine(" ")
            localStringWriter.Flush()
            CajaTexto = localStringWriter.ToString()
        End Using

        '* ------------------------------------------------------*
        '* grabar la informacion en el fichero.
        '* ------------------------------------------------------*
        Using localFileSaveTxtCqs2024 As New Dll_Infraestructura2026.Util.IO.FileSaveTxtCqs2024()
            localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroSchemaFI()
            localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = CajaTexto
            localFileSaveTxtCqs2024.ExecuteTrabajo()
        End Using

    End Sub
#End Region

    ''' <summary>
    ''' Makes sure the settings folder exists, then writes the three companion files. The help text
    ''' and schema are written only when missing; the DTD is written every time, after any previous
    ''' copy is deleted.
    ''' </summary>
    Private Sub CrearDTDDocumentoDos()

        '*-************************************************************************************
        '*  proposito   : Escribir el fichero que tienen las instrucciones del DTD.          *
        '*                  Al utilizar un metodo separado no me hace falta utilizar         *
        '*                  sistema para incluirlo en la definicion del XML.                 *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------

        '* Creo el directorio en el caso de que no exista.
        If ValorEntradaNombreFicheroFI.Directory.Exists = False Then
            ' Creates the folder when a fresh document is built before CreateIni has created it,
            ' for example from LoadXmlIni's fallback.
            ValorEntradaNombreFicheroFI.Directory.Create()
        End If

        '*-************************************************************************************
        '*  Se borra el fichero en el directorio destino en el caso de que exista,      
        '*  eso es para asegurarme de que no me queda un fichero viejo                       *
        '* ------------------------------------------------------------------------------------------------------------------------------------------------------------------
        If NombreFicheroDTDFI().Exists = True Then
            ' Deleting first means the DTD written below always reflects the current constants.
            ' The help and schema files keep whatever content they were first written with.
            NombreFicheroDTDFI().Delete()
        End If

        '* Escribir el fichero de comentario y el schema
        EscribirFicheroComentario()
        EscribirSchema()

        '* ------------------------------------------------------*
        '*  Obtener el Texto que vamos a grabar.                *
        '* ------------------------------------------------------*
        Dim CajaTexto As String = String.Empty
        Using EscritorDeCadenas As New System.IO.StringWriter(CultureInfo.CurrentCulture)
            ' Each line is one DTD declaration built from the constants. The first reads <!ELEMENT
            ' ArchivoINIXml (DublinCore, dc.description, Secciones)>.
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} ({1}, {2}, {3})>", TEXTO_NODO_RAIZ, TEXTO_DUBLIN_CORE, TEXTO_IDENTIFICACION, TEXTO_SECCIONES)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_DUBLIN_CORE, TEXTO_LINK)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} EMPTY>", TEXTO_LINK)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} rel CDATA #IMPLIED>", TEXTO_LINK)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} href CDATA #IMPLIED>", TEXTO_LINK)

            EscritorDeCadenas.WriteLine("<!ELEMENT {0} ({1}, {2}, {3}, {4}, {5}, {6}) >", TEXTO_IDENTIFICACION, TEXTO_TITLE, TEXTO_AUTOR, TEXTO_FORMAT, TEXTO_LENGUAJE, TEXTO_FECHA_CREACION, TEXTO_FECHA_MODIFICACION)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_TITLE)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_AUTOR)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_AUTOR)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FORMAT)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FORMAT)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_LENGUAJE)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_LENGUAJE)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_CREACION)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_CREACION)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_MODIFICACION)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_MODIFICACION)

            EscritorDeCadenas.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCIONES, TEXTO_SECCION)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCION, TEXTO_CLAVE)
            ' IdSeccion is declared as an ID attribute and Key as plain CDATA; both are #REQUIRED.
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} {1} ID #REQUIRED>", TEXTO_SECCION, TEXTO_ID_SECCION)
            EscritorDeCadenas.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_CLAVE)
            EscritorDeCadenas.WriteLine("<!ATTLIST {0} {1} CDATA #REQUIRED>", TEXTO_CLAVE, TEXTO_ID_CLAVE)

            EscritorDeCadenas.Flush()
            CajaTexto = EscritorDeCadenas.ToString()
        End Using

        '* ------------------------------------------------------*
        '* grabar la informacion en el fichero.
        '* ------------------------------------------------------*
        Using localFileSaveTxtCqs2024 As New Dll_Infraestructura2026.Util.IO.FileSaveTxtCqs2024()
            ' The DTD goes to the fixed file name in the settings folder, through the same writer
            ' helper as the other two files.
            localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroDTDFI()
            localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = CajaTexto
            localFileSaveTxtCqs2024.ExecuteTrabajo()
        End Using

    End Sub

#Region "  Implementacion de la interface"
    ''' <summary>
    ''' Encodes the value before storing it: "Muy bajito" is stored as "Muy_x0020_bajito", and
    ''' Nothing or blank input as CADENA_VACIA. Reads decode it back, so GetString returns the
    ''' original text. Section and key names are encoded separately inside EscribirINI.
    ''' </summary>
    Public Sub WriteValue(sectionName As String, keyName As String, value As String) Implements IIniFile.WriteValue
        value = EncodeValor(value)
        EscribirINI(sectionName, keyName, value)
    End Sub

    ''' <summary>
    ''' Numbers are written with the invariant culture, so 1234.5 is stored as "1234.5" whatever the
    ''' current culture, and GetDouble parses with the same culture. They are not encoded, and
    ''' Decode leaves them unchanged on the way back.
    ''' </summary>
    Public Sub WriteValue(sectionName As String, keyName As String, value As Double) Implements IIniFile.WriteValue
        Dim cadena As String = System.Convert.ToString(value, provider:=CultureInfo.InvariantCulture)
        EscribirINI(sectionName, keyName, cadena)
    End Sub

    Public Sub WriteValue(sectionName As String, keyName As String, value As Short) Implements IIniFile.WriteValue
        ' Same invariant conversion as the Double overload: -42 is stored as "-42".
        Dim cadena As String = System.Convert.ToString(value, provider:=CultureInfo.InvariantCulture)
        EscribirINI(sectionName, keyName, cadena)
    End Sub

    Public Sub WriteValue(sectionName As String, keyName As String, value As Integer) Implements IIniFile.WriteValue
        ' Same invariant conversion; the full Integer range has no group separators, so it parses
        ' back with Integer.Parse.
        Dim cadena As String = System.Convert.ToString(value, provider:=CultureInfo.InvariantCulture)
        EscribirINI(sectionName, keyName, cadena)
    End Sub

    Public Sub WriteValue(sectionName As String, keyName As String, value As Single) Implements IIniFile.WriteValue
        ' Same invariant conversion. GetSingle is not part of the shown members, so a Single
        ' written here is read back with GetDouble or GetString.
        Dim cadena As String = System.Convert.ToString(value, provider:=CultureInfo.InvariantCulture)
        EscribirINI(sectionName, keyName, cadena)
    End Sub

    ''' <summary>
    ''' Stored as Boolean.TrueString or Boolean.FalseString, that is "True" or "False", which
    ''' GetBoolean compares ignoring case.
    ''' </summary>
    Public Sub WriteValue(sectionName As String, keyName As String, value As Boolean) Implements IIniFile.WriteValue
        Dim cadena As String
        If value = True Then
            cadena = Boolean.TrueString
        Else
            cadena = Boolean.FalseString
        End If
        EscribirINI(sectionName, keyName, cadena)
    End Sub
    ''' <summary>
    ''' The True or False result of BorrarClave is discarded. The change stays in memory until the
    ''' next save, Flush or Dispose.
    ''' </summary>
    Public Sub DeleteKey(sectionName As String, claveABorrar As String) Implements IIniFile.DeleteKey
        BorrarClave(sectionName, claveABorrar)
    End Sub

    Public Sub DeleteSection(sectionName As String) Implements IIniFile.DeleteSection
        ' The result of BorrarSeccion is discarded too; the deleted section disappears from the
        ' file only at the next save.
        BorrarSeccion(sectionName)
    End Sub

    ''' <summary>
    ''' Reads through LeerINI with the default converted to invariant text, then parses the result
    ''' with the invariant culture. A missing key therefore returns defaultValue after one round
    ''' trip through text.
    ''' </summary>
    Public Function GetDouble(sectionName As String, keyClave As String, defaultValue As Double) As Double Implements IIniFile.GetDouble

        Dim rdoDouble As Double
        Try

            Dim lpDefault As String = System.Convert.ToString(defaultValue, provider:=CultureInfo.InvariantCulture)
            Dim rdoAux As String = LeerINI(sectionName, keyClave, lpDefault)
            ' A stored "0" returns 0 without parsing.
            If rdoAux = IniFileXml2026.CADENA_VACIA OrElse rdoAux = "0" Then
                rdoDouble = 0
            Else
                rdoDouble = Double.Parse(rdoAux, provider:=CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            ' Any failure returns 0 rather than defaultValue. That covers text that does not
            ' parse, such as "abc", an empty stored value, and blank section or key names, whose
            ' ArgumentException from LeerINI is caught here.
            rdoDouble = 0
        End Try
        Return rdoDouble

    End Function

    ''' <summary>
    ''' Same pattern as GetDouble for Short. A stored value outside the Short range, such as
    ''' "40000", overflows in Short.Parse and yields 0.
    ''' </summary>
    Public Function GetInt16(sectionName As String, keyClave As String, defaultValue As Short) As Short Implements IIniFile.GetInt16
        Dim rdoShort As Short
        Try
            Dim lpDefault As String = System.Convert.ToString(defaultValue, provider:=CultureInfo.InvariantCulture)
            Dim rdoAux As String = LeerINI(sectionName, keyClave, lpDefault)
            If rdoAux = IniFileXml2026.CADENA_VACIA OrElse rdoAux = "0" Then
                rdoShort = 0
            Else
                rdoShort = Short.Parse(rdoAux, provider:=CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            rdoShort = 0
        End Try
        Return rdoShort

    End Function

    ''' <summary>
    ''' Same pattern for Integer. "3.5" does not parse as an integer and yields 0.
    ''' </summary>
    Public Function GetInt32(sectionName As String, keyClave As String, defaultValue As Integer) As Integer Implements IIniFile.GetInt32
        Dim rdoInteger As Integer
        Try
            Dim lpDefault As String = System.Convert.ToString(defaultValue, provider:=CultureInfo.InvariantCulture)
            Dim rdoAux As String = LeerINI(sectionName, keyClave, lpDefault)
            If rdoAux = IniFileXml2026.CADENA_VACIA OrElse rdoAux = "0" Then
                rdoInteger = 0
            Else
                rdoInteger = Integer.Parse(rdoAux, provider:=CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            rdoInteger = 0
        End Try
        Return rdoInteger
    End Function

    ''' <summary>
    ''' Returns True only when the stored text equals "True" ignoring case, so "true" and "TRUE"
    ''' give True while "1" or "yes" give False. A missing key returns defaultValue by way of its
    ''' string form; any exception gives False.
    ''' </summary>
    Public Function GetBoolean(sectionName As String, keyClave As String, defaultValue As Boolean) As Boolean Implements IIniFile.GetBoolean
        Dim rdoBooleano As Boolean
        Try
            Dim lpDefault As String
            If defaultValue = True Then
                lpDefault = Boolean.TrueString
            Else
                lpDefault = Boolean.FalseString
            End If
            Dim rdoAux As String = LeerINI(sectionName, keyClave, lpDefault)
            If rdoAux = IniFileXml2026.CADENA_VACIA Then
                rdoBooleano = False
            Else
                ' Both sides are upper-cased and then compared ignoring case with the current
                ' culture.
                If String.Equals(rdoAux.ToUpper, Boolean.TrueString.ToUpper, StringComparison.CurrentCultureIgnoreCase) = True Then
                    rdoBooleano = True
                Else
                    rdoBooleano = False
                End If
            End If
        Catch ex As Exception
            rdoBooleano = False
        End Try
        Return rdoBooleano
    End Function

    ''' <summary>
    ''' No conversion. Values written by WriteValue(String) come back decoded, a stored empty marker
    ''' comes back as String.Empty, and a missing key returns defaultValue, with a blank default
    ''' turned into String.Empty.
    ''' </summary>
    Public Function GetString(sectionName As String, keyClave As String, defaultValue As String) As String Implements IIniFile.GetString
        Dim rdo As String = LeerINI(sectionName, keyClave, defaultValue)
        Return rdo
    End Function

    ''' <summary>
    ''' Saves unconditionally, even with no pending change, so each call also updates
    ''' dcterms.modified.
    ''' </summary>
    Public Sub Flush() Implements IIniFile.Flush
        '*-------------------------------------------------------------------------*
        '*  proposito :                                                            *
        '*   Fuerza la escritura a disco del documento xml                         *
        '*-------------------------------------------------------------------------*
        SaveXmlIni()
    End Sub

    Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames
        Throw New NotImplementedException()
    End Function

    Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames
        Throw New NotImplementedException()
    End Function

    Public Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary
        Throw New NotImplementedException()
    End Function

    Public Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList
        Throw New NotImplementedException()
    End Function


    ''' <summary>
    ''' Set once by Dispose(True) and exposed through IsDisposed.
    ''' </summary>
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Only the call with True does any work, and only the first time. It saves when there is an
    ''' unsaved change, then drops every document and node reference and the file name. The branch
    ''' for the False call is empty.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' Marked as disposed before saving. If SaveXmlIni throws, a later Dispose call
                ' does nothing and the change stays unsaved.
                Me.campoDisposedValue = True
                If Me.semaforoPendienteDeGrabacion = True Then
                    Me.SaveXmlIni()
                    ' After a save, the calling thread is blocked for 500 milliseconds before the
                    ' references are dropped.
                    System.Threading.Thread.Sleep(500)
                End If
                ' Once these are Nothing, reads answer with their defaults because LeerINI finds
                ' no document, and SaveXmlIni or Flush throws ArgumentNullException because the
                ' file name is gone.
                If Me.mXmlDoc IsNot Nothing Then Me.mXmlDoc = Nothing
                If Me.mNodoRaiz IsNot Nothing Then Me.mNodoRaiz = Nothing
                If Me.mNodoSecciones IsNot Nothing Then Me.mNodoSecciones = Nothing
                If Me.mNodoSeccion IsNot Nothing Then Me.mNodoSeccion = Nothing
                If Me.mNodoClave IsNot Nothing Then Me.mNodoClave = Nothing
                If Me.mNodoValor IsNot Nothing Then Me.mNodoValor = Nothing
                If Me.mNodoIdentificacion IsNot Nothing Then Me.mNodoIdentificacion = Nothing
                If Me.mNodoFechaModificacion IsNot Nothing Then Me.mNodoFechaModificacion = Nothing
                If Me.mNodoFechaModificacionTexto IsNot Nothing Then Me.mNodoFechaModificacionTexto = Nothing
                If Me.mNodoSeccionPlantilla IsNot Nothing Then Me.mNodoSeccionPlantilla = Nothing
                If Me.mNodoClavePlantilla IsNot Nothing Then Me.mNodoClavePlantilla = Nothing
                If Me.mNodoValorPlantilla IsNot Nothing Then Me.mNodoValorPlantilla = Nothing
                '* Esto es lo último que se debe borrar, ya que los nodos que tengan información, en el momento de borrar. 
                If Me.campoNombreFicheroFI IsNot Nothing Then Me.campoNombreFicheroFI = Nothing
                ' The flag is cleared so a later call, had it passed the disposed check, would not
                ' try to save again.
                Me.semaforoPendienteDeGrabacion = False
            Else
            End If


        End If
    End Sub

    '   // - Este código se añade para permitir la implementación
    '   //   correcta del patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) does the work; SuppressFinalize tells the runtime not to finalize this
        ' object.
        Dispose(paramQuienMeLLama:=True)
        GC.SuppressFinalize(obj:=Me)
    End Sub

#End Region

#Region "Autotest"

    ''' <summary>
    ''' Private self-test. It opens a file at a fixed absolute path, writes two sections by calling
    ''' EscribirINI directly, saves, reads two values back, deletes a key and a section, and reports
    ''' each mismatch in a message box. Values written this way skip the encoding that
    ''' WriteValue(String) applies.
    ''' </summary>
    Private Shared Sub Autotest()
        Dim miCaja As New System.Text.StringBuilder
        Dim saltoLinea As String = vbCrLf
        miCaja.Append("Prueba auto test de fichero INI en XML" & saltoLinea)

        '* Para probar el fichero va a grabar varios valores y luego los va
        '* a comprobar si se han grabado bien.
        Using localInifile As New IniFileXml2026(New System.IO.FileInfo(fileName:="E:\pololo.IniXml"))
            '* Grabamos las claves de la primera sección.
            localInifile.EscribirINI(sSeccion:="Primero", sClave:="Alto", sValor:="Muy altito")
            ' Three keys in one section cover Case 01 for the first write and Case 02 for the next
            ' two.
            localInifile.EscribirINI("Primero", "Bajo", "Muy bajito")
            localInifile.EscribirINI("Primero", "Medio", "Muy medianito")

            '* Grabamos las claves de la segunda sección.
            localInifile.EscribirINI("Se gundo", "uno", "primero")
            ' Names with spaces exercise the encoding: "Se gundo" is stored as IdSeccion
            ' "Se_x0020_gundo" and "segun do" as Key "segun_x0020_do". LeerINI must encode them
            ' the same way to find them again.
            localInifile.EscribirINI("Se gundo", "dos", "segundo")
            localInifile.EscribirINI("Se gundo", "segun do", "funciona")
            localInifile.EscribirINI("Se gundo", "tr es", "tercero")

            '* Salvamos el fichero
            localInifile.SaveXmlIni()

            '* Leemos dos claves para comprobar que estan correctas
            If localInifile.LeerINI("Primero", "Bajo", "Valor_por_defecto_1") <> "Muy bajito" Then miCaja.Append("Problemas en la lectura(1), o no escribe o no lee bien" & saltoLinea)
            ' A read that returns its default instead of the written text shows that a write or a
            ' lookup failed.
            If localInifile.LeerINI("Se gundo", "uno", "Valor_por_defecto_2") <> "primero" Then miCaja.Append("Problemas en la lectura(2), o no escribe o no lee bien" & saltoLinea)

            '* Probar borrar una clave y una sección
            localInifile.BorrarClave("Se gundo", "uno")
            ' After BorrarClave the key must be gone, so LeerINI has to fall back to the given
            ' default.
            If localInifile.LeerINI("Se gundo", "uno", "Valor_por_defecto_3") <> "Valor_por_defecto_3" Then miCaja.Append("Problemas en BorrarClave" & saltoLinea)
            localInifile.BorrarSeccion("Primero")
            ' Deleting the section removes all its keys, so reading "Medio" from it must also give
            ' the default.
            If localInifile.LeerINI(sSeccion:="Primero", sClave:="Medio", sValorPorDefecto:="Valor_por_defecto_3") <> "Valor_por_defecto_3" Then miCaja.Append("Problemas en seccion" & saltoLinea)

            '* Salida 
            miCaja.Append("Fin del auto test" & saltoLinea)

            ' The report shows one line per failed check. Leaving the Using block then disposes
            ' the instance, and that save stores the deletions made after the explicit save.
            System.Windows.MessageBox.Show(miCaja.ToString(), "Resultado del auto test")

        End Using

    End Sub

#End Region

End Class
End Namespace
