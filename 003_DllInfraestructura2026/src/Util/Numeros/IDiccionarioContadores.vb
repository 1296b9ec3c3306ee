Namespace Util.Numeros

    ''' <summary>
    ''' Named integer counters keyed by string. The CONTADOR_* properties supply the key texts
    ''' for the fixed counters, SumarUno increments any key, and the named SumarUno and GetValor
    ''' helpers cover the fixed ones.
    ''' </summary>
    Public Interface IDiccionarioContadores
        'LISTADO COMPLETO DEL DICCIONARIO 
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_NONE As String
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_ERROR As String
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_WARNING As String
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_INFORMATION As String
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_SUCCESS_AUDIT As String
        ReadOnly Property CONTADOR_TOTAL_EVENTTYPE_FAILURE_AUDIT As String
        ReadOnly Property CONTADOR_TOTAL_ACEPTADOS As String
        ReadOnly Property CONTADOR_TOTAL_RECHAZADOS As String
        ReadOnly Property CONTADOR_TOTAL_TRATADOS As String

        Property ValorEntradaNombreDeEsteContador As String

        ''' <summary>
        ''' FromClone loads from, and ToClone produces, a concrete DiccionarioContadores rather
        ''' than an IDiccionarioContadores.
        ''' </summary>
        Sub FromClone(paramObjetoDiccionarioContadores As DiccionarioContadores)
        Function ToClone() As DiccionarioContadores

        ''' <summary>
        ''' Increments return Integer, so each counter is limited to the Int32 range.
        ''' </summary>
        Function SumarUno(paramClave As String) As Integer
        Function SumarUnoTotalAceptados() As Integer
        Function SumarUnoTotalRechazados() As Integer
        Function SumarUnoTotalTratados() As Integer

        Function SumarUnoTotalEventoNone() As Integer
        Function SumarUnoTotalEventoInformation() As Integer
        Function SumarUnoTotalEventoSuccessAudit() As Integer
        Function SumarUnoTotalEventoError() As Integer
        Function SumarUnoTotalEventoWarning() As Integer
        Function SumarUnoTotalEventoFailureAudit() As Integer

        ''' <summary>
        ''' AddOrUpdate replaces the obsolete SetValor, with the same parameters and return
        ''' type.
        ''' </summary>
        Function AddOrUpdate(paramClave As String, paramNuevoValor As Integer) As Integer
        <Obsolete("Usar en su lugar [AddOrUpdate]")>
        Function SetValor(paramClave As String, paramNuevoValor As Integer) As Integer
        Function GetValor(paramClave As String) As Integer

        Function GetValorTotalAceptados() As Integer
        Function GetValorTotalRechazados() As Integer
        Function GetValorTotalTratados() As Integer

        ''' <summary>
        ''' Clear and ToInforme act on the whole set of counters.
        ''' </summary>
        Sub Clear()


        Function ToInforme() As String

        ''' <summary>
        ''' Dispose is declared here, not inherited from IDisposable, so a Using block cannot
        ''' take this type.
        ''' </summary>
        ReadOnly Property IsDisposed As Boolean
        Sub Dispose()

    End Interface
End Namespace
