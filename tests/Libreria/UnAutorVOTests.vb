Imports Wpf_Dll_Libreria_2026.LayerModelo

Public Class UnAutorVOTests

    ''' <summary>
    ''' CreateNew deja Companyia y Comentarios en Nothing: con solo nombre y tipo las tres salidas se montan.
    ''' </summary>
    <Fact>
    Public Sub AutorSoloConNombreYTipo_DaSusMetasYSuLista()
        Dim autor As UnAutorVO = UnAutorVO.CreateNew()
        autor.Nombre = "Ana"
        autor.TipoDeAutor = EnumTipoAutor.Autor
        Assert.Contains("<meta name=""author""", autor.ToMeta(False))
        Assert.Contains("<meta name=""DC.creator""", autor.ToMetaDublinCore(False))
        Assert.Equal("     name=Ana" & Environment.NewLine, autor.ToListaDeValoresDublinCore())
    End Sub

End Class
