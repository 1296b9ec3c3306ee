' Pairs a PasswordBox with a TextBox so a toggle button can show the password in clear text. Each
' switch copies the text across, so whichever box becomes visible holds the latest entry. Only one
' of the two boxes is visible at a time. ZPassword writes both boxes, and ZClear empties both and
' returns to the masked view. It also answers the file and help menu interfaces: New clears the
' control, Help shows a message box, and Print and Close throw.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Interfaces

Partial Public Class UC_Wpf_PasswordBoxConVistaClara
    Inherits UserControl
    Implements IMisUCMenuFichero
    Implements IMisUC_MenuAyuda

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On check, the TextBox takes the masked text before it is shown, so what was typed while
    ''' masked carries over into the clear view.
    ''' </summary>
    Private Sub ToggleButtonAlternarVisibilidad_Checked(sender As Object, e As RoutedEventArgs)
        Me.controlTextBox.Text = Me.controlPassword.Password
        Me.controlPassword.Visibility = Visibility.Collapsed
        Me.controlTextBox.Visibility = Visibility.Visible
    End Sub

    Private Sub ToggleButtonAlternarVisibilidad_Unchecked(sender As Object, e As RoutedEventArgs)
        ' Copying back before hiding keeps the edits made in clear text; without this step they
        ' would be lost on return to the masked view.
        Me.controlPassword.Password = Me.controlTextBox.Text
        Me.controlTextBox.Visibility = Visibility.Collapsed
        Me.controlPassword.Visibility = Visibility.Visible
    End Sub

    Public ReadOnly Property ZAccesoAlControlPassword As PasswordBox
        Get
            Return controlPassword
        End Get
    End Property

    ''' <summary>Text of the label shown before the password.</summary>
    Public Property Label As String
        Get
            Return Me.controlTextBlockLabel.Text
        End Get
        Set(value As String)
            Me.controlTextBlockLabel.Text = value
        End Set
    End Property

    ''' <summary>Foreground of that label.</summary>
    Public Property ForegroundLabel As Brush
        Get
            Return Me.controlTextBlockLabel.Foreground
        End Get
        Set(value As Brush)
            Me.controlTextBlockLabel.Foreground = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the PasswordBox, so text typed in the visible TextBox is returned only
    ''' after the toggle is unchecked.
    ''' </summary>
    Public Property ZPassword As String
        Get
            Return Me.controlPassword.Password
        End Get
        Set(value As String)
            Me.controlPassword.Password = value
            Me.controlTextBox.Text = value
        End Set
    End Property

    Private Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        Me.ZClear()
    End Sub

    Private Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint
        Throw New NotImplementedException("Acción [Imprimir] no implementada.")
    End Sub

    Private Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose
        Throw New NotImplementedException("Acción [Close] no implementada.")
    End Sub

    ''' <summary>
    ''' It also collapses the TextBox, which puts the control back in its masked view whatever view
    ''' was showing before.
    ''' </summary>
    Public Sub ZClear()
        Me.controlPassword.Clear()
        Me.controlTextBox.Clear()
        Me.controlTextBox.Visibility = Visibility.Collapsed
        Me.controlPassword.Visibility = Visibility.Visible
    End Sub

    Private Sub MenuEdicionHelpCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.ZAccionMenuAyudaHelp()
    End Sub

    Public Sub ZAccionMenuAyudaHelp() Implements IMisUC_MenuAyuda.ZAccionMenuAyudaHelp
        Dim sbIntro As String
        ' The StringWriter joins the two lines with the platform newline, and its text is taken
        ' before it is disposed.
        Using swIntro As New IO.StringWriter
            swIntro.WriteLine("El control 'PasswordBox' es un control específico para la entrada de contraseñas en aplicaciones WPF.")
            swIntro.WriteLine("A diferencia del control 'TextBox', el 'PasswordBox' oculta el texto ingresado por el usuario, mostrando una máscara de caracteres (generalmente asteriscos) para proteger la confidencialidad de la contraseña.")
            swIntro.Flush()
            sbIntro = swIntro.ToString
        End Using
        Dim sbCaption As String = "Control PasswordBox"
        MessageBox.Show(sbIntro, sbCaption, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.No, MessageBoxOptions.DefaultDesktopOnly)
    End Sub

End Class
