Namespace LayerModelo

    ''' <summary>
    ''' Forma de la dirección que se genera: absoluta, o relativa a una dirección de salida.
    ''' La descripción de cada miembro es su propio nombre, porque ComboBoxAbsolutaRelativa muestra
    ''' las descripciones y las vuelve a leer como nombres del enumerado.
    ''' </summary>
    Public Enum ETipoDireccion
        <System.ComponentModel.Description("Absoluta")>
        Absoluta
        <System.ComponentModel.Description("Relativa")>
        Relativa
    End Enum

End Namespace
