Imports System.Diagnostics.Tracing
Imports System.IO

Namespace Util.Log

    ''' <summary>
    ''' Report-oriented log. Each severity has a plain-text writer and a format-and-arguments
    ''' writer, in synchronous and Async forms; Contadores exposes an IDiccionarioContadores,
    ''' and Save, Flush, Reset and Close manage the file.
    ''' </summary>
    Public Interface ILogParaInformes2025
        Inherits IDisposable

        ''' <summary>
        ''' Default file extension, including the leading dot.
        ''' </summary>
        ReadOnly Property ExtensionPorDefectoConPunto As String

        'CONTADORES DE EVENTOS
        ReadOnly Property Contadores As Util.Numeros.IDiccionarioContadores

        'PROPIEDADES
        ReadOnly Property IsDisposed As Boolean
        ''' <summary>
        ''' The log file in use as a FileInfo; NombreCompletoFicheroBackString gives a second
        ''' path as text.
        ''' </summary>
        ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo
        ReadOnly Property NombreCompletoFicheroBackString As String

        'ESCRITURA EN LOG (SÍNCRONO)
        Sub WriteEntryError(paramTexto As String)
        ''' <summary>
        ''' The format overloads take a composite format and arguments, for example a format
        ''' with {0} and {1} plus two values.
        ''' </summary>
        Sub WriteEntryError(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntryFailureAudit(paramTexto As String)
        Sub WriteEntryFailureAudit(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntryInfo(paramTexto As String)
        Sub WriteEntryInfo(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntrySuccessAudit(paramTexto As String)
        Sub WriteEntrySuccessAudit(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntryWarning(paramTexto As String)
        Sub WriteEntryWarning(paramFormato As String, ByVal ParamArray ParamArgs As Object())
        Sub WriteEntry(paramTexto As String)
        ''' <summary>
        ''' This typed overload picks the severity from a MyEventLogEntryType value at run time.
        ''' </summary>
        Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs As Object())
        Sub WriteEntry(paramFormato As String, ByVal ParamArray ParamArgs As Object())

        'ESCRITURA EN LOG (ASÍNCRONO)
        Function WriteErrorAsync(paramTexto As String) As System.Threading.Tasks.Task
        ''' <summary>
        ''' The Async members return a Task, so the caller can await them and catch their
        ''' exceptions.
        ''' </summary>
        Function WriteErrorAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntryFailureAuditAsync(paramTexto As String) As System.Threading.Tasks.Task
        Function WriteEntryFailureAuditAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntryInformationAsync(paramTexto As String) As System.Threading.Tasks.Task
        Function WriteEntryInformationAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntrySuccessAuditAsync(paramTexto As String) As System.Threading.Tasks.Task
        Function WriteEntrySuccessAuditAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntryWarningAsync(paramTexto As String) As System.Threading.Tasks.Task
        Function WriteEntryWarningAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntryAsync(paramTexto As String) As System.Threading.Tasks.Task
        Function WriteEntryAsync(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs As Object()) As System.Threading.Tasks.Task
        Function WriteEntryAsync(paramFormato As String, ByVal ParamArray ParamArgs As Object()) As System.Threading.Tasks.Task

        'MÉTODOS PARA MANTENER SEGURA LA CLASE [DiccionarioContadores]
        Shadows Function ToString() As String


        Sub Flush()
        Sub Reset()

        Sub Save()
        ''' <summary>
        ''' Overload that names the target file explicitly.
        ''' </summary>
        Sub Save(paramNombreFicheroFileInfo As FileInfo)
        ''' <summary>
        ''' Close is separate from Dispose, which the interface inherits from IDisposable.
        ''' </summary>
        Sub Close()

    End Interface
End Namespace
