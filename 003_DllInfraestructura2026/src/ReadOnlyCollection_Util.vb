Imports System.Collections.ObjectModel
Imports Dll_Infraestructura2026.Util.Converter

Public Class ReadOnlyCollection_Util

    ''' <summary>
    ''' Para comparar colecciones usamos el "String Comparer Class" que compara objetos string (siendo nulos) 
    ''' o SI SE USA [Option Compare Text] se compara sin distinguir entre mayúsculas y minúsculas
    ''' Para indicar los tipos de comparación que se van a utilizar, podemos usar métodos de la clase 
    ''' [StringComparer] que devuelve objetos [System.Collections.Generic.IComparer"Of String"]
    ''' Métodos
    '''     | [System.StringComparer].Ordinal ... Compara cadenas, carácter a carácter, de izquierda a derecha, y realiza la comparación de caracteres ordinales,
    '''                                            Esto es lo que utiliza por [defecto] el método [Equals] cuando se utiliza la comparación ordinal.
    '''     | StringComparer.Ordinal 
    '''     | StringComparer.OrdinalIgnoreCase
    ''' Esta función compara Elemento a Elemento por igual cada uno de los elementos
    '''     1)Si son NULL los dos, devuelve TRUE
    '''     1)Si son NULL alguno de los dos, devuelve FALSE
    '''     2)Si las longitudes son diferentes, no van a tener el mismo contenido
    '''     3)Si las longitudes son cero ... devuelve TRUE
    '''     4)Se serializan a un string y posteriormente se comparan, siendo sensible o no con 
    '''       las mayúsculas y minúsculas dependiendo como se indique. 
    ''' </summary>
    ''' <param name="item1"></param>
    ''' <param name="item2"></param>
    ''' <returns></returns>
    Public Shared Function [Equals](item1 As ReadOnlyCollection(Of String),
                                    item2 As ReadOnlyCollection(Of String)) As Boolean
        ' Checks run cheapest first: both Nothing gives True, only one Nothing gives False,
        ' different counts give False, and two empty collections give True before any conversion
        ' happens.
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
            If item1.Count = 0 AndAlso item2.Count > 0 Then
                Return False
            End If
            If item1.Count > 0 AndAlso item2.Count = 0 Then
                Return False
            End If
            ' Each collection is turned into a single string by
            ' ReadOnlyCollection_To_StringConverter, so equality rests entirely on that
            ' converter's output.
            Dim loStringCompare1, loStringCompare2 As String
            Using foConversor As New ReadOnlyCollection_To_StringConverter
                loStringCompare1 = foConversor.Convert(item1)
                loStringCompare2 = foConversor.Convert(item2)
            End Using
            ' The comparison ignores case under the current culture, so converted strings that
            ' differ only in letter case count as equal, and the outcome can vary with the
            ' thread's culture.
            If String.Equals(loStringCompare1, loStringCompare2, StringComparison.CurrentCultureIgnoreCase) = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
