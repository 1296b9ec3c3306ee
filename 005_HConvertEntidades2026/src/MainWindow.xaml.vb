''' <summary>
''' Ventana principal: aloja UC_Principal y se cierra cuando el control lanza ZBotonClosePulsado.
''' </summary>
Class MainWindow
    Private Sub ControlPrincipal_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        Close()
    End Sub

    ''' <summary>
    ''' Ejecuta la acción Nuevo del control principal.
    ''' </summary>
    Private Sub MenuArchivoNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlPrincipal.ZAccionMenuFicheroNew()
        e.Handled = True
    End Sub
End Class
