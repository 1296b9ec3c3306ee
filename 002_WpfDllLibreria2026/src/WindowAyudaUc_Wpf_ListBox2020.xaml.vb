' Keeps this help window's position, size, topmost flag, state and visibility from one session to
' the next, stored in an XML-backed INI file. The stored values are read when the window
' initializes and written back when it closes, so the placement at close is what the next instance
' gets. The file name comes from the running module's name without its extension, and the section
' name comes from the class name. Both are found by reflection, so renaming the assembly or the
' class makes it read a different file or section. Reading and writing each turn any failure into
' an InvalidOperationException that carries a formatted report.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports System.Xml.Serialization

Imports System.Windows
Imports System.Globalization

Imports System.Windows.Markup

Imports Dll_Infraestructura2026.Util.Ini

Public Class WindowAyudaUc_Wpf_ListBox2020

  ' datos para el INICIO
  Private Const CADENA_WIN_LEFT As String = "Left"
#Disable Warning IDE1006 ' Estilos de nombres: los elementos que no son de campo deben comenzar con "m_".
  ''' <summary>
  ''' Key names under which each window property is stored. Reading and writing use the same keys,
  ''' so changing one leaves values saved under the old key unread.
  ''' </summary>
  Private Const CADENA_WIN_TOP As String = "Top"
  Private Const CADENA_WIN_WIDTH As String = "Width"
  Private Const CADENA_WIN_HEIGHT As String = "Height"
  Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
  Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
  Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

  ''' <summary>
  ''' Fallback bounds written on save only when the restore bounds are infinite. Reading uses its
  ''' own default of 450 for width and height instead.
  ''' </summary>
  Private Const VALOR_WIN_LEFT As Integer = 20
  Private Const VALOR_WIN_TOP As Integer = 20
  Private Const VALOR_WIN_WIDTH As Integer = 700
  Private Const VALOR_WIN_HEIGHT As Integer = 400
#Enable Warning IDE1006 ' Estilos de nombres: los elementos que no son de campo deben comenzar con "m_".

#Region "--------------------------Codigo Windows Ventana------------------------"

  ''' <summary>
  ''' Runs on Initialized, before the window is shown. The empty hook runs first, then the stored
  ''' values are applied.
  ''' </summary>
  Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
    InicializacionCamposFormulario()
    LeerDatosVentanaDeIni()
  End Sub

  ''' <summary>
  ''' Every close raises Closing, so the placement is saved whatever way the window is closed.
  ''' </summary>
  Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    GuardarDatosVentanaEnIni()
  End Sub

  ''' <summary>
  ''' Empty hook that runs before the INI read. Anything added here executes before the stored
  ''' bounds are applied.
  ''' </summary>
  Private Sub InicializacionCamposFormulario()

  End Sub

  Private Sub LeerDatosVentanaDeIni()
    Try

      ' Module.Name includes the file extension, which is stripped to form the INI base name.
      Dim NOMBRE_FICHERO_INI As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
      Dim NOMBRE_SECCION_INI As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

      Using miFicheroIni As New IniFileXml(NOMBRE_FICHERO_INI)

        ' Position is restored only when the stored Left is positive and the window does not
        ' center on its owner. A stored Left of 0 or less leaves both Left and Top unchanged, even
        ' if Top was saved.
        If miFicheroIni.GetDouble(NOMBRE_SECCION_INI, CADENA_WIN_LEFT, 0) > 0 AndAlso Not Me.WindowStartupLocation = WindowStartupLocation.CenterOwner Then
          Me.Left = miFicheroIni.GetDouble(NOMBRE_SECCION_INI, CADENA_WIN_LEFT, 0)
          Me.Top = miFicheroIni.GetDouble(NOMBRE_SECCION_INI, CADENA_WIN_TOP, 0)
        End If
        Me.Width = miFicheroIni.GetDouble(NOMBRE_SECCION_INI, CADENA_WIN_WIDTH, 450)
        Me.Height = miFicheroIni.GetDouble(NOMBRE_SECCION_INI, CADENA_WIN_HEIGHT, 450)
        Me.Topmost = miFicheroIni.GetBoolean(NOMBRE_SECCION_INI, CADENA_WIN_TOP_MOST, False)
        ' The stored integer is cast straight to WindowState, and the default 0 is Normal. A saved
        ' Minimized state is changed to Normal so the window never reopens minimized.
        Me.WindowState = CType(miFicheroIni.GetInt32(NOMBRE_SECCION_INI, CADENA_WIN_WINDOW_STATE, 0), WindowState)
        If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
        ' Visibility is assigned from the raw stored integer. With the default of 0 the window is
        ' Visible.
        Me.Visibility = miFicheroIni.GetInt32(NOMBRE_SECCION_INI, CADENA_WIN_WINDOW_VISIBILITY, 0)

      End Using

    Catch ex As Exception
      ' Builds a report with the local time, the module, class and method, and the exception type
      ' and message. It then throws that report with the original exception as the inner one, so
      ' the failure propagates out of the Initialized handler.
      Dim mensajeError As String
      Using escritorTexto As New StringWriter(CultureInfo.CurrentCulture)
        escritorTexto.WriteLine("----")
        escritorTexto.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
        escritorTexto.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
        escritorTexto.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
        escritorTexto.WriteLine("----")
        escritorTexto.WriteLine("Mensaje de error del sistema:")
        If ex Is Nothing Then
          escritorTexto.WriteLine("Problema, el valor de la excepción recibida es Null")
        Else
          If ex.GetType() Is Nothing Then
            escritorTexto.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
          Else
            escritorTexto.WriteLine("GetType: [{0}]", ex.GetType().ToString())
          End If
          escritorTexto.WriteLine("Message: [{0}]", ex.Message)
        End If
        escritorTexto.WriteLine("/ Eof")
        escritorTexto.Flush()
        mensajeError = escritorTexto.ToString()
      End Using
      Throw New InvalidOperationException(mensajeError, ex)
    End Try
  End Sub

  Private Sub GuardarDatosVentanaEnIni()
    Try

      Dim NOMBRE_FICHERO_INI As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
      Dim NOMBRE_SECCION_INI As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

      Using miFicheroIni As New IniFileXml(NOMBRE_FICHERO_INI)

        ' In the Normal state the live bounds are saved. When the window is maximized or
        ' minimized, its live bounds are not its normal placement, so RestoreBounds is used
        ' instead.
        If Me.WindowState = WindowState.Normal Then
          miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_LEFT, Me.Left)
          miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_TOP, Me.Top)
          miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_WIDTH, Me.Width)
          miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_HEIGHT, Me.Height)
        Else
          ' RestoreBounds is Rect.Empty, whose coordinates are infinite, when there is no restore
          ' rectangle. In that case the fixed values are written instead: an empty rectangle saves
          ' Left 20, Top 20, Width 700 and Height 400.
          If Double.IsInfinity(Me.RestoreBounds.Left) Then
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
          Else
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
          End If
          If Double.IsInfinity(Me.RestoreBounds.Top) Then
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_TOP, VALOR_WIN_TOP)
          Else
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_TOP, Me.RestoreBounds.Top)
          End If
          If Double.IsInfinity(Me.RestoreBounds.Width) Then
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
          Else
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
          End If
          If Double.IsInfinity(Me.RestoreBounds.Height) Then
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
          Else
            miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
          End If
        End If
        miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_TOP_MOST, Me.Topmost)
        ' State and visibility are stored as their integer enum values so the read side can cast
        ' them back.
        Dim valorEstadoVentana As Integer = CInt(Me.WindowState)
        miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_WINDOW_STATE, valorEstadoVentana)
        Dim valorVisibilidad As Integer = CInt(Me.Visibility)
        miFicheroIni.WriteValue(NOMBRE_SECCION_INI, CADENA_WIN_WINDOW_VISIBILITY, valorVisibilidad)
        miFicheroIni.Flush()
      End Using

    Catch ex As Exception

      ' Uses the same report format as the read path but names the write step. The exception
      ' thrown here escapes the Closing handler.
      Dim mensajeError As String

      Using escritorTexto As New StringWriter(CultureInfo.CurrentCulture)
        escritorTexto.WriteLine("----")
        escritorTexto.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
        escritorTexto.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
        escritorTexto.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
        escritorTexto.WriteLine("----")
        escritorTexto.WriteLine("Mensaje de error del sistema:")
        If ex Is Nothing Then
          escritorTexto.WriteLine("Problema, el valor de la excepción recibida es Null")
        Else
          If ex.GetType() Is Nothing Then
            escritorTexto.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
          Else
            escritorTexto.WriteLine("GetType: [{0}]", ex.GetType().ToString())
          End If
          escritorTexto.WriteLine("Message: [{0}]", ex.Message)
        End If
        escritorTexto.WriteLine("/ Eof")
        escritorTexto.Flush()
        mensajeError = escritorTexto.ToString()
      End Using
      Throw New InvalidOperationException(mensajeError, ex)

    End Try
  End Sub

  ''' <summary>
  ''' Close raises Closing, so closing through this button also saves the placement.
  ''' </summary>
  Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
    Me.Close()
  End Sub

#End Region 'Codigo Windows Ventana

End Class
