' Resolves the location, folder and file version of the executing assembly on first request and
' caches each in a private field. ObtenerRutaDelEnsamblado derives the folder from the cached full
' path, and ObtenerLaVersionDelEnsamblado reads version info from the path given by
' ObtenerNombreCompletoDelEnsambladoString. Dispose clears every cache and sets IsDisposed.
Imports System.IO
Imports System.Reflection

Namespace Util.Ensamblado
<Obsolete("Usar WrapperEnsambladoGetNombre")>
Public Class WrapperEnsamblado
  Implements IDisposable

  ''' <summary>
  ''' Set only when ObtenerRutaDelEnsamblado reads the location, and no method returns it.
  ''' </summary>
  Private CampoEnsambladoEnEjecucionAssembly As Assembly = Nothing
  Private CampoFileVersionInfoAssembly As FileVersionInfo = Nothing
  ''' <summary>
  ''' Full path of the assembly file, filled by either getter; String.Empty means it is not resolved
  ''' yet.
  ''' </summary>
  Private CampoNombreCompletoDelEnsambladoString As String = String.Empty
  ''' <summary>
  ''' Folder part of that path, empty until ObtenerRutaDelEnsamblado fills it.
  ''' </summary>
  Private CampoSoloRutaDelEnsambladoString As String = String.Empty

  'Devuelve el nombre completo del ensamblado
  Public Function ObtenerNombreCompletoDelEnsambladoString() As String
    ' This test looks at the folder field, so the location is read again on every call until
    ' ObtenerRutaDelEnsamblado has filled the folder.
    If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
      CampoNombreCompletoDelEnsambladoString = Assembly.GetExecutingAssembly.Location
    End If
    Return CampoNombreCompletoDelEnsambladoString
  End Function

  'Devuelve la ruta (solo ruta)
  Public Function ObtenerRutaDelEnsamblado() As String

    If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
      ' A full path already stored by ObtenerNombreCompletoDelEnsambladoString is reused here.
      If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then
        CampoNombreCompletoDelEnsambladoString = Assembly.GetExecutingAssembly.Location
        ' Location is an empty string for an assembly loaded from bytes, and here that case
        ' becomes a FileNotFoundException.
        If String.IsNullOrWhiteSpace(CampoNombreCompletoDelEnsambladoString) Then
          Throw New FileNotFoundException("No he podido cargar el nombre del ensamblado")
        End If
        CampoEnsambladoEnEjecucionAssembly = Assembly.GetExecutingAssembly
      End If
      If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
        ' For example, C:\App\Lib.dll gives C:\App, while a root path gives null and throws below.
        CampoSoloRutaDelEnsambladoString = Path.GetDirectoryName(CampoNombreCompletoDelEnsambladoString)
        If String.IsNullOrWhiteSpace(CampoSoloRutaDelEnsambladoString) Then
          Throw New FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
        End If
      End If
    End If
    'Devuelve la ruta (solo ruta)
    Return CampoSoloRutaDelEnsambladoString
  End Function

  'Devuelve la versión del ensamblado
  Public Function ObtenerLaVersionDelEnsamblado() As FileVersionInfo
    If CampoFileVersionInfoAssembly Is Nothing Then
      ' Reads the file's version resource on disk, which can differ from the assembly version.
      CampoFileVersionInfoAssembly = FileVersionInfo.GetVersionInfo(ObtenerNombreCompletoDelEnsambladoString())
      If CampoFileVersionInfoAssembly Is Nothing Then
        Throw New FileNotFoundException("No he podido calcular (extraer) la ruta del ensamblado")
      End If
    End If
    'Devuelve la versión del ensamblado
    Return CampoFileVersionInfoAssembly
  End Function

  Public Sub New()
    With Me
      .CampoEnsambladoEnEjecucionAssembly = Nothing
      .CampoFileVersionInfoAssembly = Nothing
      .CampoNombreCompletoDelEnsambladoString = String.Empty
      .CampoSoloRutaDelEnsambladoString = String.Empty
    End With
  End Sub

  ''' <summary>
  ''' Same as New: each call returns a separate instance with its own empty caches.
  ''' </summary>
  Public Shared Function CreateNew() As WrapperEnsamblado

    Dim ObjetoWrapperEnsamblado As New WrapperEnsamblado()
    Return ObjetoWrapperEnsamblado
  End Function

#Region "LIBERAR LOS RECURSOS QUE SE HAN USADO EN LA CLASE"

  Private campoDisposedValue As Boolean   ' Detectar llamadas redundantes

  Public ReadOnly Property IsDisposed() As Boolean
    Get
      Return Me.campoDisposedValue
    End Get
  End Property

  ' IDisposable
  Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
    ' Once the flag is set, repeated Dispose calls do nothing.
    If Not Me.campoDisposedValue Then
      If paramQuienMeLLama Then
        ' ============ LIBERAR LOS RECURSOS GESTIONADOS ==============
        Me.campoDisposedValue = True
        If Me.CampoEnsambladoEnEjecucionAssembly IsNot Nothing Then
          Me.CampoEnsambladoEnEjecucionAssembly = Nothing
        End If
        If Not (CampoFileVersionInfoAssembly Is Nothing) Then
          Me.CampoFileVersionInfoAssembly = Nothing
        End If
        Me.CampoNombreCompletoDelEnsambladoString = String.Empty
        Me.CampoSoloRutaDelEnsambladoString = String.Empty
      Else
        ' ============ LIBERAR LOS RECURSOS NO GESTIONADOS ==============
      End If
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region


End Class
End Namespace
