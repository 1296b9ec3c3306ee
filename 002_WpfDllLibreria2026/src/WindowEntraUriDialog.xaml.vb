''' <summary>
''' Diálogo para entrar una dirección: la de salida, la de llegada y la forma (absoluta o relativa a
''' la salida). Al aceptar genera la Uri con UtilUnaUri y cierra con DialogResult = True; si la Uri
''' no se puede generar, muestra el motivo y sigue abierto.
''' </summary>
Public Class WindowEntraUriDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' There is no stored copy: the value lives only in the text box.
    ''' </summary>
    Public Property ZDireccionSalida As String
        Get
            Return TextBoxDireccionSalida.Text
        End Get
        Set(value As String)
            TextBoxDireccionSalida.Text = value
        End Set
    End Property

    Public Property ZTipoDireccionQueSeGenera As LayerModelo.ETipoDireccion
        Get
            Return ComboBoxTipoDireccion.ZValorEnumeracion
        End Get
        Set(value As LayerModelo.ETipoDireccion)
            ComboBoxTipoDireccion.ZValorEnumeracion = value
        End Set
    End Property

    ''' <summary>
    ''' ZUriGenerada carries whatever the box holds, meaning the last Uri made by
    ''' ButtonAceptar_Click or set by ZFromUnaUriVO. Read it after an accepted dialog.
    ''' </summary>
    Public Function ZToUnaUriVO() As LayerModelo.UnaUriVO
        Dim resultado = LayerModelo.UnaUriVO.CreateNew()
        With resultado
            .ZDireccionSalida = TextBoxDireccionSalida.Text
            .ZDireccionLlegada = TextBoxDireccionLlegada.Text
            .ZTipoDireccionQueSeGenera = ComboBoxTipoDireccion.ZValorEnumeracion
            .ZUriGenerada = TextBoxUriGenerada.Text
        End With
        Return resultado
    End Function

    Public Sub ZFromUnaUriVO(ByVal paramUnaUriVO As LayerModelo.UnaUriVO)
        ' Passing Nothing leaves every field as it was.
        If paramUnaUriVO Is Nothing Then Return
        TextBoxDireccionSalida.Text = paramUnaUriVO.ZDireccionSalida
        TextBoxDireccionLlegada.Text = paramUnaUriVO.ZDireccionLlegada
        ComboBoxTipoDireccion.ZValorEnumeracion = paramUnaUriVO.ZTipoDireccionQueSeGenera
        TextBoxUriGenerada.Text = paramUnaUriVO.ZUriGenerada
    End Sub

    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' A relative Uri is built from both the departure and arrival addresses, while an
            ' absolute one uses only the arrival. Setting DialogResult closes the window only when
            ' it was opened with ShowDialog.
            If ComboBoxTipoDireccion.ZValorEnumeracion = LayerModelo.ETipoDireccion.Relativa Then
                TextBoxUriGenerada.Text = Util.UtilUnaUri.MakeRelativa(TextBoxDireccionSalida.Text, TextBoxDireccionLlegada.Text)
            Else
                TextBoxUriGenerada.Text = Util.UtilUnaUri.MakeAbsoluta(TextBoxDireccionLlegada.Text)
            End If
            Me.DialogResult = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Title, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private Sub ButtonAyuda_Click(sender As Object, e As RoutedEventArgs)
        ' With Owner set, the help window stays in front of this dialog, and ShowDialog blocks
        ' here until the help window is closed.
        Dim ayuda As New WindowAyudaWindowEntraUriDialog() With {.Owner = Me}
        ayuda.ShowDialog()
    End Sub

End Class
