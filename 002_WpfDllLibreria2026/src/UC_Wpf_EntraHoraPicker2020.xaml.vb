''' <summary>
''' Entrada de una hora (horas, minutos y segundos). ZDateTime devuelve la fecha del último valor
''' asignado con la hora elegida; cada cambio de la hora lanza ZTextChanged.
''' </summary>
Public Class UC_Wpf_EntraHoraPicker2020

    Public Event ZTextChanged As EventHandler

    ''' <summary>Fecha (sin hora) del último valor asignado a ZDateTime.</summary>
    Private campoFecha As Date = Date.Today

    Public Sub New()
        InitializeComponent()
        For i As Integer = 0 To 59
            If i < 24 Then ComboBoxHora.Items.Add(i.ToString("00"))
            ComboBoxMinuto.Items.Add(i.ToString("00"))
            ComboBoxSegundo.Items.Add(i.ToString("00"))
        Next
        ZDateTime = Date.Now
    End Sub

    Public Property ZDateTime As Date
        Get
            Return campoFecha.Date.Add(New TimeSpan(Math.Max(ComboBoxHora.SelectedIndex, 0),
                                                    Math.Max(ComboBoxMinuto.SelectedIndex, 0),
                                                    Math.Max(ComboBoxSegundo.SelectedIndex, 0)))
        End Get
        Set(value As Date)
            campoFecha = value.Date
            ComboBoxHora.SelectedIndex = value.Hour
            ComboBoxMinuto.SelectedIndex = value.Minute
            ComboBoxSegundo.SelectedIndex = value.Second
        End Set
    End Property

    Private Sub ComboBoxes_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        RaiseEvent ZTextChanged(Me, EventArgs.Empty)
    End Sub

End Class
