Imports System.ComponentModel
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Ini

''' <summary>
''' Lógica de interacción para WindowMenuHerramientasOpciones.xaml
''' </summary>
Partial Public Class WindowMenuHerramientasOpciones
    Inherits Window

    ''' <summary>
    ''' InitializeComponent builds the controls from the XAML, including the Save and Close command
    ''' bindings that send the Aceptar and Cancelar buttons to the handlers below.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Restores the stored geometry once the window is initialized, before it is first shown, so
    ''' the saved values are in place when it appears.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Closing is raised by both button handlers and by the title-bar close, so every way out saves
    ''' the geometry; an exception thrown here escapes the Closing handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    ''' <summary>
    ''' The file name is the module name without extension, so a module Lib.dll gives Lib, and the
    ''' section is this class's name; the writer derives both the same way. Position and size are
    ''' restored only when the stored Left is above zero, and a missing key reads as 0, so the XAML
    ''' size of 450 by 300 stays.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim loMiFicheroIniSinExtensionString = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim loMiSeccionDeFicheroIniString = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using loMiIF As New Util.Ini.IniFileXml(loMiFicheroIniSinExtensionString)
                ''Aquí hay que poner todas las variables que se quieran mostrar
                If loMiIF.GetDouble(loMiSeccionDeFicheroIniString, "Left", 0) > 0.0 Then
                    ' With CenterScreen the stored Left and Top are skipped so centring still
                    ' applies, but the stored size is used.
                    If Not Me.WindowStartupLocation = WindowStartupLocation.CenterScreen Then
                        Me.Left = loMiIF.GetDouble(loMiSeccionDeFicheroIniString, "Left", 0)
                        Me.Top = loMiIF.GetDouble(loMiSeccionDeFicheroIniString, "Top", 0)
                    End If
                    ' Width and Height default to 0 when absent, so a section with Left but no
                    ' size sets a width or height of 0.
                    Me.Width = loMiIF.GetDouble(loMiSeccionDeFicheroIniString, "Width", 0)
                    Me.Height = loMiIF.GetDouble(loMiSeccionDeFicheroIniString, "Height", 0)
                End If
                Me.Topmost = loMiIF.GetBoolean(loMiSeccionDeFicheroIniString, "Topmost", False)
                ' The stored integer is cast straight to the enum, where 0 is Normal, 1 Minimized
                ' and 2 Maximized.
                Me.WindowState = CType(loMiIF.GetInt32(loMiSeccionDeFicheroIniString, "WindowState", 0), WindowState)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
            End Using
        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose message frames the original one
            ' between a dashed line and an end marker, with the original kept as InnerException.
            Using loSW As New System.IO.StringWriter
                loSW.WriteLine("---")
                loSW.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                loSW.WriteLine(ex.Message)
                loSW.WriteLine(" /Eof")
                loSW.Flush()
                Throw New Exception(loSW.ToString, ex)
            End Using
        End Try
    End Sub


    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim loMiFicheroIniSinExtensionString = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim loMiSeccionDeFicheroIniString = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using loMiIF As New Util.Ini.IniFileXml(loMiFicheroIniSinExtensionString)
                ''Aquí hay que poner todas las variables que se quieran guardar
                If Me.WindowState = System.Windows.WindowState.Normal Then
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Left", Me.Left)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Top", Me.Top)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Width", Me.Width)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Height", Me.Height)
                Else
                    ' When minimized or maximized, RestoreBounds holds the normal rectangle, so a
                    ' window at 100,100 with 450 by 300 that was then maximized stores those four
                    ' values.
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Left", Me.RestoreBounds.Left)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Top", Me.RestoreBounds.Top)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Width", Me.RestoreBounds.Width)
                    loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Height", Me.RestoreBounds.Height)
                End If
                loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "Topmost", Me.Topmost)
                loMiIF.WriteValue(loMiSeccionDeFicheroIniString, "WindowState", CInt(Me.WindowState))
                ' Flush commits the pending values before the Using block disposes the IniFile.
                loMiIF.Flush()
            End Using
        Catch ex As Exception
            Using loSW As New System.IO.StringWriter
                loSW.WriteLine("---")
                loSW.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                loSW.WriteLine(ex.Message)
                loSW.WriteLine(" [/Eof]")
                loSW.Flush()
                Throw New Exception(loSW.ToString, ex)
            End Using
        End Try
    End Sub


    ''' <summary>
    ''' DialogResult can only be set on a window opened with ShowDialog; on one opened with Show
    ''' this line throws InvalidOperationException.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Returns False to the ShowDialog caller; the Closing handler still saves the geometry.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub
End Class
