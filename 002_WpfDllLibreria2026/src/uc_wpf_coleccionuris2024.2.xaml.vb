Imports System.Windows

''' <summary>
''' Colección de Uris para tener disponibles cuatro listas que pueden almacenar Uri y formularios independientes
''' </summary>
Public Class Uc_Wpf_ColeccionUris2024

	Public Sub New()

		' Esta llamada es exigida por el diseñador.
		InitializeComponent()

		' Agregue cualquier inicialización después de la llamada a InitializeComponent().

	End Sub

	''' <summary>
	''' Limpia el formulario de datos
	''' </summary>
	Public Sub ZReset()
		If Object.ReferenceEquals(Me.UcListBoxDatos, Nothing) = False Then
			Me.UcListBoxDatos.ZClear()
		End If
	End Sub
	'
	Public Property ZDireccionSalida As String = String.Empty

	Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs)
	End Sub

	Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs)
		' New entries are generated as relative addresses based on ZDireccionSalida. They are
		' added through ZAddSinRepetidos only when the dialog returns True.
		Dim ventana As New WindowEntraUriDialog With {
			.WindowStartupLocation = WindowStartupLocation.CenterOwner,
			.ZTipoDireccionQueSeGenera = LayerModelo.ETipoDireccion.Relativa,
			.ZDireccionSalida = Me.ZDireccionSalida,
			.Topmost = False
		}
		'
		If ventana.ShowDialog = True Then
			Dim dato = ventana.ZToUnaUriVO
			Me.UcListBoxDatos.ZAddSinRepetidos(dato)
		End If
	End Sub

	Private Sub UcListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs)
		' e.ZObjeto must hold a UnaUriVO, or CType throws. The edited value replaces the original
		' only when the dialog returns True.
		Dim dato = CType(e.ZObjeto, LayerModelo.UnaUriVO)
		Dim ventana As New WindowEntraUriDialog
		ventana.ZFromUnaUriVO(dato)
		If ventana.ShowDialog = True Then
			Dim daux = ventana.ZToUnaUriVO
			Me.UcListBoxDatos.ZReemplazar(dato, daux)
		End If
	End Sub

	''' <summary>
	''' Título que aparece en la parte superior del formulario
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public Property ZTituloMensaje As String
		Get
			If Object.ReferenceEquals(Me.UcListBoxDatos, Nothing) = True Then
				Return String.Empty
			Else
				Return Me.UcListBoxDatos.ZTituloMensaje
			End If
		End Get
		Set(Value As String)
			If Object.ReferenceEquals(Me.UcListBoxDatos, Nothing) = False Then
				Me.UcListBoxDatos.ZTituloMensaje = Value
			End If
		End Set
	End Property
	'
	''' <summary>
	''' Visibilidad Título que aparece en la parte superior del formulario
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public Property ZTituloVisible As Windows.Visibility
		Get
			If Object.ReferenceEquals(Me.UcListBoxDatos, Nothing) = True Then
				' Visible is reported while the inner list does not exist.
				Return Visibility.Visible
			Else
				Return Me.UcListBoxDatos.ZTituloVisible
			End If
		End Get
		Set(Value As Windows.Visibility)
			If Object.ReferenceEquals(Me.UcListBoxDatos, Nothing) = False Then
				Me.UcListBoxDatos.ZTituloVisible = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Devuelve los datos que se han recopilado en UnaUriVO
	''' </summary>
	''' <returns></returns>
	Public Function ZToVO() As LayerModelo.UnaUriVO_Coleccion
		'
		Dim resultado As LayerModelo.UnaUriVO_Coleccion = Nothing
		'
		Try
			'
			If Me.UcListBoxDatos.ZCount > 0 Then
				'
				resultado = LayerModelo.UnaUriVO_Coleccion.CreateNew()
				Dim i As Integer = 0
				'
				For i = 0 To Me.UcListBoxDatos.ZCount - 1
					Dim dato = Me.UcListBoxDatos(i)
					If dato.IsEmpty = False Then
						resultado.Add(dato)
					End If
				Next
				'
			End If
			'
		Catch ex As Exception
			Throw
		End Try

		' Returns Nothing, not an empty collection, when the list has no entries. Entries whose
		' IsEmpty is True are left out.
		Return resultado

	End Function

	''' <summary>
	''' Carga en el componente un objeto con los datos del UnaUriVO
	''' </summary>
	''' <param name="paramUnaUriVO_Coleccion"></param>
	Public Sub ZFromVO(paramUnaUriVO_Coleccion As LayerModelo.UnaUriVO_Coleccion)
		Try
			'
			Me.UcListBoxDatos.ZClear()
			'
			If Object.ReferenceEquals(paramUnaUriVO_Coleccion, Nothing) = False AndAlso paramUnaUriVO_Coleccion.Count > 0 Then
				'
				For Each objeto As LayerModelo.UnaUriVO In paramUnaUriVO_Coleccion
					If objeto.IsEmpty = False Then
						Me.UcListBoxDatos.ZAdd(objeto)
					End If
				Next
			End If
		Catch ex As Exception
			Throw
		End Try
	End Sub

End Class
