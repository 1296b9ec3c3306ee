' Wraps an inner password control and forwards the help action, clearing and the key to it, so
' other controls read and set the key only through ZPassword.
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
''' Interaction logic for UC_EntraClave.xaml
''' </summary>
Public Class UC_EntraClave
    Implements IMisUC_MenuAyuda

#Region "CONSTRUCTORES"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub
#End Region

#Region "MANEJADORES BOTONES"
    ''' <summary>
    ''' The help command and the interface method run the same inner action.
    ''' </summary>
    Private Sub MenuEdicionHelpCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ControlPassword.ZAccionMenuAyudaHelp()
    End Sub

    ''' <summary>
    ''' Help is always available, whatever the key holds.
    ''' </summary>
    Private Sub MenuEdicionHelpCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub
#End Region

#Region "MENU AYUDA IMPLEMENTACION DE INTERFAZ"

    ''' <summary>
    ''' METODO PARA IMPLEMENTAR AYUDA.
    ''' </summary>
    Public Sub ZAccionMenuAyudaHelp() Implements IMisUC_MenuAyuda.ZAccionMenuAyudaHelp
        ControlPassword.ZAccionMenuAyudaHelp()
    End Sub


#End Region

#Region "METODO LIMPIAR USUARIOCONTROL"
    Public Sub ZClear()
        ControlPassword.ZClear()
    End Sub

#End Region

#Region "PROPIEDADES"
    ''' <summary>
    ''' Passes straight through to the inner control with no trimming or checks, so callers test for
    ''' blank keys themselves.
    ''' </summary>
    Public Property ZPassword As String
        Get
            Return ControlPassword.ZPassword()
        End Get
        Set(value As String)
            ControlPassword.ZPassword() = value
        End Set
    End Property
#End Region


End Class
