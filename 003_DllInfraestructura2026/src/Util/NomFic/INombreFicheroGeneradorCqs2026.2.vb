' Contract for a disposable command, run through CanExecute and Execute, that builds a file name
' from an assembly, a base name, an extension and a version flag, and exposes the resulting
' FileInfo and validation outcome.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports Dll_Infraestructura2026.Util.Interfaces

Namespace Util.NomFic
Public Interface INombreFicheroGeneradorCqs2026
  Inherits IDisposable
  Inherits ICommandSencilla

  Property EntradaNombreEnsambladoEjecutableString() As String

  ''' <summary>
  ''' Tells nullable analysis in C# callers that null must not be assigned.
  ''' </summary>
  <DisallowNull>
  Property EntradaNombreFicheroSinExtensionString() As String

  Property EntradaExtensionConPuntoString() As String
  Property EntradaIncluirLaVersion() As Boolean

  ''' <summary>
  ''' El resultado del calculo
  ''' </summary>
  Property SalidaNombreFicheroGeneradoFI() As FileInfo


  Property ResultadoValidacion() As ValidationResult2026

End Interface
End Namespace
