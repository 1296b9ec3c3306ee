Namespace Util.Net.Mime

    ''' <summary>
    ''' Clase base que busca en la colección MimeTypeColeccion los tipos Mime de una extensión de
    ''' fichero, con o sin el punto inicial (jpg o .jpg).
    ''' Extensión vacía: MimeTypeException [ExtensionConValorNull].
    ''' Extensión que no está en la colección: MimeTypeException [ExtensionBuscadaNoExisteEnLaListaMime].
    ''' </summary>
    Public Class InternetMimeType
        Implements IDisposable

        ''' <summary>
        ''' Catálogo completo de tipos Mime, cargado una vez por instancia.
        ''' </summary>
        Private campoColeccion As MimeTypeColeccion

        Public Sub New()
            campoColeccion = MimeTypeColeccion.CreateNew()
            ListaMimeTypesEncontrados = New List(Of MimeTypeVO)
            MimeType = String.Empty
        End Sub

        ''' <summary>
        ''' Todos los tipos Mime encontrados en la última búsqueda, en el orden de la colección.
        ''' </summary>
        Public Property ListaMimeTypesEncontrados As List(Of MimeTypeVO)

        ''' <summary>
        ''' El primer tipo Mime encontrado por BuscarTipoMimeInventado, por ejemplo [image/jpeg].
        ''' </summary>
        Public Property MimeType As String

        ''' <summary>
        ''' Rellena ListaMimeTypesEncontrados con los tipos Mime de la extensión.
        ''' </summary>
        Public Sub BuscarTiposMime(paramExtension As String)
            ListaMimeTypesEncontrados = New List(Of MimeTypeVO)
            ' ControlExtension rechaza la extensión vacía y añade el punto si falta.
            Dim extensionConPunto As String = campoColeccion.ControlExtension(paramExtension)
            Dim listaEncontrados As List(Of MimeTypeVO) = campoColeccion.BuscarTiposMime(extensionConPunto)
            If listaEncontrados.Count = 0 Then
                Dim mensaje As String = $"La extensión [{extensionConPunto}] no existe en la lista de tipos Mime"
                Throw New MimeTypeException(mensaje, New ArgumentException(mensaje, NameOf(paramExtension)), MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime)
            End If
            ListaMimeTypesEncontrados = listaEncontrados
        End Sub

        ''' <summary>
        ''' Busca los tipos Mime de la extensión y deja el primero en MimeType.
        ''' </summary>
        Public Sub BuscarTipoMimeInventado(paramExtension As String)
            MimeType = String.Empty
            BuscarTiposMime(paramExtension)
            MimeType = ListaMimeTypesEncontrados(0).MimeType
        End Sub

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If disposing Then
                    campoColeccion?.Dispose()
                    campoColeccion = Nothing
                    ListaMimeTypesEncontrados = Nothing
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
