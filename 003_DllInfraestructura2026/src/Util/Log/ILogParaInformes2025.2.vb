Imports System.IO
Imports Dll_Infraestructura2026.Util.Numeros

Namespace Util.Log
''' <summary>
''' Disposable file log with a synchronous and an asynchronous pair of members per entry type. The
''' Async members are Subs, so callers cannot await them or observe their failures.
''' </summary>
Public Interface ILogParaInformes2025
  Inherits IDisposable

  ' ExtensionPorDefectoConPunto X Función = Returns “.txt”
  ReadOnly Property ExtensionPorDefectoConPunto As String
  ReadOnly Property Contadores As Numeros.IDiccionarioContadores

  ReadOnly Property IsDisposed As Boolean
  ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo

  ''' <summary>
  ''' Devuelve el nombre de la ruta [...\. Logs\{Clave}\App\Version]
  ''' Cuando genero un backup, el sistema va y me genera un nombre 
  ''' [...\. Logs\{Clave}\App\Version\InforBD_20241029-160410.txt] and Eof
  ''' </summary>
  ReadOnly Property NombreCompletoFicheroBackString As String

#Region "XXXXXXXX CORRIENTE XXXXXXXXX"

#Region "EventLogEntryType "

#Region "ERROR"
  'Envia directamente a disco la coletilla de [Error] generada por: WriteEntryError
  Sub WriteEntryError(paramTexto As String)
  ''' <summary>
  ''' With a single string argument, VB prefers the overload without ParamArray, so
  ''' WriteEntryError("x") binds to the paramTexto version and not to this format version.
  ''' </summary>
  Sub WriteEntryError(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "FailureAudit"
  'Envia directamente a disco la coletilla de [FailureAudit] generada por: WriteEntryFailureAudit
  Sub WriteEntryFailureAudit(paramTexto As String)
  Sub WriteEntryFailureAudit(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "Information"
  'Envia directamente a disco la coletilla de [Information] generada por: WriteEntryInfo
  Sub WriteEntryInfo(paramTexto As String)
  Sub WriteEntryInfo(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "None"
  'Envia directamente a disco la coletilla de [None] generada por: WriteEntry
  Sub WriteEntry(paramTexto As String)
  'Envia directamente a disco la coletilla de (MyEventLogEntryType.EventLogEntryType) generada por: WriteEntry
  Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object)
  ''' <summary>
  ''' A call such as WriteEntry(someEntryType, "text") binds to the MyEventLogEntryType overload,
  ''' not to this one.
  ''' </summary>
  Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "SuccessAudit"
  'Envia directamente a disco la coletilla de [SuccessAudit] generada por: WriteEntrySuccessAudit
  Sub WriteEntrySuccessAudit(paramTexto As String)
  'Envia directamente a disco la coletilla de [SuccessAudit] generada por: WriteEntrySuccessAudit
  Sub WriteEntrySuccessAudit(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "Warning"
  'Envia directamente a disco la coletilla de [Warning] generada por: WriteEntryWarning
  Sub WriteEntryWarning(paramTexto As String)
  'Envia directamente a disco la coletilla de [Warning] generada por: WriteEntryWarning
  Sub WriteEntryWarning(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#End Region


#Region "EventLogEntryType ASYNC"

#Region "ERROR ASYNC "
  ''' <summary>
  ''' Uses the WriteErrorAsync name and not WriteEntryErrorAsync, unlike the other asynchronous
  ''' members.
  ''' </summary>
  Sub WriteErrorAsync(paramTexto As String)
  Sub WriteErrorAsync(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "FailureAudit ASYNC"
  Sub WriteEntryFailureAuditAsync(paramTexto As String)
  Sub WriteEntryFailureAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "Information ASYNC"
  Sub WriteEntryInformationAsync(paramTexto As String)
  Sub WriteEntryInformationAsync(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "None  ASYNC"
  ''' <summary>
  ''' The None group has three overloads here, matching the synchronous WriteEntry group.
  ''' </summary>
  Sub WriteEntryAsync(paramTexto As String)
  Sub WriteEntryAsync(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object)
  Sub WriteEntryAsync(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#Region "SuccessAudit ASYNC "
  Sub WriteEntrySuccessAuditAsync(paramTexto As String)
  Sub WriteEntrySuccessAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object)

#End Region

#Region "Warning ASYNC "
  Sub WriteEntryWarningAsync(paramTexto As String)
  Sub WriteEntryWarningAsync(paramFormato As String, ParamArray ParamArgs() As Object)
#End Region

#End Region

#End Region

  ''' <summary>
  ''' ToString : Devuelve el contenido String
  ''' Si me han transferido un FileInfo lo utiliza, y si no un fichero[Anyo][Mes][Dia]"-"[Hora][Minuto][Segundo].log
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Overloads Function ToString() As String

  ''' <summary>
  ''' Flush sends pending entries to disk. Reset comes next as a separate contract member.
  ''' </summary>
  Sub Flush()
  Sub Reset()

  ''' <summary>
  ''' Graba en el mismo FileInf al que me apuntaba
  ''' </summary>
  Overloads Sub Save()
  ''' <summary>
  ''' Override la clase de grabado y la salva en otro fichero
  ''' Lo uso para hacer Backup
  ''' </summary>
  ''' <param name="paramNombreFicheroFileInfo">el nombre del fichero</param>
  ''' <remarks></remarks>
  Overloads Sub Save(paramNombreFicheroFileInfo As FileInfo)

  ''' <summary>
  ''' Close and Dispose are both part of the contract, so either one can end the use of the log.
  ''' </summary>
  Sub Close() 'implements idisposable
End Interface
End Namespace
