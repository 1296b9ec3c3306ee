Imports System.IO

Namespace Util.Ensamblado
    ''' <summary>
    ''' Exposes the assembly file as a FileInfo and as text, plus its name without extension and its
    ''' folder.
    ''' </summary>
    Public Interface IWrapperEnsambladoGetNombre
        Inherits IDisposable

        ReadOnly Property NombreCompletoDelEnsambladoFI As FileInfo
        ReadOnly Property NombreCompletoDelEnsambladoString As String
        ReadOnly Property SoloNombreSinExtensionEnsambladoString As String
        ReadOnly Property SoloRutaDelEnsamblado As String

    End Interface

    ''' <summary>
    ''' Version is a System.Version, which holds up to four parts: major, minor, build and revision.
    ''' </summary>
    Public Interface IWrapperEnsambladoGetVersion
        Inherits IDisposable

        ReadOnly Property Version As Version

        Function ToStringVersionCuatroCifras() As String
        Function ToStringVersionDosCifras() As String
        Function ToStringVersionParaRutaFicherosCuatroCifras() As String

    End Interface


End Namespace
