Imports System.IO
Imports System.Reflection
Namespace Util.NomFic

    ''' <summary>
    ''' Interface de control del generador de nombres de fichero que se usan en el marco PEM-PIC
    ''' </summary>
    ''' <remarks>
    ''' Cración : Año 2020
    ''' Modificación : Sábado, 06 de Febreo del 2021, Hora 18:58
    ''' </remarks>
    <Obsolete("Usar [INombreFicheroGeneradorCqs2026]")>
    Public Interface INombreFicheroGeneradorCqs2021

        ''' <summary>
        ''' Write-only inputs: they can be set but not read back through this interface.
        ''' </summary>
        WriteOnly Property EntradaSoloNuevoNombreFichero As String
        WriteOnly Property EntradaOpcionalNuevaExtensionConPunto As String
        Property EntradaOpcionalIncluirLaVersionEnLaRuta As Boolean

        ''' <summary>
        ''' A specific assembly, given either as a path string or as a FileInfo.
        ''' </summary>
        WriteOnly Property EntradaEnsambaladoEspecificoString As String
        WriteOnly Property EntradaEnsambaladoEspecificoFI As FileInfo

        ''' <summary>
        ''' The only output, read-only through this interface.
        ''' </summary>
        ReadOnly Property SalidaNuevoNombreFicheroGeneradoFI As FileInfo


        ''' <summary>
        ''' Details of the assembly in use: its AssemblyName, its file version and its file.
        ''' </summary>
        ReadOnly Property InfoAssemblyName As AssemblyName
        ReadOnly Property InfoAssemblyNameFileVersionInfo As FileVersionInfo
        ReadOnly Property InfoAssemblyNameNombreDelEnsambladoFI As FileInfo

        Sub Reset()
        Overloads Property ResultadoValidacion As ValidationResult2026
        ''' <summary>
        ''' Validate returns a ValidationResult2026, and ResultadoValidacion can also be set
        ''' from outside.
        ''' </summary>
        Overloads Function Validate() As ValidationResult2026
        ReadOnly Property IsValid As Boolean


        ''' <summary>
        ''' The command pair and Dispose are declared directly here instead of being inherited.
        ''' </summary>
        Function CanExecute() As Boolean
        Sub Execute()
        ReadOnly Property IsDisposed As Boolean
        Sub Dispose()

    End Interface



End Namespace
