''' <summary>
''' Órdenes (RoutedUICommand) propias de los controles de la librería, para usarlas en XAML con
''' {x:Static local:ListaCommands.X} o Command="local:ListaCommands.X".
''' </summary>
Public NotInheritable Class ListaCommands

    ''' <summary>Devuelve al control su valor por defecto.</summary>
    Public Shared ReadOnly BotonValorPorDefectoCmd As New RoutedUICommand("Valor por defecto", NameOf(BotonValorPorDefectoCmd), GetType(ListaCommands))

End Class
