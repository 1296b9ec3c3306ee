Namespace Util.Numeros
''' <summary>
''' Dispose is declared directly without inheriting IDisposable, so this interface type cannot be
''' used in a Using block.
''' </summary>
Public Interface IDiccionarioContadores

#Region "Keys constantes del diccionario"

  ''' <summary>
  '''Esta constante define la clave [Clave] que me dice cuantos aceptados llevo
  ''' </summary>
  ReadOnly Property CONTADOR_TOTAL_ACEPTADOS As String
  ''' <summary>
  '''Esta constante define la clave [Clave] que me dice cuantos rechazados llevo
  ''' </summary>
  ReadOnly Property CONTADOR_TOTAL_RECHAZADOS As String
  ''' <summary>
  '''Esta constante define la clave [Clave] que me dice cuantos tratados llevo
  ''' </summary>
  ReadOnly Property CONTADOR_TOTAL_TRATADOS As String

  Property ValorEntradaNombreDeEsteContador As String

#End Region

  ''' <summary>
  ''' FromClone and ToClone take and return the concrete DiccionarioContadores type, not this
  ''' interface.
  ''' </summary>
  Sub FromClone(paramObjetoDiccionarioContadores As DiccionarioContadores)
  Function ToClone() As DiccionarioContadores
#Region "XXXXXXXX Sumadores XXXXXXXXX"

  'Hay muchos, y los relaciono aquí de forma comprimida
#Region ""
  '''Sum=Suma
  ''' <summary>
  '''Saca el valor del diccionario y lo incrementa en +1, 
  '''</summary>
  ''' <param name="paramClave">La clave que buscamos para sumarle uno</param>
  ''' <returns>La suma que ya tenía + 1</returns>
  Function SumarUno(paramClave As String) As Integer
  ''' <summary>
  ''' By the SumarUno contract each of these returns the value after adding one, for example 4
  ''' becomes 5.
  ''' </summary>
  Function SumarUnoTotalAceptados() As Integer
  Function SumarUnoTotalRechazados() As Integer
  Function SumarUnoTotalTratados() As Integer
  Function SumarUnoTotalEventoNone() As Integer
  Function SumarUnoTotalEventoInformation() As Integer
  Function SumarUnoTotalEventoSuccessAudit() As Integer
  Function SumarUnoTotalEventoError() As Integer
  Function SumarUnoTotalEventoWarning() As Integer
  Function SumarUnoTotalEventoFailureAudit() As Integer
#End Region
#End Region

  ''' <summary>
  ''' AddOrUpdate replaces the obsolete SetValor.
  ''' </summary>
  Function AddOrUpdate(paramClave As String, paramNuevoValor As Integer) As Integer
  '''Add(Key, Value)
  <Obsolete("Usar en su lugar [AddOrUpdate]")>
  Function SetValor(paramClave As String, paramNuevoValor As Integer) As Integer

  '"GetValue
  Function GetValor(paramClave As String) As Integer
  ''' <summary>
  ''' These read the three counters whose keys are the CONTADOR_TOTAL properties above.
  ''' </summary>
  Function GetValorTotalAceptados() As Integer
  Function GetValorTotalRechazados() As Integer
  Function GetValorTotalTratados() As Integer

  Sub Clear()
  Function ToInforme() As String

  ReadOnly Property IsDisposed() As Boolean
  Sub Dispose()

End Interface
End Namespace
