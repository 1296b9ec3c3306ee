Namespace Util.Interfaces

  ''' <summary>
  ''' Marca los contratos de comando cuyas clases llevan su resultado de validación sobre
  ''' <see cref="ImplementacionValidationResult"/> (p. ej. IFileDelete2026Cqs). No declara miembros:
  ''' la clase base ya da IsValid, ResultadoValidacion, Reset y Dispose.
  ''' </summary>
  Public Interface IImplementacionValidationResult
  End Interface

End Namespace
