Imports System.IO
Imports System.Reflection

''' <summary>
''' Obsolete helper that caches the path, folder and file version of the assembly containing
''' this class. Assembly.GetExecutingAssembly gives this library's file, not necessarily the
''' executable. The Obtener methods fill the values lazily and Dispose clears them.
''' </summary>
<Obsolete("Usar WrapperEnsambladoGetNombre")>
Public Class WrapperEnsamblado
    Implements IDisposable

    Private CampoEnsambladoEnEjecucionAssembly As Assembly = Nothing
    Private CampoFileVersionInfoAssembly As FileVersionInfo = Nothing
    ''' <summary>
    ''' Full path of the assembly file, shared by the three Obtener methods; it stays empty
    ''' until one of the first two fills it.
    ''' </summary>
    Private CampoNombreCompletoDelEnsambladoString As String = String.Empty
    Private CampoSoloRutaDelEnsambladoString As String = String.Empty
    Private campoDisposedValue As Boolean

    Public Function ObtenerNombreCompletoDelEnsambladoString() As String
        ' The guard tests the folder field, so the name is read again from Location on every
        ' call until ObtenerRutaDelEnsamblado has stored the folder.
        If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then CampoNombreCompletoDelEnsambladoString = Assembly.GetExecutingAssembly().Location
        Return CampoNombreCompletoDelEnsambladoString
    End Function

    Public Function ObtenerRutaDelEnsamblado() As String
        If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
            If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then
                CampoNombreCompletoDelEnsambladoString = Assembly.GetExecutingAssembly().Location
                ' Location is empty for assemblies loaded without a file, such as from a byte
                ' array or inside a single-file bundle, hence this check.
                If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then Throw New FileNotFoundException("No he podido cargar el nombre del ensamblado")
                CampoEnsambladoEnEjecucionAssembly = Assembly.GetExecutingAssembly()
            End If
            If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
                ' For a location such as X\Y\Lib.dll this yields X\Y, with no trailing
                ' separator.
                CampoSoloRutaDelEnsambladoString = Path.GetDirectoryName(CampoNombreCompletoDelEnsambladoString)
                If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then Throw New FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
            End If
        End If
        Return CampoSoloRutaDelEnsambladoString
    End Function

    Public Function ObtenerLaVersionDelEnsamblado() As FileVersionInfo
        If CampoFileVersionInfoAssembly Is Nothing Then
            ' The name is taken through ObtenerNombreCompletoDelEnsambladoString, which fills it
            ' when it is still empty.
            CampoFileVersionInfoAssembly = FileVersionInfo.GetVersionInfo(ObtenerNombreCompletoDelEnsambladoString())
            If CampoFileVersionInfoAssembly Is Nothing Then Throw New FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
        End If
        Return CampoFileVersionInfoAssembly
    End Function

    Public Sub New()
        CampoEnsambladoEnEjecucionAssembly = Nothing
        CampoFileVersionInfoAssembly = Nothing
        CampoNombreCompletoDelEnsambladoString = String.Empty
        CampoSoloRutaDelEnsambladoString = String.Empty
    End Sub

    Public Shared Function CreateNew() As WrapperEnsamblado
        Return New WrapperEnsamblado()
    End Function

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' The fields are cleared and the flag is set only when called with True. The Obtener
    ''' methods do not check IsDisposed, so calling one afterwards fills the cache again.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True
                If CampoEnsambladoEnEjecucionAssembly IsNot Nothing Then CampoEnsambladoEnEjecucionAssembly = Nothing
                If CampoFileVersionInfoAssembly IsNot Nothing Then CampoFileVersionInfoAssembly = Nothing
                CampoNombreCompletoDelEnsambladoString = String.Empty
                CampoSoloRutaDelEnsambladoString = String.Empty
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
