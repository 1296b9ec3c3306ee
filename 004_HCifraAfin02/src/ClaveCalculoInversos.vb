Public Class ClaveCalculoInversos

 ''' <summary>Función que calcula la inversa de un número dado con respecto a un módulo específico utilizando el método Euclides.</summary>
 ''' <param name="paramNumeroInicial">El número para el cual se va a calcular la inversa.</param>
 ''' <param name="paramValorModulo">El módulo con el cual se calculará la inversa.</param>
 ''' <returns>La inversa de <paramref name="paramNumeroInicial"/> con respecto a <paramref name="paramValorModulo"/> si existe, de lo contrario Nothing.</returns>
 Public Shared Function CalculoNumeroInverso(paramNumeroInicial As Integer, paramValorModulo As Integer) As Integer?
   ' The result is nullable, so callers must test for Nothing first. An inverse modulo n exists
   ' only when the number and n are coprime.
   Return Util.Numeros.Euclides.CalculoNumeroInverso(paramNumeroInicial, paramValorModulo)
 End Function

End Class
