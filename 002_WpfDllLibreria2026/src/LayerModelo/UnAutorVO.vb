Imports System.Xml
Imports System.ComponentModel
Imports System.Reflection
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization


Namespace LayerModelo
''' <summary>
''' Serializable lets the runtime serializer copy this object's fields, except those marked
''' NonSerialized; XmlInclude tells XmlSerializer that a UnicodeEncoding instance may appear in what
''' it serializes.
''' </summary>
<Serializable(), _
    XmlInclude(GetType(System.Text.UnicodeEncoding))>
Public Class UnAutorVO
    Implements System.ComponentModel.INotifyPropertyChanged,
        System.IDisposable
#Region "Campos privados"
    ''' <summary>
    ''' Nombre starts as an empty string, but Companyia and Comentarios start as Nothing; IsEmpty
    ''' and ToInforme treat Nothing and empty the same way.
    ''' </summary>
    Private campoNombre As String = String.Empty
    Private campoCompanyia As String
    ''' <summary>
    ''' Both address objects are created up front, so a new instance can call WebPersonal.Reset,
    ''' IsEmpty or ZUriGenerada without a null check.
    ''' </summary>
    Private campoWebPersonal As UnaUriVO = UnaUriVO.CreateNew()
    Private campoCorreoE As UnaUriVO = UnaUriVO.CreateNew()
    Private campoComentarios As String
    ''' <summary>
    ''' No initializer, so a new instance holds the enum's default value until a constructor, Reset
    ''' or XMLFromCadena assigns one.
    ''' </summary>
    Private campoTipoDeAutor As EnumTipoAutor
    ''' <summary>
    ''' Marked NonSerialized so a serialized copy is not also marked disposed.
    ''' </summary>
    <System.NonSerialized> Private campoDisposedValue As Boolean
#End Region

#Region "Definición de propiedades - Notación Xml"
    ''' <summary>
    ''' These names tag the XML elements. Nombre, WebPersonal, CorreoE and Comentarios are also
    ''' passed to OnPropertyChanged, so they must stay equal to the property names.
    ''' </summary>
    Private Const XML_Nodo_NOMBRE As String = "Nombre"
    Private Const XML_Nodo_Company As String = "Company"
    Private Const XML_Nodo_WebPersonal As String = "WebPersonal"
    Private Const XML_Nodo_CorreoE As String = "CorreoE"
    Private Const XML_Nodo_Comentarios As String = "Comentarios"
    Private Const XML_Nodo_TipoAutor As String = "TipoAutor"

    ''' <summary>
    ''' Child element names inside WebPersonal and CorreoE; XMLToCadena writes all four and
    ''' XMLFromCadena matches them by exact, case-sensitive name.
    ''' </summary>
    Private Const XML_Nodo_Uri_Generada As String = "UriGenerada"
    Private Const XML_Nodo_Direccion_Salida As String = "DireccionSalida"
    Private Const XML_Nodo_Direccion_Llegada As String = "DireccionLlegada"
    Private Const XML_Nodo_TipoDeDireccionQueSeGenera As String = "TipoDeDireccionQueSeGenera"
#End Region

#Region "Notificamos los cambios en las propiedades."
    ''' <summary>
    ''' NonSerialized on the event keeps its handlers out of the serialized data, so serializing an
    ''' author does not also pull in its listeners.
    ''' </summary>
    <System.NonSerialized>
    Public Event PropertyChanged(ByVal sender As Object,
                                 ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
                         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Forwards to the string overload. A Nothing argument is rejected with ArgumentException
    ''' because its PropertyName cannot be read.
    ''' </summary>
    Protected Overloads Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e Is Nothing Then
            Throw New ArgumentException("No se admiten valores Nothing")
        Else
            OnPropertyChanged(e.PropertyName)
        End If
    End Sub

    ''' <summary>
    ''' With no argument, CallerMemberName fills in the calling member's name; the Companyia setter
    ''' therefore raises "Companyia". A name that is Nothing, empty or only whitespace raises
    ''' nothing.
    ''' </summary>
    Protected Overloads Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        'Con CallerMemberName.
        ' Indico que el método llamador es el que se toma como nombre para PropertyChanged.
        If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            RaiseEvent PropertyChanged(Me,
                                       New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If
    End Sub
#End Region

#Region "Autor - Vamos a utilizarlo como identificados del Autor de WebPersonal"

    Public Property Nombre As String
        Get
            Return campoNombre
        End Get
        Set(value As String)
            ' String.Equals treats Nothing and empty as different, so setting "" over Nothing
            ' still raises a change.
            If Not String.Equals(campoNombre, value) Then
                campoNombre = value
                OnPropertyChanged(XML_Nodo_NOMBRE)
            End If
        End Set
    End Property

    Public Property Companyia As String
        Get
            Return campoCompanyia
        End Get
        Set(ByVal value As String)
            ' Trap setting to the same property
            If Not String.Equals(campoCompanyia, value) Then
                campoCompanyia = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property WebPersonal As UnaUriVO
        Get
            Return campoWebPersonal
        End Get
        Set(value As UnaUriVO)
            ' Object.Equals uses UnaUriVO's own equality. When it reports a match, the old
            ' reference is kept and no event is raised.
            If Not Object.Equals(campoWebPersonal, value) Then
                campoWebPersonal = value
                OnPropertyChanged(XML_Nodo_WebPersonal)
            End If
        End Set
    End Property

    Public Property CorreoE As UnaUriVO
        Get
            Return campoCorreoE
        End Get
        Set(value As UnaUriVO)
            If Not Object.Equals(campoCorreoE, value) Then
                campoCorreoE = value
                OnPropertyChanged(XML_Nodo_CorreoE)
            End If
        End Set
    End Property

    Public Property Comentarios As String
        Get
            Return campoComentarios
        End Get
        Set(value As String)
            ' Trap setting to the same property
            If Not String.Equals(campoComentarios, value) Then
                campoComentarios = value
                OnPropertyChanged(XML_Nodo_Comentarios)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter compares the ToString names of the two values, so it raises a change only when
    ''' the enum names differ.
    ''' </summary>
    Public Property TipoDeAutor() As EnumTipoAutor
        Get
            Return campoTipoDeAutor
        End Get
        Set(value As EnumTipoAutor)
            ' Trap setting to the same property
            If Not String.Equals(campoTipoDeAutor.ToString, value.ToString()) Then
                campoTipoDeAutor = value
                OnPropertyChanged()
            End If
        End Set
    End Property
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Protected, so outside code builds instances through CreateNew, Create or the public
    ''' constructors. Fields keep their initializer values.
    ''' </summary>
    Protected Sub New()
    End Sub
    ''' <summary>
    ''' Returns an instance with an empty Nombre, fresh address objects and Companyia and
    ''' Comentarios still Nothing; Empty returns the same thing.
    ''' </summary>
    Public Shared Function CreateNew() As UnAutorVO
        Dim miInstancia As UnAutorVO
        miInstancia = New UnAutorVO()
        Return miInstancia
    End Function
    ''' <summary>
    ''' Builds through the protected constructor and the property setters. No handler can be
    ''' attached yet, so the change events raised here reach no one.
    ''' </summary>
    Public Shared Function Create(ByVal paramTipoDeAutor As EnumTipoAutor,
                                  ByVal paramNombre As String, ByVal paramCompanyia As String,
                                  ByVal paramWebPersonal As UnaUriVO,
                                  ByVal paramCorreoE As UnaUriVO,
                                  ByVal paramComentarios As String) As UnAutorVO
        Dim miInstancia As UnAutorVO
        miInstancia = New UnAutorVO()
        With miInstancia
            .Nombre = paramNombre
            .Companyia = paramCompanyia
            ' Each address is stored as the result of UnaUriVO.Create on the argument, not as the
            ' argument reference itself.
            .WebPersonal = UnaUriVO.Create(paramWebPersonal)
            .CorreoE = UnaUriVO.Create(paramCorreoE)
            .Comentarios = paramComentarios
            .TipoDeAutor = paramTipoDeAutor
        End With
        Return miInstancia
    End Function
    ''' <summary>
    ''' Chains to the full constructor with empty strings and new address objects, so all string
    ''' fields are empty rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal paramTipoDeAutor As EnumTipoAutor)

        Me.New(paramTipoDeAutor,
               String.Empty, String.Empty, UnaUriVO.CreateNew, UnaUriVO.CreateNew, String.Empty)
    End Sub
    ''' <summary>
    ''' Assigns through the setters, in the same order as Create. The events raised during
    ''' construction have no subscribers.
    ''' </summary>
    Public Sub New(ByVal paramTipoDeAutor As EnumTipoAutor,
                     ByVal paramNombre As String, ByVal paramCompanyia As String,
                     ByVal paramWebPersonal As UnaUriVO,
                     ByVal paramCorreoE As UnaUriVO,
                     ByVal paramComentarios As String)
        Me.Nombre = paramNombre
        Me.Companyia = paramCompanyia
        Me.WebPersonal = UnaUriVO.Create(paramWebPersonal)
        Me.CorreoE = UnaUriVO.Create(paramCorreoE)
        Me.Comentarios = paramComentarios
        Me.TipoDeAutor = paramTipoDeAutor
    End Sub
#End Region

#Region "Resetear, empty, is isEmpty()"

    ''' <summary>
    ''' Clears every field in place. The address objects are reset rather than replaced, so
    ''' references other code holds to WebPersonal or CorreoE stay valid. Each setter raises its own
    ''' change event when the value differs.
    ''' </summary>
    Public Sub Reset()
        Me.TipoDeAutor = EnumTipoAutor.None
        Me.Nombre = String.Empty
        Me.Companyia = String.Empty
        Me.WebPersonal.Reset()
        Me.CorreoE.Reset()
        Me.Comentarios = String.Empty
    End Sub

    Public Shared Function Empty() As UnAutorVO
        Return UnAutorVO.CreateNew()
    End Function

    ''' <summary>
    ''' True only when the type is None, every string is Nothing or empty, and both address objects
    ''' report IsEmpty. ToMeta and ToMetaDublinCore return an empty string in that case.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        Dim respuesta As Boolean = False
        Try
            If Me.TipoDeAutor = EnumTipoAutor.None AndAlso String.IsNullOrEmpty(Me.Nombre) AndAlso
                    String.IsNullOrEmpty(Me.Companyia) AndAlso Me.WebPersonal.IsEmpty AndAlso
                    Me.CorreoE.IsEmpty AndAlso String.IsNullOrEmpty(Me.Comentarios) Then
                respuesta = True
            End If
        Catch ex As Exception
            ' Rethrows unchanged; for example, a Nothing WebPersonal surfaces as the original
            ' exception.
            Throw

        End Try

        Return respuesta
    End Function
#End Region

#Region "override ToString "
    ''' <summary>
    ''' Returns only Nombre, which may be Nothing, so list controls that show an author by ToString
    ''' display the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function
#End Region

#Region "Salidas para informes"
    ''' <summary>
    ''' Devuelve un resumen de la información. A mostrar en informes.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToInforme() As String
        Dim cadena As String
        ' Uses the current culture, so dates or numbers written by the nested ToInforme calls
        ' follow the user's regional settings.
        Using s As System.IO.StringWriter = New StringWriter(CultureInfo.CurrentCulture)
            s.WriteLine("----")
            s.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' {0,-25} left-aligns the label in 25 characters. The 16-character " - Tipo         "
            ' gets 9 more spaces, so every value bracket starts in the same column.
            s.WriteLine("{0,-25}: [{1}]", " - Tipo         ", Me.TipoDeAutor.ToString())

            If String.IsNullOrWhiteSpace(Nombre) Then
                s.WriteLine("{0,-25}: [{1}]", " - Nombre       ", "Null / Empty")
            Else
                s.WriteLine("{0,-25}: [{1}]", " - Nombre       ", Nombre)
            End If

            ' The address sections write only a padded label line; the nested ToInforme text
            ' follows on the next lines.
            s.WriteLine("{0,-25}", " - Web personal ")
            s.WriteLine(WebPersonal.ToInforme)

            s.WriteLine("{0,-25}", " - CorreoE      ")
            s.WriteLine(CorreoE.ToInforme)

            If String.IsNullOrWhiteSpace(Companyia) Then
                s.WriteLine("{0,-25}: [{1}]", " - Compañía     ", "Null / Empty")
            Else
                s.WriteLine("{0,-25}: [{1}]", " - Compañía     ", Companyia)
            End If

            If String.IsNullOrWhiteSpace(Comentarios) Then
                ' Write rather than WriteLine, so the report ends without a trailing line break.
                s.Write("{0,-25}: [{1}]", " - Comentarios  ", "Null / Empty")
            Else
                s.Write("{0,-25}: [{1}]", " - Comentarios  ", Comentarios)
            End If
            s.Flush()
            cadena = s.ToString()
        End Using
        Return cadena
    End Function
    ''' <summary>
    ''' Devuelve una cadena con pares de valores que son válidos para ponerlo
    ''' dentro una lista de valores de Dublin Core.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToListaDeValoresDublinCore() As String
        ' Builds "key=value" entries joined by "; " and a line break. For example, Nombre "A" and
        ' Companyia "B" with the others empty give "     name=A; ", a line break, "     cia=B" and
        ' a final line break.
        Dim cadena As String
        Using s As System.IO.StringWriter = New StringWriter(CultureInfo.CurrentCulture)
            ' Set after the first entry is written, so "; " goes only between entries and never
            ' before the first.
            Dim haySeparador As Boolean
            haySeparador = False
            ' Length is read directly on Nombre, which starts empty. Companyia and Comentarios
            ' may still be Nothing after CreateNew or Create, so they are tested with IsNullOrEmpty.
            If Me.Nombre.Length > 0 Then
                s.Write("    ")
                s.Write(" name=" & Me.Nombre)
                haySeparador = True
            End If

            If Me.WebPersonal.ZUriGenerada.Length > 0 Then
                If haySeparador Then
                    s.WriteLine("; ")
                End If
                s.Write("    ")
                s.Write(" web=" & Me.WebPersonal.ZUriGenerada)
                haySeparador = True
            End If

            If Me.CorreoE.ZUriGenerada.Length > 0 Then
                If haySeparador Then
                    s.WriteLine("; ")
                End If
                s.Write("    ")
                s.Write(" email=" & Me.CorreoE.ZUriGenerada)
                haySeparador = True
            End If

            If Not String.IsNullOrEmpty(Me.Companyia) Then
                If haySeparador Then
                    s.WriteLine("; ")
                End If
                s.Write("    ")
                s.Write(" cia=" & Me.Companyia)
                haySeparador = True
            End If

            ' The last entry does not set haySeparador, since nothing follows it.
            If Not String.IsNullOrEmpty(Me.Comentarios) Then
                If haySeparador Then
                    s.WriteLine("; ")
                End If
                s.Write("    ")
                s.Write(" comments=" & Me.Comentarios)
            End If

            ' Always ends with a line break, even when no entry was written.
            s.WriteLine()
            cadena = s.ToString()
        End Using
        Return cadena
    End Function

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Runs at most once, because the flag is checked and set before any cleanup. The argument is
    ''' True only when called through the public Dispose.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(
            ByVal paramQuienMeLLama As Boolean)
        If Me.campoDisposedValue Then
            Return
        End If

        ' The flag is set first, so a repeated or reentrant call returns at the check above.
        Me.campoDisposedValue = True

        ' Only the explicit path drops the encoding that the XML methods use for reading and
        ' writing.
        If paramQuienMeLLama Then
            ' Libero recursos adminsitrados llamados explícitamente
            If XMLCodificacion IsNot Nothing Then
                XMLCodificacion = Nothing
            End If
        End If

        ' Libero recursos no adminsitrados
        Me.campoNombre = Nothing
        ' Clears the data fields on both paths. After this WebPersonal and CorreoE are Nothing,
        ' and IsDisposed reports True.
        Me.campoCompanyia = Nothing
        Me.campoWebPersonal = Nothing
        Me.campoCorreoE = Nothing
        Me.campoComentarios = Nothing
        Me.campoTipoDeAutor = EnumTipoAutor.None
    End Sub

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' No cambiar este código.  
        ' Colocar el código de limpieza en la anterior sub Dispose(deja).
        Dispose(True)
        ' No finalizer is declared here; SuppressFinalize keeps the standard pattern for derived
        ' classes that add one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Generar Metadatas en HTML"
    ''' <summary>
    ''' Crea una cadena con todas las metadatas para el autor en notación Html.
    ''' </summary>
    ''' <themanager> metodo único </themanager>
    ''' <remarks></remarks>
    Public Function ToMeta() As String
        ' Same tag without the explanatory HTML comments.
        Return ToMeta(False)
    End Function
    ''' <summary>
    ''' Crea una cadena con todas las metadatas para el autor en notación Html.
    ''' </summary>
    ''' <param name="MostrarComentarios">Indica si se muestran los comentarios.</param>
    ''' <themanager> metodo único </themanager>
    ''' <remarks></remarks>
    Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String
        Dim respuesta As String

        ' An empty author produces no tag at all; the GoTo skips building the tag and returns the
        ' empty string.
        If Me.IsEmpty Then
            respuesta = String.Empty
            GoTo EndExit
        End If

        Dim s_Autor As StringBuilder
        Dim s_MetaDatas As StringBuilder
        Dim eComillas As Char

        s_Autor = New StringBuilder(2048)
        s_MetaDatas = New StringBuilder(2048)
        ' The quote character placed around the name and content attribute values by the
        ' String.Format calls below.
        eComillas = Char.ConvertFromUtf32(34)

        ' Name, company and comments pass through ConvertEntidades.MontarTextoParaNodoXhtml before
        ' going into the attribute. The web and mail addresses are inserted as generated.
        If Me.Nombre.Length > 0 Then
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" name=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
        End If

        ' Each later field is preceded by "; " and a line break whether or not an earlier field
        ' was written. If Nombre is empty, the content begins with "; ".
        If Me.WebPersonal.ZUriGenerada.Length > 0 Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" web=" & Me.WebPersonal.ZUriGenerada)
        End If

        If Me.CorreoE.ZUriGenerada.Length > 0 Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" email=" & Me.CorreoE.ZUriGenerada)
        End If

        If Not String.IsNullOrEmpty(Me.Companyia) Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" cia=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
        End If

        If Not String.IsNullOrEmpty(Me.Comentarios) Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" comments=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
        End If

        ' The type chooses the tag name: author, Publisher or Contributor. None returns an empty
        ' string even when other fields are filled, since the type is only checked after the
        ' content has been built.
        Select Case Me.TipoDeAutor
            Case EnumTipoAutor.None
                respuesta = String.Empty
                GoTo EndExit
            Case EnumTipoAutor.Autor
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Autor, El autor del documento  --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}author{0} content={0}{1}{0} />",
                                         eComillas, s_Autor.ToString))
            Case EnumTipoAutor.Publicador
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}Publisher{0} content={0}{1}{0} />",
                                               eComillas, s_Autor.ToString))
            Case EnumTipoAutor.Colaborador
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Contribuidor (Contributor), alguien que contribuye a escribir el documento --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}Contributor{0} content={0}{1}{0} />",
                                               eComillas, s_Autor.ToString))
            ' Reached only if EnumTipoAutor gains a member not handled above; throws with a report
            ' naming the module, class, method and received value.
            Case Else
                Using sError As System.IO.StringWriter = New System.IO.StringWriter
                    sError.Write("ERROR EN:")
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    sError.WriteLine(".")
                    sError.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sError.WriteLine("DESCRIPCION  : ")
                    sError.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                    sError.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                    sError.WriteLine("Este error se ha producido porque se han modificado los miembros")
                    sError.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                    sError.WriteLine("/Eof")
                    Throw New InvalidEnumArgumentException(sError.ToString)
                End Using
        End Select

        ' Holds one meta tag, preceded by two HTML comment lines when MostrarComentarios is True.
        respuesta = s_MetaDatas.ToString

EndExit:

        Return respuesta

    End Function

    ''' <summary>
    ''' Crea una cadena con todas las metadatas para el autor en notación Html.
    ''' </summary>
    ''' <themanager> metodo único </themanager>
    ''' <remarks></remarks>
    Public Function ToMetaDublinCore() As String
        Return ToMetaDublinCore(False)
    End Function
    ''' <summary>
    ''' Crea una cadena con todas las metadatas para el autor en notación Html.
    ''' </summary>
    ''' <themanager> metodo único </themanager>
    ''' <remarks></remarks>
    Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String
        Dim respuesta As String

        ' Mirrors ToMeta but writes Dublin Core names: DC.creator, DC.publisher and
        ' DC.contributor.
        If Me.IsEmpty Then
            respuesta = String.Empty
            GoTo EndExit
        End If

        Dim s_Autor As StringBuilder
        Dim s_MetaDatas As StringBuilder
        Dim eComillas As Char

        s_Autor = New StringBuilder(2048)
        s_MetaDatas = New StringBuilder(2048)
        eComillas = Char.ConvertFromUtf32(34)

        If Me.Nombre.Length > 0 Then
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" name=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
        End If

        If Me.WebPersonal.ZUriGenerada.Length > 0 Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" web=" & Me.WebPersonal.ZUriGenerada)
        End If

        If Me.CorreoE.ZUriGenerada.Length > 0 Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" email=" & Me.CorreoE.ZUriGenerada)
        End If

        If Not String.IsNullOrEmpty(Me.Companyia) Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" cia=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
        End If

        If Not String.IsNullOrEmpty(Me.Comentarios) Then
            s_Autor.Append("; ")
            s_Autor.Append(vbNewLine)
            s_Autor.Append("    ")
            s_Autor.Append(" comments=" & Dll_Infraestructura2026.Util.Converter.ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
        End If

        ' None is listed last. It leaves s_MetaDatas empty, so the method returns an empty string
        ' without jumping.
        Select Case Me.TipoDeAutor
            Case EnumTipoAutor.Autor
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Autor, El autor del documento  --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}DC.creator{0} content={0}{1}{0} />",
                                               eComillas, s_Autor.ToString))
            Case EnumTipoAutor.Publicador
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}DC.publisher{0} content={0}{1}{0} />",
                                               eComillas, s_Autor.ToString))
            Case EnumTipoAutor.Colaborador
                If MostrarComentarios Then
                    s_MetaDatas.Append("<!--  '  --> " & vbNewLine)
                    s_MetaDatas.Append("<!-- Contribuidor, alguien que contribuye en el documento --> " & vbNewLine)
                End If
                s_MetaDatas.Append(String.Format("<meta name={0}DC.contributor{0} content={0}{1}{0} />",
                                               eComillas, s_Autor.ToString))
            Case EnumTipoAutor.None
                'Nada de nada, no se hace nada.
            Case Else
                Using sError As System.IO.StringWriter = New System.IO.StringWriter
                    sError.Write("ERROR EN:")
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                    sError.WriteLine(".")
                    sError.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    sError.WriteLine("DESCRIPCION  : ")
                    sError.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                    sError.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                    sError.WriteLine("Este error se ha producido porque se han modificado los miembros")
                    sError.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                    sError.WriteLine("/Eof")
                    Throw New InvalidEnumArgumentException(sError.ToString)
                End Using
        End Select

        ' Empty for None; otherwise one DC tag, optionally preceded by the comment lines.
        respuesta = s_MetaDatas.ToString

EndExit:

        Return respuesta

    End Function
#End Region

#Region "Salida en notación Xml"
    ''' <summary>
    ''' UTF-16 encoding shared by XMLToCadena, XMLOpenFile and XMLSaveFile, so files written by this
    ''' class are read back with the same encoding.
    ''' </summary>
    Private Property XMLCodificacion As System.Text.Encoding = System.Text.Encoding.Unicode
    ''' <summary>
    ''' Devuelve el nombre que va a tener el nodo raiz del documento XML.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function XMLGetNombreNodoRaiz() As String
        ' DeclaringType is this class, so the root element is always named UnAutorVO;
        ' XMLFromCadena reads the children of whatever root it receives.
        Return MethodBase.GetCurrentMethod().DeclaringType.Name
    End Function

    ''' <summary>
    ''' Text for the XML comment written only by XMLToDocumento. It includes the generation time in
    ''' UTC and the class name, and ends with indentation so the closing comment marker lines up
    ''' with the elements.
    ''' </summary>
    Friend Function XMLGetTextoComentarioFichero() As String
        Dim cadena As String

        Using s As System.IO.StringWriter = New System.IO.StringWriter
            s.WriteLine("")
            s.WriteLine("     ............................................................ ")
            s.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
            s.WriteLine("     Generado por la clase: {0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
            s.WriteLine("     Autor: mailto:administrador@autor.example")
            s.WriteLine("     ............................................................ ")
            s.Write("    ")
            s.Flush()
            cadena = s.ToString
        End Using

        Return cadena
    End Function

    ''' <summary>
    ''' Reads the whole file and loads it into this instance through XMLFromCadena, then returns the
    ''' raw text. Every failure is wrapped with the method's location, and the original exception is
    ''' kept as InnerException.
    ''' </summary>
    Public Function XMLOpenFile(ByVal paramNombreFicheroXML As String) As String

        Try
            Dim contenidoFichero As String
            contenidoFichero = String.Empty
            ' StreamReader still honours a byte order mark in the file, so XMLCodificacion applies
            ' only when the file has none.
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(paramNombreFicheroXML, XMLCodificacion)
                contenidoFichero = sr.ReadToEnd
            End Using
            ' This replaces all current values; XMLFromCadena resets the object before reading.
            XMLFromCadena(contenidoFichero)
            Return contenidoFichero

        Catch eFileNot As System.IO.FileNotFoundException
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(eFileNot.Message)
                sError.WriteLine("/Eof")
                Throw New System.IO.FileNotFoundException(sError.ToString, eFileNot)
            End Using
        Catch ex As Exception
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(ex.Message)
                sError.WriteLine("/Eof")
                Throw New Exception(sError.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Writes the full document with declaration and comment. FileMode.Create creates the file or
    ''' truncates an existing one.
    ''' </summary>
    Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)
        Try
            Dim contenidoFichero As String
            Dim fs As System.IO.FileStream
            ' The XML is built before the file is opened, so a serialization error leaves an
            ' existing file untouched.
            contenidoFichero = Me.XMLToDocumento

            fs = New System.IO.FileStream(paramNombreFicheroXML, FileMode.Create)
            ' The StreamWriter takes ownership of fs; disposing the writer flushes the text and
            ' closes the file stream.
            Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs, XMLCodificacion)
                sw.Write(contenidoFichero)
            End Using
        Catch ex As Exception
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(ex.Message)
                sError.WriteLine("/Eof")
                Throw New Exception(sError.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Shows a save dialog filtered to .xml. If the user cancels, ShowDialog returns False or
    ''' Nothing, and nothing is written.
    ''' </summary>
    Public Sub XMLSaveFileDialog()

        Try
            Dim dialogNombreFicheroXML As Microsoft.Win32.SaveFileDialog
            Dim nombreFicheroXML As String
            dialogNombreFicheroXML = New Microsoft.Win32.SaveFileDialog()
            dialogNombreFicheroXML.DefaultExt = ".xml"
            dialogNombreFicheroXML.Filter = "xml documents (.xml)|*.xml"
            If dialogNombreFicheroXML.ShowDialog() Then
                nombreFicheroXML = dialogNombreFicheroXML.FileName
                XMLSaveFile(nombreFicheroXML)
            End If
        Catch ex As Exception
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(ex.Message)
                sError.WriteLine("/Eof")
                Throw New Exception(sError.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Shows an open dialog; on confirmation, the selected file replaces this instance's values
    ''' through XMLOpenFile.
    ''' </summary>
    Public Sub XMLOpenFileDialog()

        Try
            Dim dialogNombreFicheroXML As Microsoft.Win32.OpenFileDialog
            Dim nombreFicheroXML As String
            dialogNombreFicheroXML = New Microsoft.Win32.OpenFileDialog
            dialogNombreFicheroXML.DefaultExt = ".xml"
            dialogNombreFicheroXML.Filter = "Xml documents (.xml)|*.xml"
            If dialogNombreFicheroXML.ShowDialog = True Then
                nombreFicheroXML = dialogNombreFicheroXML.FileName
                XMLOpenFile(nombreFicheroXML)
            End If
        Catch ex As Exception
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(ex.Message)
                sError.WriteLine("/Eof")
                Throw New Exception(sError.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Document form, used for files: it adds the XML declaration and the generation comment on top
    ''' of XMLToCadena's output.
    ''' </summary>
    Public Function XMLToDocumento() As String

        Try
            Return XMLToCadena(True)

        Catch ex As Exception
            Using s As System.IO.StringWriter = New System.IO.StringWriter
                s.Write("ERROR EN:")
                s.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                s.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                s.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                s.WriteLine(".")
                s.WriteLine("MENSAJE DEL SISTEMA: ")
                s.WriteLine(ex.Message)
                s.WriteLine("/Eof")
                Throw New Exception(s.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Fragment form: no declaration and no comment, only the UnAutorVO element and its children.
    ''' </summary>
    Public Function XMLToCadena() As String
        Return XMLToCadena(False)
    End Function

    ''' <summary>
    ''' Writes to an in-memory stream and then reads the stream back as a string. Element order is
    ''' Nombre, Company, WebPersonal, CorreoE, Comentarios and TipoAutor. Each address is written as
    ''' four children, so XMLFromCadena can rebuild all of its parts.
    ''' </summary>
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        Dim contenido As String
        contenido = String.Empty

        Try
            'Creamos el flujo de memoria
            Dim ms As System.IO.MemoryStream
            ' 1024 is only the starting capacity; the stream grows as needed.
            ms = New System.IO.MemoryStream(1024)

            Dim xmlSettings As XmlWriterSettings
            xmlSettings = New XmlWriterSettings
            xmlSettings.Indent = True
            xmlSettings.IndentChars = "    "
            xmlSettings.ConformanceLevel = ConformanceLevel.Document
            xmlSettings.Encoding = XMLCodificacion
            ' The declaration is written only together with the comment, and it names the UTF-16
            ' encoding set above.
            xmlSettings.OmitXmlDeclaration = True
            If paramMostrarComentarios Then
                xmlSettings.OmitXmlDeclaration = False
            End If
            ' ConformanceLevel.Document requires exactly one root element, which the writes below
            ' provide.
            Using xmlw = XmlWriter.Create(ms, xmlSettings)
                'Comenzamos el documento
                xmlw.WriteStartElement(XMLGetNombreNodoRaiz)

                If paramMostrarComentarios Then
                    ' Placed inside the root, so it travels with the element when the text is
                    ' loaded again.
                    xmlw.WriteComment(XMLGetTextoComentarioFichero())
                End If

                ' A Nothing value still produces an element; XMLFromCadena then reads it back as
                ' an empty string, not Nothing.
                xmlw.WriteElementString(XML_Nodo_NOMBRE, Me.Nombre)
                xmlw.WriteElementString(XML_Nodo_Company, Me.Companyia)

                'Web personal
                xmlw.WriteStartElement(XML_Nodo_WebPersonal)
                ' The whole WebPersonal element and its children are read back by XMLFromCadena,
                ' including the generation type as its enum name.
                xmlw.WriteElementString(XML_Nodo_Direccion_Salida, Me.WebPersonal.ZDireccionSalida)
                xmlw.WriteElementString(XML_Nodo_Direccion_Llegada, Me.WebPersonal.ZDireccionLlegada)
                Dim cadenaTipoDireccionQueSeGenera As String
                cadenaTipoDireccionQueSeGenera = Me.WebPersonal.ZTipoDireccionQueSeGenera.ToString
                xmlw.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, cadenaTipoDireccionQueSeGenera)
                xmlw.WriteElementString(XML_Nodo_Uri_Generada, Me.WebPersonal.ZUriGenerada)
                xmlw.WriteEndElement()

                'CorreoE personal
                xmlw.WriteStartElement(XML_Nodo_CorreoE)
                xmlw.WriteElementString(XML_Nodo_Direccion_Salida, Me.CorreoE.ZDireccionSalida)
                xmlw.WriteElementString(XML_Nodo_Direccion_Llegada, Me.CorreoE.ZDireccionLlegada)
                cadenaTipoDireccionQueSeGenera = Me.CorreoE.ZTipoDireccionQueSeGenera.ToString
                xmlw.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, cadenaTipoDireccionQueSeGenera)
                xmlw.WriteElementString(XML_Nodo_Uri_Generada, Me.CorreoE.ZUriGenerada)
                xmlw.WriteEndElement()

                xmlw.WriteElementString(XML_Nodo_Comentarios, Me.Comentarios)

                'Tipo de autor
                xmlw.WriteStartElement(XML_Nodo_TipoAutor)
                ' Written as the enum name, because XMLFromCadena matches the text against each
                ' member's ToString.
                xmlw.WriteString(Me.TipoDeAutor.ToString)
                xmlw.WriteEndElement()

                'Terminamos el documento, cerrando el nodo raíz
                xmlw.WriteEndElement()

                'volcamos el contenido al flujo MemoryStream
                xmlw.Flush()
                'leemos el contenido del flujo
                Dim sr As System.IO.StreamReader
                ' The reader is created inside the Using so it reads before the writer is
                ' disposed. The Flush above pushes the buffered XML into ms, and the Seek back to
                ' the start is required because after writing the position sits at the end, where
                ' ReadToEnd would return nothing.
                sr = New System.IO.StreamReader(ms)
                'nos posicionamos al principio del flujo, ya que está al final
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                'leemos el contenido del Xml desde el flujo
                contenido = sr.ReadToEnd()
            End Using
        Catch ex As Exception
            ' Rethrows unchanged; callers such as XMLToDocumento add the location text.
            Throw
        End Try

        Return contenido
    End Function

    ''' <summary>
    ''' Nothing is rejected; an empty string only resets the object. Otherwise the object is reset
    ''' and then filled from the matching child elements of the root. Unknown elements are ignored,
    ''' and an element that is absent keeps its reset value.
    ''' </summary>
    Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)
        If paramUnaCadenaXML Is Nothing Then
            Throw New ArgumentNullException("UnaCadenaXML",
                                            "La [cadena] con el documento XML no puede ser nothing")
        End If

        If paramUnaCadenaXML.Length = 0 Then
            Me.Reset()
            Return
        End If

        ' Resetting first means fields absent from the document come out empty instead of keeping
        ' earlier values.
        Me.Reset()

        Try
            Dim objetoXml As System.Xml.XmlDocument
            objetoXml = New XmlDocument

            ' Malformed text throws XmlException here. It is caught below and ignored, so the
            ' object stays in its reset state.
            objetoXml.LoadXml(paramUnaCadenaXML)

            For Each nivel1 As XmlNode In objetoXml.DocumentElement.ChildNodes
                ' Names are compared exactly and case-sensitively, so an element named "nombre" is
                ' skipped.
                If String.Equals(nivel1.Name, XML_Nodo_NOMBRE) Then
                    Me.Nombre = (nivel1.InnerText)
                End If
                If String.Equals(nivel1.Name, XML_Nodo_Company) Then
                    Me.Companyia = (nivel1.InnerText)
                End If
                If String.Equals(nivel1.Name, XML_Nodo_Comentarios) Then
                    Me.Comentarios = nivel1.InnerText
                End If
                If String.Equals(nivel1.Name, XML_Nodo_TipoAutor) Then
                    Dim cad_TipoAutor As String
                    cad_TipoAutor = nivel1.InnerText
                    ' Accepts only the exact member names. Anything else throws
                    ' InvalidEnumArgumentException, which the general Catch below wraps in a plain
                    ' Exception.
                    Select Case cad_TipoAutor
                        Case (EnumTipoAutor.Autor).ToString
                            Me.TipoDeAutor = EnumTipoAutor.Autor
                        Case (EnumTipoAutor.Colaborador).ToString
                            Me.TipoDeAutor = EnumTipoAutor.Colaborador
                        Case (EnumTipoAutor.None).ToString
                            Me.TipoDeAutor = EnumTipoAutor.None
                        Case (EnumTipoAutor.Publicador).ToString
                            Me.TipoDeAutor = EnumTipoAutor.Publicador
                        Case Else
                            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                                sError.Write("ERROR EN:")
                                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                                sError.WriteLine(".")
                                sError.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                                sError.WriteLine("DESCRIPCION  : ")
                                sError.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                                sError.WriteLine("Valor recibido : {0} ", cad_TipoAutor.ToString)
                                sError.WriteLine("Este error se ha producido porque se han modificado los miembros")
                                sError.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                                sError.WriteLine("/Eof")
                                Throw New InvalidEnumArgumentException(sError.ToString)
                            End Using
                    End Select
                End If

                If String.Equals(nivel1.Name, XML_Nodo_WebPersonal) Then

                    Dim numChildNodes As XmlNodeList
                    numChildNodes = nivel1.ChildNodes

                    For Each nivel2 As XmlNode In numChildNodes
                        ' Accepts a short form whose only child is text:
                        ' <WebPersonal>text</WebPersonal> sets ZUriGenerada from that text, and
                        ' the loop stops.
                        If numChildNodes.Count = 1 AndAlso nivel2.NodeType = XmlNodeType.Text Then
                            Me.WebPersonal.ZUriGenerada = nivel1.InnerText
                            'Salimos.. no hace falta hacer más el trabajo.
                            Exit For
                        End If

                        'Más de un valor por el atributo. Miramos uno a uno..
                        If String.Equals(nivel2.Name, XML_Nodo_Direccion_Salida) Then
                            Me.WebPersonal.ZDireccionSalida = nivel2.InnerText
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_Direccion_Llegada) Then
                            Me.WebPersonal.ZDireccionLlegada = nivel2.InnerText
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                            Dim cadenaTipoDireccionQueSeGenera As String
                            cadenaTipoDireccionQueSeGenera = nivel2.InnerText
                            Dim eTipoDeURI As ETipoDireccion
                            ' Enum.Parse throws ArgumentException on an unknown or empty name; the
                            ' general Catch wraps it. Fields set earlier in the walk keep their
                            ' values.
                            eTipoDeURI = CType([Enum].Parse(GetType(ETipoDireccion),
                                                cadenaTipoDireccionQueSeGenera), ETipoDireccion)
                            Me.WebPersonal.ZTipoDireccionQueSeGenera = eTipoDeURI
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_Uri_Generada) Then
                            Me.WebPersonal.ZUriGenerada = nivel2.InnerText
                        End If
                    Next nivel2
                End If

                ' Same rules as WebPersonal, including the short text-only form and the parsing of
                ' the generation type.
                If String.Equals(nivel1.Name, XML_Nodo_CorreoE) Then

                    Dim numChildNodes As XmlNodeList
                    numChildNodes = nivel1.ChildNodes

                    For Each nivel2 As XmlNode In numChildNodes
                        If numChildNodes.Count = 1 AndAlso nivel2.NodeType = XmlNodeType.Text Then
                            Me.CorreoE.ZUriGenerada = nivel1.InnerText
                            'Salimos.. no hace falta hacer más el trabajo.
                            Exit For
                        End If

                        'Más de un valor por el atributo. Miramos uno a uno..
                        If String.Equals(nivel2.Name, XML_Nodo_Direccion_Salida) Then
                            Me.CorreoE.ZDireccionSalida = nivel2.InnerText
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_Direccion_Llegada) Then
                            Me.CorreoE.ZDireccionLlegada = nivel2.InnerText
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                            Dim cadenaTipoDireccionQueSeGenera As String
                            cadenaTipoDireccionQueSeGenera = nivel2.InnerText
                            Dim eTipoDeURI As ETipoDireccion
                            eTipoDeURI = CType([Enum].Parse(GetType(ETipoDireccion),
                                                cadenaTipoDireccionQueSeGenera), ETipoDireccion)
                            Me.CorreoE.ZTipoDireccionQueSeGenera = eTipoDeURI
                        End If

                        If String.Equals(nivel2.Name, XML_Nodo_Uri_Generada) Then
                            Me.CorreoE.ZUriGenerada = nivel2.InnerText
                        End If
                    Next nivel2
                End If
            Next nivel1
        Catch eXml As System.Xml.XmlException
            'XML mal formado.. 
            'No hay documento que abrir o el documento está dañado, se hace caso omiso..
        Catch eInvalidCast As InvalidCastException
            'Vamos a hacer caso omiso..
        Catch ex As Exception
            ' Any other failure is wrapped with the method's location. Values assigned before the
            ' failure remain in the object.
            Using sError As System.IO.StringWriter = New System.IO.StringWriter
                sError.Write("ERROR EN:")
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Module.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().DeclaringType.Name)
                sError.Write(">{0}", MethodBase.GetCurrentMethod().Name)
                sError.WriteLine(".")
                sError.WriteLine("MENSAJE DEL SISTEMA: ")
                sError.WriteLine(ex.Message)
                sError.WriteLine("/Eof")
                Throw New Exception(sError.ToString, ex)
            End Using
        End Try
    End Sub
#End Region
End Class
End Namespace
