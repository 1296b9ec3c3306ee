Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.Log
    ''' <summary>
    ''' LOG que no hace nada: implementa ILogSencillo2020 y descarta todas las entradas, para usarlo
    ''' donde se pide un LOG pero no se quiere escribir ninguno.
    ''' </summary>
    Public NotInheritable Class LogSencillo2020Null
        Implements ILogSencillo2020

        ''' <summary>
        ''' There is no file, so this returns Nothing; callers that read the path must check for it.
        ''' </summary>
        Public ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo Implements ILogSencillo2020.NombreDeFicheroLogUsadoFI
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The value is stored but no member here reads it.
        ''' </summary>
        Public Property ZClienteQueEjecutaEsteLog As String Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog

        ''' <summary>
        ''' Every WriteEntry overload ignores its arguments, so a bad format string or argument list
        ''' does not raise FormatException here, unlike LogSencillo2020, which calls String.Format.
        ''' </summary>
        Public Sub WriteEntry(paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
        End Sub

        Public Sub WriteEntry(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry
        End Sub

        ''' <summary>
        ''' Runs synchronously as a no-op; no Task is started.
        ''' </summary>
        Public Sub WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntryAsyncrono
        End Sub

        Public Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntryAsyncrono
        End Sub

        Public Sub WriteEntryInfo(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo
        End Sub

        Public Sub WriteEntryError(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError
        End Sub

        Public Sub WriteEntryWarning(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning
        End Sub

        ''' <summary>
        ''' Flush and Close do nothing and can be called any number of times, before or after
        ''' Dispose.
        ''' </summary>
        Public Sub Flush() Implements ILogSencillo2020.Flush
        End Sub

        Public Sub Close() Implements ILogSencillo2020.Close
        End Sub

        Public ReadOnly Property IsDisposed As Boolean Implements ILogSencillo2020.IsDisposed

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose only sets the flag behind IsDisposed; no member checks it, so writes after
            ' Dispose are still accepted silently.
            _IsDisposed = True
        End Sub

    End Class
End Namespace
