Imports System.Collections.ObjectModel
Imports Wpf_Dll_Libreria_2026

Public Class Uc_ExifListBoxAutores
    Public Property ZTituloMensaje As String
        Get
            Return ControlPrincipalListBoxDatos.ZTituloMensaje
        End Get
        Set(value As String)
            ControlPrincipalListBoxDatos.ZTituloMensaje = value
        End Set
    End Property
    Public Property ZTituloVisible As Visibility
        Get
            Return ControlPrincipalListBoxDatos.ZTituloVisible
        End Get
        Set(value As Visibility)
            ControlPrincipalListBoxDatos.ZTituloVisible = value
        End Set
    End Property
    ''' <summary>
    ''' Opens the one-line text dialog empty, and only when it returns True appends the typed text
    ''' to the inner list box through ZAdd.
    ''' </summary>
    Private Sub ControlPrincipalListBoxDatos_ZEventoDarDeAlta(sender As Object, e As EventArgs)
        'dar de alta 
        Dim dialog As New WindowTextBoxUnaLineaDialog() With {
                    .ShowInTaskbar = True,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .Topmost = True
                }
        Dim result As Boolean? = dialog.ShowDialog
        ' result is a nullable Boolean, so if the window closed with no result, the comparison is
        ' Nothing and the If treats it as false. Only an explicit True adds the entry.
        If result = True Then
            'el usario pulso aceptar
            ControlPrincipalListBoxDatos.ZAdd(dialog.ZText)
        Else
            'se pulso cancelar o la ventana se cerro 
        End If
    End Sub
    ''' <summary>
    ''' Runs when the inner list box asks to edit an entry. The dialog is pre-filled with that
    ''' entry, and the edited text replaces it only on accept.
    ''' </summary>
    Private Sub ControlPrincipalListBoxDatos_ZEventoModificar(sender As Object, e As Uc_Wpf_listboxEventArgs)
        Dim miObjetoAmodificar As String
        ' The edited item arrives as Object in e.ZObjeto and is read back as a String, because
        ' this list holds only author or brand strings.
        miObjetoAmodificar = CType(e.ZObjeto, String)
        Dim dialog As New WindowTextBoxUnaLineaDialog() With {
            .ZText = miObjetoAmodificar,
            .ShowInTaskbar = True,
            .WindowStartupLocation = WindowStartupLocation.CenterScreen,
            .Topmost = True
        }
        Dim result As Boolean? = dialog.ShowDialog
        If result = True Then
            Dim resultado As String = dialog.ZText
            ' The original string is passed together with the new one, so ZReemplazar finds the
            ' entry to replace by its old value rather than by position.
            ControlPrincipalListBoxDatos.ZReemplazar(miObjetoAmodificar, resultado)
        End If
    End Sub
    ''' <summary>
    ''' Empties the list. It does nothing when the inner control has not been created.
    ''' </summary>
    Public Sub ZClear()
        If ControlPrincipalListBoxDatos IsNot Nothing Then
            ControlPrincipalListBoxDatos.ZClear()
        End If
    End Sub
    <System.ComponentModel.Browsable(False)>
    Public Function ZToRead_ListOfString() As System.Collections.Generic.List(Of String)
        ' Callers must handle Nothing here, which is returned while the inner list box does not
        ' exist. Otherwise the list comes straight from ZToRead_ListOfString.
        If ControlPrincipalListBoxDatos Is Nothing Then
            Return Nothing
        Else
            Return ControlPrincipalListBoxDatos.ZToRead_ListOfString()
        End If
    End Function
    <System.ComponentModel.Browsable(False)>
    Public Sub ZFrom_ListOfString(paramListaOfString As List(Of String))
        ' Loads the whole list into the inner list box. Unlike the readers and ZClear, there is no
        ' Nothing check on the inner control before the call.
        ControlPrincipalListBoxDatos.ZFrom_ListOfString(paramListaOfString)
    End Sub
    <System.ComponentModel.Browsable(False)>
    Public Function ZToRead_OnlyCollectionString() As ReadOnlyCollection(Of String)
        If ControlPrincipalListBoxDatos Is Nothing Then
            Return Nothing
        Else
            Return ControlPrincipalListBoxDatos.ZToRead_OnlyCollectionString()
        End If
    End Function
    <System.ComponentModel.Browsable(False)>
    Public Sub ZFrom_ReadOnlyCollectionString(paramReadOnlyCollection As ReadOnlyCollection(Of String))
        ControlPrincipalListBoxDatos.ZFrom_ReadOnlyCollectionString(paramReadOnlyCollection)
    End Sub
End Class
