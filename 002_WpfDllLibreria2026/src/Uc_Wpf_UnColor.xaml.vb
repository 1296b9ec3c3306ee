''' <summary>
''' Elige un color de la lista de colores con nombre de WPF (cada uno un <c>UnColor</c>).
''' ZValorHexadecimalRGB acepta "#RRGGBB" o "#AARRGGBB"; un color que no está en la lista se añade
''' a ella. Cada cambio de la selección lanza ZValueChanged.
''' </summary>
Public Class Uc_Wpf_UnColor

    Public Event ZValueChanged As RoutedEventHandler

    Public Sub New()
        InitializeComponent()
        ' Solo los colores opacos: UnColor siempre pinta con alfa 255.
        For Each propiedad In GetType(Colors).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            Dim unColorConNombre = CType(propiedad.GetValue(Nothing), Color)
            If unColorConNombre.A = 255 Then ComboBoxColores.Items.Add(CrearUnColor(propiedad.Name, unColorConNombre))
        Next
    End Sub

    Private Shared Function CrearUnColor(ByVal paramNombre As String, ByVal paramColor As Color) As UnColor
        Dim hexadecimal = String.Format("#{0:X2}{1:X2}{2:X2}", paramColor.R, paramColor.G, paramColor.B)
        Return New UnColor(paramNombre, paramNombre, hexadecimal, paramColor.R, paramColor.G, paramColor.B)
    End Function

    Private ReadOnly Property ColorSeleccionado As UnColor
        Get
            Return TryCast(ComboBoxColores.SelectedItem, UnColor)
        End Get
    End Property

    ''' <summary>Texto que se muestra encima del selector.</summary>
    Public Property ZTextoPorDefecto As String
        Get
            Return TextBlockTitulo.Text
        End Get
        Set(value As String)
            TextBlockTitulo.Text = value
        End Set
    End Property

    Public Property ZValorHexadecimalRGB As String
        Get
            If ColorSeleccionado Is Nothing Then Return String.Empty
            Return ColorSeleccionado.ValorHexadecimalRgb
        End Get
        Set(value As String)
            ' "#AARRGGBB" y "#RRGGBB" se leen igual; el canal alfa no se guarda.
            Dim nuevoColor = CType(ColorConverter.ConvertFromString(value), Color)
            Dim buscado = CrearUnColor(value, nuevoColor)
            For Each elemento As UnColor In ComboBoxColores.Items
                If String.Equals(elemento.ValorHexadecimalRgb, buscado.ValorHexadecimalRgb) Then
                    ComboBoxColores.SelectedItem = elemento
                    Return
                End If
            Next
            ComboBoxColores.Items.Add(buscado)
            ComboBoxColores.SelectedItem = buscado
        End Set
    End Property

    Public ReadOnly Property ZValorHexadecimalARGB As String
        Get
            If ColorSeleccionado Is Nothing Then Return String.Empty
            Return ColorSeleccionado.ValorHexadecimalARgb
        End Get
    End Property

    Public ReadOnly Property ZColorBrocha As Brush
        Get
            If ColorSeleccionado Is Nothing Then Return Nothing
            Return ColorSeleccionado.ColorBrocha
        End Get
    End Property

    Private Sub ComboBoxColores_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        BorderMuestraColor.Background = ZColorBrocha
        RaiseEvent ZValueChanged(Me, New RoutedEventArgs())
    End Sub

End Class
