''' <summary>Ventana de ayuda del control UC_EntrarFecha2026 (botón F1).</summary>
Public Class WindowUC_EntrarFecha2026Help

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
