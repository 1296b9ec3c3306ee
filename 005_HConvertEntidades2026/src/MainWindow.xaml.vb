''' <summary>
''' Ventana principal: aloja UC_Principal y se cierra cuando el control lanza ZBotonClosePulsado.
''' </summary>
Class MainWindow
    Private Sub ControlPrincipal_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Close()
    End Sub
End Class
