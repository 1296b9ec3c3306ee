Namespace LayerModelo

    ''' <summary>Papel de un autor en la obra.</summary>
    Public Enum EnumTipoAutor
        None
        Autor
        Publicador
        Colaborador
    End Enum

End Namespace
