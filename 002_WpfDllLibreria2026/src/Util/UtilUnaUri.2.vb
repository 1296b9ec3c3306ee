' Wraps one System.Uri built from loosely typed address text, and offers scheme tests, URI parts
' and relative-path helpers over it. Every string entry point (the Text setter, the string
' constructor, Create and MakeAbsoluta) goes through CorregirComprobarURI. That method guesses a
' scheme, normalizes the string and returns it inside a ValidationResult2026 whose ErrorContent
' holds the URI on success. The single field _localUri is the shared state: it stays Nothing after
' the parameterless constructor or CreateNew until Text is set, and members that read it without a
' check need it set first. Changes made through Text or Uri raise PropertyChanged, while cloning
' and FromClone copy the field without raising it.
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2026

Namespace Util
<Serializable>
Friend Class UtilUnaUri
    Implements IDisposable, ICloneable, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Marking the event NonSerialized keeps subscribed handlers out of serialization.
    ''' </summary>
    <NonSerialized>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Rejects a Nothing argument outright, then delegates to the name-based overload.
    ''' </summary>
    Protected Sub OnPropertyChanged(e As System.ComponentModel.PropertyChangedEventArgs)
        If e Is Nothing Then Throw New ArgumentException("No se admiten valores Nothing")
        OnPropertyChanged(e.PropertyName)
    End Sub
    ''' <summary>
    ''' CallerMemberName fills in the calling property's name, so a setter can call this with no
    ''' argument; a blank or Nothing name returns without raising anything.
    ''' </summary>
    Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then Exit Sub
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End Sub
    ''' <summary>
    ''' Sole address state of the instance; Nothing means no address has been accepted yet.
    ''' </summary>
    Private _localUri As Uri
    Public Property Text As String
        Set(value As String)
            Try
                Dim resultado As ValidationResult2026 = ValidationResult2026.ValidResult
                ' Nothing or an empty string throws UriFormatException from inside this call, so
                ' it escapes the setter before the invalid branch below is reached.
                resultado = CorregirComprobarURI(value)
                If resultado.IsValid Then
                    ' On success ErrorContent carries the normalized URI string, not an error
                    ' message.
                    Dim enlazame As String = CType(resultado.ErrorContent, String)
                    _localUri = New Uri(enlazame)
                    ' Raised only after the field has changed; the name sent is "Text".
                    OnPropertyChanged()
                Else
                    Using writer As TextWriter = New StringWriter()
                        writer.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        writer.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                        writer.WriteLine("DESCRIPCION  : ")
                        writer.WriteLine("La Uri interna sobre la que se trabaja no es valida.")
                        writer.WriteLine("/Eof")
                        writer.Flush()
                        ' Invalid input leaves the previous _localUri untouched and surfaces as
                        ' ArgumentNullException carrying the formatted report.
                        Throw New ArgumentNullException(NameOf(value), writer.ToString)
                    End Using
                End If
            Catch ex As Exception
                Throw
            End Try
        End Set
        Get
            If (_localUri Is Nothing) Then Return String.Empty
            Return Me.ToString
        End Get

    End Property

    ''' <summary>
    ''' Reading throws InvalidOperationException while no address is stored, so callers such as the
    ''' instance MakeRelativa fail with that exception.
    ''' </summary>
    Public Property Uri As Uri
        Get
            If (_localUri IsNot Nothing) Then Return _localUri
            Throw New InvalidOperationException("El objeto URI es nothing")
        End Get
        Private Set(value As Uri)
            _localUri = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' These accessors read _localUri directly, without the empty check done by Uri and Text, so an
    ''' address must have been set before they are used.
    ''' </summary>
    Public ReadOnly Property GetProtocolo As String
        Get
            Return _localUri.Scheme
        End Get
    End Property
    Public ReadOnly Property GetUsuario As String
        Get
            Return _localUri.UserInfo
        End Get
    End Property
    Public ReadOnly Property GetHost As String
        Get
            Return _localUri.Host
        End Get
    End Property
    ''' <summary>
    ''' Returns the same value as GetFragment: the fragment including its leading "#", or an empty
    ''' string when there is none.
    ''' </summary>
    Public ReadOnly Property GetAnclaInterna As String
        Get
            Return _localUri.Fragment
        End Get
    End Property
    Public ReadOnly Property GetFragment As String
        Get
            Return _localUri.Fragment
        End Get
    End Property

    ''' <summary>
    ''' Protected, so outside callers obtain empty instances only through CreateNew.
    ''' </summary>
    Protected Sub New()
        _localUri = Nothing
        _localUri = Nothing
    End Sub
    ''' <summary>
    ''' Assigning Text runs the full correction and validation, so an unusable address makes
    ''' construction throw.
    ''' </summary>
    Public Sub New(paramUnaDireccionURIAbsoluta As String)
        Me.New()
        Try
            Me.Text = paramUnaDireccionURIAbsoluta
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "METODOS FACTORIA (tambien sobrecargados) PARA CREAR INSTANCIAS "
    Public Shared Function CreateNew() As UtilUnaUri
        Return New UtilUnaUri()
    End Function
    Public Shared Function Create(paramUnaDireccionURIAbsoluta As String) As UtilUnaUri
        ' The object initializer runs the Text setter after the empty constructor, giving the same
        ' validation as the string constructor.
        Return New UtilUnaUri() With {.Text = paramUnaDireccionURIAbsoluta}
    End Function
#End Region

    ''' <summary>
    ''' Copy constructor; the copy shares the source's Uri reference, which System.Uri's
    ''' immutability allows.
    ''' </summary>
    Public Sub New(paramObjetoUtilUnaUri As UtilUnaUri)
        _localUri = Nothing
        Me.FromClone(paramObjetoUtilUnaUri)
    End Sub
    Public Sub FromClone(paramObjetoUtilUnaUri As UtilUnaUri)
        If paramObjetoUtilUnaUri Is Nothing Then Throw New ArgumentNullException("FromClone - El objeto [UtilUnaUri] tiene un valor [Nothing]")
        Me._localUri = paramObjetoUtilUnaUri._localUri
    End Sub

    Public Function ToClone() As UtilUnaUri
        ' Setting the private field in the initializer skips validation and PropertyChanged; an
        ' empty source gives an empty clone.
        Return New UtilUnaUri() With {._localUri = Me._localUri}
    End Function
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.ToClone
    End Function
    ''' <summary>
    ''' Throws when no address is stored; Text guards this case, so direct callers must guard it
    ''' themselves.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _localUri.ToString
    End Function

    ''' <summary>
    ''' The scheme comparison ignores case, and an empty instance answers False instead of throwing;
    ''' the other Is* instance methods follow the same pattern for their own scheme.
    ''' </summary>
    Public Function IsMailto() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeMailto, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Shared Function IsMailto(paramUnaDireccionURIAbsoluta As String) As Boolean
        Dim salida As Boolean
        Try
            Dim objeto As UtilUnaUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
            salida = objeto.IsMailto
        Catch ex As Exception
        End Try
        Return salida
    End Function

    Public Function IsHttp() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeHttp, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Shared Function IsHttp(paramUnaDireccionURIAbsoluta As String) As Boolean
        Dim salida As Boolean
        Try
            Dim objeto As UtilUnaUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
            salida = objeto.IsHttp
        Catch ex As Exception
        End Try
        Return salida
    End Function

    Public Function IsFile() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeFile, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Function IsFtp() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeFtp, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Function IsGopher() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeGopher, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function

    Public Function IsHttps() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeHttps, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Function IsNews() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeNews, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    Public Function IsNntp() As Boolean
        Dim salida As Boolean = False
        If _localUri IsNot Nothing Then
            Try
                If 0 = String.Compare(Uri.UriSchemeNntp, _localUri.Scheme, True) Then salida = True
            Catch ex As Exception
                Throw
            End Try
        End If
        Return salida
    End Function
    ''' <summary>
    ''' Checks run in a fixed order and the first match wins: file URI, ftp, gopher, https, news,
    ''' nntp, explicit mailto, bare address containing "@", and finally http as the catch-all. Left
    ''' returns the whole string when it is shorter than the requested length, so short inputs
    ''' simply fail the prefix tests. The result is re-parsed with Uri, giving True with the
    ''' normalized string or False with the parse message.
    ''' </summary>
    Friend Shared Function CorregirComprobarURI(pUnaDireccionURI As String) As ValidationResult2026

        If pUnaDireccionURI Is Nothing Then Throw New UriFormatException("Dirección URI - No se permiten cadenas nulas")
        If pUnaDireccionURI = String.Empty Then Throw New UriFormatException("Dirección URI - No se permiten cadenas vacías")

        Dim respuesta As String = String.Empty
        Dim esValida As Boolean = False
        Dim esUnTipoSinCorreoElectronico As Boolean = False

        '*******FTP *************************** (RFC-959)  (//host:port)
        If Not esValida Then
            Try
                ' A relative or scheme-less string makes the constructor throw; the exception is
                ' caught and control moves on to the prefix tests.
                Dim tempUri As Uri = New Uri(pUnaDireccionURI)
                ' GetLeftPart(Path) keeps scheme, authority and path, dropping any query or
                ' fragment from a file URI.
                If tempUri.IsFile Then esValida = True : respuesta = tempUri.GetLeftPart(UriPartial.Path).ToString()
            Catch ex As Exception
                esValida = False
            End Try
        End If
        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeFtp.Length + 1).ToLower
            If temp = Uri.UriSchemeFtp & "." Then
                respuesta = Uri.UriSchemeFtp & Uri.SchemeDelimiter & pUnaDireccionURI : esValida = True
            End If
            If temp = Uri.UriSchemeFtp & ":" Then
                respuesta = pUnaDireccionURI : esValida = True
            End If
        End If

        '*******gopher ****  (RFC-1436)  ([//host[:port]]/selector)

        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeGopher.Length + 1).ToLower
            If temp = Uri.UriSchemeGopher & "." Then
                respuesta = Uri.UriSchemeGopher & Uri.SchemeDelimiter & pUnaDireccionURI : esValida = True
            End If
            If temp = Uri.UriSchemeGopher & ":" Then
                respuesta = pUnaDireccionURI : esValida = True
            End If
        End If

        '*******https://

        If Not esValida Then
            ' Only an explicit "https:" prefix is recognized; a host name starting with "https."
            ' falls through and ends up as http.
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeHttps.Length + 1).ToLower
            If temp = Uri.UriSchemeHttps & ":" Then
                respuesta = pUnaDireccionURI : esValida = True
            End If
        End If

        '*******news://  (RFC-1738)    grupos de noticias(newsgroup)

        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeNews.Length + 1).ToLower
            If temp = Uri.UriSchemeNews & "." Then
                respuesta = Uri.UriSchemeNews & Uri.SchemeDelimiter & pUnaDireccionURI : esValida = True
            End If
            If temp = Uri.UriSchemeNews & ":" Then
                respuesta = pUnaDireccionURI : esValida = True
            End If
        End If
        '*******nntp:  (RFC-977)   grupos de noticias(newsgroup)

        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeNntp.Length + 1).ToLower
            If temp = Uri.UriSchemeNntp & ":" Then
                respuesta = pUnaDireccionURI : esValida = True
            End If
        End If
        '*******mailto ****(RFC-2368)
        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeMailto.Length + 1).ToLower
            If temp = Uri.UriSchemeMailto & ":" Then
                respuesta = pUnaDireccionURI : esValida = True : esUnTipoSinCorreoElectronico = True
            End If
        End If
        '****************************************
        If Not esValida Then
            Dim temp As Integer = pUnaDireccionURI.IndexOf("@", 0)
            If temp <> -1 AndAlso Left(pUnaDireccionURI, Uri.UriSchemeHttp.Length + 1).ToLower <> Uri.UriSchemeHttp & ":" Then
                esValida = True
                respuesta = Uri.UriSchemeMailto & ":" & pUnaDireccionURI : esUnTipoSinCorreoElectronico = True
            End If
        End If
        If esUnTipoSinCorreoElectronico Then
            Dim anclaLocalizadorURI As Integer = respuesta.IndexOf("#"c, 0)
            If anclaLocalizadorURI <> -1 Then ' no aparece de la forma <a href=*:*@*.*#ancla>ancla-correo-electronico</a>
                respuesta = respuesta.Substring(0, anclaLocalizadorURI) ' es una consecuencia del RFC-822 y RFC-2368
            End If
        End If
        '****************************************

        If Not esValida Then
            Dim temp As String = Left(pUnaDireccionURI, Uri.UriSchemeHttp.Length + 1).ToLower
            If temp = Uri.UriSchemeHttp & ":" Then
                respuesta = pUnaDireccionURI
            Else
                respuesta = Uri.UriSchemeHttp & Uri.SchemeDelimiter & pUnaDireccionURI
            End If
            esValida = True
        End If

        Try
            Dim temp As Uri = New Uri(respuesta)
            respuesta = temp.ToString

            Return New ValidationResult2026(True, respuesta)

        Catch ex As Exception
            ' Failure is reported through the result rather than thrown, so callers must check
            ' IsValid before treating ErrorContent as a URI.
            Return New ValidationResult2026(False, ex.Message)
        End Try
    End Function
    Public Overloads Shared Function MakeAbsoluta(paramUriLlegada As String) As String
        Return MakeAbsoluta(paramUriLlegada, Nothing)
    End Function
    Public Overloads Shared Function MakeAbsoluta(paramUriLlegada As String, paramAncla As String) As String
        Try
            Dim salida As String = String.Empty
            Dim uriTemp As ValidationResult2026 = ValidationResult2026.ValidResult
            Dim uriSalida As UtilUnaUri = Nothing
            If paramUriLlegada IsNot Nothing AndAlso paramUriLlegada.Length > 0 Then
                ' Building the instance validates first, so an unusable address throws here before
                ' the correction is repeated below.
                uriSalida = New UtilUnaUri(paramUriLlegada)
            End If
            If uriSalida Is Nothing Then
                ' Nothing or empty input gets an error text instead of an exception.
                Return "ERROR - La dirección Uri tiene un valor [NULL] o [Empty] "
            End If
            uriTemp = CorregirComprobarURI(paramUriLlegada)
            salida = uriTemp.ErrorContent.ToString
            If uriSalida.IsHttp OrElse uriSalida.IsHttps Then
                Dim anclaLocalizadorURI As String = String.Empty
                Dim sepAncla As String = "#"
                If paramAncla IsNot Nothing AndAlso paramAncla.Length > 0 Then
                    anclaLocalizadorURI = paramAncla
                    If anclaLocalizadorURI.StartsWith(sepAncla) Then anclaLocalizadorURI = anclaLocalizadorURI.Substring(1)
                    salida = String.Format("{0}{1}{2}", CStr(uriTemp.ErrorContent), sepAncla, anclaLocalizadorURI)
                End If
            End If
            Return salida
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resolution order: all three blank gives an error text; both addresses blank returns just the
    ''' anchor, trimmed and prefixed with "#"; a blank destination gives an error text; an empty
    ''' origin falls back to MakeAbsoluta. Otherwise the relative path from origin to destination is
    ''' returned, with the anchor appended for http and https destinations.
    ''' </summary>
    Public Shared Function MakeRelativa(paramUriSalida As String, paramUriLlegada As String, paramAncla As String) As String
        If String.IsNullOrWhiteSpace(paramUriSalida) AndAlso String.IsNullOrWhiteSpace(paramUriLlegada) AndAlso String.IsNullOrWhiteSpace(paramAncla) Then
            Return "ERROR - TODOS los valores (salida), (llegada), (ancla) tienen un valor [NULL] O  [Empty] ."
        End If
        If String.IsNullOrWhiteSpace(paramUriSalida) AndAlso String.IsNullOrWhiteSpace(paramUriLlegada) Then
            If Not String.IsNullOrWhiteSpace(paramAncla) Then
                paramAncla = paramAncla.Trim
                If Not paramAncla.StartsWith("#") Then
                    paramAncla = "#" & paramAncla
                End If
            End If
            Return paramAncla
        End If
        If String.IsNullOrWhiteSpace(paramUriLlegada) Then
            Return "ERROR - Uri DE llegada tiene un valor [NULL] O  [Empty] ."
        End If

        Try
            Dim salida As String = String.Empty
            Dim uriSalida As UtilUnaUri = Nothing
            If paramUriSalida IsNot Nothing AndAlso paramUriSalida.Length > 0 Then
                uriSalida = New UtilUnaUri(paramUriSalida)
            End If
            ' Built before the origin check, so an unusable destination throws even on the
            ' MakeAbsoluta path.
            Dim uriLlegada As UtilUnaUri = New UtilUnaUri(paramUriLlegada)
            If uriSalida Is Nothing Then
                salida = MakeAbsoluta(paramUriLlegada, paramAncla)
                Return salida
            End If
            salida = MakeRelativa(uriSalida.Uri, uriLlegada.Uri)
            If uriLlegada.IsHttp OrElse uriLlegada.IsHttps Then
                If Not String.IsNullOrWhiteSpace(paramAncla) Then
                    paramAncla = paramAncla.Trim
                    If Not paramAncla.StartsWith("#") Then
                        paramAncla = "#" & paramAncla
                    End If
                    salida = String.Format("{0}{1}", salida, paramAncla)
                End If
            End If
            Return salida
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Shared Function MakeRelativa(paramUriSalida As String, paramUriLlegada As String) As String
        Return MakeRelativa(paramUriSalida, paramUriLlegada, Nothing)
    End Function
    ''' <summary>
    ''' Uses this instance as the origin; an empty instance throws InvalidOperationException from
    ''' the Uri property.
    ''' </summary>
    Public Function MakeRelativa(uriLlegada As Uri) As String
        Try
            Return MakeRelativa(Me.Uri, uriLlegada)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Uri.MakeRelativeUri returns the destination in absolute form when scheme, host or port
    ''' differ, so the result is not always relative.
    ''' </summary>
    Private Shared Function MakeRelativa(paramUriSalida As Uri, paramUriLlegada As Uri) As String
        Try
            Return paramUriSalida.MakeRelativeUri(paramUriLlegada).ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Patron dispose con implementación oculta por defecto del IDisposable por exteriores"
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    ''' <summary>
    ''' The flag is set before releasing, so repeated calls do nothing; the reference is dropped
    ''' only on the explicit Dispose path, when the argument is True.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
                If _localUri IsNot Nothing Then _localUri = Nothing
            End If
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
