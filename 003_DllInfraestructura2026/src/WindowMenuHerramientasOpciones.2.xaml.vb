Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows

''' <summary>
''' Lógica de interacción para WindowMenuHerramientasOpciones.xaml
''' </summary>
Public Class WindowMenuHerramientasOpciones

  ''' <summary>
  ''' Initialized fires before the window is first shown, so the saved size and position are applied
  ''' before the first layout and the window does not jump after it appears.
  ''' </summary>
  Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
    LeerDatosVentanaDeIni()
  End Sub

  ''' <summary>
  ''' Closing still has the final bounds and state available, so they are saved here and not after
  ''' the window is gone.
  ''' </summary>
  Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    GuardarDatosVentanaEnIni()
  End Sub

#Disable Warning IDE0051 ' Quitar miembros privados no utilizados
  Private Sub LeerDatosVentanaDeIni()
#Enable Warning IDE0051 ' Quitar miembros privados no utilizados
    Try
      ' The INI file is named after the module file without its extension, and the section after
      ' this class, so each window keeps its own section in a shared file.
      Dim ParaNombreDelFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
      Dim ParaSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name
      Using oIniFile = New Util.Ini.IniFile(ParaNombreDelFichero)
        Dim aux = oIniFile.GetDouble(ParaSeccion, "Left", 0)
        ' A stored Left of 0 or less counts as no saved data, and the XAML size of 850 by 700
        ' stays. A window saved at a negative Left, as on a monitor left of the primary one, is
        ' also treated as unsaved.
        If aux > 0 Then
          ' No pongo la posicion porque al poner el startUp al 2, la posicion la toma en base al devloper
          ' y no de base a la que yo guardé cuand la cerré, piensa que es un control que hay que cargar poco a poco
          If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
            Me.Left = oIniFile.GetDouble(ParaSeccion, "Left", 0)
            Me.Top = oIniFile.GetDouble(ParaSeccion, "Top", 0)
          End If
          Me.Width = oIniFile.GetDouble(ParaSeccion, "Width", 0)
          Me.Height = oIniFile.GetDouble(ParaSeccion, "Height", 0)
        End If
        Me.Topmost = oIniFile.GetBoolean(ParaSeccion, "Topmost", False)
        ' The stored integer is cast to WindowState, and 0 is Normal, so a missing key opens the
        ' window in the normal state.
        Me.WindowState = CType(oIniFile.GetInt32(ParaSeccion, "WindowState", 0), WindowState)
      End Using
    Catch ex As Exception
      ' The error is rethrown with the original as InnerException. Because this runs from
      ' Initialized, the exception leaves the window's construction.
      Using oStringWriter As New StringWriter()
        oStringWriter.WriteLine("---")
        oStringWriter.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
        oStringWriter.WriteLine(ex.Message)
        oStringWriter.WriteLine(" /Eof")
        oStringWriter.Flush()
        Throw New Exception(oStringWriter.ToString(), ex)
      End Using
    End Try
  End Sub

  Private Sub GuardarDatosVentanaEnIni()
    Try
      Dim ParaNombreDelFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
      Dim ParaSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name
      Using oIniFile = New Util.Ini.IniFile(ParaNombreDelFichero)
        ' When the window is maximized or minimized, Left, Top, Width and Height do not hold the
        ' normal rectangle, so RestoreBounds is stored and the next open gets the normal-size
        ' window.
        If Me.WindowState = WindowState.Normal Then
          oIniFile.WriteValue(ParaSeccion, "Left", Me.Left)
          oIniFile.WriteValue(ParaSeccion, "Top", Me.Top)
          oIniFile.WriteValue(ParaSeccion, "Width", Me.Width)
          oIniFile.WriteValue(ParaSeccion, "Height", Me.Height)
        Else
          oIniFile.WriteValue(ParaSeccion, "Left", Me.RestoreBounds.Left)
          oIniFile.WriteValue(ParaSeccion, "Top", Me.RestoreBounds.Top)
          oIniFile.WriteValue(ParaSeccion, "Width", Me.RestoreBounds.Width)
          oIniFile.WriteValue(ParaSeccion, "Height", Me.RestoreBounds.Height)
        End If
        oIniFile.WriteValue(ParaSeccion, "Topmost", Me.Topmost)
        oIniFile.WriteValue(ParaSeccion, "WindowState", CInt(Me.WindowState).ToString())
        oIniFile.Flush()
      End Using
    Catch ex As Exception
      Using oStringWriter As New StringWriter()
        oStringWriter.WriteLine("---")
        oStringWriter.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
        oStringWriter.WriteLine(ex.Message)
        oStringWriter.WriteLine(" /Eof")
        oStringWriter.Flush()
        Throw New Exception(oStringWriter.ToString(), ex)
      End Using
    End Try
  End Sub

  ''' <summary>
  ''' Bound in XAML to ApplicationCommands.Undo. DialogResult can only be set when the window was
  ''' opened with ShowDialog, otherwise WPF throws InvalidOperationException.
  ''' </summary>
  Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
    '-------------------------------------
    'Haciendo esto se obtiene el mismo resultado que el evento de click del BotonAceptar
    '-------------------------------------
    Me.DialogResult = True
    Me.Close()
  End Sub

  ''' <summary>
  ''' Always True, so the bound command is never disabled.
  ''' </summary>
  Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
    e.CanExecute = True
  End Sub

  ''' <summary>
  ''' Bound in XAML to ApplicationCommands.Redo, and it has the same ShowDialog requirement as
  ''' accept.
  ''' </summary>
  Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
    '-------------------------------------
    'Haciendo esto se obtiene el mismo resultado que el evento de click del BotonCancelar
    '-------------------------------------
    Me.DialogResult = False
    Me.Close()
  End Sub

  Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
    e.CanExecute = True
  End Sub

End Class
