' Shows every name of EnumTipoAutor in a read-only WPF combo box and converts between the selected
' item and the enum value. The constructor fills the items from the enum names and selects the
' first one, and ZValorEnumeracion then parses the selected text back to the enum or sets the text
' from an enum value.
Namespace LayerModelo

    <System.Serializable()> _
    Friend Class ComboBoxTipoDeAutor
        Inherits System.Windows.Controls.ComboBox

#Region "Método constructor"

        ''' <summary>
        ''' Método constructor 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
            ComboBoxTipoDeAutorInicializacion()
        End Sub


#End Region

#Region "Inicialización de los objetos Infraestructura del Control"

        ''' <summary>
        ''' Inicializaciones de los componentes internos. 
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ComboBoxTipoDeAutorInicializacion()

            Dim unArrayConElNombreDeLosEnumerados As String()
            Dim unaCadena As String

            'En el CObox alamcenamos todos los elementos del enumerado.... 
            unArrayConElNombreDeLosEnumerados = System.Enum.GetNames(GetType(EnumTipoAutor))


            For Each unaCadena In unArrayConElNombreDeLosEnumerados
                Call Me.AddText(unaCadena)
            Next

            ' Selecting item 0 keeps SelectedItem from starting as Nothing, which Enum.Parse in
            ' the getter would reject.
            Me.SelectedIndex = 0
            Me.IsEditable = False   'le desactivamos la posibilidad de escribir el valor 

        End Sub

#End Region


#Region "Para facilitar el uso del control"

        Public Property ZValorEnumeracion() As EnumTipoAutor
            Get
                Dim unaCadenaConElValor As String
                unaCadenaConElValor = CStr(Me.SelectedItem)
                Dim UnEnumTipoDeValor As New EnumTipoAutor

                ' Each item came from Enum.GetNames, so any selected item parses back to its own
                ' enum value.
                UnEnumTipoDeValor = CType(System.Enum.Parse(UnEnumTipoDeValor.GetType, unaCadenaConElValor), EnumTipoAutor)
                Return UnEnumTipoDeValor
            End Get
            Set(ByVal valor As EnumTipoAutor)
                ' The name written here is the same text that Enum.GetNames supplied for the
                ' items.
                Me.Text = valor.ToString
            End Set
        End Property


#End Region



    End Class

End Namespace
