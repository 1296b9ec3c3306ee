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

End Class
