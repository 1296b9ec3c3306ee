Namespace Util.Converter


    <Flags>
    Public Enum EConvertir
        None = 0
        SoloAmpersand = 1
        SoloAngulitos = 2
        SoloComilasDobles = 4
        SoloComilasSencillas = 8
        SoloCaracteres = 16
        SoloVocalesAcentuadas = 32
        Todo = 64
    End Enum


    ''' <summary>
    ''' Without Flags, these are sequential: None 0, Html 1, Xml 2.
    ''' </summary>
    Public Enum EEntidades
        None
        Html
        Xml
    End Enum

End Namespace
