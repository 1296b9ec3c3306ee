Option Strict On
Option Explicit On
Option Infer Off


Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports Dll_Infraestructura2026.System2026

''' <summary>
''' Interaction logic for WindowExifKeyWordsDialog.xaml
''' </summary>
Public Class WindowExifKeyWordsDialog
    Inherits System.Windows.Window

    ''' <summary>
    ''' Constructor de la clase.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Gestion de Manejadores de eventos para comandos"

#Region "Eventos del menu Archivo/Aceptar, Cancelar"

    ''' <summary>
    ''' Runs for both the Aceptar button and the Archivo/Aceptar menu item, since both are bound
    ''' to BotonAceptarCmd. WPF accepts a DialogResult only on a window opened with ShowDialog
    ''' and throws InvalidOperationException otherwise, so this dialog must be shown modally.
    ''' ShowDialog then returns True.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(ByVal sender As System.Object,
                                         ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
        ' Marking the event handled stops the command from routing on to command bindings
        ' further up, such as those of the owner window.
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Follows the same path as acceptance, but ShowDialog returns False. Closing from the
    ''' title-bar X never sets DialogResult, so ShowDialog also returns False in that case.
    ''' </summary>
    Private Sub BotonCancelarCmd_Executed(ByVal sender As System.Object,
                                          ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        Me.DialogResult = False
        Me.Close()
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Always reports the accept command as available, so the bound button and menu item are
    ''' never disabled by this handler.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(ByVal sender As Object,
                                           ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True

    End Sub

#End Region

#Region "Eventos del menu Ayuda/Contenidos"

    ''' <summary>
    ''' Bound to ApplicationCommands.Help, so both the Ayuda/Contenidos menu item and the F1 key
    ''' reach this handler.
    ''' </summary>
    Private Sub MenuAyudaContenidosCmd_Executed(ByVal sender As System.Object,
                                                ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        Dim MensCabeceraStr As String
        ' The declaring type of the running method is this class, so the caption reads
        ' WindowExifKeyWordsDialog.
        MensCabeceraStr = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

        Dim mensajeStr As String
        Using writer As New StringWriter(CultureInfo.CurrentCulture)
            writer.WriteLine("----")
            ' "{0,-16}" left-aligns the 12-character label "Fecha local " and pads it with 4
            ' spaces. "F" writes the current culture's full date and long time.
            writer.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
            writer.WriteLine("Ventana de dialogo")
            writer.WriteLine("Completa los datos que se piden y pulsa")
            writer.WriteLine("[Aceptar] para tratar los datos")
            writer.WriteLine("[Cancelar] para rechazar los datos introducidos")
            writer.WriteLine("/ Eof")

            writer.Flush()

            'Solicitamos construir la cadena de resultados:
            mensajeStr = CStr(writer.ToString())
        End Using

        ShowMessageBox(mensajeStr, MensCabeceraStr)

        e.Handled = True

    End Sub

    Private Shared Function ShowMessageBox(ByVal paramMensaje As String,
                                           ByVal paramCaption As String) As System.Windows.MessageBoxResult

        ' No owner window is passed, so the box is not parented to this dialog.
        ' DefaultDesktopOnly places it on the default desktop.
        Return MessageBox.Show(paramMensaje, paramCaption,
                               MessageBoxButton.OK,
                               MessageBoxImage.Information,
                               MessageBoxResult.No,
                               MessageBoxOptions.DefaultDesktopOnly)

    End Function

#End Region

#End Region

#Region "Datos que hay que leer y escribir en el control de usuario"

#Region "Datos sobre el titulo"

#End Region

#Region "Datos sobre la lista general"

    <Browsable(False)>
    Public Function ZToRead_ListOfString() As List(Of String)
        ' The field is filled by InitializeComponent from its x:Name, so this guard returns
        ' Nothing instead of throwing while the field is unset.
        If Me.ControlPrincipalListBoxDatos Is Nothing Then
            Return Nothing
        End If

        Return Me.ControlPrincipalListBoxDatos.ZToRead_ListOfString()

    End Function

    ''' <summary>
    ''' Passes the list straight to the hosted control without the Nothing guard that the read
    ''' methods use.
    ''' </summary>
    <Browsable(False)>
    Public Sub ZFrom_ListOfString(ByVal paramListaOfString As List(Of String))
        Me.ControlPrincipalListBoxDatos.ZFrom_ListOfString(paramListaOfString)

    End Sub

    ''' <summary>
    ''' Same guard as ZToRead_ListOfString, but it returns the control's read-only collection.
    ''' </summary>
    <Browsable(False)>
    Public Function ZToRead_OnlyCollectionString() As ReadOnlyCollection(Of String)
        If Me.ControlPrincipalListBoxDatos Is Nothing Then
            Return Nothing
        End If

        Return Me.ControlPrincipalListBoxDatos.ZToRead_OnlyCollectionString()

    End Function


    <Browsable(False)>
    Public Sub ZFrom_ReadOnlyCollectionString(ByVal paramReadOnlyCollection As ReadOnlyCollection(Of String))
        Me.ControlPrincipalListBoxDatos.ZFrom_ReadOnlyCollectionString(paramReadOnlyCollection)
    End Sub

    ''' <summary>
    ''' Exits silently when the control field is unset; otherwise it hands clearing to the
    ''' hosted control.
    ''' </summary>
    Public Sub ZClear()
        If Me.ControlPrincipalListBoxDatos Is Nothing Then
            Exit Sub
        End If

        Me.ControlPrincipalListBoxDatos.ZClear()

    End Sub

#End Region

#End Region

End Class 'endclass
