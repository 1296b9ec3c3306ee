Option Explicit On
Option Strict On

Namespace Util.Numeros
''' <summary>
''' Clase que permite calcular el maximo comun divisor (MCD) mediante el algoritmo de Euclides 
''' </summary>
''' <remarks></remarks>
Public Class Euclides
	Implements IDisposable

	''' <summary>
	''' Protected constructor, so instances come only from CreateNew or a subclass. All the
	''' arithmetic is in Shared functions.
	''' </summary>
	Protected Sub New()
		MyBase.New()
	End Sub

	Public Shared Function CreateNew() As Euclides
		Dim salida As Euclides

		salida = New Euclides

		Return salida
	End Function

	''' <summary>
	''' Calcula si el par de numeros son primos entre si. Para ello calcula su MCD, y devuelvo el resultado de ser el numero UNO
	''' </summary>
	''' <param name="paramNumeroUno"></param>
	''' <param name="paramNumeroDos"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function IsNumerosPrimosEntreSi(paramNumeroUno As Integer, paramNumeroDos As Integer) As Boolean
		Dim salida As Boolean

		salida = False

		' The numbers are coprime exactly when their MCD is 1. Any exception from
		' CalculoMaximoComunDivisor passes through unchanged.
		If CalculoMaximoComunDivisor(paramNumeroUno, paramNumeroDos) = 1 Then
			salida = True
		End If

		Return salida
	End Function

    ''' <summary>
    ''' Wrapper de la función que hay que llamar para saber si un numero tiene, o no, un inverso dado el modulo.
    ''' </summary>
    ''' <param name="paramNumeroInicial"></param>
    ''' <param name="paramValorModulo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HasInverso(paramNumeroInicial As Integer, paramValorModulo As Integer) As Boolean
		Dim salida As Boolean

		salida = IsNumerosPrimosEntreSi(paramNumeroInicial, paramValorModulo)

		Return salida
	End Function

	''' <summary>
	''' Calculo del MCD utilizando el algoritmo Euclides
	''' </summary>
	''' <param name="paramNumeroUno">numero, de cualquier signo, </param>
	''' <param name="paramNumeroDos">numero, de cualquier signo, incluido el cero (0) </param>
	''' <returns>Devuelve un valor positivo o, a lo sumo, el cero (0)</returns>
	''' <remarks></remarks>
	Public Shared Function CalculoMaximoComunDivisor(paramNumeroUno As Integer, paramNumeroDos As Integer) As Integer
		Dim numeroMaximo As Integer
		Dim numeroMinimo As Integer

		Dim numeroCociente As Decimal
		Dim numeroRestoAbsoluto As Integer
		Dim numeroUltimoResto As Integer

		Dim numeroMaximoAbsoluto As Integer
		Dim numeroMinimoAbsoluto As Integer

		' The order is chosen by signed value and Abs is applied afterwards. So the "maximum" can
		' be the smaller magnitude: (-7, 3) gives 3 and 7. The first pass then has quotient 0 and
		' remainder 3, which swaps them.
		If paramNumeroUno <= paramNumeroDos Then
            numeroMaximo = paramNumeroDos
            numeroMinimo = paramNumeroUno
        Else
			numeroMaximo = paramNumeroUno
			numeroMinimo = paramNumeroDos
		End If

        numeroMaximoAbsoluto = Math.Abs(numeroMaximo)
        numeroMinimoAbsoluto = Math.Abs(numeroMinimo)

        ' When the lesser signed value is 0, as in (0, 5) or (5, 0), the MCD is the other magnitude.
        ' The pair (-3, 0) goes through the loop and also returns 3.
        If numeroMinimoAbsoluto = 0 Then
            Return numeroMaximoAbsoluto
        End If

        '  numeroMayor = Math.Floor(numeroMayor / numeroMenor) * numeroMenor + resto
        ' El resto es:  numeroMayor - (Math.Floor(numeroMayor / numeroMenor) * numeroMenor)


        Do
            ' Obtenemos el numero cociente entero de los dos numeros
            numeroCociente = System.Math.Floor(CType(numeroMaximoAbsoluto / numeroMinimoAbsoluto, Decimal))


            'Obtenemos el resto
            numeroRestoAbsoluto = CType(CType(numeroMaximoAbsoluto, Decimal) - (numeroCociente * CType(numeroMinimoAbsoluto, Decimal)), Integer)

            ' The loop stops when the remainder reaches 0. The divisor of that last pass is the
            ' MCD, so it is saved before the values shift.
            numeroUltimoResto = numeroMinimoAbsoluto

            ' This is the least-absolute-remainder variant. When the remainder is more than half
            ' the divisor, divisor minus remainder is used instead; it keeps the same MCD and is
            ' smaller. Example: 26 = 3·7 + 5, and 5 > 3.5, so the next pair is (7, 2).
            If numeroRestoAbsoluto > (numeroMinimoAbsoluto / 2) Then
                numeroMaximoAbsoluto = numeroMinimoAbsoluto
                numeroMinimoAbsoluto = numeroMinimoAbsoluto - numeroRestoAbsoluto
            Else
                numeroMaximoAbsoluto = numeroMinimoAbsoluto
                numeroMinimoAbsoluto = numeroRestoAbsoluto
            End If

        Loop While numeroRestoAbsoluto <> 0

        Return numeroUltimoResto

    End Function

	''' <summary>
	''' Calcula, usando la teoria de al cifra Afin, de Caeser, el numero inverso dado el MODULO, de verdad si existe el numero inverso.
	''' </summary>
	''' <param name="paramNumeroInicial">Numero natural del que se quiere calcular su inversa.</param>
	''' <param name="paramValorModulo">MODULO para el calculo</param>
	''' <returns>Devuelve el numero inverso o nothing si no exite.</returns>
	''' <remarks></remarks>
	Public Shared Function CalculoNumeroInverso(paramNumeroInicial As Integer, paramValorModulo As Integer) As Nullable(Of Integer)
		Dim salida As Nullable(Of Integer)

		salida = Nothing

		' An inverse exists only when the MCD is 1. Otherwise the result stays Nothing.
		If CalculoMaximoComunDivisor(paramNumeroInicial, paramValorModulo) = 1 Then
			'ipotizamos que el calculo del inverso es problematico.
			For i As Integer = 1 To paramValorModulo
				If CalculoMaximoComunDivisor(i, paramValorModulo) = 1 Then
					If ((paramNumeroInicial * i) Mod paramValorModulo) = 1 Then
						'Hemos encontrado el numero inverso
						salida = i
						Exit For
					End If
				End If
			Next
		End If

		Return salida
	End Function


#Region "IDisposable Support"
	Private campoDisposedValue As Boolean

	Public ReadOnly Property IsDisposed As Boolean
		Get
            Return Me.campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' Only sets the flag; there is nothing to release.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        Me.campoDisposedValue = True
    End Sub

	' Este código se proporciona para crear de la manera apropiada un objeto desechable. 
	' Poner el código de limpieza en la rutina Dispose( paramQuienMeLLama As Boolean ).
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' No cambiar este código. Poner el código de limpieza en el metodo Dispose( paramQuienMeLLama As Boolean ) de arriba.
        Dispose(paramQuienMeLLama:=True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
End Namespace
