Imports System.Windows.Controls
Imports Wpf_Dll_Libreria_2026.LayerModelo

''' <summary>
''' A non-editable ComboBox filled with the description strings that UtilEnumHelper gives for
''' campoEnumeracionType. The first item is selected.
''' </summary>
Friend Class ComboBoxAbsolutaRelativa
    Inherits ComboBox

    ''' <summary>
    ''' Set only by the protected constructor. The public constructor leaves the default value
    ''' of ETipoDireccion.
    ''' </summary>
    Private ReadOnly campoEnumeracionType As ETipoDireccion

    Public Sub New()
        InicializarElComponente()
    End Sub

    Protected Sub New(paramEnumeracionType As ETipoDireccion)
        Me.campoEnumeracionType = paramEnumeracionType
        InicializarElComponente()
    End Sub

    Private Sub InicializarElComponente()

        ' Clears the items first, so calling this again does not duplicate them.
        Me.Items.Clear()
        Dim vArraySource() As String = Dll_Infraestructura2026.Util.Enumeraciones.UtilEnumHelper.GetDescriptionAttributes(CType(campoEnumeracionType, [Enum]))
        For Each vElem As String In vArraySource
            Me.AddText(vElem)
        Next vElem

        SelectedIndex = 0
        IsEditable = False

    End Sub

    ''' <summary>
    ''' The getter parses the selected text as an ETipoDireccion member name, so item texts must
    ''' match member names. With nothing selected it returns Absoluta. The setter writes the
    ''' member name into Text.
    ''' </summary>
    Public Property ZValorEnumeracion As ETipoDireccion
        Get
            Dim vEnumerado As ETipoDireccion
            Dim vStringSeleccionado As String = CType(SelectedItem, String)
            If vStringSeleccionado Is Nothing Then
                vEnumerado = ETipoDireccion.Absoluta
            Else
                ' GetType works on the unassigned local because ETipoDireccion is a value
                ' type, so it always has a value.
                vEnumerado = CType([Enum].Parse(vEnumerado.GetType(), vStringSeleccionado), ETipoDireccion)
            End If

            Return vEnumerado
        End Get
        Set(value As ETipoDireccion)
            Me.Text = value.ToString()
        End Set
    End Property


End Class
