' Chooses which base folder a generated path is built in.
Namespace Util.Ensamblado
Public Enum GeneradorRutaTipoDeRutaE
  None
  EnCarpetaEjecutable
  EnCarpetaDatosPrograma
  EnCarpetaVersion
  EnCarpetaTemporal
End Enum
End Namespace
