' Keeps INI-style settings (sections holding key/value pairs) in an XML file and reads and writes
' them through an in-memory XmlDocument. Assigning a file path runs CreateIni, which loads the
' file through LoadXmlIni or builds and saves a new skeleton through CrearDocumentoVacio, then
' prepares the section, key and text templates that EscribirINI copies. The WriteValue overloads,
' DeleteKey and DeleteSection edit the tree and set the pending-save flag; the getters read
' through LeerINI. Flush saves at once, and Dispose(True) saves only when the flag is set.
' Section, key and string values are stored in XmlConvert-encoded form and decoded on read, with
' blank text kept as the CADENA_VACIA sentinel.
Namespace Util.Ini
#Disable Warning SYSLIB0051 ' That types or members is obsolete

    ''' <summary>
    ''' An instance built through CreateNew has neither a file nor a document until
    ''' ValorEntradaNombreFicheroFI or ValorEntradaSoloNombreFicheroWithoutExtensionString is
    ''' assigned, because those setters are what run CreateIni; every read or write needs that step
    ''' first.
    ''' </summary>
    Public Class IniFileXml
        Implements IIniFile
        Implements IDisposable

#Region "Campos Privados"

        ''' <summary>
        ''' Set to True by each edit that EscribirINI makes and by BorrarClave and BorrarSeccion
        ''' once they find a node. LoadXmlIni clears it at its start and SaveXmlIni clears it after
        ''' a successful write. Dispose(True) checks it to decide whether to save.
        ''' </summary>
        Private semaforoPendienteDeGrabacion As Boolean

        ''' <summary>
        ''' Replaced as a whole by LoadXmlIni and by CrearDocumentoVacio; every node field below
        ''' must belong to the current instance, because appending a node from another document
        ''' throws.
        ''' </summary>
        Private mXmlDoc As System.Xml.XmlDocument
        Private mNodoRaiz As System.Xml.XmlNode
        ''' <summary>
        ''' Assigned only by CrearDocumentoVacio; LoadXmlIni never looks this element up, so after a
        ''' load it keeps whatever value it had before.
        ''' </summary>
        Private mNodoDublinCore As System.Xml.XmlNode
        Private mNodoSecciones As Xml.XmlNode
        ''' <summary>
        ''' mNodoSeccion, mNodoClave and mNodoValor are scratch cursors that each lookup in
        ''' EscribirINI, LeerINI, BorrarClave and BorrarSeccion overwrites; their values carry no
        ''' meaning from one call to the next.
        ''' </summary>
        Private mNodoSeccion As Xml.XmlNode
        Private mNodoClave As Xml.XmlNode
        Private mNodoValor As Xml.XmlText
        Private mNodoIdentificacion As Xml.XmlNode
        ''' <summary>
        ''' The modified-date element and its text node are located by LoadXmlIni or created by
        ''' CrearDocumentoVacio; SaveXmlIni writes the current time into the text node, so it relies
        ''' on CreateIni having run.
        ''' </summary>
        Private mNodoFechaModificacion As Xml.XmlNode
        Private mNodoFechaModificacionTexto As Xml.XmlText
        ''' <summary>
        ''' The templates belong to the mXmlDoc that existed when CreateIni ran. New sections and
        ''' keys are deep copies of them, imported into the current mXmlDoc.
        ''' </summary>
        Private mNodoSeccionPlantilla As Xml.XmlNode
        Private mNodoClavePlantilla As Xml.XmlNode
        ''' <summary>
        ''' Holds the sentinel text, but EscribirINI gives each imported copy its real value right
        ''' after the import, so the sentinel from this template never reaches the file.
        ''' </summary>
        Private mNodoValorPlantilla As Xml.XmlText

#End Region
#Region "Campos privados Constantes"
        ''' <summary>
        ''' Marks blank text. EncodeValor stores it in place of a null or whitespace string, Decode
        ''' turns it back into String.Empty ignoring case, and the numeric and Boolean getters read
        ''' it as 0 or False. Example: WriteValue("S","K","  ") stores this marker, and
        ''' GetString("S","K","d") returns String.Empty, not "d".
        ''' </summary>
        Private Const CADENA_VACIA As String = "XXEmptyXX"
        Private Const CADENA_PUNTO As Char = "."c
        ''' <summary>
        ''' GenerarNombreFichero appends this extension to the bare name, adding a leading dot if
        ''' the value lacks one.
        ''' </summary>
        Private Const TEXTO_EXTENSION_FICHERO As String = ".IniXml"
        ''' <summary>
        ''' These element and attribute names are shared by CrearDocumentoVacio, the templates in
        ''' CreateIni, the lookups in LoadXmlIni and the DTD text. Renaming one changes the file
        ''' format: a file written under the old names fails LoadXmlIni's checks and is rebuilt
        ''' empty.
        ''' </summary>
        Private Const TEXTO_NODO_RAIZ As String = "ArchivoINIXml"
        Private Const TEXTO_SECCIONES As String = "Secciones"
        ''' <summary>
        ''' Section elements are matched by the value of their first attribute and never by this
        ''' element name, so the name only matters when elements are created and when the DTD text
        ''' is generated.
        ''' </summary>
        Private Const TEXTO_SECCION As String = "Sección"
        Private Const TEXTO_ID_SECCION As String = "IdSeccion"
        Private Const TEXTO_CLAVE As String = "Clave"
        Private Const TEXTO_ID_CLAVE As String = "Key"

        ''' <summary>
        ''' Used as an element name for the identification block; LoadXmlIni requires it as a direct
        ''' child of the root, together with the modified-date element inside it.
        ''' </summary>
        Private Const TEXTO_IDENTIFICACION As String = "dc.description"
        Private Const TEXTO_AUTOR As String = "dc.creator"
        Private Const TEXTO_NOMBRE_AUTOR As String = "Pedro (Pe99) Ejemplo Ficticio"
        Private Const TEXTO_WEB_AUTOR As String = "http://www.autor.example"
        Private Const TEXTO_EMAIL_AUTOR As String = "mailto:autor@correo.example"
        Private Const TEXTO_DUBLIN_CORE As String = "DublinCore"
        Private Const TEXTO_LINK As String = "link"
        Private Const TEXTO_TITLE As String = "dc.title"
        Private Const TEXTO_FORMAT As String = "dc.format"
        Private Const TEXTO_LENGUAJE As String = "dc.language"
        Private Const TEXTO_FECHA_CREACION As String = "dcterms.created"
        Private Const TEXTO_FECHA_MODIFICACION As String = "dcterms.modified"
        Private Const TEXTO_SCHEME As String = "scheme"
        Private Const TEXTO_SCHEME_FECHA_VALUE As String = "dcterms.ISO8601"
        ' TEXTO_SCHEME_FECHA_VALUE esta bien ( ISO 8601)  formato correcto
#End Region
#Region "Propiedades"
        Private campoNombreFicheroFI As System.IO.FileInfo = Nothing
        ''' <summary>
        ''' A non-Nothing value runs CreateIni at once, so assigning a path creates or loads the
        ''' file on disk, including its folder and companion files. Assigning Nothing only clears
        ''' the field and leaves the current document and its nodes in place. Assigning a new path
        ''' replaces mXmlDoc without saving the old one, so call Flush first if edits are pending.
        ''' </summary>
        Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo Implements IIniFile.ValorEntradaNombreFicheroFI
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                Else
                    Return campoNombreFicheroFI
                End If
            End Get
            Set(value As System.IO.FileInfo)
                If value Is Nothing Then
                    campoNombreFicheroFI = value
                Else
                    campoNombreFicheroFI = value
                    CreateIni()
                End If
            End Set
        End Property
        Private campoValorEntradaSoloNombreFicheroWithoutExtensionString As String = String.Empty
        ''' <summary>
        ''' Stores the raw text first, then builds the full path through GenerarNombreFichero and
        ''' assigns it to ValorEntradaNombreFicheroFI, which runs CreateIni. When generation throws,
        ''' the stored text has already changed but the file has not. The getter maps a whitespace
        ''' value to String.Empty. The string constructor does not set this field.
        ''' </summary>
        Public Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String Implements IIniFile.ValorEntradaSoloNombreFicheroWithoutExtensionString
            Get
                If String.IsNullOrWhiteSpace(campoValorEntradaSoloNombreFicheroWithoutExtensionString) Then
                    Return String.Empty
                Else
                    Return campoValorEntradaSoloNombreFicheroWithoutExtensionString
                End If
            End Get
            Set(value As String)
                campoValorEntradaSoloNombreFicheroWithoutExtensionString = value
                Try
                    ValorEntradaNombreFicheroFI = GenerarNombreFichero(value, TEXTO_EXTENSION_FICHERO)
                Catch ex As Exception
                    Throw
                End Try
            End Set
        End Property
#End Region
#Region "Constructores"
        ''' <summary>
        ''' Clears every field and sets no file. Only subclasses, the two public constructors
        ''' (through Me.New) and CreateNew reach it, and CreateNew returns the object in this state.
        ''' </summary>
        Protected Sub New()
            ' se debe de construir creando la llamada 
            ' Create
            '    O
            ' CreateNew
            semaforoPendienteDeGrabacion = False

            mXmlDoc = Nothing
            mNodoRaiz = Nothing
            mNodoDublinCore = Nothing
            mNodoSecciones = Nothing
            mNodoSeccion = Nothing
            mNodoClave = Nothing
            mNodoValor = Nothing
            mNodoIdentificacion = Nothing
            mNodoFechaModificacion = Nothing
            mNodoFechaModificacionTexto = Nothing
            mNodoSeccionPlantilla = Nothing
            mNodoClavePlantilla = Nothing
            mNodoValorPlantilla = Nothing

        End Sub
        ''' <summary>
        ''' Nothing is rejected before the property is assigned. The assignment runs CreateIni, so
        ''' constructing the object already reads or writes the file on disk.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
            Me.New()
            If paramNombreFicheroFileInfo Is Nothing Then
                Throw New System.ArgumentNullException("paramNombreFicheroFileInfo", "Nombre fichero (INI) valor Nothing no esta permitido")
            End If
            ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
        End Sub
        ''' <summary>
        ''' A non-null blank string is also rejected with ArgumentNullException. The text becomes a
        ''' path through GenerarNombreFichero, so a value such as "Config" ends up in the
        ''' per-version data folder next to the assembly.
        ''' </summary>
        Public Sub New(paramFileNameWithoutExtensionString As String)
            Me.New()
            If String.IsNullOrWhiteSpace(paramFileNameWithoutExtensionString) Then
                Throw New System.ArgumentNullException("paramFileNameWithoutExtensionString", "SOLO Nombre fichero String (INI) valor Nothing o EMPTY no esta permitido")
            End If
            Try
                ValorEntradaNombreFicheroFI = GenerarNombreFichero(paramFileNameWithoutExtensionString, TEXTO_EXTENSION_FICHERO)
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Returns an object with no file. The caller must assign one of the two file properties
        ''' before using it for anything else.
        ''' </summary>
        Public Shared Function CreateNew() As IniFileXml
            Dim localObjeto As IniFileXml = New IniFileXml()
            Return localObjeto
        End Function
        ''' <summary>
        ''' Both Create overloads only wrap the matching constructor; they add no checks of their
        ''' own.
        ''' </summary>
        Public Shared Function Create(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As IniFileXml
            Dim localObjeto As IniFileXml = New IniFileXml(paramNombreFicheroFileInfo)
            Return localObjeto
        End Function
        Public Shared Function Create(ByVal paramFileNameWithoutExtensionString As String) As IniFileXml
            Dim localObjeto As IniFileXml = New IniFileXml(paramFileNameWithoutExtensionString)
            Return localObjeto
        End Function
        Private Shared Function GenerarNombreFichero(ByVal paramSoloNombreClase As String, ByVal paramExtensionConPunto As String) As System.IO.FileInfo
            Dim localEnsambladoEnEjecucion As System.Reflection.Assembly = Nothing
            Dim localFileInfoDelEnsamblado As System.IO.FileInfo = Nothing
            Dim localFileVersionInfo As System.Diagnostics.FileVersionInfo = Nothing
            Dim localVersion As String = String.Empty
            Dim LocalNombreFicheroConExtension As String = String.Empty
            Dim localRuta As String = String.Empty
            Dim localNombreCompleto As String = String.Empty

            Try
                If String.IsNullOrWhiteSpace(paramSoloNombreClase) Then
                    Throw New System.ArgumentException("Falta el nombre del fichero (o de la clase)", "paramSoloNombreClase")
                End If
                If String.IsNullOrWhiteSpace(paramExtensionConPunto) Then
                    Throw New System.ArgumentException("Falta la paramExtensionConPunto (con su punto)", "paramExtensionConPunto")
                End If
                ' Lets callers pass the extension with or without its dot: "IniXml" becomes
                ' ".IniXml".
                If paramExtensionConPunto.StartsWith(CADENA_PUNTO) = False Then
                    paramExtensionConPunto = CADENA_PUNTO & paramExtensionConPunto
                End If

                localEnsambladoEnEjecucion = System.Reflection.Assembly.GetExecutingAssembly()
                localFileInfoDelEnsamblado = New System.IO.FileInfo(localEnsambladoEnEjecucion.Location)
                localFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(localEnsambladoEnEjecucion.Location)

                ' Quitarle la ruta (si la tuviera) y la extension de lo que me venga
                Dim trozoDirectorio As String = System.IO.Path.GetDirectoryName(paramSoloNombreClase)
                ' When the name carries a folder, only the file part is kept: "C:\x\Config.ini"
                ' becomes "Config.ini". The file always goes to the generated folder, never to the
                ' folder passed in.
                If String.IsNullOrWhiteSpace(trozoDirectorio) = False Then
                    paramSoloNombreClase = System.IO.Path.GetFileName(paramSoloNombreClase)
                End If
                ' GetFileNameWithoutExtension removes only the last extension: "Config.ini"
                ' becomes "Config" and "a.b.c" becomes "a.b".
                If paramSoloNombreClase.Contains(CADENA_PUNTO) = True Then
                    paramSoloNombreClase = System.IO.Path.GetFileNameWithoutExtension(paramSoloNombreClase)
                End If

                LocalNombreFicheroConExtension = paramSoloNombreClase & paramExtensionConPunto
                localRuta = localFileInfoDelEnsamblado.DirectoryName
                localRuta = System.IO.Path.Combine(localRuta, "DatosPrograma")
                localVersion = String.Format(Globalization.CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}",
                                                 localFileVersionInfo.FileMajorPart,
                                                 localFileVersionInfo.FileMinorPart,
                                                 localFileVersionInfo.FileBuildPart,
                                                 localFileVersionInfo.FilePrivatePart)
                localRuta = System.IO.Path.Combine(localRuta, localVersion)

                ' Makes sure the folder path ends with the separator before the file name is
                ' combined onto it.
                If localRuta.Substring(localRuta.Length - 1, 1) <> System.IO.Path.DirectorySeparatorChar Then
                    localRuta = localRuta & System.IO.Path.DirectorySeparatorChar
                End If
                localNombreCompleto = System.IO.Path.Combine(localRuta, LocalNombreFicheroConExtension)

                If String.IsNullOrWhiteSpace(localNombreCompleto) Then
                    Throw New System.ArgumentException("Problemas, el nombre de fichero generado en NULL, Empty o WhiteSpace")
                End If

                Return New System.IO.FileInfo(localNombreCompleto)

            Catch ex As Exception
                ' Writes a report with the local time, the module, type and method, both
                ' parameters and every working value reached so far. Values still empty show how
                ' far the method got before failing. The report becomes the message of a new
                ' System.Exception with the original as InnerException, so callers catching
                ' ArgumentException never see that type here.
                Dim localCadena As String
                Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                    localStringWriter.WriteLine("----")

                    localStringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))

                    localStringWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)

                    localStringWriter.WriteLine("Problema en la generación del nombre de fichero para INI.")
                    localStringWriter.WriteLine("El nombre de la clase: [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    localStringWriter.WriteLine("Proceso INI, aquí se genera el nombre de fichero INI y ha dado un error")
                    localStringWriter.WriteLine("Parámetros.")
                    ' A blank or missing parameter is printed as a fixed marker, so the report
                    ' never shows an empty pair of brackets for it.
                    Dim localParamSoloNombreClase As String = "Problema - [Tiene un valor NULL]"
                    If String.IsNullOrWhiteSpace(paramSoloNombreClase) = False Then
                        localParamSoloNombreClase = paramSoloNombreClase
                    End If
                    localStringWriter.WriteLine("Parámetro nombre  [{0}]", localParamSoloNombreClase)
                    Dim localParamExtensionConPunto As String = "Problema - [Tiene un valor NULL]"
                    If String.IsNullOrWhiteSpace(paramExtensionConPunto) = False Then
                        localParamExtensionConPunto = paramExtensionConPunto
                    End If
                    localStringWriter.WriteLine("Parámetro Extension [{0}]", localParamExtensionConPunto)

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
                        If ex.GetType() Is Nothing Then
                            localStringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            localStringWriter.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        localStringWriter.WriteLine("Message: [{0}]", ex.Message)

                    End If

                    localStringWriter.WriteLine("/ Eof")

                    localStringWriter.Flush()
                    localCadena = localStringWriter.ToString()
                End Using
                Throw New System.Exception(localCadena, ex)

            Finally
            End Try
        End Function
#End Region

#Disable Warning CA1806 ' No omitir los resultados de los métodos
        ''' <summary>
        ''' Refreshes the FileInfo, because Exists is cached from when the object was made. A
        ''' missing file gets its folder created and a new skeleton built, and CrearDocumentoVacio
        ''' saves it at once. An existing file is loaded, and LoadXmlIni falls back to the same
        ''' skeleton when the file is unusable. The templates are built afterwards from whichever
        ''' mXmlDoc resulted, so they must come after the load.
        ''' </summary>
        Private Sub CreateIni()
            Dim SiQueExisteElFichero As Boolean = True
            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New System.ArgumentNullException("Nombre fichero (INI) valor Nothing no esta permitido")
            End If
            Try
                ' Without Refresh, a FileInfo created before the file was written or deleted would
                ' report a stale Exists value.
                ValorEntradaNombreFicheroFI.Refresh()
                Dim localExiste As Boolean = ValorEntradaNombreFicheroFI.Exists
                If localExiste = False Then
                    ' Directory.Create also creates any missing parent folders, so the whole
                    ' DatosPrograma\<version> chain appears on first use.
                    If ValorEntradaNombreFicheroFI.Directory.Exists = False Then
                        ValorEntradaNombreFicheroFI.Directory.Create()
                    End If
                    CrearDocumentoVacio()
                Else
                    If localExiste = SiQueExisteElFichero Then
                        LoadXmlIni()
                    End If
                End If
                ' Por si se solicita crear un nuevo Par Clave-Valor antes que una seccion, 
                ' vale con haber creado un nuevo documento, 
                ' pues desde la creacion de la seccion, estan predefinidos los tres nodo vacios
                ' Seccion
                ' - Parte del elemento <Secciones>
                ' -  esta compuesto de
                ' -    <Sección IdSeccion=""> </Sección> </Secciones> 
                mNodoSeccionPlantilla = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, TEXTO_SECCION, Nothing)
                ' The template section gets an empty IdSeccion attribute as its only attribute, so
                ' in imported copies IdSeccion is attribute 0, which
                ' LocalizarUnNodoPorElPrimerAtributo compares.
                mNodoSeccionPlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_SECCION))
                mNodoSeccionPlantilla.Attributes(TEXTO_ID_SECCION).Value = String.Empty

                ' Plantilla clave
                '  - Parte del elemento seccion
                '  -    <Clave Key="">valor</Clave>
                mNodoClavePlantilla = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, TEXTO_CLAVE, Nothing)
                ' Likewise Key is the only attribute of the key template, so key lookups match on
                ' it.
                mNodoClavePlantilla.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_ID_CLAVE))
                mNodoClavePlantilla.Attributes(TEXTO_ID_CLAVE).Value = String.Empty

                mNodoValorPlantilla = mXmlDoc.CreateTextNode(CADENA_VACIA)

            Catch ex As Exception
                Throw
            End Try
        End Sub
#Enable Warning CA1806 ' No omitir los resultados de los métodos
        ''' <summary>
        ''' EncodeName escapes characters that are not allowed in XML names as _xHHHH_, for example
        ''' "Mi Seccion" becomes "Mi_x0020_Seccion". Ids are stored in this form and lookups encode
        ''' the requested name the same way, so callers always pass plain text. Callers reject blank
        ''' names before this point.
        ''' </summary>
        Private Shared Function EncodeSeccion(UnTexto As String) As String
            EncodeSeccion = Xml.XmlConvert.EncodeName(UnTexto)
        End Function
        ''' <summary>
        ''' Blank text is replaced by the sentinel before encoding, so the result is never empty.
        ''' EncodeLocalName also escapes colons, which EncodeName keeps: "a:b" becomes "a_x003A_b".
        ''' Used for key names and for the values of WriteValue(String).
        ''' </summary>
        Private Shared Function EncodeValor(UnTexto As String) As String
            If String.IsNullOrWhiteSpace(UnTexto) Then
                UnTexto = CADENA_VACIA
            End If
            EncodeValor = Xml.XmlConvert.EncodeLocalName(UnTexto)
        End Function
        ''' <summary>
        ''' DecodeName reverses both encodings, turning "Mi_x0020_Seccion" back into "Mi Seccion".
        ''' Text without _xHHHH_ sequences, such as the numbers the numeric WriteValue overloads
        ''' store unencoded, comes back unchanged. The sentinel check ignores case, so any casing of
        ''' it reads back as an empty string.
        ''' </summary>
        Private Shared Function Decode(UnTexto As String) As String
            Dim textoDevuelto As String = Xml.XmlConvert.DecodeName(UnTexto)
            If String.Equals(textoDevuelto, CADENA_VACIA, StringComparison.InvariantCultureIgnoreCase) Then
                textoDevuelto = String.Empty
            End If
            Return textoDevuelto
        End Function
        ''' <summary>
        ''' Both names must be non-blank and are encoded as EscribirINI encodes them. Returns True
        ''' when the section or key is absent, since there is nothing to remove, and when removal
        ''' succeeds; False only if RemoveChild throws. The pending flag is set only once the key
        ''' node was found. DeleteKey discards the result.
        ''' </summary>
        Private Function BorrarClave(sSeccion As String, sClave As String) As Boolean
            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New System.ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If
            If String.IsNullOrWhiteSpace(sClave) Then
                Throw New System.ArgumentException("La clave no puede ser NULL, EMPTY O WhiteSpace", "sClave")
            End If
            sSeccion = EncodeSeccion(sSeccion)
            sClave = EncodeValor(sClave)

            Dim valorDevuelto As Boolean = True
            ' Sections are found among the children of Secciones, then keys among the children of
            ' that section, each time by the value of the first attribute.
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
            If mNodoSeccion Is Nothing Then
                Return valorDevuelto
            End If
            mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
            If mNodoClave Is Nothing Then
                Return valorDevuelto
            End If
            Try
                mNodoSeccion.RemoveChild(mNodoClave)
            Catch
                valorDevuelto = False
            End Try
            semaforoPendienteDeGrabacion = True
            Return valorDevuelto
        End Function
        ''' <summary>
        ''' Removes the section element together with every key inside it. A missing section returns
        ''' True without marking anything for saving.
        ''' </summary>
        Private Function BorrarSeccion(sSeccion As String) As Boolean

            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New System.ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If
            sSeccion = EncodeSeccion(sSeccion)

            Dim valorDevuelto As Boolean = True
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
            If mNodoSeccion Is Nothing Then
                Return valorDevuelto
            End If
            Try
                mNodoSecciones.RemoveChild(mNodoSeccion)
            Catch
                valorDevuelto = False
            End Try
            semaforoPendienteDeGrabacion = True
            Return valorDevuelto
        End Function
        ''' <summary>
        ''' Takes one of three paths: a new section with its first key, a new key in an existing
        ''' section, or a new value for an existing key. Values arrive already formatted by the
        ''' WriteValue overloads and are stored as given; only the section and key are encoded here.
        ''' The Catch rethrows, so when the method returns, the result is True. Example:
        ''' ("Red","Port","8080") on an empty file adds a Sección with IdSeccion Red holding a Clave
        ''' with Key Port and text 8080.
        ''' </summary>
        Private Function EscribirINI(sSeccion As String, sClave As String, sValor As String) As Boolean
            ' Las normas son para escribir un nuevo valor
            ' a) Nueva seccion .. entonces creas toda la seccion completa
            ' b) sino, si tu valor introducido NO existe, entonces lo metes en el nodo correspondiente
            System.ArgumentException.ThrowIfNullOrWhiteSpace(sSeccion, "sSeccion")
            ' Null throws ArgumentNullException and whitespace throws ArgumentException. A blank
            ' string from WriteValue(String) has already become the sentinel, so it passes this
            ' check.
            System.ArgumentException.ThrowIfNullOrWhiteSpace(sClave, "sClave")
            System.ArgumentException.ThrowIfNullOrWhiteSpace(sValor, "sValor")
            sSeccion = EncodeSeccion(sSeccion)
            sClave = EncodeValor(sClave)

            Dim valorDevuelto As Boolean = True
            Try
                ' Needs mNodoSecciones and the templates from CreateIni; the lookup returns
                ' Nothing when Secciones is Nothing, and the branch then uses mXmlDoc to import.
                mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
                If mNodoSeccion Is Nothing Then
                    ' ImportNode makes a deep copy, so each section gets its own IdSeccion
                    ' attribute. The copy is owned by the current mXmlDoc, so it can be appended
                    ' to it even if the template came from an earlier document.
                    mNodoSeccion = mXmlDoc.ImportNode(mNodoSeccionPlantilla, True)
                    ' Hay que crear una clave NUEVA entera, dado que no hay nada guardado
                    mNodoSeccion.Attributes(TEXTO_ID_SECCION).Value = sSeccion
                    ' The key is built and filled before the section is appended, so the section
                    ' enters the tree only once it is complete.
                    mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)
                    mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave
                    ' El valor siempre hay que escribir un valor nuevo
                    ' creo un clon del mNodoValorPlantilla
                    mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), Xml.XmlText)
                    mNodoValor.Value = sValor
                    ' Valor
                    ' - Parte del elemento clave
                    mNodoClave.AppendChild(mNodoValor)
                    ' clave
                    ' --- Parte del elemento seccion
                    mNodoSeccion.AppendChild(mNodoClave)
                    mNodoSecciones.AppendChild(mNodoSeccion)
                Else
                    mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
                    If mNodoClave Is Nothing Then
                        ' Hay que crear un nuevo valor llamado sClave
                        mNodoClave = mXmlDoc.ImportNode(mNodoClavePlantilla, True)
                        mNodoClave.Attributes(TEXTO_ID_CLAVE).Value = sClave
                        mNodoValor = CType(mXmlDoc.ImportNode(mNodoValorPlantilla, True), Xml.XmlText)
                        mNodoValor.Value = sValor
                        mNodoClave.AppendChild(mNodoValor)
                        mNodoSeccion.AppendChild(mNodoClave)
                    Else
                        ' Si existe la clave, y el valor es NULL, damos de alta el valor
                        mNodoValor = LocalizarElPrimerNodoDeTexto(mNodoClave)
                        If mNodoValor Is Nothing Then
                            mNodoValor = mXmlDoc.CreateTextNode(CADENA_VACIA)
                            mNodoClave.AppendChild(mNodoValor)
                        End If
                        mNodoValor.Value = sValor
                    End If
                End If
                ' Marked only when no exception occurred, so a failed write leaves the flag as it
                ' was.
                semaforoPendienteDeGrabacion = True
            Catch
                valorDevuelto = False
                Throw
            End Try
            Return valorDevuelto
        End Function
        ''' <summary>
        ''' Returns the default unchanged whenever a step is missing: no document, no root, no
        ''' Secciones, no section, no key, or a key without text. A blank default becomes
        ''' String.Empty. A stored value is decoded, so a stored sentinel yields String.Empty rather
        ''' than the default, while the default itself is never decoded.
        ''' </summary>
        Private Function LeerINI(sSeccion As String, sClave As String, sValorPorDefecto As String) As String
            If String.IsNullOrWhiteSpace(sSeccion) Then
                Throw New System.ArgumentException("La seccion no puede ser NULL, EMPTY O WhiteSpace", "sSeccion")
            End If
            If String.IsNullOrWhiteSpace(sClave) Then
                Throw New System.ArgumentException("La clave no puede ser NULL, EMPTY O WhiteSpace", "sClave")
            End If
            If String.IsNullOrWhiteSpace(sValorPorDefecto) Then
                sValorPorDefecto = String.Empty
            End If

            ' Names are checked and encoded before the document checks, so blank names throw even
            ' on an object that has no file yet.
            sSeccion = EncodeSeccion(sSeccion)
            sClave = EncodeValor(sClave)
            ' These guards let an instance without a document, or one already disposed, answer
            ' every read with the default instead of failing.
            If mXmlDoc Is Nothing Then
                Return sValorPorDefecto
            End If
            If mNodoRaiz Is Nothing Then
                Return sValorPorDefecto
            End If
            If mNodoSecciones Is Nothing Then
                Return sValorPorDefecto
            End If
            mNodoSeccion = LocalizarUnNodoPorElPrimerAtributo(mNodoSecciones, sSeccion)
            If mNodoSeccion Is Nothing Then
                Return sValorPorDefecto
            End If
            mNodoClave = LocalizarUnNodoPorElPrimerAtributo(mNodoSeccion, sClave)
            If mNodoClave Is Nothing Then
                Return sValorPorDefecto
            End If
            mNodoValor = LocalizarElPrimerNodoDeTexto(mNodoClave)
            If mNodoValor Is Nothing Then
                Return sValorPorDefecto
            End If
            Return Decode(mNodoValor.Value)
        End Function
        ''' <summary>
        ''' Reloads from disk and drops any unsaved edits, since the flag is cleared first. If the
        ''' file cannot be parsed, or lacks the root, the identification element, the modified-date
        ''' element or its text, or Secciones, CrearDocumentoVacio builds a new skeleton and saves
        ''' it over the file, so any sections in it are lost. The templates are not rebuilt here;
        ''' the existing comment on them explains why imports still work.
        ''' </summary>
        Public Sub LoadXmlIni()
            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New System.ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
            End If
            semaforoPendienteDeGrabacion = False
            mXmlDoc = New System.Xml.XmlDocument

            Try
                ' Any load error, such as a malformed file or a locked path, goes to the
                ' empty-document fallback instead of reaching the caller.
                mXmlDoc.Load(ValorEntradaNombreFicheroFI.FullName)
            Catch
                CrearDocumentoVacio()
                Exit Sub
            End Try

            If mXmlDoc Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
            mNodoRaiz = ObtenerNodoRaiz(mXmlDoc)
            If mNodoRaiz Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
            ' Each element is looked for only among the direct children of its parent and by exact
            ' element name, so moving an element deeper in the file counts as missing.
            mNodoIdentificacion = LocalizarUnNodoPorSuMarca(mNodoRaiz, TEXTO_IDENTIFICACION)
            If mNodoIdentificacion Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
            mNodoFechaModificacion = LocalizarUnNodoPorSuMarca(mNodoIdentificacion, TEXTO_FECHA_MODIFICACION)
            If mNodoFechaModificacion Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
            mNodoFechaModificacionTexto = LocalizarElPrimerNodoDeTexto(mNodoFechaModificacion)
            If mNodoFechaModificacionTexto Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
            mNodoSecciones = LocalizarUnNodoPorSuMarca(mNodoRaiz, TEXTO_SECCIONES)
            If mNodoSecciones Is Nothing Then
                CrearDocumentoVacio()
                Exit Sub
            End If
        End Sub
        ''' <summary>
        ''' Stamps the modified date with the current UTC time before writing, so every save changes
        ''' the file even without edits. The XmlTextWriter creates or truncates the file and writes
        ''' UTF-16 (Encoding.Unicode) with four-space indentation. The flag is cleared only when the
        ''' write finished without throwing. Needs mNodoFechaModificacionTexto, which CreateIni
        ''' provides.
        ''' </summary>
        Public Sub SaveXmlIni()
            If ValorEntradaNombreFicheroFI Is Nothing Then
                Throw New System.ArgumentNullException("El nombre de fichero Tiene un valor NULL. hay que declararlo")
            End If

            ' Now has Kind Local, and Utc mode converts it to UTC and writes it with a trailing Z;
            ' at UTC+2, a local 10:00 is stored as 08:00Z.
            mNodoFechaModificacionTexto.Value = System.Xml.XmlConvert.ToString(Now, System.Xml.XmlDateTimeSerializationMode.Utc)
            Try
                Using localXmlTextWriter = New System.Xml.XmlTextWriter(ValorEntradaNombreFicheroFI.FullName, System.Text.Encoding.Unicode)
                    localXmlTextWriter.Formatting = Xml.Formatting.Indented
                    localXmlTextWriter.Indentation = 4
                    localXmlTextWriter.Flush()
                    ' WriteContentTo writes the document's children (the declaration, the leading
                    ' comments and the root), not an extra wrapper element.
                    mXmlDoc.WriteContentTo(localXmlTextWriter)
                    localXmlTextWriter.Flush()
                    localXmlTextWriter.Close()
                End Using
                semaforoPendienteDeGrabacion = False
            Catch
                Throw
            End Try

        End Sub
        ''' <summary>
        ''' Returns the document element, the first element at document level; comments and the
        ''' declaration before it are skipped.
        ''' </summary>
        Private Shared Function ObtenerNodoRaiz(ByRef Documento As Xml.XmlDocument) As Xml.XmlNode
            ObtenerNodoRaiz = Documento.DocumentElement
        End Function
        ''' <summary>
        ''' Returns the first direct child element whose Name equals the tag; text, comments and
        ''' deeper descendants are not examined. Returns Nothing for a Nothing parent, an empty tag,
        ''' a childless parent or no match. The comparison uses VB's = operator, so case follows the
        ''' project's Option Compare setting, and Name includes any prefix.
        ''' </summary>
        Private Shared Function LocalizarUnNodoPorSuMarca(ByRef NodoPadre As xml.XmlNode, ByVal EtiquetaABuscar As String) As Xml.XmlNode
            Dim localContador As Integer

            If NodoPadre Is Nothing Then
                Return Nothing
            End If
            If EtiquetaABuscar = "" Then
                Return Nothing
            End If
            If NodoPadre.ChildNodes.Count = 0 Then
                Return Nothing
            End If
            Dim localExisteElNodo As Boolean = False
            Dim localNodo As Xml.XmlNode = Nothing
            For localContador = 0 To NodoPadre.ChildNodes.Count - 1
                localNodo = NodoPadre.ChildNodes.Item(localContador)
                If localNodo.NodeType = Xml.XmlNodeType.Element Then
                    ' Busco un nodo que exista .. y que tenga datos
                    If localNodo.Name = EtiquetaABuscar Then
                        localExisteElNodo = True
                        Exit For
                    End If
                End If
            Next
            If localExisteElNodo = False Then
                localNodo = Nothing
            End If
            Return localNodo
        End Function
        ''' <summary>
        ''' Walks the children through NextSibling and returns the first element whose attribute at
        ''' index 0 has the given value, whatever that attribute is called. With duplicate ids, the
        ''' first in document order wins. Example: a Clave whose Key is Port is matched by "Port".
        ''' Returns Nothing for a Nothing parent, an empty value or no match.
        ''' </summary>
        Private Shared Function LocalizarUnNodoPorElPrimerAtributo(ByRef NodoPadre As Xml.XmlNode, ByVal ValorAtributo As String) As Xml.XmlNode
            ' pTrabajoDocumento puede ser todo el documento o la seccion
            ' Leo el primer nodo con ese valor
            ' Quiero saber el valor de Clave="VALOR"
            If NodoPadre Is Nothing Then
                Return Nothing
            End If
            If ValorAtributo = "" Then
                Return Nothing
            End If
            Dim localExisteElNodo As Boolean = False
            Dim localHijo As Xml.XmlNode
            localHijo = NodoPadre.FirstChild
            Dim localNodoSiguiente As Xml.XmlNode

            While (localHijo IsNot Nothing)
                ' Elements without attributes are skipped, so an IdSeccion or Key removed by hand
                ' makes that element invisible to every lookup.
                If localHijo.NodeType = Xml.XmlNodeType.Element Then
                    ' Busco un valor de un atributo existente
                    If localHijo.Attributes.Count > 0 Then
                        ' Busco un nodo que exista .. y que tenga la clave Clave="VALOR"
                        If localHijo.Attributes.Item(0).Value = ValorAtributo Then
                            localExisteElNodo = True
                            Exit While
                        End If
                    End If
                End If
                localNodoSiguiente = localHijo
                localHijo = localNodoSiguiente.NextSibling
            End While
            If localExisteElNodo = False Then
                localHijo = Nothing
            End If
            Return localHijo
        End Function
        ''' <summary>
        ''' Returns the first child whose NodeType is Text; CDATA and whitespace nodes do not count,
        ''' so a value written as CDATA reads as missing. Returns Nothing for a Nothing parent or
        ''' when no text child exists.
        ''' </summary>
        Private Shared Function LocalizarElPrimerNodoDeTexto(ByRef NodoPadre As Xml.XmlNode) As Xml.XmlNode
            If NodoPadre Is Nothing Then
                Return Nothing
            End If
            Dim localContador As Integer
            Dim localExisteValor As Boolean = False
            Dim localNodoValor As Xml.XmlNode = Nothing
            For localContador = 0 To NodoPadre.ChildNodes.Count - 1
                localNodoValor = NodoPadre.ChildNodes.Item(localContador)
                If localNodoValor.NodeType = Xml.XmlNodeType.Text Then
                    ' Busco un nodo que exista .. y que tenga datos
                    localExisteValor = True
                    Exit For
                End If
            Next
            If localExisteValor = False Then
                localNodoValor = Nothing
            End If
            Return localNodoValor
        End Function
        ''' <summary>
        ''' Builds the whole skeleton in a fixed order: declaration, header comment, DTD comments,
        ''' companion files, the root with the DublinCore links, the identification block with
        ''' title, creator, format, language and both dates, and an empty Secciones. It then saves
        ''' to disk and returns the document's OuterXml, which CreateIni and LoadXmlIni ignore. It
        ''' sets the same node fields that LoadXmlIni would otherwise find.
        ''' </summary>
        Private Function CrearDocumentoVacio() As String
            mXmlDoc = New System.Xml.XmlDocument
            ' The declaration must be the first node of the document, so it is appended before
            ' anything else.
            mXmlDoc.AppendChild(CrearDeclaracionDocumento(mXmlDoc))
            mXmlDoc.AppendChild(CrearComentarioPrincipal(mXmlDoc))
            mXmlDoc.AppendChild(mXmlDoc.CreateComment(" Definición de La DTD del documento "))

            Dim localParteDeDeclaracionDTD As String
            ' Text placed in an XML comment must not contain "--" or end with "-", or writing the
            ' document throws. Entity references such as &#243; are not expanded inside a comment
            ' and show as typed.
            Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                localStringWriter.WriteLine()
                localStringWriter.WriteLine(" ¡¡¡ Atenci&#243;n !!!")
                ' Only tells the reader where the DTD lives; no DOCTYPE node is ever added, so
                ' parsing and loading never use the DTD.
                localStringWriter.WriteLine(" La DTD de este documento xml esta escrita en un fichero externo llamado [{0}] ", NombreFicheroDTDFI.Name)
                localStringWriter.WriteLine(" Forma de llamar a un DTD externo  ")
                localStringWriter.WriteLine(" Escribir la siguiente instrucci&#243;n justo debajo de la declaraci&#243;n &#60;?xml version={0}1.0{0} encoding={0}UTF-8{0}?&#62; ", COMILLAS_DOBLES)
                localStringWriter.WriteLine(" &#60;!DOCTYPE biblioteca SYSTEM {0}{1}{0}&#62;  ", COMILLAS_DOBLES, NombreFicheroDTDFI.Name)
                localStringWriter.WriteLine()
                localStringWriter.Flush()
                localParteDeDeclaracionDTD = localStringWriter.ToString
            End Using

            ' After this comment, CrearDTDDocumentoDos writes the DTD, schema and help files next
            ' to the settings file, so the folder must exist by then; that method creates it if
            ' needed.
            mXmlDoc.AppendChild(mXmlDoc.CreateComment(localParteDeDeclaracionDTD))
            ' la creacion de la DTD
            CrearDTDDocumentoDos()

            ' Nodo Raíz
            mXmlDoc.AppendChild(mXmlDoc.CreateComment(" Nodo Raíz del Documento "))
            ' The root is created with no prefix and no namespace, so LoadXmlIni later finds its
            ' children by plain element name.
            mNodoRaiz = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, Nothing, TEXTO_NODO_RAIZ, Nothing)
            mXmlDoc.AppendChild(mNodoRaiz)

            ' Comienzo Nodos DublinCore
            mNodoRaiz.AppendChild(mXmlDoc.CreateComment(" Referencias de Dublin Core "))
            ' The DublinCore block is only descriptive; nothing in the class reads it back.
            mNodoDublinCore = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, Nothing, TEXTO_DUBLIN_CORE, Nothing)
            mNodoRaiz.AppendChild(mNodoDublinCore)
            ' Elementos Dublin Core
            Dim localNodoXmlLink As Xml.XmlElement

            ' Each of the six link elements gets a rel and an href attribute and is appended in
            ' order; the DTD declares both attributes optional and the schema declares both
            ' required.
            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.dc"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/dc/elements/1.1/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.dcterms"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/dc/terms/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.dcmitype"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/dc/dcmitype/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.cld"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/cld/terms/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.accmeth"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/cld/accmeth/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            localNodoXmlLink = mXmlDoc.CreateElement(TEXTO_LINK)
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("rel"))
            localNodoXmlLink.Attributes("rel").Value = "scheme.accpol"
            localNodoXmlLink.Attributes.Append(mXmlDoc.CreateAttribute("href"))
            localNodoXmlLink.Attributes("href").Value = "http://purl.org/cld/accpol/"
            mNodoDublinCore.AppendChild(localNodoXmlLink)

            ' identificacion 
            mNodoRaiz.AppendChild(mXmlDoc.CreateComment("  Información sobre este Documento "))

            ' LoadXmlIni requires this element under the root and the modified-date element inside
            ' it; without them a loaded file is rebuilt empty.
            mNodoIdentificacion = mXmlDoc.CreateNode(System.Xml.XmlNodeType.Element, Nothing, TEXTO_IDENTIFICACION, Nothing)
            mNodoRaiz.AppendChild(mNodoIdentificacion)


            Dim localNodoXmlElement As Xml.XmlElement
            Dim localNodoXmlTextoValor As Xml.XmlText
            '  Titulo
            localNodoXmlElement = mXmlDoc.CreateElement(TEXTO_TITLE)
            localNodoXmlTextoValor = mXmlDoc.CreateTextNode(" Fichero INI bajo formato XML ")
            localNodoXmlElement.AppendChild(localNodoXmlTextoValor)
            mNodoIdentificacion.AppendChild(localNodoXmlElement)

            ' Autor
            Dim localNodoAutor As Xml.XmlElement
            Dim localValorAutor As String
            localNodoAutor = mXmlDoc.CreateElement(TEXTO_AUTOR)
            localNodoAutor.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoAutor.Attributes(TEXTO_SCHEME).Value = "dcterms.DCSV"
            ' The creator text is a multi-line block: each line is indented 12 spaces and the text
            ' ends with 8 spaces, so the closing tag lines up with the indented output that
            ' SaveXmlIni produces.
            Using localStringWriter As New System.IO.StringWriter
                localStringWriter.WriteLine("")
                Dim espaciosUnaLinea As String = New String(" "c, 12)
                localStringWriter.WriteLine("{0}Nombre = {1};", espaciosUnaLinea, TEXTO_NOMBRE_AUTOR)
                localStringWriter.WriteLine("{0}Web = {1};", espaciosUnaLinea, TEXTO_WEB_AUTOR)
                localStringWriter.WriteLine("{0}Email = {1}", espaciosUnaLinea, TEXTO_EMAIL_AUTOR)
                Dim espaciosTresLineas As String = New String(" "c, 8)
                localStringWriter.Write("{0}", espaciosTresLineas)
                localStringWriter.Flush()
                localValorAutor = localStringWriter.ToString
            End Using
            localNodoXmlTextoValor = mXmlDoc.CreateTextNode(localValorAutor)
            localNodoAutor.AppendChild(localNodoXmlTextoValor)
            mNodoIdentificacion.AppendChild(localNodoAutor)

            ' Formato 
            Dim localNodoDublinCorEFormat As Xml.XmlElement
            localNodoDublinCorEFormat = mXmlDoc.CreateElement(TEXTO_FORMAT)
            localNodoXmlTextoValor = mXmlDoc.CreateTextNode("Text/XML")
            localNodoDublinCorEFormat.AppendChild(localNodoXmlTextoValor)
            mNodoIdentificacion.AppendChild(localNodoDublinCorEFormat)
            ' Lenguaje
            Dim localNodoDublinCorELenguaje As Xml.XmlElement
            localNodoDublinCorELenguaje = mXmlDoc.CreateElement(TEXTO_LENGUAJE)
            localNodoDublinCorELenguaje.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoDublinCorELenguaje.Attributes(TEXTO_SCHEME).Value = "dcterms.ISO639-3"
            localNodoXmlTextoValor = mXmlDoc.CreateTextNode("spa")
            localNodoDublinCorELenguaje.AppendChild(localNodoXmlTextoValor)
            mNodoIdentificacion.AppendChild(localNodoDublinCorELenguaje)
            ' Fecha de Creación
            Dim localNodoDublinCorEFechaCreacion As Xml.XmlElement
            ' La fecha se guarda en formato ISO 8601
            localNodoDublinCorEFechaCreacion = mXmlDoc.CreateElement(TEXTO_FECHA_CREACION)
            localNodoDublinCorEFechaCreacion.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            localNodoDublinCorEFechaCreacion.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
            ' The creation date is stamped once here and never changed again, while the modified
            ' date below is rewritten by every SaveXmlIni.
            localNodoXmlTextoValor = mXmlDoc.CreateTextNode(System.Xml.XmlConvert.ToString(Now, System.Xml.XmlDateTimeSerializationMode.Utc))
            localNodoDublinCorEFechaCreacion.AppendChild(localNodoXmlTextoValor)
            mNodoIdentificacion.AppendChild(localNodoDublinCorEFechaCreacion)
            ' Fecha de Modificación
            ' La fecha se guarda en formato ISO 8601
            mNodoFechaModificacion = mXmlDoc.CreateElement(TEXTO_FECHA_MODIFICACION)
            mNodoFechaModificacion.Attributes.Append(mXmlDoc.CreateAttribute(TEXTO_SCHEME))
            mNodoFechaModificacion.Attributes(TEXTO_SCHEME).Value = TEXTO_SCHEME_FECHA_VALUE
            mNodoFechaModificacionTexto = mXmlDoc.CreateTextNode(System.Xml.XmlConvert.ToString(Now, System.Xml.XmlDateTimeSerializationMode.Utc))
            mNodoFechaModificacion.AppendChild(mNodoFechaModificacionTexto)
            mNodoIdentificacion.AppendChild(mNodoFechaModificacion)

            mNodoRaiz.AppendChild(mXmlDoc.CreateComment(" Valores Guardados en este Documento "))
            ' Secciones is the last child of the root; EscribirINI appends new sections to it.
            mNodoSecciones = mXmlDoc.CreateElement(TEXTO_SECCIONES)
            ' The SaveXmlIni call that follows writes the new skeleton to disk at once, replacing
            ' any file already at that path.
            mNodoRaiz.AppendChild(mNodoSecciones)
            ' Me garantizo en disco un documento bueno
            SaveXmlIni()
            Return mXmlDoc.OuterXml
        End Function
        ''' <summary>
        ''' Declaracion de la cabecera del documento 
        '''                    [<?xml version="1.0" encoding="Unicode" standalone="yes" ?>]
        ''' </summary>
        Private Shared Function CrearDeclaracionDocumento(ByVal NodoDocumento As Xml.XmlDocument) As Xml.XmlDeclaration
            Dim localNodoDeclarador As Xml.XmlDeclaration
            ' Declares version 1.0 and standalone "yes", with the encoding attribute taken from
            ' Encoding.Unicode's EncodingName.
            localNodoDeclarador = NodoDocumento.CreateXmlDeclaration("1.0", System.Text.Encoding.Unicode.EncodingName, "yes")
            Return localNodoDeclarador
        End Function
        ''' <summary>
        ''' Builds the header comment that shows the traditional INI layout next to the XML layout.
        ''' The XML part uses the name constants, so it follows renames, and the class name comes
        ''' from reflection. The observation lines are right-aligned to 60 columns, and the
        ''' &amp;#243; sequences appear as typed because comments do not expand entities.
        ''' </summary>
        Private Shared Function CrearComentarioPrincipal(ByVal NodoDocumento As xml.XmlDocument) As Xml.XmlComment
            Dim localNodoComentario As Xml.XmlComment
            Dim localComentario As String
            Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                localStringWriter.WriteLine()
                localStringWriter.WriteLine("{0,-13}: {1}", "Autor ".PadRight(12, "."c), "Pedro Ejemplo Ficticio")
                localStringWriter.WriteLine("{0,-13}: Generado por la clase {1}", "Generado ".PadRight(12, "."c), System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                localStringWriter.WriteLine("{0,-13}: {1}", "Contenido ".PadRight(12, "."c), "Fichero INI bajo formato XML")
                localStringWriter.WriteLine("{0,-13}: {1}", "Estructura ".PadRight(12, "."c), "La información esta estructurada de la siguiente forma")
                localStringWriter.WriteLine()
                localStringWriter.WriteLine("    Formato INI Tradicional")
                localStringWriter.WriteLine("            [TextoSeccion]")
                localStringWriter.WriteLine("            TextoClave = TextoValor")
                localStringWriter.WriteLine("            TextoClave = TextoValor")
                localStringWriter.WriteLine()
                localStringWriter.WriteLine("   Formato INI en este documento")
                localStringWriter.WriteLine("   <{0}>", TEXTO_SECCIONES)
                localStringWriter.WriteLine("       <{0} {1}=TextoSeccion>", TEXTO_SECCION, TEXTO_ID_SECCION)
                localStringWriter.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
                localStringWriter.WriteLine("           <{0} {1}=TextoClave>TextoValor</{0}>", TEXTO_CLAVE, TEXTO_ID_CLAVE)
                localStringWriter.WriteLine("       </{0}> ", TEXTO_SECCION)
                localStringWriter.WriteLine("   </{0}>", TEXTO_SECCIONES)
                localStringWriter.WriteLine("")
                localStringWriter.WriteLine("Observaciones.: ")
                localStringWriter.WriteLine("{0,60}", "Como ya sabes, cualquier modificaci&#243;n de los valores de ")
                localStringWriter.WriteLine("{0,60}", "este fichero, se realiza bajo tu sola responsabilidad y ")
                localStringWriter.WriteLine("{0,60}", "sabiendo que puede originar que se pierda informaci&#243;n o ")
                localStringWriter.WriteLine("{0,60}", "que se cuelgue el programa                              ")

                localStringWriter.WriteLine("")
                localStringWriter.Flush()
                localComentario = localStringWriter.ToString
            End Using
            localNodoComentario = NodoDocumento.CreateComment(localComentario.ToString)

            Return localNodoComentario

        End Function
        ''' <summary>
        ''' ConvertFromUtf32(34) returns a one-character string holding a double quote, narrowed to
        ''' Char; the format strings use it to place quotes inside the generated text.
        ''' </summary>
        Private Shared Function COMILLAS_DOBLES() As Char
            Return Char.ConvertFromUtf32(34)
        End Function
        ''' <summary>
        ''' Each of the three companion paths is a new FileInfo built from the settings file's
        ''' folder on every call, so it follows the current file and needs
        ''' ValorEntradaNombreFicheroFI to be set.
        ''' </summary>
        Private Function NombreFicheroDTDExplicacionFI() As System.IO.FileInfo
            Return New System.IO.FileInfo(System.IO.Path.Combine(ValorEntradaNombreFicheroFI.DirectoryName, "IniXmlAyuda.txt"))
        End Function
        Private Function NombreFicheroDTDFI() As System.IO.FileInfo
            Return New System.IO.FileInfo(System.IO.Path.Combine(ValorEntradaNombreFicheroFI.DirectoryName, "IniSystem.Xml.dtd"))
        End Function
        Private Function NombreFicheroSchemaFI() As System.IO.FileInfo
            Return New System.IO.FileInfo(System.IO.Path.Combine(ValorEntradaNombreFicheroFI.DirectoryName, "IniXmlSchema.xml"))
        End Function
        ''' <summary>
        ''' Writes the help text only when the file is missing, so changes to this text never reach
        ''' a folder that already has one. The text and path go to Util.IO.FileSaveTxtCqs2024, whose
        ''' ExecuteTrabajo does the writing.
        ''' </summary>
        Private Sub EscribirFicheroComentario()
            If NombreFicheroDTDExplicacionFI.Exists = True Then
                Exit Sub
            End If
            Dim miDtd As String
            Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                localStringWriter.WriteLine()
                localStringWriter.WriteLine("/** ")
                localStringWriter.WriteLine("' Forma de llamar a un DTD externo  ")
                ' The opening lines use the name constants and the current DTD file name, but the
                ' sample DTD further down is literal text; renaming a constant changes the real
                ' DTD and leaves this copy as it was.
                localStringWriter.WriteLine("' Escribir la siguiente instrucción justo debajo de la declaración <?xml version={0}1.0{0} encoding={0}UTF-8{0}?> ", COMILLAS_DOBLES)
                localStringWriter.WriteLine("'  <!DOCTYPE biblioteca SYSTEM {0}{1}{0}>  ", COMILLAS_DOBLES, NombreFicheroDTDFI.Name)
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
                miDtd = localStringWriter.ToString
            End Using

            Using localFileSaveTxtCqs2024 As New Util.IO.FileSaveTxtCqs2024
                localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroDTDExplicacionFI
                localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = miDtd
                localFileSaveTxtCqs2024.ExecuteTrabajo()
            End Using

        End Sub
        ''' <summary>
        ''' Writes the XML schema text only when the file is missing, through the same writer class
        ''' as the help file. Element and attribute names are literal text, not the constants, so a
        ''' rename must be made here by hand as well.
        ''' </summary>
        Private Sub EscribirSchema()
            If NombreFicheroSchemaFI.Exists = True Then
                Exit Sub
            End If
            Dim miSchema As String = String.Empty
            Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                localStringWriter.WriteLine("  <?xml version={0}1.0{0} encoding={0}UTF-8{0}?> ", COMILLAS_DOBLES)
                localStringWriter.WriteLine("  <xs:schema xmlns:xs = {0}http://www.w3.org/2001/XMLSchema{0} elementFormDefault={0}qualified{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("   <xs:element name = {0}ArchivoINIXml{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType>")
                localStringWriter.WriteLine("         <xs:sequence>")
                localStringWriter.WriteLine("             <xs:element ref={0}DublinCore{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("             <xs:element ref={0}dc.description{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("             <xs:element ref={0}Secciones{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         </xs:sequence>")
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name={0}DublinCore{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       <xs:complexType>")
                localStringWriter.WriteLine("           <xs:sequence>")
                localStringWriter.WriteLine("               <xs:element ref={0}link{0} maxOccurs={0}unbounded{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("           </xs:sequence>")
                localStringWriter.WriteLine("       </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name = {0}link{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType>")
                localStringWriter.WriteLine("         <xs:attribute name={0}href{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         <xs:attribute name={0}rel{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name={0}dc.description{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       <xs:complexType>")
                localStringWriter.WriteLine("           <xs:sequence>")
                localStringWriter.WriteLine("               <xs:element name={0}dc.title{0} type={0}xs:string{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("               <xs:element ref={0}dc.creator{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("               <xs:element name={0}dc.format{0} type={0}xs:string{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("               <xs:element ref={0}dc.language{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("               <xs:element ref={0}dcterms.created{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("               <xs:element ref={0}dcterms.modified{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("           </xs:sequence>")
                localStringWriter.WriteLine("       </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name = {0}dc.creator{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name={0}dc.language{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       <xs:complexType mixed={0}true{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("           <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name = {0}dcterms.created{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name={0}dcterms.modified{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       <xs:complexType mixed={0}true{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("           <xs:attribute name={0}scheme{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name = {0}Secciones{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType>")
                localStringWriter.WriteLine("         <xs:sequence>")
                localStringWriter.WriteLine("             <xs:element ref={0}Sección{0} maxOccurs={0}unbounded{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         </xs:sequence>")
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name={0}Sección{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       <xs:complexType>")
                localStringWriter.WriteLine("           <xs:sequence>")
                localStringWriter.WriteLine("               <xs:element ref={0}Clave{0} maxOccurs={0}unbounded{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("           </xs:sequence>")
                localStringWriter.WriteLine("           <xs:attribute name={0}IdSeccion{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("       </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine("   <xs:element name = {0}Clave{0} >", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     <xs:complexType mixed={0}true{0}>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("         <xs:attribute name={0}Key{0} type={0}xs:string{0} use={0}required{0}/>", COMILLAS_DOBLES)
                localStringWriter.WriteLine("     </xs:complexType>")
                localStringWriter.WriteLine("   </xs:element>")
                localStringWriter.WriteLine(" </xs:schema>")
                localStringWriter.WriteLine(" ")
                localStringWriter.Flush()
                miSchema = localStringWriter.ToString
            End Using

            Using localFileSaveTxtCqs2024 As New Util.IO.FileSaveTxtCqs2024
                localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroSchemaFI
                localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = miSchema
                localFileSaveTxtCqs2024.ExecuteTrabajo()
            End Using
        End Sub
        ''' <summary>
        ''' Makes sure the folder exists, then deletes the DTD so that it is rewritten each time a
        ''' new skeleton is built, while the help and schema files are written only when missing.
        ''' The DTD lines are built from the name constants in the same order CrearDocumentoVacio
        ''' creates the elements. The document carries no DOCTYPE, so nothing is validated against
        ''' this file.
        ''' </summary>
        Private Sub CrearDTDDocumentoDos()
            If ValorEntradaNombreFicheroFI.Directory.Exists = False Then
                ValorEntradaNombreFicheroFI.Directory.Create()
            End If
            ' Each NombreFicheroDTDFI call is a new FileInfo, so Exists reflects the disk at that
            ' moment and Delete acts on the same path.
            If NombreFicheroDTDFI.Exists Then
                NombreFicheroDTDFI.Delete()
            End If
            EscribirFicheroComentario()
            EscribirSchema()

            Dim miDtd As String = String.Empty

            Using localStringWriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                localStringWriter.WriteLine("<!ELEMENT {0} ({1}, {2}, {3})>", TEXTO_NODO_RAIZ, TEXTO_DUBLIN_CORE, TEXTO_IDENTIFICACION, TEXTO_SECCIONES)

                localStringWriter.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_DUBLIN_CORE, TEXTO_LINK)
                localStringWriter.WriteLine("<!ELEMENT {0} EMPTY>", TEXTO_LINK)
                localStringWriter.WriteLine("<!ATTLIST {0} rel CDATA #IMPLIED>", TEXTO_LINK)
                localStringWriter.WriteLine("<!ATTLIST {0} href CDATA #IMPLIED>", TEXTO_LINK)

                localStringWriter.WriteLine("<!ELEMENT {0} ({1}, {2}, {3}, {4}, {5}, {6}) >", TEXTO_IDENTIFICACION, TEXTO_TITLE, TEXTO_AUTOR, TEXTO_FORMAT, TEXTO_LENGUAJE, TEXTO_FECHA_CREACION, TEXTO_FECHA_MODIFICACION)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_TITLE)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_AUTOR)
                localStringWriter.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_AUTOR)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FORMAT)
                localStringWriter.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FORMAT)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_LENGUAJE)
                localStringWriter.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_LENGUAJE)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_CREACION)
                localStringWriter.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_CREACION)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_FECHA_MODIFICACION)
                localStringWriter.WriteLine("<!ATTLIST {0} scheme CDATA #IMPLIED>", TEXTO_FECHA_MODIFICACION)

                localStringWriter.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCIONES, TEXTO_SECCION)
                localStringWriter.WriteLine("<!ELEMENT {0} ({1})*>", TEXTO_SECCION, TEXTO_CLAVE)
                ' Declares IdSeccion as an ID, which asks for unique section ids; EscribirINI
                ' keeps one section per encoded name because it looks the section up before
                ' creating it.
                localStringWriter.WriteLine("<!ATTLIST {0} {1} ID #REQUIRED>", TEXTO_SECCION, TEXTO_ID_SECCION)
                localStringWriter.WriteLine("<!ELEMENT {0} (#PCDATA)>", TEXTO_CLAVE)
                localStringWriter.WriteLine("<!ATTLIST {0} {1} CDATA #REQUIRED>", TEXTO_CLAVE, TEXTO_ID_CLAVE)

                localStringWriter.Flush()
                miDtd = localStringWriter.ToString
            End Using

            Using localFileSaveTxtCqs2024 As New Util.IO.FileSaveTxtCqs2024
                localFileSaveTxtCqs2024.ValorEntradaNombreFicheroFI = NombreFicheroDTDFI
                localFileSaveTxtCqs2024.ValorEntradaTextoQueSeGraba = miDtd
                localFileSaveTxtCqs2024.ExecuteTrabajo()
            End Using

        End Sub
#Region "Miembros de IniFile"
        ''' <summary>
        ''' The only overload that encodes its value: blank becomes the sentinel and characters not
        ''' allowed in names are escaped, so "a b" is stored as "a_x0020_b" and GetString returns "a
        ''' b". Section and key are encoded inside EscribirINI.
        ''' </summary>
        Public Sub WriteValue(sectionName As String, keyName As String, value As String) Implements IIniFile.WriteValue
            value = EncodeValor(value)
            EscribirINI(sectionName, keyName, value)
        End Sub

        ''' <summary>
        ''' Invariant culture gives "1.5" whatever the machine's culture, the same form GetDouble
        ''' parses. Numeric text skips EncodeValor, and Decode on read leaves it unchanged.
        ''' </summary>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Double) Implements IIniFile.WriteValue
            Dim miValor As String = System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, miValor)
        End Sub

        ''' <summary>
        ''' Short, Integer and Single values follow the same rule: invariant text, stored without
        ''' encoding.
        ''' </summary>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Short) Implements IIniFile.WriteValue
            Dim miValor As String = System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, miValor)
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Integer) Implements IIniFile.WriteValue
            Dim miValor As String = System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, miValor)
        End Sub

        Public Sub WriteValue(sectionName As String, keyName As String, value As Single) Implements IIniFile.WriteValue
            Dim miValor As String = System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            EscribirINI(sectionName, keyName, miValor)
        End Sub

        ''' <summary>
        ''' Stored as Boolean.TrueString or FalseString ("True"/"False"), which GetBoolean compares
        ''' ignoring case.
        ''' </summary>
        Public Sub WriteValue(sectionName As String, keyName As String, value As Boolean) Implements IIniFile.WriteValue

            Dim miValor As String
            If value = True Then
                miValor = Boolean.TrueString
            Else
                miValor = Boolean.FalseString
            End If
            EscribirINI(sectionName, keyName, miValor)
        End Sub

        ''' <summary>
        ''' Any result from BorrarClave is dropped, so a missing section or key is silently ignored;
        ''' blank names still throw.
        ''' </summary>
        Public Sub DeleteKey(sectionName As String, claveABorrar As String) Implements IIniFile.DeleteKey
            BorrarClave(sectionName, claveABorrar)
        End Sub

        ''' <summary>
        ''' Any result from BorrarSeccion is dropped in the same way.
        ''' </summary>
        Public Sub DeleteSection(sectionName As String) Implements IIniFile.DeleteSection
            BorrarSeccion(sectionName)
        End Sub

        ''' <summary>
        ''' The default goes to LeerINI as invariant text, so a missing key returns that text and it
        ''' is parsed back: default 2.5 gives "2.5" and then 2.5. Any exception, including a parse
        ''' failure or an argument error from a blank name, yields 0 rather than the default.
        ''' Example: stored "abc" makes Double.Parse throw, and the result is 0.
        ''' </summary>
        Public Function GetDouble(sectionName As String, keyClave As String, defaultValue As Double) As Double Implements IIniFile.GetDouble
            Dim localValor As Double
            Try

                Dim localCadena As String = LeerINI(sectionName, keyClave, System.Convert.ToString(defaultValue, Globalization.CultureInfo.InvariantCulture))
                ' Decode inside LeerINI already turns a stored sentinel into an empty string;
                ' Parse rejects that string and the Catch returns 0, so a blank stored value also
                ' reads as 0.
                If localCadena = CADENA_VACIA OrElse localCadena = "0" Then

                    localValor = 0

                Else

                    localValor = Double.Parse(localCadena, Globalization.CultureInfo.InvariantCulture)

                End If
            Catch ex As Exception

                localValor = 0

            End Try
            Return localValor
        End Function

        ''' <summary>
        ''' Same scheme for Short; out-of-range text such as "40000" throws OverflowException, and
        ''' the result is 0.
        ''' </summary>
        Public Function GetInt16(sectionName As String, keyClave As String, defaultValue As Short) As Short Implements IIniFile.GetInt16
            Dim localValor As Short
            Try

                Dim localCadena As String = LeerINI(sectionName, keyClave, System.Convert.ToString(defaultValue, Globalization.CultureInfo.InvariantCulture))
                If localCadena = CADENA_VACIA OrElse localCadena = "0" Then

                    localValor = 0

                Else

                    localValor = Short.Parse(localCadena, Globalization.CultureInfo.InvariantCulture)

                End If
            Catch ex As Exception

                localValor = 0

            End Try
            Return localValor
        End Function

        ''' <summary>
        ''' Same scheme for Integer; "1.5" is rejected by Integer.Parse under its default integer
        ''' style, so it reads as 0.
        ''' </summary>
        Public Function GetInt32(sectionName As String, keyClave As String, defaultValue As Integer) As Integer Implements IIniFile.GetInt32
            Dim localValor As Integer
            Try

                Dim localCadena As String = LeerINI(sectionName, keyClave, System.Convert.ToString(defaultValue, Globalization.CultureInfo.InvariantCulture))
                If localCadena = CADENA_VACIA OrElse localCadena = "0" Then

                    localValor = 0

                Else

                    localValor = Integer.Parse(localCadena, Globalization.CultureInfo.InvariantCulture)

                End If
            Catch ex As Exception

                localValor = 0

            End Try
            Return localValor
        End Function

        ''' <summary>
        ''' The default becomes "True" or "False" so that a missing key returns it. Only text equal
        ''' to "True" ignoring case yields True; "1", "yes" or anything else gives False. Any
        ''' exception, such as a blank name, yields False, not the default.
        ''' </summary>
        Public Function GetBoolean(ByVal sectionName As String, ByVal keyClave As String, ByVal defaultValue As Boolean) As Boolean Implements IIniFile.GetBoolean
            Dim localValor As Boolean
            Try
                Dim localDefectoCadena As String
                If defaultValue = True Then
                    localDefectoCadena = Boolean.TrueString
                Else
                    localDefectoCadena = Boolean.FalseString
                End If

                Dim localCadena As String = LeerINI(sectionName, keyClave, localDefectoCadena)
                If localCadena = CADENA_VACIA Then
                    localValor = False
                Else
                    ' Both sides are upper-cased with the current culture and then compared
                    ' ignoring case.
                    If String.Equals(localCadena.ToUpper, Boolean.TrueString.ToUpper, StringComparison.CurrentCultureIgnoreCase) Then
                        localValor = True
                    Else
                        localValor = False
                    End If
                End If
            Catch ex As Exception
                localValor = False
            End Try
            Return localValor
        End Function

        ''' <summary>
        ''' Returns the decoded stored text. A blank stored value comes back as String.Empty; a
        ''' missing one returns the default, with a blank default turned into String.Empty. Unlike
        ''' the numeric getters, argument errors reach the caller.
        ''' </summary>
        Public Function GetString(ByVal sectionName As String, ByVal keyClave As String, ByVal defaultValue As String) As String Implements IIniFile.GetString

            Return LeerINI(sectionName, keyClave, defaultValue)

        End Function

#End Region
#Region "Miembros de IIniFile"

        ''' <summary>
        ''' Saves whether or not anything changed, so the modified date is restamped on every call.
        ''' </summary>
        Public Sub Flush() Implements IIniFile.Flush
            SaveXmlIni()
        End Sub

        Public Function GetSectionNames() As String() Implements IIniFile.GetSectionNames
            Throw New NotSupportedException()
        End Function

        Public Function GetKeyNames(sectionName As String) As String() Implements IIniFile.GetKeyNames
            Throw New NotSupportedException()
        End Function

        Public Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String) Implements IIniFile.GetSectionValuesToDictionary
            Throw New NotSupportedException()
        End Function

        Public Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String)) Implements IIniFile.GetSectionValuesToList
            Throw New NotSupportedException()
        End Function

#End Region

#Region "IDisposable Support"
        ' Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean

#Disable Warning CA1000 ' No declarar miembros estáticos en tipos genéricos

        ''' <summary>
        ''' Becomes True as soon as Dispose(True) starts, before the save, so an exception thrown by
        ''' the save still leaves the object marked as disposed, and a second Dispose does nothing.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' Reemplace a Finalize() sólo si el anterior Dispose(paramQuienMeLLama) tiene código para liberar recursos sin administrar.
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Only the True path does any work: it saves pending edits, then sets every node
            ' field, the document and the file field to Nothing. Afterwards the getters return
            ' their defaults because LeerINI finds mXmlDoc to be Nothing. No finalizer is declared
            ' in this class.
            If campoDisposedValue = False Then

                If paramQuienMeLLama Then
                    ' ya se esta disposing
                    campoDisposedValue = True
                    ' Saves only when an edit is flagged. An exception from SaveXmlIni leaves
                    ' Dispose before the fields are cleared, while the object already counts as
                    ' disposed.
                    If semaforoPendienteDeGrabacion Then
                        SaveXmlIni()
                        ' Vamos a esperar 0,5 segundos a que grabe
                        System.Threading.Thread.Sleep(500)
                    End If
                    ' Libera sus propios recursos administrados

                    If mXmlDoc IsNot Nothing Then
                        mXmlDoc = Nothing
                    End If
                    If mNodoRaiz IsNot Nothing Then
                        mNodoRaiz = Nothing
                    End If

                    If mNodoSecciones IsNot Nothing Then
                        mNodoSecciones = Nothing
                    End If
                    If mNodoSeccion IsNot Nothing Then
                        mNodoSeccion = Nothing
                    End If
                    If mNodoClave IsNot Nothing Then
                        mNodoClave = Nothing
                    End If
                    If mNodoValor IsNot Nothing Then
                        mNodoValor = Nothing
                    End If

                    If mNodoIdentificacion IsNot Nothing Then
                        mNodoIdentificacion = Nothing
                    End If

                    If mNodoFechaModificacion IsNot Nothing Then
                        mNodoFechaModificacion = Nothing
                    End If
                    If mNodoFechaModificacionTexto IsNot Nothing Then
                        mNodoFechaModificacionTexto = Nothing
                    End If

                    If mNodoSeccionPlantilla IsNot Nothing Then
                        mNodoSeccionPlantilla = Nothing
                    End If
                    If mNodoClavePlantilla IsNot Nothing Then
                        mNodoClavePlantilla = Nothing
                    End If
                    If mNodoValorPlantilla IsNot Nothing Then
                        mNodoValorPlantilla = Nothing
                    End If
                    If campoNombreFicheroFI IsNot Nothing Then
                        campoNombreFicheroFI = Nothing
                    End If
                    semaforoPendienteDeGrabacion = False
                Else
                End If
            End If
        End Sub
        ' Este código lo agrega Visual Basic para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el Dispose(paramQuienMeLLama) anterior.
            Me.Dispose(True)

            ' Tells the runtime not to run a finalizer for this object, since Dispose(True) has
            ' already done the cleanup.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Enable Warning CA1000 ' No declarar miembros estáticos en tipos genéricos

    End Class

#Enable Warning SYSLIB0051 ' That types or members is obsolete
End Namespace
