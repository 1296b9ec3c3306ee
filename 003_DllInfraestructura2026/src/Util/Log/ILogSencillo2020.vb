Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.Log

    ''' <summary>
    ''' Simple file log: entries go to NombreDeFicheroLogUsadoFI, optionally tagged with
    ''' ZClienteQueEjecutaEsteLog, through plain-text, format-and-arguments, typed and
    ''' LineaLog2020 overloads.
    ''' </summary>
    Public Interface ILogSencillo2020
        Inherits IDisposable

        ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo
        Property ZClienteQueEjecutaEsteLog As String

        Sub WriteEntry(paramTextoDelEvento As String)
        ''' <summary>
        ''' Format and arguments follow the composite-format pattern of String.Format, for
        ''' example a format with {0} and one argument.
        ''' </summary>
        Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntry(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
        ''' <summary>
        ''' The asynchronous forms are Subs, so the caller cannot await them or see their
        ''' exceptions.
        ''' </summary>
        Sub WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
        ''' <summary>
        ''' CallerFilePath makes the compiler pass the calling source file's path when the
        ''' argument is left out.
        ''' </summary>
        Sub WriteEntryInfo(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
        Sub WriteEntryError(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
        Sub WriteEntryWarning(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)

        Sub WriteEntry(paramLineaLog As LineaLog2020)
        Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020)

        Sub Flush()
        Sub Close()

        ReadOnly Property IsDisposed As Boolean
    End Interface

End Namespace
