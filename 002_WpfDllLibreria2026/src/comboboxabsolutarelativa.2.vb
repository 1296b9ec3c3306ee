' A ComboBox that lists one text entry for each item a helper returns for the ETipoDireccion value
' in its field, selects the first entry and blocks typing. ZValorEnumeracion reads the selection
' back by parsing its text as an ETipoDireccion name, and writes by setting Text to a value's
' name.
Imports System.Windows.Controls

''' <summary>
''' Control que genera un comboBox para seleccionar dos direcciones: Absoluta o Relativa
''' </summary>
Friend Class ComboBoxAbsolutaRelativa
	Inherits ComboBox

#Region "Campos"
	Private ReadOnly campoEnumeracionType As LayerModelo.ETipoDireccion
#End Region

#Region "Constructores"
	''' <summary>
	''' Leaves the field at its default ETipoDireccion value, so the list is built from that
	''' default.
	''' </summary>
	Public Sub New()
		Me.InicializarElComponente()
	End Sub

	Protected Sub New(paramEnumeracionType As LayerModelo.ETipoDireccion)
		Me.campoEnumeracionType = paramEnumeracionType
		Me.InicializarElComponente()
	End Sub
#End Region

#Region "Metodos"
	Private Sub InicializarElComponente()
		'
		Me.Items.Clear()
		'
		Dim opciones = Dll_Infraestructura2026.Util.Enumeraciones.UtilEnumHelper.GetDescriptionAttributes(Me.campoEnumeracionType)
		'
		For Each opcion In opciones
			'
			Me.AddText(opcion)
		Next
		'
		Me.SelectedIndex = 0
		'
		Me.IsEditable = False
		'
	End Sub

	''' <summary>
	''' Para gestionar el contenido del componente según la enumeración
	''' </summary>
	''' <returns></returns>
	Public Property ZValorEnumeracion As LayerModelo.ETipoDireccion
		Get
			'
			Dim opcion As LayerModelo.ETipoDireccion = Nothing
			' With no selection CStr gives Nothing, and the getter returns Absoluta instead of
			' parsing.
			Dim txt = CStr(Me.SelectedItem)
			'
			If txt Is Nothing Then
				'
				Return LayerModelo.ETipoDireccion.Absoluta
				'
			Else
				'
				opcion = CType([Enum].Parse(opcion.GetType, txt), LayerModelo.ETipoDireccion)
				'
				Return opcion
				'
			End If
			'
		End Get
		Set(value As LayerModelo.ETipoDireccion)
			'
			Me.Text = value.ToString()
			'
		End Set
	End Property


#End Region

End Class
