#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System
Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Xml.Serialization
#End Region

Namespace LayerModelo


    ''' <summary>
    ''' --  MuchosAutoresVO.vb  ---------------------------------------------
    ''' Gestión de varios autores
    ''' dentro de un documento META
    ''' </summary>
    ''' <remarks></remarks>

    <Serializable()> _
    <XmlInclude(GetType(System.Text.UnicodeEncoding))> _
    Public Class MuchosAutoresVO
        Inherits System.Collections.Generic.List(Of UnAutorVO)
        Implements IDisposable

#Region "Campos"

        ''' <summary>
        ''' Para indicar si el objeto ha sido liberado (true)
        ''' si no ha sido liberado [Dispuesto] el campo tendrá 
        ''' el valor [False]
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean

#End Region

#Region "Constructores  public / protected "

        ''' <summary>
        ''' Constructor protegido, para que no se pueda llamar
        ''' directamente por "New" desde el exterior.
        ''' </summary>
        ''' <remarks>
        ''' Para que se pueda crear la clase hay que emplear un 
        ''' método que lo instancie.
        ''' </remarks>
        Protected Sub New()
            ' One encoding, UTF-16, serves the XmlTextWriter in XMLToCadena and the file reader
            ' and writer in XMLLoadFile and XMLSaveFile, so saved files read back with the
            ' encoding they were written in.
            Me.XMLCodificacion = System.Text.UnicodeEncoding.Unicode
        End Sub


        ''' <summary>
        ''' Para poder crear instancias de esta clase desde fuera.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As MuchosAutoresVO
            ' The only way to create an instance from outside, since the constructor is Protected.
            Return New MuchosAutoresVO
        End Function


#End Region

#Region "Dispose   ( ~Finalize() )   ======================================================="

        ''' <summary>
        ''' Para implementar la forma correcta de liberar recursos
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                ' True as soon as Dispose has started. Other members do not check it.
                Return Me.campoDisposedValue
            End Get
        End Property


        ''' <summary>
        ''' Libera los recursos de la clase 
        ''' Este código _DEBE_ copiarse en las clases derivadas
        ''' </summary>
        ''' <param name="paramQuienMeLLama"> 
        ''' Si es TRUE significa que le estoy invocando directamente
        ''' si es FALSE, que me llama el Frameword desde el ~Finalize 
        ''' </param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ''
            '' Nos aseguramos de que el proceso de liberación de recursos soló 
            '' se ejecuta una vez (por cada objeto)
            ''
            If (campoDisposedValue = False) Then

                ''
                '' Marcamos que las acciones de liberación ya se han comenzado
                ''
                campoDisposedValue = True


                ''
                '' Si hubiera miembros que son servicios 
                '' hay que liberarlos antes que el Objeto Contenedor. 
                ''
                If (paramQuienMeLLama = True) Then
                    ''
                    '' Para cada Ítem, liberamos sus datos
                    '' Y lo liberamos de memoria 
                    ''
                    For Each unItem As UnAutorVO In Me
                        ' Runs only from Dispose(); called with False, the items are left alone
                        ' and the list is just cleared.
                        If Not unItem Is Nothing Then
                            If (Not unItem.IsDisposed) Then
                                unItem.Dispose()
                                ' Clears only the loop variable; the entry stays in the list until
                                ' Clear below.
                                unItem = Nothing
                            End If
                        End If
                    Next
                End If

                ''
                '' Para cada Ítem, lo eliminamos de la lista
                ''
                Me.Clear()
            End If
        End Sub

        ''' <summary>
        ''' El método Dispose es invocado para que realice
        ''' las operaciones de liberación de recursos.
        ''' </summary>
        ''' <remarks>
        ''' Nunca debe ser invocado desde el ~finalize,
        ''' y siempre debe ser invocado desde el código cliente.
        ''' GC.SuppressFinalize(Me)
        ''' <para>Suprime que se invoque el ~Finalize() de un objeto.</para>
        ''' </remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' True means client code called this, so the contained authors are disposed before the
            ' list is emptied.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        Public Function ToMeta() As String
            Return Me.ToMeta(False)
        End Function
        ''' <summary>
        ''' An empty list gives an empty string, even when comments are requested.
        ''' </summary>
        Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String
            Using unStringWriter As New System.IO.StringWriter
                If Me.Count > 0 Then
                    If (MostrarComentarios = True) Then
                        With unStringWriter
                            .WriteLine("<!--  '  --> ")
                            .WriteLine("<!-- Autor(es), El autor del documento  --> ")
                        End With
                    End If
                    Dim unAutor As UnAutorVO
                    Dim unEnumerador As System.Collections.IEnumerator
                    unEnumerador = Me.GetEnumerator
                    unEnumerador.Reset()
                    Do While unEnumerador.MoveNext()     ' Avanza el enumerador a la posición siguiente
                        unAutor = UnAutorVO.CreateNew
                        unAutor = CType(unEnumerador.Current, UnAutorVO)
                        ' Authors are always rendered without comments, so the header appears once
                        ' for the whole list.
                        unStringWriter.WriteLine(unAutor.ToMeta(False))
                    Loop
                End If
                Return unStringWriter.ToString
            End Using
        End Function

        Public Function ToMetaDublinCore() As String
            Return Me.ToMetaDublinCore(False)
        End Function
        Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String
            Using unStringWriter As New System.IO.StringWriter
                If Me.Count > 0 Then
                    Dim unAutor As UnAutorVO = Nothing
                    If (MostrarComentarios = True) Then
                        With unStringWriter
                            .WriteLine("<!--  '  --> ")
                            .WriteLine("<!-- Autor(es), El autor del documento  --> ")
                        End With
                    End If
                    Dim unEnumerador As System.Collections.IEnumerator
                    unEnumerador = Me.GetEnumerator
                    unEnumerador.Reset()
                    Do While unEnumerador.MoveNext()     ' Avanza el enumerador a la posición siguiente
                        unAutor = UnAutorVO.CreateNew
                        unAutor = CType(unEnumerador.Current, UnAutorVO)

                        ' Unlike ToMeta, the flag is passed on, so each author may add its own
                        ' comments.
                        unStringWriter.WriteLine(unAutor.ToMetaDublinCore(MostrarComentarios))

                    Loop
                End If

                Return unStringWriter.ToString
            End Using
        End Function

        Private Property XMLCodificacion As System.Text.Encoding

#Region "XMLToCadena / XMLFromCadena  Get/SetObjectData"

        ''' <summary>
        ''' Devolvemos una cadena con la información 
        ''' correspondiente a la serialización, en XML de este objeto.
        ''' La codificación es System.Text.UnicodeEncoding (Unicode signado de 16 bits)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function XMLToCadena() As String
            Return Me.XMLToCadena(False)
        End Function

        Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
            ''
            '' Esta función es _SIMPRE_ Igual 
            ''
            Dim UnMemoryStream As System.IO.MemoryStream = Nothing
            Dim unStreamReader As System.IO.StreamReader = Nothing
            Dim XMLSalida As String = String.Empty
            Dim unXmlTextWriter As System.Xml.XmlTextWriter = Nothing

            Try

                UnMemoryStream = New System.IO.MemoryStream(2048)
                ' No WriteStartDocument call is made, so the output has no XML declaration. Its
                ' root element is named after the class.
                unXmlTextWriter = New System.Xml.XmlTextWriter(UnMemoryStream, Me.XMLCodificacion)
                unXmlTextWriter.Formatting = System.Xml.Formatting.Indented

                ''
                ''Le pasamos un texto que nos gustaría que aparezca en el fichero.
                ''
                unXmlTextWriter.WriteStartElement(Me.XMLGetNombreNodoRaiz)

                ''
                '' Si se pide que se muestre los comentarios, entonces sí
                '' los mostraremos 
                If (paramMostrarComentarios = True) Then
                    Call unXmlTextWriter.WriteComment(Me.XMLGetTextoComentarioFichero)
                End If


                ''
                '' Personas
                Dim unAutor As UnAutorVO = UnAutorVO.CreateNew
                Dim i As Integer = 0
                If Me.Count > 0 Then
                    For i = 0 To Me.Count - 1
                        unAutor = CType(Me.Item(i), UnAutorVO)
                        ' Raw text is not indented by the writer, so line breaks are added by hand
                        ' to keep one author per line block.
                        unXmlTextWriter.WriteRaw(Environment.NewLine())
                        ' Each author's XML is inserted verbatim, without escaping or checking.
                        ' XMLFromCadena later finds it again by the element name
                        ' UnAutorVO.XMLGetNombreNodoRaiz returns, so that name must not change
                        ' between saving and loading.
                        unXmlTextWriter.WriteRaw(unAutor.XMLToCadena())
                    Next i
                    unXmlTextWriter.WriteRaw(Environment.NewLine())
                End If
                ''
                '' Aquí se escriben los ficheros 
                ''


                unXmlTextWriter.WriteEndElement()
                ' Flush first so all buffered output is in the stream. Without the rewind below,
                ' ReadToEnd would start at the end and return an empty string.
                unXmlTextWriter.Flush()
                UnMemoryStream.Seek(0, SeekOrigin.Begin)

                ''
                '' Devuelve la secuencia XML 
                unStreamReader = New System.IO.StreamReader(UnMemoryStream)
                XMLSalida = unStreamReader.ReadToEnd

            Catch ex As Exception
                ' Rethrows with the original stack trace; the Finally block still releases the
                ' reader.
                Throw

            Finally
                If (unStreamReader IsNot Nothing) Then
                    ' Closing the reader also closes the memory stream, so the writer is only
                    ' dropped, not closed.
                    unStreamReader.Close()
                    unStreamReader = Nothing
                End If

                If (unXmlTextWriter IsNot Nothing) Then
                    '' no se cierra el memory stream
                    unXmlTextWriter = Nothing
                End If

                If (UnMemoryStream IsNot Nothing) Then
                    UnMemoryStream = Nothing
                End If
            End Try

            Return XMLSalida
        End Function

        ''' <summary>
        ''' Carga desde una cadena con el documento 
        ''' </summary>
        ''' <param name="pUnaCadenaXML">Cadena con el archivo XML</param>
        ''' <remarks></remarks>
        Public Sub XMLFromCadena(ByVal pUnaCadenaXML As String)

            ' Nothing is rejected; an empty string is handled as "clear the list" just below.
            If (pUnaCadenaXML Is Nothing) Then
                Throw New ArgumentNullException("pUnaCadenaXML", "La cadena con el documento XML no puede ser nothing")
            End If

            If (pUnaCadenaXML = String.Empty) Then
                ''
                '' Si se llama con una cadena vacía 
                '' se limpia el objeto 
                '' Una cadena vacía no puede ser analizada 
                '' como XML sin que se genere una Excepción
                '' por lo tanto es un caso especial que hay que evitar. 
                ''
                Me.Clear()
                Exit Sub
            End If

            Dim unMemoryStream As System.IO.MemoryStream = Nothing
            Dim unStreamWriter As System.IO.StreamWriter = Nothing
            Dim unXmlTextReader As System.Xml.XmlTextReader = Nothing

            Try

                unMemoryStream = New System.IO.MemoryStream(2048)
                ' Without an explicit encoding the StreamWriter writes UTF-8, and the
                ' XmlTextReader reads that.
                unStreamWriter = New System.IO.StreamWriter(unMemoryStream)

                unStreamWriter.Write(pUnaCadenaXML)
                unStreamWriter.Flush()

                'Devuelve la secuencia al principio.
                unMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)

                '' --> Aquí comienza el proceso de lectura del objeto.
                ''
                Me.Clear() '' Borramos 
                ' The list is already cleared here, so if parsing fails part-way the list keeps
                ' only the authors read before the error, because the XmlException and
                ' InvalidCastException handlers below show a message and do not rethrow.
                unXmlTextReader = New System.Xml.XmlTextReader(unMemoryStream)
                ' No external DTDs or entities are fetched while reading.
                unXmlTextReader.XmlResolver = Nothing

                ' Loop through the XML file 
                unXmlTextReader.MoveToContent()  ' <--- Este es el método que me saltaba los nodos sin nombre.

                ''
                '' Mientras lee lo que hay dentro del documento
                '' añade cada uno de los nodos a la lista 
                Dim unaPersona As UnAutorVO = UnAutorVO.CreateNew
                ' Author elements are matched by name at any depth. The root element's name is not
                ' checked, so any well-formed document containing such elements loads.
                Do While Not unXmlTextReader.EOF
                    ' Si es un nodo de tipo elemento
                    If ((unXmlTextReader.NodeType = Xml.XmlNodeType.Element) AndAlso (unXmlTextReader.Name.Equals(unaPersona.XMLGetNombreNodoRaiz))) Then
                        '' Deserializamos una Persona
                        ''
                        Dim fragmento As String = unXmlTextReader.ReadOuterXml
                        ' A fresh instance per element, so every list entry is a separate object.
                        unaPersona = UnAutorVO.CreateNew
                        ' ReadOuterXml consumes the whole author element, and each author parses
                        ' its own fragment independently of this reader.
                        unaPersona.XMLFromCadena(fragmento)

                        ''
                        '' Para cada Persona (Autor) 
                        Me.Add(unaPersona)
                    Else
                        unXmlTextReader.Read()
                    End If
                Loop
                ''
                ''--> Aquí termina el proceso de lectura del objeto
                ''

            Catch ex As System.Xml.XmlException

                ''--> Problema con la carga del fichero y los datos no son correctos
                ''
                Using unStringWriter As New System.IO.StringWriter
                    ' The message is shown to the user and the exception is swallowed, so the
                    ' caller gets no error and cannot tell a bad file from an empty one.
                    unStringWriter.WriteLine("Problemas en la lectura del fichero")
                    unStringWriter.WriteLine("ERROR : System.Xml.XmlException")
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("Normalmente se produce porque el formato del fichero")
                    unStringWriter.WriteLine("no es el adecuado y los datos no se pueden leer.")
                    unStringWriter.WriteLine("Este error puede deberse:")
                    unStringWriter.WriteLine(" a) Has elegido un fichero que no es XML ")
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("SOLUCION: No se lee nada")
                    unStringWriter.Flush()
                    System.Windows.MessageBox.Show(unStringWriter.ToString, "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)
                End Using


            Catch ex As InvalidCastException
                ' Handled like XmlException: shown to the user, not rethrown, and the list keeps
                ' what was read so far.
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine("Problemas en la lectura del fichero")
                    unStringWriter.WriteLine("ERROR : System.InvalidCastException")
                    unStringWriter.WriteLine("")
                    unStringWriter.WriteLine("Normalmente se produce porque el formato del fichero")
                    unStringWriter.WriteLine(" no es el adecuado y los datos no se pueden leer.")
                    unStringWriter.WriteLine("Este error puede deberse:")
                    unStringWriter.WriteLine(" a) Has elegido un fichero que no es XML, ")
                    unStringWriter.WriteLine(" b) El fichero ha sido modificado manualmente de")
                    unStringWriter.WriteLine(" forma poco afortunada.")
                    unStringWriter.WriteLine("")
                    unStringWriter.WriteLine("SOLUCION: No se lee nada")
                    unStringWriter.Flush()
                    System.Windows.MessageBox.Show(unStringWriter.ToString, "Problemas", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)
                End Using
            Catch ex As Exception

                ' Any other failure propagates unchanged to the caller.
                Throw

            Finally

                ''
                '' liberamos recursos 
                ''
                If (unStreamWriter IsNot Nothing) Then
                    ' Closing the writer also closes the underlying memory stream.
                    unStreamWriter.Close()
                    unStreamWriter = Nothing
                End If

                If (unXmlTextReader IsNot Nothing) Then
                    unXmlTextReader = Nothing
                End If

                If (unMemoryStream IsNot Nothing) Then
                    unMemoryStream = Nothing
                End If

            End Try

        End Sub

#End Region

#Region "Ficheros  XMLGetNombreFichero"

        Friend Function XMLGetNombreNodoRaiz() As String
            ' DeclaringType is always MuchosAutoresVO, even on a derived instance. Renaming the
            ' class changes the root element name written to files.
            Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        End Function

        ''' <summary>
        ''' Texto aclaratorio para los ficheros serializados como XML 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function XMLGetTextoComentarioFichero() As String
            Using unStringWriter As New System.IO.StringWriter
                unStringWriter.WriteLine("")
                unStringWriter.WriteLine("     ............................................................ ")
                ' The UTC timestamp makes two saves of the same list differ in this comment.
                unStringWriter.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Date.Now.ToUniversalTime)
                unStringWriter.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                unStringWriter.WriteLine("     Autor: mailto:autor@ejemplo.example")
                unStringWriter.WriteLine("     ............................................................ ")
                unStringWriter.Write("    ")
                unStringWriter.Flush()
                Return unStringWriter.ToString
            End Using

        End Function

        ''' <summary>
        ''' Devuelve el nombre del fichero incluyendo la ruta 
        ''' basado en el directorio de datos del usuario
        ''' y el nombre de la clase asociada (mas la extensión del fichero
        ''' </summary>
        ''' <param name="soloElNombreFicheroSinExtension">
        ''' si la entrada es [null] se lanza una Excepción
        ''' </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
            ''
            '' El nombre de la estructura
            ''  fichero
            If (String.IsNullOrEmpty(soloElNombreFicheroSinExtension)) Then
                ' Null and empty are both rejected with ArgumentNullException, whose text includes
                ' the received value.
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    unStringWriter.WriteLine("DESCRIPCION: ")
                    unStringWriter.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                    unStringWriter.WriteLine("Cadena recibida = [{0}] ", soloElNombreFicheroSinExtension)
                    unStringWriter.Flush()
                    Throw New ArgumentNullException(unStringWriter.ToString)
                End Using
            End If

            ''
            '' El nombre de los ficheros 
            Try
                ' Example: "Autores" gives <ApplicationData>\evsatix\Autores\Autores.xml, with the
                ' name used both as folder and as file name.
                Dim strDirectorioAplicacion As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) ' Gets the specific folder.
                strDirectorioAplicacion = System.IO.Path.Combine(strDirectorioAplicacion, "evsatix")
                strDirectorioAplicacion = System.IO.Path.Combine(strDirectorioAplicacion, soloElNombreFicheroSinExtension)
                Dim unFichero As String = System.IO.Path.Combine(strDirectorioAplicacion, soloElNombreFicheroSinExtension + ".xml")

                ' Creating the folder is a side effect of asking for the name. The file itself is
                ' not created.
                If Not System.IO.Directory.Exists(strDirectorioAplicacion) Then
                    ''
                    '' Informar sobre el Directorio en el que se van  a guardar los datos 
                    ''
                    System.IO.Directory.CreateDirectory(strDirectorioAplicacion)
                End If
                Return unFichero

            Catch ex As System.Exception
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    unStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    unStringWriter.WriteLine(ex.Message)
                    unStringWriter.Flush()
                    Throw New Exception(unStringWriter.ToString, ex)
                End Using
            End Try

        End Function
#End Region

#Region "Ficheros     Load   Save"

        ''' <summary>
        ''' Carga desde un fichero XML el contenido de 
        ''' este objeto serializado. 
        ''' </summary>
        ''' <param name="paramNombreFicheroXML"></param>
        ''' <remarks></remarks>
        Public Function XMLLoadFile(ByVal paramNombreFicheroXML As String) As String

            Try
                Dim unXMLDocumento As String = String.Empty
                ' Reads with the same encoding XMLSaveFile writes with. A byte order mark in the
                ' file takes precedence over it.
                Using unStreamReader As New System.IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                    unXMLDocumento = unStreamReader.ReadToEnd
                End Using
                Me.XMLFromCadena(unXMLDocumento)
                ' Returns the raw file text even when XMLFromCadena rejected the content and only
                ' showed a message.
                Return unXMLDocumento

            Catch ex As System.Exception
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    unStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    unStringWriter.WriteLine(ex.Message)
                    unStringWriter.Flush()
                    ' Wraps the failure with the method's location and keeps the original as
                    ' InnerException.
                    Throw New Exception(unStringWriter.ToString, ex)
                End Using
            End Try

        End Function

        ''' <summary>
        ''' Guarda la información de esta clase en formato 
        ''' XML en el fichero especificado, 
        ''' </summary>
        ''' <param name="paramNombreFicheroXML">Nombre del fichero</param>
        ''' <remarks>
        ''' Pa que el XML tenga codificación UNICODE hay que pasar el parámetro así:
        ''' <code>
        ''' using (StreamWriter UnStreamWriterXML = new StreamWriter(NombreFichero, false, System.Text.UnicodeEncoding.Unicode))
        ''' </code>
        ''' </remarks>
        Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)

            Try

                ' The document is built before the file is opened, so a serialization failure
                ' leaves an existing file untouched.
                Dim unaCadenaConElDocumentoXML As String = Me.XMLToDocumento
                ' FileMode.Create overwrites an existing file. The stream is closed when the
                ' StreamWriter below is disposed.
                Dim unFileStream As New IO.FileStream(paramNombreFicheroXML, FileMode.Create)
                Using unStreamWriterXML As New StreamWriter(unFileStream, Me.XMLCodificacion)
                    unStreamWriterXML.Write(unaCadenaConElDocumentoXML)
                End Using

            Catch ex As Exception
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    unStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    unStringWriter.WriteLine(ex.Message)
                    unStringWriter.Flush()
                    Throw New Exception(unStringWriter.ToString, ex)
                End Using

            End Try

        End Sub

        ''' <summary>
        ''' Permite seleccionar un fichero y guardar 
        ''' los datos de esta clase en formato XML
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub XMLSaveFileDialog()
            Try

                Dim unSaveFileDialog As New Microsoft.Win32.SaveFileDialog
                With unSaveFileDialog
                    .DefaultExt = ".xml"
                    .Filter = "xml documents (.xml)|*.xml"

                    Dim unResultadoDeDialogo As Boolean? = unSaveFileDialog.ShowDialog()
                    ' ShowDialog returns a nullable Boolean; Cancel or closing the dialog gives
                    ' False, and nothing is saved.
                    If unResultadoDeDialogo = True Then
                        Dim UnFicheroXML As String = unSaveFileDialog.FileName
                        Me.XMLSaveFile(UnFicheroXML)
                    End If

                End With
            Catch ex As Exception

                Using unMsg As New StringWriter
                    unMsg.Write("ERROR EN:")
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    unMsg.WriteLine(".")
                    unMsg.WriteLine("MENSAJE DEL SISTEMA: ")
                    unMsg.WriteLine(ex.Message)
                    unMsg.WriteLine("/Eof")
                    Throw New System.Exception(unMsg.ToString, ex)
                End Using

            End Try
        End Sub

        ''' <summary>
        ''' Permite leer y cargar 
        ''' los datos de esta clase en formato XML
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub XMLOpenFileDialog()
            Try

                Dim unOpenFileDialog As New Microsoft.Win32.OpenFileDialog
                With unOpenFileDialog
                    .DefaultExt = ".xml"
                    .Filter = "Xml documents (.xml)|*.xml"
                    Dim unResultadoDeDialogo As Boolean? = unOpenFileDialog.ShowDialog()
                    ' Only a confirmed choice loads. The returned file text is not used here.
                    If unResultadoDeDialogo = True Then
                        Dim UnFicheroXML As String = unOpenFileDialog.FileName
                        Me.XMLLoadFile(UnFicheroXML)
                    End If
                End With
            Catch ex As Exception
                Using unMsg As New StringWriter
                    unMsg.Write("ERROR EN:")
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    unMsg.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    unMsg.WriteLine(".")
                    unMsg.WriteLine("MENSAJE DEL SISTEMA: ")
                    unMsg.WriteLine(ex.Message)
                    unMsg.WriteLine("/Eof")
                    Throw New System.Exception(unMsg.ToString, ex)
                End Using
            End Try
        End Sub

        Public Function XMLToDocumento() As String
            Try
                ' Unlike XMLToCadena(), the saved document carries the header comment with the
                ' timestamp.
                Return Me.XMLToCadena(True)
            Catch ex As Exception
                Using unStringWriter As New System.IO.StringWriter
                    unStringWriter.WriteLine()
                    unStringWriter.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    unStringWriter.WriteLine("MENSAJE DEL SISTEMA: ")
                    unStringWriter.WriteLine(ex.Message)
                    unStringWriter.Flush()
                    Throw New Exception(unStringWriter.ToString, ex)
                End Using
            End Try
        End Function

#End Region

    End Class

End Namespace
