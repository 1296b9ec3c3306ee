Namespace CifraAfin

''' <summary>
''' Clave y cifrado de 004. Los diccionarios son únicos en el proceso: estas pruebas van en serie.
''' </summary>
<Collection("Diccionarios004")>
Public Class CifradoTests

    ''' <summary>
    ''' Each call builds a new Clave from the phrase through ClaveCalculoEntradaDatos, so no test
    ''' reuses a key from another test.
    ''' </summary>
    Private Shared Function NuevaClave(paramFrase As String) As H_CifraAfin02.Clave
        Return New H_CifraAfin02.Clave(New H_CifraAfin02.ClaveCalculoEntradaDatos(paramFrase))
    End Function

    Private Shared Function Cifra(paramFrase As String, paramTexto As String) As String
        Dim cqs As New H_CifraAfin02.CifraTextoCQS(NuevaClave(paramFrase), paramTexto)
        ' Execute must run before the output property is read.
        cqs.Execute()
        Return cqs.SalidaTextoCifrado
    End Function

    Private Shared Function Descifra(paramFrase As String, paramTexto As String) As String
        Dim cqs As New H_CifraAfin02.DescifraTextoCQS(NuevaClave(paramFrase), paramTexto)
        cqs.Execute()
        Return cqs.SalidaTextoClaro
    End Function

    <Theory>
    <InlineData("Medina", 31, 38)>
    <InlineData("aniMed", 31, 38)>
    <InlineData("contraseña", 81, 41)>
    Public Sub Clave_DeLaFrase_DaAyKyN(frase As String, a As Byte, k As Byte)
        Dim clave = NuevaClave(frase)
        ' All three values are compared in one array; in these data, "Medina" and "aniMed", which
        ' have the same letters, give the same a and k, and the modulus is always 112.
        Assert.Equal({a, k, CByte(112)}, {clave.Clave, clave.Desplazamiento, clave.ModuloDeCifrado})
    End Sub

    <Fact>
    Public Sub CifraYDescifra_DosClavesEnUnaEjecucion_DevuelvenElTextoYDifieren()
        Const texto As String = "En un lugar de la Mancha, año 1605."
        ' Two different keys are used one after the other in the same process, and each must still
        ' round-trip its own text; this depends on the shared dictionaries that make this
        ' collection run in serial.
        Dim cifradoUno = Cifra("Medina", texto)
        Assert.Equal(texto, Descifra("Medina", cifradoUno))
        Dim cifradoDos = Cifra("Otra clave distinta", texto)
        Assert.Equal(texto, Descifra("Otra clave distinta", cifradoDos))
        Assert.NotEqual(cifradoUno, cifradoDos)
    End Sub

    <Fact>
    Public Sub Cifra_FueraDelAlfabeto_PasaSinCambio_YTextoEnBlancoSeRechaza()
        ' The euro sign, the guillemets, the tab and CR/LF are outside the alphabet and come back
        ' unchanged; a blank text or a blank phrase throws ArgumentException when the object is
        ' constructed.
        Dim texto = "€«»" & vbTab & vbCrLf
        Assert.Equal(texto, Cifra("Medina", texto))
        Assert.Throws(Of ArgumentException)(Function() New H_CifraAfin02.CifraTextoCQS(NuevaClave("Medina"), "   "))
        Assert.Throws(Of ArgumentException)(Function() New H_CifraAfin02.ClaveCalculoEntradaDatos("   "))
    End Sub

    <Fact>
    Public Sub Clave_Clonada_SigueCifrandoTrasDisponerLaOriginal()
        Const texto As String = "En un lugar de la Mancha"
        Dim original = NuevaClave("Medina")
        ' The copy constructor must keep its own state, because encryption with the clone, done
        ' after the original has been disposed, must match encryption with a fresh key from the
        ' same phrase.
        Dim clon As New H_CifraAfin02.Clave(original)
        original.Dispose()
        Dim cqs As New H_CifraAfin02.CifraTextoCQS(clon, texto)
        cqs.Execute()
        Assert.Equal(Cifra("Medina", texto), cqs.SalidaTextoCifrado)
    End Sub

End Class

End Namespace
