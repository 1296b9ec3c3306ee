Imports System.IO
Namespace Util.NomFic

    ''' <summary>
    ''' Este generador comporta un uso de cuatro datos (String) 
    ''' </summary>
    ''' <remarks>
    ''' Creado : 18/02/2021
    ''' Modificado : 22/05/2024
    ''' - 01) Creada la interface [INombreFicheroGeneradorCqs2026] a partir de la clase [INombreFicheroGeneradorCqs2021]
    ''' - 02) Se hereda de la interface [ICommanSencilla]
    ''' </remarks>
    Public Interface INombreFicheroGeneradorCqs2026
        Inherits IDisposable
        Inherits Util.Interfaces.ICommandSencilla

        'Datos de entrada
        '-----------------------------------

        ''' <summary>
        ''' Propiedad de entrada del trabajo del Command
        ''' </summary>
        ''' <remarks>Este dato de fichero puede ser obtenindo :
        ''' - Por medio de lectura de [Preferencias de usuario]
        ''' - Por medio de entrada de la interface gráfica
        ''' </remarks>
        Property EntradaNombreEnsambladoEjecutableString As String

        ''' <summary>
        ''' Propiedad de entrada del trabajo del Command
        ''' </summary>
        ''' <remarks>Este dato de fichero puede ser obtenindo :
        ''' - Por medio de lectura de [nombre de fichero de entrada]
        ''' - Por medio de entrada de la interface gráfica
        ''' </remarks>
        <Diagnostics.CodeAnalysis.DisallowNull>
        Property EntradaNombreFicheroSinExtensionString As String

        ''' <summary>
        ''' Propiedad de entrada del trabajo del Command
        ''' </summary>
        ''' <remarks>Este dato de fichero puede ser obtenindo :
        ''' - Por medio de lectura de [Extensión]
        ''' - Por medio de entrada de la interface gráfica
        ''' </remarks>
        Property EntradaExtensionConPuntoString As String

        ''' <summary>
        ''' Propiedad de entrada del trabajo del Command
        ''' </summary>
        ''' <remarks>Este dato de fichero puede ser obtenindo :
        ''' - Por medio de Entrada de la Interface Gráfica
        ''' </remarks>
        Property EntradaIncluirLaVersion As Boolean

        'Dato de salida
        '-----------------------------------

        ''' <summary>
        ''' Propiedad de salida del trabajo del Command
        ''' </summary>
        ''' <remarks>
        ''' Este dato de fichero se genera por medio de la composación de datos de entrada
        ''' </remarks>
        Property SalidaNombreFicheroGeneradoFI As FileInfo

        ''' <summary>
        ''' The interface takes four inputs (assembly name, file name without extension,
        ''' extension with dot and an include-version flag) and one FileInfo output. It gets
        ''' CanExecute and Execute from ICommandSencilla and Dispose from IDisposable.
        ''' ResultadoValidacion is readable and writable and holds a ValidationResult2026.
        ''' DisallowNull on the file-name property only guides nullable analysis in languages
        ''' that perform it; nothing checks it at run time.
        ''' </summary>
        Overloads Property ResultadoValidacion As ValidationResult2026

    End Interface

End Namespace
