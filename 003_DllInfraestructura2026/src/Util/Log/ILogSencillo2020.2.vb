Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.Log
''' <summary>
''' Disposable. IsDisposed lets callers check the state before writing.
''' </summary>
Public Interface ILogSencillo2020
  Inherits IDisposable

  ReadOnly Property IsDisposed As Boolean

  Property ZClienteQueEjecutaEsteLog As String

  ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo

  Sub WriteEntry(paramTextoDelEvento As String)
  ''' <summary>
  ''' Graba la línea de log
  ''' </summary>
  ''' <param name="paramEntryType"></param>
  ''' <param name="paramFormato"></param>
  ''' <param name="paramArgs"></param>
  ''' <remarks></remarks>
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object)
  ''' <summary>
  ''' With one string argument, VB picks WriteEntry(paramTextoDelEvento) and not this ParamArray
  ''' version.
  ''' </summary>
  Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object)
  ''' <summary>
  ''' Graba la línea de log
  ''' </summary>
  ''' <param name="paramEntryType">Sobre escribo el parámetro,pasa a segundo plano</param>
  ''' <param name="paramLocalizacionDelEvento">[LugarDelEvento]</param>
  ''' <param name="paramTextoDelEvento">[TextoDelEvento]</param>
  ''' <remarks></remarks>
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
  ''' <summary>
  ''' Graba la línea de log
  ''' </summary>
  ''' <param name="paramEntryType">Sobre escribo el parámetro,pasa a segundo plano</param>
  ''' <param name="paramLocalizacionDelEvento">[LugarDelEvento]</param>
  ''' <param name="paramTextoDelEvento">[TextoDelEvento]</param>
  ''' <remarks></remarks>
  Sub WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)

  ''' <summary>
  ''' CallerFilePath fills in the caller's source path at compile time when the argument is left
  ''' out. Passing a value, as RegistroEventos2024 does, replaces it.
  ''' </summary>
  Sub WriteEntryInfo(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
  Sub WriteEntryError(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)
  Sub WriteEntryWarning(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing)

  ''' <summary>
  ''' These overloads take a prebuilt LineaLog2020 entry, with synchronous and asynchronous forms.
  ''' </summary>
  Sub WriteEntry(paramLineaLog As LineaLog2020)
  Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020)

  Sub Flush()
  Sub Close()
End Interface

End Namespace
