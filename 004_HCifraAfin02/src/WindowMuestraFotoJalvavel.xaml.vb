' Shows a single picture in a window and keeps its position, size, topmost flag, state and
' visibility between runs. Initialized loads the image and then applies the saved layout, before
' the window is first shown. Closing writes the layout back to the same settings file and section,
' so the read and save paths must keep matching key names. Both settings routines build a text
' report on failure, log it and rethrow it wrapped in InvalidOperationException, so the error
' escapes the Initialized or Closing handler. The window closes on a command or a right click,
' moves with a left-button drag and opens a web page on double click.
#Region " Option "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Ensamblado
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Converter

#End Region

''' <summary>
''' Keeps no fields beyond constants; everything remembered between runs is read from and written to
''' the settings file.
''' </summary>
Public Class WindowMuestraFotoJalvavel

#Region " Constantes "

    ''' <summary>
    ''' Key names inside the window's section; reading and saving share them, so renaming one leaves
    ''' values saved under the old name unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Values passed as fallbacks when reading, and written on save when a restore-bounds component
    ''' is infinite.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region

#Region " Eventos de la Ventana "

    ''' <summary>
    ''' Runs before the window is first shown, so the saved size, position and state take effect on
    ''' first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Every close goes through here, including AccionCerrarVentana; an exception from the save
    ''' escapes this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()
    End Sub

#End Region

#Region " Acciones "

    Private Sub InicializacionCamposFormulario()
        Me.AccionCargaImagen()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try

            Dim nombreFichero As String
            Dim nombreSeccion As String

            ' The file name is the running module's name without extension, and the section is the
            ' declaring class name, so each window class gets its own section;
            ' GuardarDatosVentanaEnIni derives both the same way.
            nombreFichero = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using fichero As IIniFile = New IniFileXml(nombreFichero)

                ' Position is applied only when the stored Left is above zero and the window is
                ' not set to centre on screen. Example: with no saved section the fallback 20
                ' passes, so Left and Top become 20; a saved Left of 0 or -1200 keeps the current
                ' position and also ignores the saved Top.
                If (fichero.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0) And (Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen) Then
                    Me.Left = fichero.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = fichero.GetDouble(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                Else
                    'Sin haber previamente una sección con datos coherentes, seguimos p'alante.
                End If

                ' Size is restored unconditionally; after a maximized close these are the restore
                ' bounds written on save, so leaving the maximized state returns to the earlier
                ' size.
                Me.Width = fichero.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = fichero.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = fichero.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The state is stored as the enum's integer, 0 Normal, 1 Minimized, 2 Maximized,
                ' with 0 as the fallback.
                Me.WindowState = CType(fichero.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' A window saved while minimized reopens as Normal rather than only on the
                ' taskbar.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility has Byte as its underlying type, hence the CByte step; a stored value
                ' outside 0 to 255 raises an overflow that the Catch below wraps and rethrows.
                Me.Visibility = CType(CByte(fichero.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, System.Windows.Visibility.Visible)), Visibility)
            End Using

        Catch ex As Exception
            ' Builds a multi-line report with local time, module, class and method, exception type
            ' and message; it is logged and then rethrown, so the failure is not silent.
            Dim strMsgError As String

            Using writer As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                strMsgError = writer.ToString
            End Using

            'Según el nivel de no confianza, habría que loguear y/o mandar un correo electrónico.
            Using objLog As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                objLog.WriteEntryError(strMsgError, System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName)
            End Using

            ' The original exception is kept as InnerException; because this runs from
            ' Initialized, the window fails to initialize.
            Throw New InvalidOperationException(strMsgError, ex)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim nombreFichero As String
            Dim nombreSeccion As String

            nombreFichero = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using fichero As IIniFile = New IniFileXml(nombreFichero)

                ' In Normal state the live bounds are saved; when maximized or minimized,
                ' RestoreBounds, the rectangle the window returns to in Normal state, is written
                ' instead.
                If Me.WindowState = WindowState.Normal Then
                    fichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    fichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    fichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    fichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    'Por si la ventana está muy cerca del extremo superior izquierdo
                    'y por aplicar el efecto Aero-Shake se ha quedado un valor absurdo
                    'en las posiciones.

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        ' An empty Rect reports X and Y as positive infinity and Width and Height
                        ' as negative infinity, so each component is checked on its own; an empty
                        ' RestoreBounds saves Left 20, Top 20, Width 460, Height 460.
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        fichero.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost, state and visibility are saved in every state; a saved Maximized value
                ' is what makes the next open maximize over the restored size.
                fichero.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Stored as plain integers so the reader can cast them back; Visibility values are
                ' 0 Visible, 1 Hidden, 2 Collapsed.
                Dim intValueWindowState As Integer = CType(Me.WindowState, Integer)
                fichero.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, intValueWindowState)

                Dim intValueWindowVisible As Integer = CType(Me.Visibility, Integer)
                fichero.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, intValueWindowVisible)

                fichero.Flush()
            End Using

        Catch ex As Exception
            ' Same report as on read, with text for writing; it is logged and rethrown, so a
            ' failure escapes the Closing handler.
            Dim strMsgError As String

            Using writer As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                strMsgError = writer.ToString
            End Using

            'Según el nivel de no confianza, habría que loguear y/o mandar un correo electrónico.
            Using objLog As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                objLog.WriteEntryError(strMsgError, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowMuestraFotoJalvavel.xaml.vb")
            End Using

            Throw New InvalidOperationException(strMsgError, ex)
        End Try
    End Sub

    Private Sub AccionCargaImagen()
        Dim nombreFichero As String = "2021-07-20_02-reducida.jpg"

        ' The helper turns the fixed file name into a full path; Execute must run before
        ' ValorSalidaNombreCompletoFicheroString is read.
        Using carga As New GeneradorNombreCompletoEnCarpetaRecursos2024(nombreFichero)
            carga.Execute()

            ' If the file is absent, nothing is assigned and the Image keeps whatever source it
            ' had, with no error raised.
            If System.IO.File.Exists(carga.ValorSalidaNombreCompletoFicheroString) Then
                ' The full path becomes an absolute file Uri for BitmapImage.
                Me.ImageYoElProgramadorAmpliado.Source = New System.Windows.Media.Imaging.BitmapImage(New Uri(carga.ValorSalidaNombreCompletoFicheroString))
            Else
                'El software NUNCA deberia llegar a esta situación, 
                '¡Si las cosas están bien programadas!
                '...lo dejamos caer, para que venga Dios y lo vea...
            End If
        End Using
    End Sub

    Private Sub AccionCerrarVentana()
        ' Goes through the normal close, so MainWindow_Closing still saves the layout.
        Me.Close()
    End Sub

#End Region

#Region " Eventos Varios "

    ''' <summary>
    ''' No Handles clause, so this runs only where the command binding is attached to it by name;
    ''' Handled marks the command as dealt with.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A right-button press anywhere closes the window; Handled keeps parent elements from also
    ''' acting on the press.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Para que la ventana sea movible, después de haberle quitado
    ''' la barra "normal" de Windows.
    ''' </summary>
    Private Sub Window_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove requires the left button to be down, so it is called only then; Handled is set
        ' for any button.
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            Me.DragMove()
        End If
        e.Handled = True
    End Sub

    Private Sub Window_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Try
            ' Opens a fixed web address through the command object; a logical failure is reported
            ' in ResultadoOperacion and only logged, not shown to the user.
            Using navegador As InternetProcessStartUrlCommnad = New InternetProcessStartUrlCommnad
                navegador.Execute("www.autor-del-programa.example")

                If navegador.ResultadoOperacion.IsValid Then
                    'Está todo OK, "no hay nada que loguear".
                Else

                    'Se ha producido un error lógico al llamar 
                    'al proceso de visualización de la ayuda.
                    'Lo asentamos en el Log de la aplicación y no molestamos ...
                    Using objLog As LogAplicacion2020 = New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                        objLog.WriteEntryError(navegador.ResultadoOperacion.ErrorContent.ToString, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowMuestraFotoJalvavel.xaml.vb")
                    End Using
                End If
            End Using
        Catch ex As Exception
            'No se hace absolutamente nada, pues el error de llamada se habrá 
            'cofigurado en el log de la aplicación y no se molesta.
        End Try

        ' Marked handled whether or not the page opened; any exception from the command or the log
        ' was already swallowed above, so a double click never raises.
        e.Handled = True
    End Sub

#End Region

End Class
