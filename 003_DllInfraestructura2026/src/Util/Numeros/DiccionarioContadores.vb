Imports System.Globalization
Imports System.IO

Namespace Util.Numeros

    ''' <summary>
    ''' Contadores enteros con nombre, guardados en un diccionario cuya clave es un texto.
    ''' Las claves de los contadores fijos son las propiedades CONTADOR_*; cualquier otra clave se
    ''' crea con el primer SumarUno o AddOrUpdate. Una clave que no existe vale 0.
    ''' </summary>
    Public Class DiccionarioContadores
        Implements IDiccionarioContadores

        ''' <summary>
        ''' Keys use the dictionary's default string comparison, which is ordinal and
        ''' case-sensitive, so "totaltratados" and "TotalTratados" are two different counters; a
        ''' Nothing key makes the dictionary throw ArgumentNullException in every method that reads
        ''' or writes it.
        ''' </summary>
        Private ReadOnly campoDiccionario As New Dictionary(Of String, Integer)

        ''' <summary>
        ''' Same result as New: an empty dictionary and an empty name, so ToInforme prints the plain
        ''' "Contadores" heading and the three totals at 0.
        ''' </summary>
        Public Shared Function CreateNew() As DiccionarioContadores
            Return New DiccionarioContadores()
        End Function

#Region "Keys constantes del diccionario"

        ''' <summary>
        ''' These are instance read-only properties with fixed initial texts, so every instance,
        ''' including clones, uses the same key texts and counters copied between instances keep
        ''' matching the SumarUnoTotal* and GetValorTotal* shortcuts.
        ''' </summary>
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_NONE As String = "TotalEventTypeNone" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_NONE
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_ERROR As String = "TotalEventTypeError" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_ERROR
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_WARNING As String = "TotalEventTypeWarning" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_WARNING
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_INFORMATION As String = "TotalEventTypeInformation" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_INFORMATION
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT As String = "TotalEventTypeSuccessAudit" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT
        Public ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_FAILURE_AUDIT As String = "TotalEventTypeFailureAudit" Implements IDiccionarioContadores.CONTADOR_TOTAL_EVENTTYPE_FAILURE_AUDIT
        Public ReadOnly Property CONTADOR_TOTAL_ACEPTADOS As String = "TotalAceptados" Implements IDiccionarioContadores.CONTADOR_TOTAL_ACEPTADOS
        Public ReadOnly Property CONTADOR_TOTAL_RECHAZADOS As String = "TotalRechazados" Implements IDiccionarioContadores.CONTADOR_TOTAL_RECHAZADOS
        Public ReadOnly Property CONTADOR_TOTAL_TRATADOS As String = "TotalTratados" Implements IDiccionarioContadores.CONTADOR_TOTAL_TRATADOS

        ''' <summary>
        ''' Nombre con el que se encabeza el informe de estos contadores
        ''' </summary>
        Public Property ValorEntradaNombreDeEsteContador As String = String.Empty Implements IDiccionarioContadores.ValorEntradaNombreDeEsteContador

#End Region

#Region "Clonar"

        ''' <summary>
        ''' Sustituye el nombre y todos los contadores por los del objeto recibido
        ''' </summary>
        Public Sub FromClone(paramObjetoDiccionarioContadores As DiccionarioContadores) Implements IDiccionarioContadores.FromClone
            ' The source is copied before Clear runs, so x.FromClone(x) still works: if the own
            ' dictionary were cleared first, the loop would then read an already empty dictionary.
            ' A Nothing argument fails here, before anything has been cleared, so the counters
            ' stay as they were.
            Dim copia As DiccionarioContadores = paramObjetoDiccionarioContadores.ToClone()
            ' Add cannot meet a duplicate key, because the dictionary has just been emptied and
            ' the keys of the copy are unique.
            campoDiccionario.Clear()
            For Each par As KeyValuePair(Of String, Integer) In copia.campoDiccionario
                campoDiccionario.Add(par.Key, par.Value)
            Next
            ' The name is replaced as well, unlike Clear, which keeps it.
            ValorEntradaNombreDeEsteContador = copia.ValorEntradaNombreDeEsteContador
        End Sub

        ''' <summary>
        ''' The copy gets its own dictionary with the same keys and Integer values, so later sums on
        ''' either object do not affect the other; IsDisposed is not copied, so a clone of a
        ''' disposed instance starts as not disposed.
        ''' </summary>
        Public Function ToClone() As DiccionarioContadores Implements IDiccionarioContadores.ToClone
            Dim copia As New DiccionarioContadores With {.ValorEntradaNombreDeEsteContador = Me.ValorEntradaNombreDeEsteContador}
            For Each par As KeyValuePair(Of String, Integer) In campoDiccionario
                copia.campoDiccionario.Add(par.Key, par.Value)
            Next
            Return copia
        End Function

#End Region

#Region "Sumadores"

        ''' <summary>
        ''' Saca el valor del diccionario y lo incrementa en +1 (una clave nueva empieza en 0)
        ''' </summary>
        ''' <returns>La suma que ya tenía + 1</returns>
        Public Function SumarUno(paramClave As String) As Integer Implements IDiccionarioContadores.SumarUno
            Dim valor As Integer = 0
            ' When the key is missing, TryGetValue leaves valor at 0, so a new counter returns 1
            ' on its first call and 2 on its second.
            campoDiccionario.TryGetValue(paramClave, valor)
            valor += 1
            ' The indexer adds the key when it is missing and replaces the value when it exists,
            ' so the first sum and every later sum go through the same line.
            campoDiccionario(paramClave) = valor
            Return valor
        End Function

        ''' <summary>
        ''' This and the following shortcuts only pass their fixed CONTADOR_* key to SumarUno and
        ''' return its result.
        ''' </summary>
        Public Function SumarUnoTotalAceptados() As Integer Implements IDiccionarioContadores.SumarUnoTotalAceptados
            Return SumarUno(CONTADOR_TOTAL_ACEPTADOS)
        End Function

        Public Function SumarUnoTotalRechazados() As Integer Implements IDiccionarioContadores.SumarUnoTotalRechazados
            Return SumarUno(CONTADOR_TOTAL_RECHAZADOS)
        End Function

        Public Function SumarUnoTotalTratados() As Integer Implements IDiccionarioContadores.SumarUnoTotalTratados
            Return SumarUno(CONTADOR_TOTAL_TRATADOS)
        End Function

        Public Function SumarUnoTotalEventoNone() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoNone
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_NONE)
        End Function

        Public Function SumarUnoTotalEventoInformation() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoInformation
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_INFORMATION)
        End Function

        Public Function SumarUnoTotalEventoSuccessAudit() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoSuccessAudit
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT)
        End Function

        Public Function SumarUnoTotalEventoError() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoError
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_ERROR)
        End Function

        Public Function SumarUnoTotalEventoWarning() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoWarning
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_WARNING)
        End Function

        Public Function SumarUnoTotalEventoFailureAudit() As Integer Implements IDiccionarioContadores.SumarUnoTotalEventoFailureAudit
            Return SumarUno(CONTADOR_TOTAL_EVENTTYPE_FAILURE_AUDIT)
        End Function

#End Region

#Region "Valores"

        ''' <summary>
        ''' Pone el valor del contador, creándolo si no existe; devuelve el valor puesto
        ''' </summary>
        Public Function AddOrUpdate(paramClave As String, paramNuevoValor As Integer) As Integer Implements IDiccionarioContadores.AddOrUpdate
            ' Any Integer is accepted, including negatives; a later SumarUno continues from it,
            ' for example AddOrUpdate("X", 10) followed by SumarUno("X") returns 11.
            campoDiccionario(paramClave) = paramNuevoValor
            Return paramNuevoValor
        End Function

        <Obsolete("Usar en su lugar [AddOrUpdate]")>
        Public Function SetValor(paramClave As String, paramNuevoValor As Integer) As Integer Implements IDiccionarioContadores.SetValor
            ' Same behaviour as AddOrUpdate; only the Obsolete warning differs for callers.
            Return AddOrUpdate(paramClave, paramNuevoValor)
        End Function

        Public Function GetValor(paramClave As String) As Integer Implements IDiccionarioContadores.GetValor
            Dim valor As Integer = 0
            ' Reading never creates the key, so asking for a missing counter returns 0 and the key
            ' still does not appear in the second loop of ToInforme.
            campoDiccionario.TryGetValue(paramClave, valor)
            Return valor
        End Function

        Public Function GetValorTotalAceptados() As Integer Implements IDiccionarioContadores.GetValorTotalAceptados
            Return GetValor(CONTADOR_TOTAL_ACEPTADOS)
        End Function

        Public Function GetValorTotalRechazados() As Integer Implements IDiccionarioContadores.GetValorTotalRechazados
            Return GetValor(CONTADOR_TOTAL_RECHAZADOS)
        End Function

        Public Function GetValorTotalTratados() As Integer Implements IDiccionarioContadores.GetValorTotalTratados
            Return GetValor(CONTADOR_TOTAL_TRATADOS)
        End Function

        ''' <summary>
        ''' Elimina todos los contadores; el nombre se conserva
        ''' </summary>
        Public Sub Clear() Implements IDiccionarioContadores.Clear
            ' Only the values go; the CONTADOR_* keys are texts held outside the dictionary and
            ' remain usable, and the next SumarUno starts again at 1.
            campoDiccionario.Clear()
        End Sub

        ''' <summary>
        ''' Informe de los contadores: el nombre, los tres totales (tratados, aceptados, rechazados)
        ''' aunque valgan 0, y después cada uno de los demás contadores en el orden en que se crearon.
        ''' </summary>
        Public Function ToInforme() As String Implements IDiccionarioContadores.ToInforme
            ' Fixed print order for the three totals; the same array then serves to leave them out
            ' of the loop that prints the other counters.
            Dim totales As String() = {CONTADOR_TOTAL_TRATADOS, CONTADOR_TOTAL_ACEPTADOS, CONTADOR_TOTAL_RECHAZADOS}
            ' The writer formats with the current culture, so the numbers in the report follow the
            ' user's regional settings.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("------------------------------------")
                If String.IsNullOrWhiteSpace(ValorEntradaNombreDeEsteContador) Then
                    sw.WriteLine("Contadores")
                Else
                    sw.WriteLine("Contadores [{0}]", ValorEntradaNombreDeEsteContador)
                End If
                sw.WriteLine("----")
                For Each clave As String In totales
                    ' The label is left-aligned in 30 characters and the value right-aligned in 6:
                    ' " - TotalTratados " has 17 characters and gets 13 spaces of padding, and 42
                    ' prints as "[    42]"; values longer than 6 digits widen the field rather
                    ' than being cut.
                    sw.WriteLine("{0,-30}: [{1,6}]", $" - {clave} ", GetValor(clave))
                Next
                For Each par As KeyValuePair(Of String, Integer) In campoDiccionario
                    ' Array.IndexOf uses ordinal equality here, so only the three exact total keys
                    ' are skipped; they were already printed by the loop above and would otherwise
                    ' appear twice.
                    If Array.IndexOf(totales, par.Key) < 0 Then
                        sw.WriteLine("{0,-30}: [{1,6}]", $" - {par.Key} ", par.Value)
                    End If
                Next
                sw.WriteLine("------------------------------------")
                sw.Flush()
                Return sw.ToString()
            End Using
        End Function

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Read-only auto property; Dispose writes its backing field _IsDisposed directly.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean Implements IDiccionarioContadores.IsDisposed

        Public Sub Dispose() Implements IDiccionarioContadores.Dispose
            ' A second Dispose does nothing; the name is kept because disposing only clears the
            ' counters.
            If Not _IsDisposed Then
                _IsDisposed = True
                Clear()
            End If
        End Sub

#End Region

    End Class
End Namespace
