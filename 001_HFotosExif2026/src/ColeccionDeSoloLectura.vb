Imports System.Collections.ObjectModel

''' <summary>
''' Colección de solo lectura que envuelve una lista interna
''' </summary>
Public Class ColeccionDeSoloLectura(Of T)
    Implements IReadOnlyList(Of T)

    ''' <summary>
    ''' This list is the only storage. No member writes to it after construction, so the count and
    ''' contents stay fixed for the life of the object.
    ''' </summary>
    Private ReadOnly _inner As List(Of T)

    ''' <summary>
    ''' Starts with an empty list, so Count is 0 and any index throws.
    ''' </summary>
    Public Sub New()
        _inner = New List(Of T)()
    End Sub

    Public Sub New(ByVal items As IEnumerable(Of T))
        If items Is Nothing Then
            Throw New ArgumentNullException(NameOf(items))
        End If
        ' The items are copied into a new list, so later changes to the source sequence do not
        ' show up here. Nothing is rejected just above.
        _inner = New List(Of T)(items)
    End Sub

    Public ReadOnly Property Count As Integer Implements IReadOnlyCollection(Of T).Count
        Get
            Return _inner.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As T Implements IReadOnlyList(Of T).Item
        Get
            ' Indexing is handed to the list, so an index outside 0 to Count - 1 raises
            ' ArgumentOutOfRangeException.
            Return _inner(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return _inner.GetEnumerator()
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Compara el contenido de dos colecciones de cadenas
    ''' </summary>
    Public Shared Function SonIguales(ByVal item1 As ReadOnlyCollection(Of String), ByVal item2 As ReadOnlyCollection(Of String)) As Boolean
        ' The checks run in this order. Both Nothing counts as equal, and only one Nothing counts
        ' as different. Different counts are different, and two empty collections are equal. Only
        ' after that are both turned into text by the converter and compared.
        Try
            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return True
            End If
            If item1 Is Nothing AndAlso item2 IsNot Nothing Then
                Return False
            End If
            If item1 IsNot Nothing AndAlso item2 Is Nothing Then
                Return False
            End If
            If item1.Count <> item2.Count Then
                Return False
            End If
            If item1.Count = 0 AndAlso item2.Count = 0 Then
                Return True
            End If

            Dim cadena1 As String
            Dim cadena2 As String
            Using conversor As New Dll_Infraestructura2026.Util.Converter.ReadOnlyCollection_To_StringConverter()
                cadena1 = conversor.Convert(item1)
                cadena2 = conversor.Convert(item2)
            End Using

            ' The two texts are compared ignoring case under the current culture. Equality
            ' therefore rests on the converter's output, not on an item-by-item check.
            If Not String.Equals(cadena1, cadena2, StringComparison.CurrentCultureIgnoreCase) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Any exception, including one from the converter, is reported as not equal instead of
            ' being thrown.
            Return False
        End Try
    End Function

End Class
