Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Text.Json.Serialization
Imports System.Threading
Imports System.Windows
Imports System.Xml.Serialization
Namespace Util.IO.Varios
    ''' <summary>
    ''' Interface para borrar un fichero
    ''' </summary>
    Public Interface IFileDelete2026Cqs
        Inherits Util.Interfaces.ICommandSencilla
        Inherits Util.Interfaces.IImplementacionValidationResult
        Inherits IDisposable



        ''' <summary>
        ''' Se puede dar la posibilidad de que se cargue cualquier objeto que desee 
        ''' </summary>
        ''' <remarks>En lugar de poder dar la posibilidad de que sea la clase <see cref="EntradaNombreFicheroOriginalFI"/> </remarks>
        Property EntradaNombreFicheroOriginalFI As FileInfo

        ''' <summary>
        ''' Progress sink of PorcentajeRealizadoEventArgs; IProgress(Of T) only exposes Report, so
        ''' the caller sees values as they are sent.
        ''' </summary>
        Property Progress As IProgress(Of Numeros.PorcentajeRealizadoEventArgs)
        ''' <summary>
        ''' Token the caller can cancel; work that honours it stops early, and with
        ''' CancellationToken.None nothing can cancel it.
        ''' </summary>
        Property TokenCancelacion As CancellationToken

    End Interface


End Namespace
