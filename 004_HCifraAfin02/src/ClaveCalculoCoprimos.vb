Public Class ClaveCalculoCoprimos


   ''' <summary>Función que comprueba si dos números son coprimos</summary>
   ''' <param name="paramNumeroUno">Primer número</param>
   ''' <param name="paramNumeroDos">Segundo número</param>
   ''' <value>Un valor True/False</value>
   ''' <returns>Un valor True/False</returns>
   Public Shared Function IsNumerosPrimosEntreSi(paramNumeroUno As Integer, paramNumeroDos As Integer) As Boolean
       ' Every coprimality check in this namespace goes through here, so key choice, shift choice
       ' and both reports apply one rule.
       Return Util.Numeros.Euclides.IsNumerosPrimosEntreSi(paramNumeroUno, paramNumeroDos)
   End Function

 End Class
