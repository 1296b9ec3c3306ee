Imports Wpf_Dll_Infraestructura2026.LayerModelo

Imports System.IO
Imports System.Text
Imports System.Windows


Namespace LayerModelo


    ' ListOf<T> implementa las siguientes interfaces:
    ' System.Collections.Generic.IList(Of T)
    ' System.Collections.Generic.ICollection(Of T)
    ' System.Collections.Generic.IEnumerable(Of T)
    ' System.Collections.IList
    ' System.Collections.ICollection
    ' System.Collections.IEnumerable

    ' System.Collections.Generic.List : Implementa
    ' IList<T>, ICollection<T>, and IEnumerable<T>
    ' 
    ' QUE ES MEJOR?
    ' Always favor ICollection<T> or IEnumerable<T> over List<T> in your APIs.
    ' 
    ' NOTA 1:
    ' Remember to opt for ICollection<T>,
    ' or IEnumerable<T> instead of List<T>
    ' if you don’t need indexed referencing because you’re offering a least-common denominator to the implementation of your APIs. 
    ' For example, you could expose a method that returns an IEnumerable<T> with yield bloc results
    ' 
    ' You permit a caller to request the results immediately in a ICollection<T> (ToList<T>()) or defer processing through the IEnumerable<T> interface. 
    ' This level of flexibility and capability is a hallmark of Collection Pipeline.
    '
    ' Why?  IEnumerable<T> List<T> : No Sort Methods : No Index
    ' List<T> offers dozens of methods and properties
    ' for managing and searching the contents of a group of in-memory data. Unless you need these methods, don’t expose List<T>.
    '  
    ' NOTA 2:
    ' If you like the convenience of List<T> but want to provide a more natural and task-specific object to callers, you can create your own class 
    ' that implements the IList<T>, IEnumerable<T>, or derives from Collection<T>, and then extend it with the methods and properties you want to expose.
    '
    ' Why?  List<T> Cannot be inherited : Must Implement Own Collection
    ' Since List<T> offers such a varied and capable toolset for managing in-memory data,
    ' you may think it would be a useful super-class for your own custom collections, but this choice lacks foresight. 
    ' List<T> contains a number of very useful methods that you’ll decide you don’t want exposed to clients of your collections. 
    ' For example, you wouldn’t want to give the caller unbridled access to clear() or Add() their own items,
    ' and, although you might want to let them use trueForAll() or Exists(),
    ' you don’t want to expose other search methods such as FindAll() or BinarySearch().


    ''' <summary>
    ''' Colección de objetos <see cref="UnAutorVO"/>
    ''' </summary>
    <Serializable()>
    <System.Xml.Serialization.XmlInclude(GetType(System.Text.UnicodeEncoding))>
    Public Class MuchosAutoresVO
        Inherits List(Of UnAutorVO)
        Implements IDisposable

        ''' <summary>Constructor protegido</summary>
        Protected Sub New()
            MyBase.New()

            ' All three XML paths use this encoding: XMLToCadena's writer, XMLLoadFile's reader
            ' and XMLSaveFile's writer. A file saved here is therefore read back with the same
            ' encoding it was written in.
            Me.XMLCodificacion = System.Text.Encoding.Unicode
        End Sub

        ''' <summary>
        ''' Constructor ...
        ''' </summary>
        Public Shared Function CreateNew() As MuchosAutoresVO
            ' Because the constructor is protected, outside callers can only get an empty list
            ' through this factory.
            Dim objeto As MuchosAutoresVO = New MuchosAutoresVO()
            Return objeto
        End Function


#Region "Gestion de disposed - patron"

        ''' <summary>
        ''' Set on the first Dispose call, so later calls do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Si ha sido liberado el objeto
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Liberar los recuros asignados a ...
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            If Not Me.campoDisposedValue Then

                ' The flag is raised before any work is done, so a second or nested call to
                ' Dispose returns at once.
                Me.campoDisposedValue = True
                ' Items are disposed only when called with True, and only those not already
                ' disposed. In both cases the list is then emptied, so a disposed collection has
                ' Count 0 and its outputs are empty.
                If paramQuienMeLLama Then


                    '-- liberar campos bajo mi control si el que me llama es true
                    For Each unElemento As UnAutorVO In Me
                        If unElemento IsNot Nothing AndAlso unElemento.IsDisposed = False Then
                            unElemento.Dispose()
                            unElemento = Nothing
                        End If
                    Next
                End If

                '-- vaciar la lista
                Me.Clear()

            End If
        End Sub

        ''' <summary>Libera los recursos del Objeto</summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Tells the garbage collector it need not run a finalizer for this object once the
            ' items are released.
            GC.SuppressFinalize(Me)
        End Sub
#End Region


#Region "Serialización Objeto"

        ''' <summary>
        ''' Serializo el objeto como MetaEtiquetas
        ''' </summary>
        Public Function ToMeta() As String
            Return Me.ToMeta(False)
        End Function


        ''' <summary>
        ''' Serializo el objeto como MetaEtiquetas
        ''' </summary>
        Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String


            Using laCadena As New StringWriter()

                ' An empty list yields an empty string, without even the comment lines.
                If Me.Count > 0 Then

                    If MostrarComentarios Then
                        laCadena.WriteLine("<!--  '  --> ")
                        laCadena.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                    End If

                    Dim itemAutorVO As UnAutorVO
                    Dim enumerador As System.Collections.IEnumerator = Me.GetEnumerator()

                    enumerador.Reset()

                    While enumerador.MoveNext()
                        itemAutorVO = UnAutorVO.CreateNew
                        itemAutorVO = CType(enumerador.Current, UnAutorVO)
                        ' Each author is written with its own comments always off, so only the two
                        ' header lines above depend on MostrarComentarios. For example, two
                        ' authors with comments on give two comment lines followed by two author
                        ' lines.
                        laCadena.WriteLine(itemAutorVO.ToMeta(False))

                    End While

                End If

                Return laCadena.ToString
            End Using
        End Function


        Public Function ToMetaDublinCore() As String
            Return Me.ToMetaDublinCore(False)
        End Function

        Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String

            Using laCadena As New StringWriter()

                If Me.Count > 0 Then

                    Dim itemAutorVO As UnAutorVO = Nothing

                    If MostrarComentarios Then
                        laCadena.WriteLine("<!--  '  --> ")
                        laCadena.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                    End If


                    Dim enumerador As System.Collections.IEnumerator = Me.GetEnumerator()

                    enumerador.Reset()

                    While enumerador.MoveNext()
                        itemAutorVO = UnAutorVO.CreateNew
                        itemAutorVO = CType(enumerador.Current, UnAutorVO)
                        ' Unlike ToMeta, the flag is passed down, so each author also writes its
                        ' own comments when MostrarComentarios is True.
                        laCadena.WriteLine(itemAutorVO.ToMetaDublinCore(MostrarComentarios))
                    End While

                End If

                Return laCadena.ToString
            End Using
        End Function
#End Region


#Region "Como / Desde XML"


        Private Property XMLCodificacion As System.Text.Encoding

        ''' <summary>
        ''' Convertir el objeto actual en un string en formato XML
        ''' Util para enviar datos a través de la red
        ''' </summary>
        ''' <example>
        '''     XMLToCadena()
        ''' XMLToCadena(False) --> No muestra los comentarios
        ''' XMLToCadena(True)  --> Ofrece los comentarios del XML
        ''' </example>
        Public Function XMLToCadena() As String
            Return XMLToCadena(False)
        End Function

        ''' <summary>
        ''' Conversión de un objeto VO a formato XML
        ''' </summary>
        ''' <example>
        ''' XMLToCadena()      --> No muestra los comentarios
        ''' XMLToCadena(False) --> No muestra los comentarios
        ''' XMLToCadena(True)  --> Ofrece los comentarios del XML
        ''' </example>
        Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String

            Dim memoryStreamDeSalida As System.IO.MemoryStream = Nothing
            Dim lector As System.IO.StreamReader = Nothing
            Dim retorno As String = String.Empty
            Dim writer As System.Xml.XmlTextWriter = Nothing
            Try

                memoryStreamDeSalida = New System.IO.MemoryStream(2048)
                ' The writer encodes with XMLCodificacion, which is Unicode by default. Because
                ' the stream starts at position 0, the encoding's byte-order mark is written
                ' first.
                writer = New System.Xml.XmlTextWriter(memoryStreamDeSalida, Me.XMLCodificacion)
                writer.Formatting = System.Xml.Formatting.Indented

                '' Nombre del nodo padre, nodo principal
                writer.WriteStartElement(Me.XMLGetNombreNodoRaiz)

                If paramMostrarComentarios Then
                    ' The comment goes just inside the root element, before any author. No XML
                    ' declaration is written, because WriteStartDocument is never called.
                    writer.WriteComment(Me.XMLGetTextoComentarioFichero)
                End If

                '-- Escribir el elemento que hay que guardar
                ' Escribo
                Dim unItem As UnAutorVO = UnAutorVO.CreateNew
                Dim x As Integer = 0


                If Me.Count > 0 Then

                    For x = 0 To Me.Count - 1 Step 1
                        unItem = CType(Me.Item(x), UnAutorVO)

                        writer.WriteRaw(System.Environment.NewLine)

                        ' Each author's XML is inserted with WriteRaw, so it is neither escaped
                        ' nor checked here. The root element therefore only holds whatever
                        ' UnAutorVO.XMLToCadena produces.
                        writer.WriteRaw(unItem.XMLToCadena)

                    Next

                    ' The final newline is written only when there are authors. With an empty
                    ' list, start and end follow directly and the writer emits a self-closing root
                    ' element.
                    writer.WriteRaw(System.Environment.NewLine)

                End If

                '' Nodo padre cierro
                writer.WriteEndElement()


                ' The writer must be flushed before rewinding, or the buffered bytes would not be
                ' in the stream yet.
                writer.Flush()

                memoryStreamDeSalida.Seek(0, System.IO.SeekOrigin.Begin)
                lector = New System.IO.StreamReader(memoryStreamDeSalida)


                ' The stream is rewound before reading, and StreamReader detects the byte-order
                ' mark to decode the Unicode bytes back into the returned string.
                retorno = lector.ReadToEnd()

            Catch ex As System.Exception
                ' Any failure reaches the caller unchanged. The Finally block only closes the
                ' reader and drops the references.
                Throw
            Finally
                If lector IsNot Nothing Then
                    lector.Close()
                    lector = Nothing
                End If
                If writer IsNot Nothing Then
                    writer = Nothing
                End If
                If memoryStreamDeSalida IsNot Nothing Then
                    memoryStreamDeSalida = Nothing
                End If
            End Try

            Return retorno
        End Function


#Region "Lectura del XML"


        ''' <summary>Rellena las propiedades del objeto 
        ''' a partir de los datos de una cadena en formato XML</summary>
        ''' <param name="pUnaCadenaXML">La cadena con el documento XML</param>
        Public Sub XMLFromCadena(ByVal pUnaCadenaXML As String)

            ' Nothing is rejected, but an empty string is a valid request that just empties the
            ' list.
            If pUnaCadenaXML Is Nothing Then
                Throw New ArgumentNullException("pUnaCadenaXML", "La cadena con el documento XML no puede ser nothing")
            End If

            '' Por aquello que me llamen con una cadena vacía...
            '' salgo sin leer nada.
            If pUnaCadenaXML = String.Empty Then
                Me.Clear()
                Exit Sub
            End If

            Dim memoryStreamDeEntrada As System.IO.MemoryStream = Nothing
            Dim escritor As System.IO.StreamWriter = Nothing
            Dim reader As System.Xml.XmlTextReader = Nothing

            Try

                memoryStreamDeEntrada = New System.IO.MemoryStream(2048)
                ' The text is put into a memory stream so that XmlTextReader can read it. This
                ' StreamWriter uses its default encoding, not XMLCodificacion.
                escritor = New System.IO.StreamWriter(memoryStreamDeEntrada)


                escritor.Write(pUnaCadenaXML)
                escritor.Flush()
                memoryStreamDeEntrada.Seek(0, System.IO.SeekOrigin.Begin)

                ' Existing authors are removed before parsing. If a parse error occurs partway,
                ' the list keeps only the authors read before it.
                Me.Clear()

                reader = New System.Xml.XmlTextReader(memoryStreamDeEntrada)
                ' With no resolver, external DTDs or entities are not fetched while reading.
                reader.XmlResolver = Nothing
                reader.MoveToContent()

                ' This instance only supplies the element name that identifies an author node;
                ' each match gets a fresh object.
                Dim unAutorVO As UnAutorVO = UnAutorVO.CreateNew

                While reader.Read()

                    ' Every element named like an author's root node is accepted at any depth.
                    ' Other elements, including this collection's own root, are just stepped over.
                    While reader.NodeType = System.Xml.XmlNodeType.Element AndAlso reader.Name.Equals(unAutorVO.XMLGetNombreNodoRaiz)
                        ' ReadOuterXml returns the whole author element, with its children, and
                        ' moves the reader past its end tag.
                        Dim texto As String = reader.ReadOuterXml
                        unAutorVO = UnAutorVO.CreateNew
                        unAutorVO.XMLFromCadena(texto)
                        Me.Add(unAutorVO)
                    End While
                End While

            Catch ex As System.Xml.XmlException

                Using escribeTextoError As New System.IO.StringWriter
                    With escribeTextoError
                        .WriteLine("Problemas en la lectura del fichero")
                        .WriteLine("ERROR : System.Xml.XmlException")
                        .WriteLine()
                        .WriteLine("Normalmente se produce porque el formato del fichero")
                        .WriteLine("no es el adecuado y los datos no se pueden leer.")
                        .WriteLine("Este error puede deberse:")
                        .WriteLine(" a) Has elegido un fichero que no es XML ")
                        .WriteLine()
                        .WriteLine("SOLUCION: No se lee nada")
                        .Flush()
                    End With

                    ' XML format errors are not rethrown: the user gets a message box and the
                    ' method returns normally with whatever was read.
                    MessageBox.Show(escribeTextoError.ToString, "Error", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
                End Using

            Catch ex As System.InvalidCastException
                Using eseCad As New StringWriter()
                    eseCad.WriteLine("Problemas en la lectura del fichero")
                    eseCad.WriteLine("ERROR : System.InvalidCastException")
                    eseCad.WriteLine("")
                    eseCad.WriteLine("Normalmente se produce porque el formato del fichero")
                    eseCad.WriteLine(" no es el adecuado y los datos no se pueden leer.")
                    eseCad.WriteLine("Este error puede deberse:")
                    eseCad.WriteLine(" a) Has elegido un fichero que no es XML, ")
                    eseCad.WriteLine(" b) El fichero ha sido modificado manualmente de")
                    eseCad.WriteLine(" forma poco afortunada.")
                    eseCad.WriteLine("")
                    eseCad.WriteLine("SOLUCION: No se lee nada")
                    eseCad.Flush()

                    ' Cast errors while filling an author are handled the same way: a message box
                    ' is shown, nothing is rethrown, and the list is left partly filled.
                    MessageBox.Show(eseCad.ToString, "Problemas", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
                End Using

            Catch ex As Exception
                ' Every other exception is passed to the caller as is.
                Throw


            Finally
                If escritor IsNot Nothing Then

                    escritor.Close()
                    escritor = Nothing
                End If

                If reader IsNot Nothing Then
                    reader = Nothing
                End If

                If Not memoryStreamDeEntrada Is Nothing Then
                    memoryStreamDeEntrada = Nothing
                End If

            End Try

        End Sub

        ''' <summary>Devuelve el nombre del nodo raiz que engloba un objeto en un XML</summary>
        Friend Function XMLGetNombreNodoRaiz() As String
            ' Returns the name of the class declaring this method, MuchosAutoresVO. It stays the
            ' same even when called on a derived type, and both writer and reader use it.
            Return Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
        End Function

#End Region

#Region "SALVAR en o RECUPERAR un XML del disco"

        ''' <summary>Devuelve un texto con comentarios para grabar en un XML</summary>
        Friend Function XMLGetTextoComentarioFichero() As String
            Using escritor As StringWriter = New StringWriter()
                escritor.WriteLine("")
                escritor.WriteLine("     ............................................................ ")
                ' The file comment carries the current UTC time, so two saves of the same list
                ' differ in this comment.
                escritor.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
                escritor.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                escritor.WriteLine("     Autor: mailto:administrador@autor.example")
                escritor.WriteLine("     ............................................................ ")
                ' The leading blank line and the trailing spaces put the comment's closing marker
                ' on its own indented line.
                escritor.Write("    ")

                escritor.Flush()
                Return escritor.ToString()
            End Using
        End Function


        ''' <summary>Devuelve un nombre de fichero FQN en base a ApplicationData</summary>
        ''' <param name="soloElNombreFicheroSinExtension">El nombre del fichero sin extension</param>
        Public Shared Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String

            ' Ya tengo el fichero donde voy a salvar las propiedades        
            Dim miXMLNombreCarpeta As String
            ' For input "autores", the result is ApplicationData, then a fixed subfolder, then
            ' autores\autores.xml. Each name gets its own folder.
            Dim miXMLNombreFichero As String


            '-- Le digo que me de la variable adecuada del sistema, y por tanto
            '-- un metodo que no necesitare modificar en siguientes versiones del programa..

            If String.IsNullOrEmpty(soloElNombreFicheroSinExtension) Then
                ' {0} Nombre del modulo
                ' {1} Nombre del Type (Module Name).. etc
                Using escribeTextoError As New System.IO.StringWriter
                    escribeTextoError.WriteLine()
                    escribeTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    escribeTextoError.WriteLine("DESCRIPCION: ")
                    escribeTextoError.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                    escribeTextoError.WriteLine("Cadena recibida = [{0}] ", soloElNombreFicheroSinExtension)
                    escribeTextoError.Flush()

                    ' A null or empty name is rejected before any path is built. The built text
                    ' goes into the exception's single string argument.
                    Throw New ArgumentNullException(escribeTextoError.ToString)
                End Using
            End If


            Try
                miXMLNombreCarpeta = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                miXMLNombreCarpeta = System.IO.Path.Combine(miXMLNombreCarpeta, "evsatix")
                miXMLNombreCarpeta = System.IO.Path.Combine(miXMLNombreCarpeta, soloElNombreFicheroSinExtension)
                miXMLNombreFichero = System.IO.Path.Combine(miXMLNombreCarpeta, soloElNombreFicheroSinExtension & ".xml")

                If Not System.IO.Directory.Exists(miXMLNombreCarpeta) Then
                    ' Only the folder is created. The file itself is left for XMLSaveFile to
                    ' write.
                    System.IO.Directory.CreateDirectory(miXMLNombreCarpeta)
                End If

            Catch ex As System.Exception
                Using escribeTextoError As New System.IO.StringWriter()
                    escribeTextoError.WriteLine()
                    escribeTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    escribeTextoError.WriteLine("MENSAJE DEL SISTEMA: ")
                    escribeTextoError.WriteLine(ex.Message)
                    escribeTextoError.Flush()

                    ' Any path or folder failure is rethrown with the location and the system
                    ' message, keeping the original as inner exception.
                    Throw New System.Exception(escribeTextoError.ToString, ex)
                End Using

            End Try

            Return miXMLNombreFichero

        End Function


        ''' <summary>Dado un fichero lo carga en el objeto</summary>
        ''' <param name="paramNombreFicheroXML">La cadena con el nombre del fichero a importar</param>
        Public Function XMLLoadFile(ByVal paramNombreFicheroXML As String) As String
            Try

                Dim laCadena As String = String.Empty

                ' The file is read with XMLCodificacion, but a byte-order mark in the file still
                ' takes precedence when StreamReader detects the encoding.
                Using lector As New System.IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                    laCadena = lector.ReadToEnd
                End Using

                ' Replaces the list contents and returns the raw text read. XML format and cast
                ' errors are already handled inside XMLFromCadena with a message box, so they do
                ' not reach the Catch below.
                Call Me.XMLFromCadena(laCadena)
                Return laCadena

            Catch ex As System.Exception
                Using escribeTextoError As New System.IO.StringWriter
                    escribeTextoError.WriteLine()
                    escribeTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    escribeTextoError.WriteLine("MENSAJE DEL SISTEMA: ")
                    escribeTextoError.WriteLine(ex.Message)
                    escribeTextoError.Flush()

                    ' File access errors, such as a missing file or a denied read, are wrapped
                    ' with the method location and keep the original as inner exception.
                    Throw New System.Exception(escribeTextoError.ToString, ex)
                End Using
            End Try

        End Function

        ''' <summary>Dado un fichero salva los datos del objeto</summary>
        ''' <param name="paramNombreFicheroXML">La cadena con el nombre del fichero a salvar</param>
        Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)

            Try
                ' The XML, with comments, is built before the file is opened, so a failure here
                ' leaves any existing file untouched.
                Dim cad As String = Me.XMLToDocumento()

                ' FileMode.Create overwrites an existing file or creates a new one. The FileStream
                ' is closed when the StreamWriter that wraps it is disposed.
                Dim fich As New System.IO.FileStream(paramNombreFicheroXML, System.IO.FileMode.Create)

                Using escritor As New System.IO.StreamWriter(fich, Me.XMLCodificacion)
                    escritor.Write(cad)
                End Using
            Catch ex As System.Exception
                Using escribeTextoError As New System.IO.StringWriter
                    escribeTextoError.WriteLine()
                    escribeTextoError.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    escribeTextoError.WriteLine("MENSAJE DEL SISTEMA: ")
                    escribeTextoError.WriteLine(ex.Message)
                    escribeTextoError.Flush()

                    Throw New System.Exception(escribeTextoError.ToString, ex)
                End Using
            End Try
        End Sub

        ''' <summary>
        '''  Abre un cuadro de dialogo para guardar el documento
        ''' </summary>
        Public Sub XMLSaveFileDialog()
            Try
                Dim laDialogo As New Microsoft.Win32.SaveFileDialog

                laDialogo.DefaultExt = ".xml"
                laDialogo.Filter = "xml documents (.xml)|*.xml"

                ' ShowDialog returns a nullable Boolean. Cancelling gives False, so the comparison
                ' fails and nothing is saved.
                If laDialogo.ShowDialog() = True Then
                    Dim NombreFichero As String

                    NombreFichero = laDialogo.FileName
                    Me.XMLSaveFile(NombreFichero)
                End If

            Catch ex As Exception
                Using sw As New StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine(".")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine("/Eof")
                    ' Errors from the dialog or from XMLSaveFile, which are already wrapped there,
                    ' are wrapped again. "/Eof" marks the end of this message.
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try

        End Sub

        ''' <summary>
        ''' Abre un cuadro de dialogo para recuperar un documento salvado
        ''' </summary>
        Public Sub XMLOpenFileDialog()
            Try
                Dim laDialogo As New Microsoft.Win32.OpenFileDialog()

                laDialogo.DefaultExt = ".xml"
                laDialogo.Filter = "Xml documents (.xml)|*.xml"

                If laDialogo.ShowDialog() = True Then
                    Dim NombreFichero As String

                    NombreFichero = laDialogo.FileName
                    ' Loading only happens when the user confirms a file, and then the current
                    ' authors are replaced by the file's contents.
                    Me.XMLLoadFile(NombreFichero)
                End If

            Catch ex As Exception
                Using sw As New StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine(".")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine("/Eof")
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try

        End Sub

#End Region


        Public Function XMLToDocumento() As String
            Try

                ' Documents always include the generation comment. XMLToCadena with no argument
                ' leaves it out.
                Return Me.XMLToCadena(True)

            Catch ex As Exception
                Using sw As New StringWriter
                    sw.WriteLine()
                    sw.WriteLine("ERROR EN: >{0}>{1}>{2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    Throw New System.Exception(sw.ToString, ex)
                End Using
            End Try
        End Function
#End Region


    End Class

End Namespace
