''' <summary>
''' Ventana principal: aloja Uc_ControlPrincipal, que no lanza eventos; se cierra desde su marco.
''' </summary>
Class MainWindow

    Public Sub New()
        InitializeComponent()

        Using versionInfo As New Util.Menus.GetVersionInfo()
            Me.Title = versionInfo.GetNombreVersionFechaCompilacion
        End Using
    End Sub

    ''' <summary>
    ''' Ejecuta la acción Nuevo del control principal.
    ''' </summary>
    Private Sub MenuArchivoNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlPrincipal.ZAccionMenuFicheroNew()
        e.Handled = True
    End Sub

End Class
