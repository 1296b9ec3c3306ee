Namespace CifraAfin

''' <summary>
''' Euclides y NumerosPrimos de 004: máximo común divisor, inverso modular y primos.
''' </summary>
Public Class NumerosTests

    <Theory>
    <InlineData(91, 35, 7)>
    <InlineData(31, 112, 1)>
    <InlineData(-12, 18, 6)>
    Public Sub Euclides_MaximoComunDivisor(a As Integer, b As Integer, mcd As Integer)
        ' The negative argument case expects a positive result, 6 for -12 and 18; 31 and 112 are
        ' coprime, so their result is 1.
        Assert.Equal(mcd, H_CifraAfin02.Util.Numeros.Euclides.CalculoMaximoComunDivisor(a, b))
    End Sub

    <Fact>
    Public Sub Euclides_Inverso_ExisteSoloSiSonCoprimos()
        ' 31 × 47 = 1457 = 13 × 112 + 1; 14 and 112 share the factor 14, so there is no inverse
        ' and the result is Nothing.
        Assert.Equal(47, H_CifraAfin02.Util.Numeros.Euclides.CalculoNumeroInverso(31, 112))
        Assert.Null(H_CifraAfin02.Util.Numeros.Euclides.CalculoNumeroInverso(14, 112))
    End Sub

    <Theory>
    <InlineData(1L, False)>
    <InlineData(2L, True)>
    <InlineData(112L, False)>
    <InlineData(117L, False)>
    <InlineData(121L, False)>
    <InlineData(113L, True)>
    Public Sub NumerosPrimos_EsPrimo(numero As Long, esPrimo As Boolean)
        ' 1 is not prime; 117 = 9 × 13 and 121 = 11² are composites with no small even factor; 113
        ' is prime.
        Assert.Equal(esPrimo, H_CifraAfin02.Util.Numeros.NumerosPrimos.EsPrimo(numero))
    End Sub

End Class

End Namespace
