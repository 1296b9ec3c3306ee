Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Reflection.MethodBase
Imports Dll_Infraestructura2026

Namespace Util
''' <summary>
''' Descripción: <para> >Clase que encapsula el tipo URI</para>
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class UtilUnaUri : Implements IDisposable, ICloneable, System.ComponentModel.INotifyPropertyChanged
#Region "EventosDeNotificacionDeCambio Interfaces"
    ''' <summary>
    ''' The attribute applies to the event's backing delegate, so subscribed handlers (for example,
    ''' a bound screen) are not serialized along with the address.
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Genera una Notificacion Manual en cada PROPIEDAD que se indique
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' A Nothing argument throws at once instead of passing an empty name on to the overload
        ' below.
        If (e Is Nothing) Then
            Throw New ArgumentException("No se admiten valores Nothing")
        End If
        OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Blank or whitespace names raise nothing at all, so a call with an empty name never produces
    ''' an "all properties changed" notification. With no argument, the caller's member name is
    ''' used.
    ''' </summary>
    Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If
    End Sub

#End Region

#Region "Propiedades Getters y Setters"
    ''' <summary>
    ''' The only state of the object. Nothing means an empty wrapper, which is what the protected
    ''' constructor, CreateNew and Dispose leave behind; every getter and check reads this field.
    ''' </summary>
    Private _localUri As System.Uri

    Public Property Text() As String
        Get
            If (_localUri Is Nothing) Then
                Return String.Empty
            Else
                Return Me.ToString()
            End If
        End Get
        Set(value As String)
            Try
                Dim validationResult As ValidationResult2026 = ValidationResult2026.ValidResult

                ' Null or empty input does not come back as an invalid result:
                ' CorregirComprobarURI throws UriFormatException, and the Catch passes it on
                ' unchanged.
                validationResult = CorregirComprobarURI(value)
                If validationResult.IsValid = True Then
                    ' On success ErrorContent carries the corrected address, not an error message,
                    ' so it is converted back to text and parsed again.
                    Dim preUri = CStr(validationResult.ErrorContent)
                    Me._localUri = New System.Uri(preUri)
                    ' Only "Text" is announced; the field is set directly, so no "Uri"
                    ' notification follows.
                    OnPropertyChanged(NameOf(Text))
                Else
                    ' For an address that fails validation, a multi-line message is built with the
                    ' module, type, method and UTC time, then thrown as ArgumentNullException for
                    ' the "value" argument.
                    Using sw As New StringWriter
                        sw.WriteLine("ERROR EN: >{0}>{1}>{2}", GetCurrentMethod.Module.Name, GetCurrentMethod.DeclaringType.Name, GetCurrentMethod.Name)
                        sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                        sw.WriteLine("DESCRIPCION  : ")
                        sw.WriteLine("La Uri interna sobre la que se trabaja no es valida.")
                        sw.WriteLine("/Eof")
                        sw.Flush()
                        Throw New ArgumentNullException("value", sw.ToString())
                    End Using
                End If

            Catch ex As Exception
                Throw
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Reading an empty wrapper throws InvalidOperationException, unlike Text, which returns an
    ''' empty string. The setter is private and raises a "Uri" notification.
    ''' </summary>
    Public Property Uri() As System.Uri
        Get
            If (_localUri Is Nothing) = False Then
                Return _localUri
            Else
                Throw New System.InvalidOperationException("El objeto URI es nothing")
            End If
        End Get

        Private Set(value As System.Uri)
            _localUri = value
            Me.OnPropertyChanged(NameOf(Uri))
        End Set
    End Property

    ''' <summary>
    ''' This getter and the ones below read the field directly, so a URI must already be assigned.
    ''' </summary>
    Public ReadOnly Property GetProtocolo As String
        Get
            Return Me._localUri.Scheme
        End Get
    End Property

    Public ReadOnly Property GetUsuario As String
        Get
            Return Me._localUri.UserInfo
        End Get
    End Property


    Public ReadOnly Property GetHost As String
        Get
            Return Me._localUri.Host
        End Get
    End Property

    ''' <summary>
    ''' Returns the same Fragment as GetFragment, including its leading '#' when one is present.
    ''' </summary>
    Public ReadOnly Property GetAnclaInterna As String
        Get
            Return Me._localUri.Fragment
        End Get
    End Property

    Public ReadOnly Property GetFragment As String
        Get
            Return Me._localUri.Fragment
        End Get
    End Property
#End Region

#Region "Constructores y Creadores"

    ''' <summary>
    ''' Leaves the wrapper empty. CreateNew, Create and ToClone start from here and fill the field
    ''' afterwards, if at all.
    ''' </summary>
    Protected Sub New()
        Me._localUri = Nothing
        Me._localUri = Nothing

    End Sub

    ''' <summary>
    ''' Assigns through Text, so the same repair, validation and exceptions apply as when a screen
    ''' sets the property.
    ''' </summary>
    Public Sub New(ByVal paramUnaDireccionURIAbsoluta As String)
        Me.New()
        Try
            Text = paramUnaDireccionURIAbsoluta
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Shared Function CreateNew() As UtilUnaUri
        Return New UtilUnaUri()
    End Function

    ''' <summary>
    ''' The object initializer runs the Text setter after construction, so an invalid address throws
    ''' here as well.
    ''' </summary>
    Public Shared Function Create(ByVal paramUnaDireccionURIAbsoluta As String) As UtilUnaUri
        Return New UtilUnaUri() With {.Text = paramUnaDireccionURIAbsoluta}
    End Function

    ''' <summary>
    ''' Copy constructor: an empty source gives an empty copy, and a Nothing source throws
    ''' ArgumentNullException through FromClone.
    ''' </summary>
    Public Sub New(ByVal paramObjetoUtilUnaUri As UtilUnaUri)
        Me._localUri = Nothing
        Me.FromClone(paramObjetoUtilUnaUri)
    End Sub

    Public Sub FromClone(ByVal paramObjetoUtilUnaUri As UtilUnaUri)
        If paramObjetoUtilUnaUri Is Nothing Then Throw New ArgumentNullException("FromClone - El objeto [UtilUnaUri] tiene un valor [Nothing]")
        ' Both objects then refer to the same System.Uri instance, and no change notification is
        ' raised.
        Me._localUri = paramObjetoUtilUnaUri._localUri
    End Sub

    Public Function ToClone() As UtilUnaUri
        ' Inside the class the private field can be set in the initializer, which skips validation
        ' and notification; the copy shares the same System.Uri.
        Return New UtilUnaUri() With {._localUri = Me._localUri}
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Return ToClone()
    End Function


#End Region

#Region "Miembro de Object"
    ''' <summary>
    ''' Descripción: <para> Devuelve la representación en una cadena del valor de la Uri </para>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Assumes a URI is assigned; Text checks for Nothing before it calls this.
        Return Me._localUri.ToString()
    End Function
#End Region

#Region "Comprobaciones de tipo"
    Public Function IsMailto() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                ' Scheme names are compared ignoring case against the framework constant. An empty
                ' wrapper skips the check and gives False, as do the checks below.
                If (String.Compare(Uri.UriSchemeMailto, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Shared Function IsMailto(ByVal paramUnaDireccionURIAbsoluta As String) As Boolean
        Try
            Dim localUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
            Return localUri.IsMailto()
        Catch ex As Exception
            'No lanzo ningúna excepcion.              
        End Try
    End Function

    Function IsHttp() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeHttp, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Shared Function IsHttp(ByVal paramUnaDireccionURIAbsoluta As String) As Boolean
        Try
            Dim localUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
            Return localUri.IsHttp()
        Catch ex As Exception
            'No lanzo ningún error.       
        End Try
    End Function

    Function IsFile() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeFile, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Function IsFtp() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeFtp, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Function IsGopher() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeGopher, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Function IsHttps() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeHttps, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Function IsNews() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeNews, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function

    Function IsNntp() As Boolean
        Dim result = False
        If (Me._localUri Is Nothing) = False Then
            Try
                If (String.Compare(Uri.UriSchemeNntp, Me._localUri.Scheme, True)) = 0 Then
                    result = True
                End If
            Catch ex As Exception
                Throw
            End Try
        End If
        Return result
    End Function
#End Region

#Region "Comprobaciones y corrección  de una Dirección URI"
    ''' <summary>
    ''' Repairs and checks an address in a fixed order: file, ftp, gopher, https, news, nntp,
    ''' mailto, a bare "user@domain", and finally http as the fallback. The first match sets
    ''' continuar, and later tests are skipped. The result carries the corrected text in
    ''' ErrorContent when valid, or the parser's message when not.
    ''' </summary>
    Friend Shared Function CorregirComprobarURI(ByVal pUnaDireccionURI As String) As ValidationResult2026
        'Codigo recuperado en parte de la documentación de V. Studio.
        If pUnaDireccionURI Is Nothing Then
            ' Null and empty input throw instead of returning an invalid result; whitespace-only
            ' text falls through to the http fallback and fails in the final parse.
            Throw New System.UriFormatException("Dirección URI - No se permiten cadenas nulas")
        End If
        If pUnaDireccionURI = String.Empty Then
            Throw New System.UriFormatException("Dirección URI - No se permiten cadenas vac�as")
        End If

        ' preResult holds the candidate address; continuarMailto marks mail addresses so that an
        ' anchor can be removed later.
        Dim preResult As String = String.Empty
        Dim continuar As Boolean = False
        Dim continuarMailto As Boolean = False

        'FILE //<host>/<path>
        If continuar = False Then
            Try
                Dim preUri As New Uri(pUnaDireccionURI)
                ' For file URIs, GetLeftPart(UriPartial.Path) keeps scheme, host and path and
                ' drops any query or fragment.
                If preUri.IsFile = True Then
                    continuar = True
                    'La corrección la realizo con Uri.GetLeftPart()
                    preResult = preUri.GetLeftPart(UriPartial.Path).ToString()
                End If
            Catch
                continuar = False
            End Try
        End If

        'FTP
        If continuar = False Then
            Dim probarFTP As String = Left(pUnaDireccionURI, Uri.UriSchemeFtp.Length + 1).ToLower()
            'Los esquemas se comparan escritos en minusculas.
            If probarFTP = Uri.UriSchemeFtp & "." Then
                preResult = Uri.UriSchemeFtp & Uri.SchemeDelimiter & pUnaDireccionURI
                continuar = True
            End If
            ' An input that already starts with "ftp:" is kept as it is.
            If probarFTP = Uri.UriSchemeFtp & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
            End If
        End If
        'Gopher  gopher://<host>:<puerto>/<camino>
        If continuar = False Then
            Dim probarGOPHER As String = Left(pUnaDireccionURI, Uri.UriSchemeGopher.Length + 1).ToLower()
            If probarGOPHER = Uri.UriSchemeGopher & "." Then
                preResult = Uri.UriSchemeGopher & Uri.SchemeDelimiter & pUnaDireccionURI
                continuar = True
            End If
            If probarGOPHER = Uri.UriSchemeGopher & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
            End If
        End If
        'HTTPS //<host>[:puerto]/<camino>
        If continuar = False Then
            Dim probarHTTPS As String = Left(pUnaDireccionURI, Uri.UriSchemeHttps.Length + 1).ToLower()
            If probarHTTPS = Uri.UriSchemeHttps & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
            End If
        End If

        'News
        If continuar = False Then
            Dim probarNews As String = Left(pUnaDireccionURI, Uri.UriSchemeNews.Length + 1).ToLower()
            If probarNews = Uri.UriSchemeNews & "." Then
                preResult = Uri.UriSchemeNews & Uri.SchemeDelimiter & pUnaDireccionURI
                continuar = True
            End If
            If probarNews = Uri.UriSchemeNews & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
            End If
        End If

        'Nntp
        If continuar = False Then
            ' Like https, only an explicit "nntp:" prefix is accepted.
            Dim probarNntp As String = Left(pUnaDireccionURI, Uri.UriSchemeNntp.Length + 1).ToLower()
            If probarNntp = Uri.UriSchemeNntp & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
            End If
        End If

        'Mailto
        If continuar = False Then
            ' An explicit "mailto:" prefix is kept and marked as a mail address.
            Dim probarMailTo As String = Left(pUnaDireccionURI, Uri.UriSchemeMailto.Length + 1).ToLower()
            If probarMailTo = Uri.UriSchemeMailto & ":" Then
                preResult = pUnaDireccionURI
                continuar = True
                continuarMailto = True
            End If
        End If

        'Prueba con una direccion del tipo usuario@dominio
        If continuar = False Then
            If pUnaDireccionURI.IndexOf("@", 0) <> -1 _
               AndAlso Left(pUnaDireccionURI, Uri.UriSchemeHttp.Length + 1).ToLower() <> Uri.UriSchemeHttp & ":" Then
                continuar = True
                preResult = Uri.UriSchemeMailto & ":" & pUnaDireccionURI
                continuarMailto = True
            End If
        End If

        'No debería haber ninguna ancla en el codigo
        If continuarMailto = True Then
            'No debería haber ninguna ancla en el codigo
            Dim pos As Integer = preResult.IndexOf("#"c, 0)
            If pos <> -1 Then
                preResult = preResult.Substring(0, pos)
            End If
        End If

        If continuar = False Then
            'HTTP //<host>[:puerto]/<camino> 
            Dim probarHTTP As String = Left(pUnaDireccionURI, Uri.UriSchemeHttp.Length + 1).ToLower()
            If probarHTTP = Uri.UriSchemeHttp & ":" Then
                preResult = pUnaDireccionURI
            Else
                preResult = Uri.UriSchemeHttp & Uri.SchemeDelimiter & pUnaDireccionURI '//<host>[:puerto]/<camino> 
            End If
            continuar = True
        End If

        'Pruebo si es correcta
        Try
            preResult = CStr(New Uri(preResult).ToString())
            Return New ValidationResult2026(True, preResult)
        Catch ex As Exception
            ' A parse failure is returned as an invalid result carrying the exception message, not
            ' thrown.
            Return New ValidationResult2026(False, ex.Message)
        End Try
    End Function

#End Region

#Region "Conversiones a absoluta y relativa"

    Shared Function MakeAbsoluta(ByVal paramUriLlegada As String) As String
        Return MakeAbsoluta(paramUriLlegada, Nothing) 'Asumo que será Nothing o String.Empty   
    End Function

    Shared Function MakeAbsoluta(ByVal paramUriLlegada As String, ByVal paramAncla As String) As String
        Try
            Dim absoluta As String = String.Empty
            Dim validationResult As ValidationResult2026 = ValidationResult2026.ValidResult

            'Obtengo la Uri de llegada
            Dim uriLlegada As UtilUnaUri = Nothing
            ' Building the wrapper validates the address; an invalid one throws from the Text
            ' setter before the absolute form is computed.
            If (paramUriLlegada IsNot Nothing) AndAlso (paramUriLlegada.Length > 0) = True Then
                uriLlegada = New UtilUnaUri(paramUriLlegada)
            End If

            If (uriLlegada Is Nothing = True) Then
                Return "ERROR - La dirección Uri tiene un valor [NULL] o [Empty] "
            End If

            'Obtengo la versión absoluta ya comprobada
            validationResult = CorregirComprobarURI(paramUriLlegada)
            ' The address is corrected a second time here to obtain the corrected string; the
            ' wrapper above is only used for the scheme checks.
            absoluta = validationResult.ErrorContent.ToString()

            'Si tengo un ancla la añado a la version absoluta
            'Solo si es HTTPS o HTTP
            If (uriLlegada.IsHttp() = True _
               OrElse uriLlegada.IsHttps() = True) Then
                Dim anclaValidada = String.Empty
                Dim simboloSeparador = "#"
                ' One leading '#' is removed and exactly one is added back, so "top" and "#top"
                ' give the same result. The anchor is not trimmed here.
                If (paramAncla IsNot Nothing) AndAlso (paramAncla.Length > 0) Then
                    anclaValidada = paramAncla
                    If anclaValidada.StartsWith(simboloSeparador) Then
                        anclaValidada = anclaValidada.Substring(1)
                    End If
                    ' Built from the corrected address, so any anchor already present in the input
                    ' is kept and the new one follows it.
                    absoluta = String.Format("{0}{1}{2}", CStr(validationResult.ErrorContent), simboloSeparador, anclaValidada)
                End If
            End If

            Return absoluta

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Gives the target address relative to the starting one, with an optional anchor. The first
    ''' branches answer blank input with text instead of exceptions: all three blank gives an
    ''' "ERROR" text, both addresses blank gives just the anchor, and a blank target gives an
    ''' "ERROR" text.
    ''' </summary>
    Shared Function MakeRelativa(ByVal paramUriSalida As String, ByVal paramUriLlegada As String, ByVal paramAncla As String) As String
        ' And evaluates all three checks every time; this is harmless because IsNullOrWhiteSpace
        ' has no side effects.
        If (String.IsNullOrWhiteSpace(paramUriSalida) = True) _
            And (String.IsNullOrWhiteSpace(paramUriLlegada) = True) _
            And (String.IsNullOrWhiteSpace(paramAncla) = True) Then
            Return "ERROR - TODOS los valores (salida), (llegada), (ancla) tienen un valor [NULL] O  [Empty] ."
        ElseIf (String.IsNullOrWhiteSpace(paramUriSalida) = True) _
               And (String.IsNullOrWhiteSpace(paramUriLlegada) = True) Then
            ' The anchor is trimmed and given a leading '#': " top " becomes "#top".
            If Not (String.IsNullOrWhiteSpace(paramAncla) = True) Then
                paramAncla = paramAncla.Trim()
                If Not paramAncla.StartsWith("#") Then
                    paramAncla = "#" & paramAncla
                End If
            End If
            Return paramAncla
        ElseIf (String.IsNullOrWhiteSpace(paramUriLlegada) = True) Then
            Return "ERROR - Uri DE llegada tiene un valor [NULL] O  [Empty] ."
        Else
            Try
                Dim relativa As String = String.Empty

                'Obtengo la Uri de salida
                Dim uriSalida As UtilUnaUri = Nothing
                ' A null or empty starting address leaves uriSalida as Nothing, which switches to
                ' the absolute form below. Whitespace-only text is still passed to the
                ' constructor.
                If (paramUriSalida IsNot Nothing) AndAlso (paramUriSalida.Length > 0) = True Then
                    uriSalida = New UtilUnaUri(paramUriSalida)
                End If

                'Obtengo la Uri de llegada
                Dim uriLlegada As New UtilUnaUri(paramUriLlegada)

                ' With no starting point, the result is the same as MakeAbsoluta for the target
                ' and anchor.
                If (uriSalida Is Nothing = True) Then
                    'Si salida es Nothing - Obtengo llegada absoluta'
                    relativa = UtilUnaUri.MakeAbsoluta(paramUriLlegada, paramAncla)
                    Return relativa
                End If

                'Obtengo la versión relativa y la compruebo
                relativa = MakeRelativa(uriSalida.Uri(), uriLlegada.Uri())

                'Si tengo un ancla la devuelvo esta solo si es HTTPS o HTTP
                If (uriLlegada.IsHttp() = True _
                   OrElse uriLlegada.IsHttps() = True) Then
                    If Not (String.IsNullOrWhiteSpace(paramAncla) = True) Then
                        paramAncla = paramAncla.Trim()
                        If Not paramAncla.StartsWith("#") Then
                            paramAncla = "#" & paramAncla
                        End If
                        relativa = String.Format("{0}{1}", relativa, paramAncla)
                    End If
                End If

                'Devuelvo
                Return relativa
            Catch ex As Exception
                Throw
            End Try
        End If

    End Function

    Shared Function MakeRelativa(ByVal paramUriSalida As String, ByVal paramUriLlegada As String) As String
        Return MakeRelativa(paramUriSalida, paramUriLlegada, Nothing) 'Asumo que será Nothing o String.Empty
    End Function

    ''' <summary>
    ''' Uses this object as the starting point. An empty wrapper throws InvalidOperationException
    ''' from the Uri property.
    ''' </summary>
    Public Function MakeRelativa(ByVal uriLlegada As System.Uri) As String
        Try
            Return MakeRelativa(Me.Uri(), uriLlegada)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Relies on System.Uri.MakeRelativeUri: when scheme, host or port differ, it returns the
    ''' target in absolute form instead of a relative path.
    ''' </summary>
    Private Shared Function MakeRelativa(ByVal paramUriSalida As System.Uri, ByVal paramUriLlegada As System.Uri) As String
        Try
            'La Uri retornada es de la misma naturaleza que la de salida
            Return paramUriSalida.MakeRelativeUri(paramUriLlegada).ToString()
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call. IsDisposed reports it, but the other members do not check it.
    ''' </summary>
    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag is set before any cleanup, so later calls do nothing.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            ' Only an explicit Dispose clears the address; afterwards Text returns an empty string
            ' and Uri throws.
            If paramQuienMeLLama = True Then
                If (Me._localUri Is Nothing) = False Then
                    Me._localUri = Nothing
                End If
            End If
        End If
    End Sub

    ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        ' Dispose(True) has already done the cleanup, so the object is taken off the finalization
        ' queue.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
