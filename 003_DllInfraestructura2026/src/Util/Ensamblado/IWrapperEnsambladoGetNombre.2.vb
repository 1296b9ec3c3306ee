' Disposable contract exposing an assembly file as a FileInfo, its full path, its name without
' extension, and its folder.
Imports System.IO

Namespace Util.Ensamblado
Public Interface IWrapperEnsambladoGetNombre
  Inherits IDisposable

  ReadOnly Property NombreCompletoDelEnsambladoFI() As FileInfo

  ReadOnly Property NombreCompletoDelEnsambladoString() As String

  ReadOnly Property SoloNombreSinExtensionEnsambladoString() As String

  ReadOnly Property SoloRutaDelEnsamblado() As String

End Interface
End Namespace
