' Remembers the size, position, topmost flag, state and visibility of a small notice window from
' one session to the next, and lets the user drag it with the left button and close it with a
' right click. On Initialized the values are read from a settings file named after the running
' module, in a section named after this class. On Closing they are written back under the same
' keys and encodings. A read or write failure is logged as a formatted text block and rethrown as
' InvalidOperationException. Each close path shown here calls Close, which raises Closing and so
' the save.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Log

''' <summary>
''' Interaction logic for WindowAyudaNoHaySoporteTecnico.xaml
''' </summary>
Partial Public Class WindowAyudaNoHaySoporteTecnico

    ''' <summary>
    ''' Key names shared by the read and the write; renaming one leaves the value already stored
    ''' under the old name unused.
    ''' </summary>
    Const CADENA_WIN_LEFT As String = "Left"
    Const CADENA_WIN_TOP As String = "Top"
    Const CADENA_WIN_WIDTH As String = "Width"
    Const CADENA_WIN_HEIGHT As String = "Height"
    Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback geometry of 300 by 150, passed as the default argument on read and saved on close
    ''' in place of any infinite RestoreBounds value.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 300
    Const VALOR_WIN_HEIGHT As Integer = 150

#Region "ENTRAR SALIR CONSTRUCTOR VENTANA"
    Public Sub New()

        ' Para esta llamada se requiere InitializeComponent().
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs after InitializeComponent, so the restored values override what XAML set; an exception
    ''' from the read escapes this handler.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles MyBase.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Reached from the close command, the right click and any other close, so the layout is saved
    ''' however the window ends; a save exception propagates from here.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()

    End Sub

#End Region
#Region "INIREAD INI FILE"

    Private Sub LeerDatosVentanaDeIni()

        Try
            '1. Configuracion inicio ventana desde fichero ini
            Dim strNombreFicheroIni = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim SeccionIni As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using _iIniFile_Window As IIniFile = New IniFileXml(strNombreFicheroIni)
                ' A stored Left of zero or less, or CenterScreen startup, keeps the XAML
                ' placement; Top is applied only together with Left and is not tested itself.
                If (_iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen) Then
                    Me.Left = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If
                Me.Width = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = _iIniFile_Window.GetBoolean(SeccionIni, CADENA_WIN_TOP_MOST, False)
                ' 0 is Normal, 1 Minimized and 2 Maximized; a stored 1 is turned into Normal so
                ' the window does not reopen only in the taskbar.
                Me.WindowState = CType(_iIniFile_Window.GetInt32(SeccionIni, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' 0 is Visible, 1 Hidden and 2 Collapsed; a stored value outside 0 to 255 makes
                ' CByte throw OverflowException, which lands in the catch below.
                Me.Visibility = CByte(_iIniFile_Window.GetInt32(SeccionIni, CADENA_WIN_WINDOW_VISIBILITY, 0))
            End Using
        Catch ex As Exception
            ' The report lists the local time in the "F" pattern, module > type > method of this
            ' method, a read-failure line and the exception type and message, closed by "/ Eof".
            Dim Mensaje As String
            Using writer = New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")

                If (ex Is Nothing) Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If

                writer.WriteLine("/ Eof")
                writer.Flush()
                Mensaje = writer.ToString()
            End Using
            Using Log2 = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                Log2.WriteEntryError(Mensaje, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaNoHaySoporteTecnico.xaml.vb")
            End Using
            ' The original exception is kept as InnerException, and the message carries the whole
            ' report text.
            Throw New InvalidOperationException(Mensaje, ex)
        End Try

    End Sub

#End Region
#Region "INIWrite INI FILE"

    Private Sub GuardarDatosVentanaEnIni()

        Try
            '3 guardar configuracion ventana
            Dim strNombreFicherIni = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim SeccionIni As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using _iIniFile_Window As IIniFile = New IniFileXml(strNombreFicherIni)

                ' Only in Normal state do Left, Top, Width and Height describe the normal-size
                ' window; otherwise RestoreBounds supplies that rectangle.
                If (Me.WindowState = WindowState.Normal) Then
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_LEFT, Me.Left)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP, Me.Top)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WIDTH, Me.Width)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Rect.Empty, used when no normal rectangle is known, has Left and Top at
                    ' positive infinity and Width and Height at negative infinity; each infinite
                    ' coordinate falls back to its constant, e.g. an infinite Height is saved as
                    ' 150.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP_MOST, Me.Topmost)
                ' State and visibility are stored as integers, the encoding the read casts back
                ' into enums.
                Dim valorEnEntero = CInt(Me.WindowState)
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WINDOW_STATE, valorEnEntero)
                valorEnEntero = CInt(Me.Visibility)
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WINDOW_VISIBILITY, valorEnEntero)

                _iIniFile_Window.Flush()
            End Using
        Catch ex As Exception

            Dim Mensaje As String
            Using writer = New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")

                If (ex Is Nothing) Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If

                writer.WriteLine("/ Eof")
                writer.Flush()
                Mensaje = writer.ToString()
            End Using

            Using Log2 = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                Log2.WriteEntryError(Mensaje, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaNoHaySoporteTecnico.xaml.vb")
            End Using
            Throw New InvalidOperationException(Mensaje, ex)
        End Try

    End Sub
#End Region

#Region "VENTANA CERRAR"
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' The close command is always enabled, so anything bound to it can close the window and
        ' trigger the save.
        e.CanExecute = True
    End Sub


    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

#End Region
#Region "VENTANA MOVER"
    ''' <summary>
    ''' MouseDown is raised for every button, and DragMove throws InvalidOperationException unless
    ''' the left button is down, so only a left press starts the drag.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            MyBase.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' A right click closes the window at once, and the Closing handler still saves its layout.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub
#End Region

End Class
