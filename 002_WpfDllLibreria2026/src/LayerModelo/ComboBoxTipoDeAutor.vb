Imports System.Windows.Controls

Namespace LayerModelo

    <Serializable>
    Friend Class ComboBoxTipoDeAutor
        Inherits ComboBox

        Public Sub New()
            MyBase.New()

            ComboBoxTipoDeAutorInicializacion()
        End Sub

        ''' <summary>
        ''' No se puede sobreescribir un constructor
        ''' Por lo que llamo a este método desde el constructor
        ''' </summary>
        Private Sub ComboBoxTipoDeAutorInicializacion()

            Dim valoresEnum As EnumTipoAutor
            ' Each member name of EnumTipoAutor becomes a plain text item, in the order
            ' Enum.GetNames returns them, so every item's text parses back to the enum.
            For Each nombre As String In System.Enum.GetNames(valoresEnum.GetType)
                Me.AddText(nombre)
            Next

            ' Starts on the first name, and IsEditable False keeps the user from typing text that
            ' would not parse back to EnumTipoAutor.
            Me.SelectedIndex = 0
            Me.IsEditable = False
        End Sub

        ''' <summary>Conversión entre el enumerado y el combobox</summary>
        Public Property ZValorEnumeracion() As EnumTipoAutor
            Get
                Dim unTextoDelCombo As String = CStr(Me.SelectedItem())
                Dim nombres As EnumTipoAutor
                ' The selected item's text is parsed back to the enum, and Enum.Parse throws if
                ' nothing is selected.
                Return CType(System.Enum.Parse(nombres.GetType, unTextoDelCombo), EnumTipoAutor)
            End Get

            Set(ByVal value As EnumTipoAutor)
                ' Sets the member's name as the text, which is how the matching item gets picked.
                Me.Text = value.ToString()
            End Set
        End Property


    End Class
End Namespace
