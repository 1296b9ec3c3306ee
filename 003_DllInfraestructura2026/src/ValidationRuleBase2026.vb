Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text.Json.Serialization
Imports System.Threading
Imports System.Windows.Controls

''' <summary>
''' Clase abstracta que debe usarse para todas las reglas de validación de la aplicación.
''' </summary>
Public MustInherit Class ValidationRuleBase2026
    Inherits ValidationRule
    Implements INotifyDataErrorInfo
    Implements IDataErrorInfo
    Implements IDisposable

    ''' <summary>
    ''' Maps each property name to its distinct error messages. Every access goes through
    ''' rwLock, and Dispose sets this field to Nothing.
    ''' </summary>
    Private localDiccionarioErrores As New Dictionary(Of String, List(Of String))()
    ''' <summary>
    ''' Lets several readers (HasErrors, Count, GetErrors and GetListaErroresToString) run
    ''' together, while AddUnError, RemoveClave and Clear take exclusive access.
    ''' </summary>
    Private ReadOnly rwLock As New ReaderWriterLockSlim()

    ''' <summary>
    ''' Aquesta classe és abstracte , i li cal tot un procediment per a implementar la mateixa
    ''' </summary>
    Protected Sub New()

    End Sub

    Protected Friend Sub AddUnError(propertyName As String,
                                    unError As String)

        Try
            rwLock.EnterWriteLock()

            ' The list for a property is created when its first error arrives.
            If Not localDiccionarioErrores.ContainsKey(propertyName) Then
                localDiccionarioErrores.Add(propertyName,
                                            New List(Of String)())
            End If

            ' Exact duplicate messages for the same property are skipped, so adding the same
            ' text twice keeps one copy.
            If Not localDiccionarioErrores(propertyName).Contains(unError) Then
                localDiccionarioErrores(propertyName).Add(unError)
            End If
        Finally
            rwLock.ExitWriteLock()
        End Try
        ' ErrorsChanged is raised even when the message was a duplicate, and it is raised
        ' after the write lock has been released.
        OnErrorsChanged(propertyName)
    End Sub

    Public Sub Clear()
        Try
            rwLock.EnterWriteLock()
            ' Clear raises no ErrorsChanged, unlike AddUnError and RemoveClave.
            localDiccionarioErrores.Clear()

        Finally
            rwLock.ExitWriteLock()
        End Try
    End Sub

    ''' <summary>
    ''' CallerMemberName fills in the calling member's name, so a property setter can call
    ''' RemoveClave() to drop its own errors.
    ''' </summary>
    Protected Sub RemoveClave(<CallerMemberName> Optional propertyName As String = Nothing)

        Try
            rwLock.EnterWriteLock()
            ' Removing a key that is absent does nothing, but ErrorsChanged is still raised.
            localDiccionarioErrores.Remove(propertyName)
        Finally
            rwLock.ExitWriteLock()
        End Try
        OnErrorsChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Protected Friend, so PruebaValidatioRule and any other code in this assembly can build
    ''' the report.
    ''' </summary>
    Protected Friend Function GetListaErroresToString() As String
        Dim localResultado As String = String.Empty
        Try
            rwLock.EnterReadLock()
            ' When there are no errors the result is String.Empty.
            If (localDiccionarioErrores Is Nothing OrElse localDiccionarioErrores.Count = 0) Then
            Else
                Using swErrores As New StringWriter()
                    Dim Kvp1 As KeyValuePair(Of String, List(Of String))
                    Dim localKey As String
                    Dim localLista As List(Of String)
                    For Each Kvp1 In localDiccionarioErrores
                        localKey = Kvp1.Key
                        localLista = Kvp1.Value
                        For Each textoError As String In localLista
                            ' Writes one line per message, grouped by property in dictionary
                            ' order, for example "[RutaSalidaFI] - Regla de negocio: ...".
                            swErrores.WriteLine("[{0}] - {1}", localKey, textoError)
                        Next
                    Next
                    swErrores.Flush()
                    localResultado = swErrores.ToString
                End Using
            End If
        Finally
            rwLock.ExitReadLock()
        End Try

        Return localResultado

    End Function

    ''' <summary>
    ''' Returns every message for every property, in the same format as GetListaErroresToString.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return GetListaErroresToString()
        End Get
    End Property

    ' The indexer will return the errors for the requested property.
    Public ReadOnly Property Item(propertyName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim localErrores As List(Of String) = TryCast(GetErrors(propertyName), List(Of String))
            If localErrores Is Nothing Then
                Return String.Empty
            End If
            Return String.Join(Environment.NewLine, localErrores)
        End Get
    End Property

    Public Event ErrorsChanged(sender As Object,
e As DataErrorsChangedEventArgs) _
Implements INotifyDataErrorInfo.ErrorsChanged

    ''' <summary>
    ''' Both overloads end here. The string overload wraps the name in
    ''' DataErrorsChangedEventArgs.
    ''' </summary>
    Protected Sub OnErrorsChanged(e As DataErrorsChangedEventArgs)
        RaiseEvent ErrorsChanged(Me,
                                 e)
    End Sub

    Protected Sub OnErrorsChanged(propertyName As String)
        OnErrorsChanged(New DataErrorsChangedEventArgs(propertyName))
    End Sub

    Public Function GetErrors(propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
        Try
            rwLock.EnterReadLock()

            ' A null or empty name returns all the stored lists as one enumerable of lists,
            ' following the INotifyDataErrorInfo convention for entity-level errors.
            If String.IsNullOrEmpty(propertyName) Then
                Return localDiccionarioErrores.Values
            End If
            If (localDiccionarioErrores.ContainsKey(propertyName)) Then
                ' Returns a copy of the stored list. An unknown name returns Nothing.
                Return New List(Of String)(localDiccionarioErrores(propertyName))
            End If
            Return Nothing
        Finally
            rwLock.ExitReadLock()
        End Try
    End Function

    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
        Get
            Try
                rwLock.EnterReadLock()

                If (localDiccionarioErrores Is Nothing) Then
                    Return False
                End If
                ' True when at least one property key exists. Keys are removed only by
                ' RemoveClave and Clear.
                Return (localDiccionarioErrores.Count > 0)
            Finally
                rwLock.ExitReadLock()
            End Try
        End Get
    End Property

    Public ReadOnly Property Count As Integer

        Get
            Try
                rwLock.EnterReadLock()

                If (localDiccionarioErrores Is Nothing) Then
                    Return 0
                End If
                ' Counts property keys, not messages, so two messages under one property give
                ' 1.
                Return (localDiccionarioErrores.Count)
            Finally
                rwLock.ExitReadLock()
            End Try
        End Get
    End Property
#Region "IDisposable Support"
    Private campoDisposedValue As Boolean = False ' Per detectar crides redundants
    ''' <summary>
    ''' Get para saber si les instances i els camps de la classe estan disposats o s'han eliminat per alliberació
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' The flag is set first, so later calls skip the cleanup.
                Me.campoDisposedValue = True
                If localDiccionarioErrores IsNot Nothing Then
                    localDiccionarioErrores = Nothing
                End If
                If rwLock IsNot Nothing Then
                    ' After this, EnterReadLock and EnterWriteLock on the disposed lock throw
                    ' ObjectDisposedException, so no error member can be used again.
                    rwLock.Dispose()
                End If
            Else

            End If

        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No canviar aquest codi. Posau el codi de neteja a Dispose(disposing As Boolean).
        Dispose(True)
        ' Derived classes such as PruebaValidatioRule override Dispose(Boolean) and call into
        ' this cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
