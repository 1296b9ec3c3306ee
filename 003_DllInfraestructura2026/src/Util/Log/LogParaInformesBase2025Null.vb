' A do-nothing implementation of ILogParaInformes2025. Every write, save, flush and close call
' returns at once without storing any text. Each Async variant returns the already-completed
' Task.CompletedTask. Members that return text give String.Empty, and the file info gives Nothing.
' The only state it holds is the Contadores dictionary built in the constructor and the disposed
' flag, so it can be used wherever the interface is expected, with no required order of calls;
' writing works without Open, and Dispose only marks the object disposed and calls the empty
' Close.
Option Explicit On
Option Infer On
Option Strict On

Imports Dll_Infraestructura2026.Util.Numeros
Imports System.IO


Namespace Util.Log
    Public NotInheritable Class LogParaInformesBase2025Null : Implements ILogParaInformes2025

        ''' <summary>
        ''' Returns a fixed extension even though this class never writes a file, so code that
        ''' builds file names from it still gets a non-empty value.
        ''' </summary>
        Public ReadOnly Property ExtensionPorDefectoConPunto As String Implements ILogParaInformes2025.ExtensionPorDefectoConPunto
            Get
                Return ".LandavelLog"
            End Get
        End Property

        ''' <summary>
        ''' Not part of the interface, and always empty, so a caller testing it with
        ''' String.IsNullOrWhiteSpace sees no header.
        ''' </summary>
        Public ReadOnly Property TextoEncabezadoDelInfome As String
            Get
                Return String.Empty
            End Get
        End Property


        ''' <summary>
        ''' Auto-implemented read-only property whose value is set once in the constructor; it is
        ''' the one piece of real state here, and Reset leaves it untouched, so whatever callers
        ''' record in it stays for the life of the object.
        ''' </summary>
        Public ReadOnly Property Contadores As IDiccionarioContadores Implements ILogParaInformes2025.Contadores

        ''' <summary>
        ''' The setter discards the value, so reading the property back always yields String.Empty
        ''' whatever was assigned.
        ''' </summary>
        Public Property ClienteQueEjecutaEsteLog As String
            Get
                Return String.Empty
            End Get
            Set(value As String)
            End Set
        End Property


        Sub New()
            ' Creating the dictionary here means Contadores is never Nothing after construction,
            ' so callers can use it without a null check.
            Me.Contadores = DiccionarioContadores.CreateNew
        End Sub

#Region "WriteEntry"

        ''' <summary>
        ''' Every overload in this region ignores its arguments; the formatted ones never call
        ''' String.Format, so a malformed format string or a Nothing argument array raises no
        ''' exception here.
        ''' </summary>
        Public Sub WriteEntryError(paramTexto As String) Implements ILogParaInformes2025.WriteEntryError
        End Sub

        Public Sub WriteEntryError(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryError
        End Sub

        Public Sub WriteEntryWarning(paramTexto As String) Implements ILogParaInformes2025.WriteEntryWarning
        End Sub

        Public Sub WriteEntryWarning(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryWarning
        End Sub

        Public Sub WriteEntryFailureAudit(paramTexto As String) Implements ILogParaInformes2025.WriteEntryFailureAudit
        End Sub

        Public Sub WriteEntryFailureAudit(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryFailureAudit
        End Sub

        Public Sub WriteEntryInfo(paramTexto As String) Implements ILogParaInformes2025.WriteEntryInfo
        End Sub

        Public Sub WriteEntryInfo(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryInfo
        End Sub

        Public Sub WriteEntrySuccessAudit(paramTexto As String) Implements ILogParaInformes2025.WriteEntrySuccessAudit
        End Sub


        Public Sub WriteEntrySuccessAudit(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntrySuccessAudit
        End Sub

        Public Sub WriteEntry(paramTexto As String) Implements ILogParaInformes2025.WriteEntry
        End Sub

        ''' <summary>
        ''' The entry type is discarded along with the text, so no level filtering of any kind takes
        ''' place.
        ''' </summary>
        Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object) Implements ILogParaInformes2025.WriteEntry
        End Sub

        Sub WriteEntry(paramFormato As String, ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntry
        End Sub


        ''' <summary>
        ''' These Async variants return a task that is already complete. Nothing is scheduled.
        ''' </summary>
        Public Function WriteErrorAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteErrorAsync
            ' Task.CompletedTask is already finished, so a caller that awaits it continues at
            ' once.
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteErrorAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteErrorAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryWarningAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryWarningAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryWarningAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryWarningAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function


        Public Function WriteEntryFailureAuditAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryFailureAuditAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryFailureAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryFailureAuditAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryInformationAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryInformationAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryInformationAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryInformationAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntrySuccessAuditAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntrySuccessAuditAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Public Function WriteEntryAsync(paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

        Function WriteEntryAsync(paramEntryType As MyEventLogEntryType, paramFormato As String, ParamArray paramArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function


        Public Function WriteEntryAsync(paramFormato As String, ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync
            Return System.Threading.Tasks.Task.CompletedTask
        End Function

#End Region

        ''' <summary>
        ''' Nothing is buffered, so there is nothing to clear.
        ''' </summary>
        Public Sub Reset() Implements ILogParaInformes2025.Reset
        End Sub


        ''' <summary>
        ''' Overrides Object.ToString and also serves the interface member, returning empty rather
        ''' than the type name, so a caller that prints the log's text gets nothing.
        ''' </summary>
        Public Overrides Function ToString() As String Implements ILogParaInformes2025.ToString
            Return String.Empty
        End Function

        Public Sub Flush() Implements ILogParaInformes2025.Flush
        End Sub

        ''' <summary>
        ''' Friend and empty, so writes work whether or not this has been called first.
        ''' </summary>
        Friend Sub Open()
        End Sub

        Public Sub Close() Implements ILogParaInformes2025.Close
        End Sub

        ''' <summary>
        ''' Returns Nothing, so callers that read a name, path or existence from this must check for
        ''' Nothing first.
        ''' </summary>
        ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo Implements ILogParaInformes2025.NombreDeFicheroLogUsadoFI
            Get
                Return Nothing
            End Get
        End Property


        Public ReadOnly Property NombreCompletoFicheroBackString As String Implements ILogParaInformes2025.NombreCompletoFicheroBackString
            Get
                Return String.Empty
            End Get
        End Property


        Public Sub Save() Implements ILogParaInformes2025.Save
        End Sub

        Public Sub Save(paramNombreFicheroFileInfo As FileInfo) Implements ILogParaInformes2025.Save
        End Sub


        ''' <summary>
        ''' Neither SaveAsync overload implements the interface, and both are Subs rather than
        ''' functions returning Task, so they are reachable only through this class type and cannot
        ''' be awaited.
        ''' </summary>
        Public Sub SaveAsync()
        End Sub


        Public Sub SaveAsync(paramNombreFicheroFileInfo As FileInfo)
        End Sub

#Region "Implementar IDisposable"

        ''' <summary>
        ''' Set only by Dispose(True); once True it never goes back to False.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean Implements ILogParaInformes2025.IsDisposed
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Protected Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag check makes every Dispose call after the first do nothing.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    'Libero estado administrado (objetos administrados). 
                    Me.campoDisposedValue = True
                    Me.Close()
                Else
                    'Libero estado NO administrados (objetos NO administrados). 
                    'Establezca campos grandes como Null.
                End If
            End If

        End Sub

#Disable Warning CA1063 ' Implement IDisposable Correctly
        ''' <summary>
        ''' Dispose(True) marks the object disposed and calls Close; the False branch is empty, so
        ''' disposal does nothing beyond that.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
#Enable Warning CA1063 ' Implement IDisposable Correctly
            ' No cambie este código. Coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
