''' <summary>
''' Ventana principal: aloja Uc_ControlPrincipal01 y se cierra cuando el control avisa de que se ha pulsado [Terminar].
''' </summary>
Class MainWindow

    Private Sub ControlPrincipal_ZBotonTerminarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipal.ZBotonTerminarPulsado
        Close()
    End Sub

End Class
