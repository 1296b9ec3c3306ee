Imports System.Windows
Imports Wpf_Dll_Libreria_2026.LayerModelo
Partial Public Class Uc_Wpf_ColeccionUris2024

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The null check covers calls made before the XAML has created UcListBoxDatos.
    ''' </summary>
    Public Sub ZReset()

        If UcListBoxDatos IsNot Nothing Then UcListBoxDatos.ZClear()

    End Sub

    ''' <summary>
    ''' Passed to the add dialog only. The edit dialog does not receive it.
    ''' </summary>
    Public Property ZDireccionSalida As String = String.Empty

    Private Sub UcListBoxDatos_ZEventoBotonAyudaPulsado(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoBotonAyudaPulsado
    End Sub
    Private Sub UcListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs) Handles UcListBoxDatos.ZEventoDarDeAlta
        ' New entries always start as Relativa and take ZDireccionSalida from this control.
        Dim vPantallaWindow = New WindowEntraUriDialog() With {.WindowStartupLocation = WindowStartupLocation.CenterScreen, .ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa, .ZDireccionSalida = Me.ZDireccionSalida}

        vPantallaWindow.Topmost = False

        Dim vRecogerEntrada As Boolean? = vPantallaWindow.ShowDialog()
        ' ShowDialog returns Boolean?. Both Nothing and False skip the add, so only an accepted
        ' dialog changes the list, and ZAddSinRepetidos does not add an entry that is already
        ' there.
        If vRecogerEntrada = True Then

            Dim vCeldaNueva = vPantallaWindow.ZToUnaUriVO()
            UcListBoxDatos.ZAddSinRepetidos(vCeldaNueva)

        End If
    End Sub
    ''' <summary>
    ''' The dialog is filled only from the selected item. The list changes only when the dialog is
    ''' accepted, by replacing the original with the edited copy.
    ''' </summary>
    Private Sub UcListBoxDatos_ZEventoModificar(ByVal sender As Object, e As Uc_Wpf_listboxEventArgs) Handles UcListBoxDatos.ZEventoModificar

        Dim vCeldaOriginal As UnaUriVO = CType(e.ZObjeto, UnaUriVO)

        Dim vPantallaWindow As WindowEntraUriDialog = New WindowEntraUriDialog()
        vPantallaWindow.ZFromUnaUriVO(vCeldaOriginal)
        Dim vRecogerEntrada As Boolean? = vPantallaWindow.ShowDialog()
        If vRecogerEntrada = True Then
            Dim vCeldaNueva As UnaUriVO = vPantallaWindow.ZToUnaUriVO()
            UcListBoxDatos.ZReemplazar(vCeldaOriginal, vCeldaNueva)
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the inner list. An empty string is returned while the list does not exist yet.
    ''' </summary>
    Public Property ZTituloMensaje() As String
        Get
            If UcListBoxDatos Is Nothing Then
                Return String.Empty
            Else
                Return UcListBoxDatos.ZTituloMensaje
            End If
        End Get
        Set(ByVal value As String)
            If UcListBoxDatos IsNot Nothing Then
                UcListBoxDatos.ZTituloMensaje = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the inner list. Visible is returned while the list does not exist yet.
    ''' </summary>
    Public Property ZTituloVisible() As Visibility
        Get
            If UcListBoxDatos Is Nothing Then
                Return Visibility.Visible
            Else
                Return UcListBoxDatos.ZTituloVisible
            End If
        End Get
        Set(ByVal value As Visibility)
            If UcListBoxDatos IsNot Nothing Then
                UcListBoxDatos.ZTituloVisible = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns Nothing, not an empty collection, when the list has no items. Empty UnaUriVO entries
    ''' are left out. DirectCast throws if an item is not a UnaUriVO.
    ''' </summary>
    Public Function ZToVO() As UnaUriVO_Coleccion
        Dim vResultado As UnaUriVO_Coleccion = Nothing
        Try

            If UcListBoxDatos.ZCount > 0 Then

                vResultado = UnaUriVO_Coleccion.CreateNew()

                Dim itotal As Integer = 0
                For itotal = 0 To UcListBoxDatos.ZCount - 1

                    Dim vCelda As UnaUriVO = DirectCast(UcListBoxDatos(itotal), UnaUriVO)
                    If Not vCelda.IsEmpty() Then
                        vResultado.Add(vCelda)
                    End If
                Next itotal

            End If

        Catch ex As System.Exception

            ' A bare Throw rethrows the exception with its original stack trace.
            Throw

        End Try

        Return vResultado

    End Function

    ''' <summary>
    ''' The list is cleared, and then refilled from a collection that is not Nothing or empty,
    ''' skipping empty entries. It uses ZAdd, not the ZAddSinRepetidos that
    ''' the add dialog uses.
    ''' </summary>
    Public Sub ZFromVO(ByVal paramUnaUriVO_Coleccion As UnaUriVO_Coleccion)
        Try
            UcListBoxDatos.ZClear()
            If paramUnaUriVO_Coleccion IsNot Nothing AndAlso paramUnaUriVO_Coleccion.Count > 0 Then

                For Each vCelda In paramUnaUriVO_Coleccion

                    If Not vCelda.IsEmpty() Then
                        UcListBoxDatos.ZAdd(vCelda)
                    End If

                Next

            End If
        Catch ex As System.Exception

            ' A bare Throw rethrows the exception with its original stack trace.
            Throw

        End Try
    End Sub
End Class
