Imports H_FotosExif2026

Public Class ColeccionDeSoloLecturaTests

    <Fact>
    Public Sub ColeccionDeSoloLectura_CopiaLaFuenteYRechazaNothing()
        Dim fuente As New List(Of String) From {"a", "b"}
        Dim coleccion As New ColeccionDeSoloLectura(Of String)(fuente)
        ' Adding to the source after construction leaves Count at 2, so the collection takes its
        ' own copy of the source when it is built.
        fuente.Add("c")
        Assert.Equal(2, coleccion.Count)
        Assert.Equal("b", coleccion(1))
        Assert.Equal({"a", "b"}, coleccion.ToArray())
        Assert.Throws(Of ArgumentNullException)(Function() New ColeccionDeSoloLectura(Of String)(Nothing))
    End Sub

End Class
