Namespace Util.Ensamblado

    ''' <summary>
    ''' Chooses the base folder for FabricaRutas; None is the zero default.
    ''' </summary>
    Public Enum GeneradorRutaTipoDeRutaE
        None
        EnCarpetaEjecutable
        EnCarpetaDatosPrograma
        EnCarpetaVersion
        EnCarpetaTemporal
    End Enum

End Namespace
