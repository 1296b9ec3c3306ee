Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Modal window that hosts the authors panel. The Archivo menu items and the two buttons share
''' ApplicationCommands.New for accept and Undo for cancel, and the help item uses Help.
''' </summary>
Public Class WindowExifAutoresDialog
    'ACTION PARA EL BOTON ACEPTAR DEL MENU
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Setting DialogResult on a window opened with ShowDialog makes ShowDialog return True to
        ' the caller. The caller then reads the list through the Z members below.
        DialogResult = True
        Close()
        e.Handled = True
    End Sub
    Private Sub BotonCancelarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' False tells the caller to discard whatever the list now holds.
        DialogResult = False
        Close()
        e.Handled = True
    End Sub
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Accept is always enabled, so an empty list can also be accepted.
        e.CanExecute = True
        e.Handled = True
    End Sub
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The message box caption is the name of the type that declares this handler, here
        ' WindowExifAutoresDialog.
        Dim NombreOrigenLlamada As String = MethodBase.GetCurrentMethod().DeclaringType.Name
        Dim MiMensaje As String
        Using SW As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
            SW.WriteLine("----")
            ' {0,-16} left-aligns the label in a 16-character field. "F" prints the full local
            ' date and time in the current culture.
            SW.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
            SW.WriteLine("Ventana de dialogo")
            SW.WriteLine("Completa los datos que se piden y pulsa")
            SW.WriteLine("[Aceptar] para tratar los datos")
            SW.WriteLine("[Cancelar] para rechazar los datos introducidos")
            SW.WriteLine("/ Eof")
            SW.Flush()
            ' The text is taken before the Using block disposes the writer.
            MiMensaje = SW.ToString
        End Using

        ShowMessageBox(MiMensaje, NombreOrigenLlamada)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows an information box with only an OK button and returns which button closed it.
    ''' </summary>
    Private Shared Function ShowMessageBox(paramMensaje As String, paramCaption As String) As MessageBoxResult
        Dim MiBoton As MessageBoxButton = MessageBoxButton.OK
        Dim MiImage As MessageBoxImage = MessageBoxImage.Information
        Dim MiDefaultBoton As MessageBoxResult = MessageBoxResult.No
        Dim MiOpciones As MessageBoxOptions = MessageBoxOptions.DefaultDesktopOnly

        Return MessageBox.Show(messageBoxText:=paramMensaje, caption:=paramCaption,
                        button:=MiBoton, icon:=MiImage,
                        defaultResult:=MiDefaultBoton, options:=MiOpciones)
    End Function
    ''' <summary>
    ''' Each reader and writer passes through to the hosted Uc_ExifListBoxAutores, which passes it
    ''' on again to its own inner list box. A Nothing result can therefore come from either level.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Function ZToRead_ListOfString() As System.Collections.Generic.List(Of String)
        If ControlPrincipalListBoxDatos Is Nothing Then
            Return Nothing
        Else
            Return ControlPrincipalListBoxDatos.ZToRead_ListOfString()
        End If
    End Function
    <System.ComponentModel.Browsable(False)>
    Public Sub ZFrom_ListOfString(paramListaOfString As List(Of String))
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
    ''' <summary>
    ''' Clears the list through the hosted control when it exists.
    ''' </summary>
    Public Sub ZClear()
        If ControlPrincipalListBoxDatos IsNot Nothing Then
            ControlPrincipalListBoxDatos.ZClear()
        End If
    End Sub
End Class
