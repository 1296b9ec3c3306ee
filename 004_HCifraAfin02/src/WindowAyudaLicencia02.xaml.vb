' Keeps this help window's size, position, topmost flag, state, visibility and document zoom from
' one session to the next, and opens the hyperlinks it shows. On Initialized the values are read
' from a settings file named after the running module, in a section named after this class. On
' Closing the current values are written back under the same keys, so reading and writing must
' keep the same key constants and value encodings. A failure in either step is logged as a
' formatted text block and rethrown as InvalidOperationException. Clicking a hyperlink hands its
' absolute address to a command object, and the failure is only logged if that command reports
' one.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Log

''' <summary>
''' Interaction logic for WindowAyudaLicencia02.xaml
''' </summary>
Partial Public Class WindowAyudaLicencia02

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
    Const CADENA_WIN_WINDOW_TAMAÑOFUENTE As String = "SliderFontSize"

    ''' <summary>
    ''' Fallback geometry, passed as the default argument on read and saved on close in place of any
    ''' infinite RestoreBounds value.
    ''' </summary>
    Const VALOR_WIN_LEFT As Integer = 20
    Const VALOR_WIN_TOP As Integer = 20
    Const VALOR_WIN_WIDTH As Integer = 460
    Const VALOR_WIN_HEIGHT As Integer = 460

#Region "ENTRAR SALIR CONSTRUCTOR VENTANA"
    Public Sub New()

        ' Para esta llamada se requiere InitializeComponent().
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Initialized fires after InitializeComponent has built the XAML tree, so ElDocumentoMostrado
    ''' already exists when its Zoom is restored; an exception from the read escapes this handler.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles MyBase.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' The save runs before the window closes, whatever started the close; an exception from it
    ''' propagates out of this handler.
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
                ' A stored Left of zero or less, or a CenterScreen startup location, keeps the
                ' placement set in XAML; Top is applied only together with Left and is not tested
                ' itself.
                If (_iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen) Then
                    Me.Left = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If
                Me.Width = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = _iIniFile_Window.GetBoolean(SeccionIni, CADENA_WIN_TOP_MOST, False)
                ' The integer maps to WindowState as 0 Normal, 1 Minimized, 2 Maximized, the same
                ' values the save writes with CInt.
                Me.WindowState = CType(_iIniFile_Window.GetInt32(SeccionIni, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                ' Reopening minimized would leave the window only in the taskbar, so a stored 1
                ' comes back as Normal.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' The integer maps to Visibility as 0 Visible, 1 Hidden, 2 Collapsed; a stored
                ' value outside 0 to 255 makes CByte throw OverflowException, which lands in the
                ' catch below.
                Me.Visibility = CByte(_iIniFile_Window.GetInt32(SeccionIni, CADENA_WIN_WINDOW_VISIBILITY, 0))

                ' The stored zoom is applied to the reader, and 100 is used when the file has no
                ' entry yet.
                ElDocumentoMostrado.Zoom = _iIniFile_Window.GetDouble(SeccionIni, CADENA_WIN_WINDOW_TAMAÑOFUENTE, 100)
            End Using
        Catch ex As Exception
            ' The report holds separators, the local time in the full "F" pattern, module > type >
            ' method (GetCurrentMethod still names this method inside the catch), a read-failure
            ' line, then the exception type and message, closed by "/ Eof".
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
                Log2.WriteEntryError(Mensaje, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia02.xaml.vb")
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
                ' window; when maximized or minimized, RestoreBounds supplies that rectangle
                ' instead, so the next Normal opening gets the earlier size.
                If (Me.WindowState = WindowState.Normal) Then
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_LEFT, Me.Left)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP, Me.Top)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WIDTH, Me.Width)
                    _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when no normal rectangle is known, and
                    ' Rect.Empty has Left and Top at positive infinity and Width and Height at
                    ' negative infinity, so both tests are needed; each infinite coordinate is
                    ' replaced by its constant, e.g. an infinite Width is saved as 460.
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
                ' Topmost is stored as a Boolean, and state and visibility as their integer
                ' values, the encodings the read turns back into enums.
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim valorEnEntero = CInt(Me.WindowState)
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WINDOW_STATE, valorEnEntero)
                valorEnEntero = CInt(Me.Visibility)
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WINDOW_VISIBILITY, valorEnEntero)

                ' Math.Round without a mode rounds halves to even, e.g. a zoom of 112.5 is saved
                ' as 112 and 113.5 as 114; the read takes it back as a double.
                Dim intSliderFontSize = CInt(Math.Round(ElDocumentoMostrado.Zoom, 0))
                _iIniFile_Window.WriteValue(SeccionIni, CADENA_WIN_WINDOW_TAMAÑOFUENTE, intSliderFontSize)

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
                Log2.WriteEntryError(Mensaje, "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia02.xaml.vb")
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
        ' The close command is always enabled, so any source bound to it can close the window,
        ' which in turn runs the save in MainWindow_Closing.
        e.CanExecute = True
    End Sub


    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub
#End Region

#Region "MANEJAR EL CLICK DEL RATON DERECHO EN EL HIPERLINK"

    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    ''' <summary>
    ''' sender must be a Hyperlink: CType throws InvalidCastException for any other type and gives
    ''' Nothing only when sender itself is Nothing.
    ''' </summary>
    Private Sub ExecuteHypeLink(sender As Object)

        Dim oHyperlink As Hyperlink = CType(sender, System.Windows.Documents.Hyperlink)
        If Not oHyperlink Is Nothing Then
            Dim oInternetLink As Uri

            ' NavigateUri must be set and absolute, because AbsoluteUri throws
            ' InvalidOperationException on a relative Uri; the resulting string is parsed into a
            ' new Uri.
            oInternetLink = New Uri(DirectCast(oHyperlink, Hyperlink).NavigateUri.AbsoluteUri)

            ' The command object receives the absolute address as a string; afterwards
            ' ResultadoOperacion tells whether it succeeded, and the object is disposed when the
            ' block ends.
            Using oListadoDir As New InternetProcessStartUrlCommnad
                oListadoDir.Execute(oInternetLink.AbsoluteUri)

                ' A failed result is only written to the log with its ErrorContent; nothing is
                ' shown to the user and no exception is raised.
                If (oListadoDir.ResultadoOperacion.IsValid = False) Then
                    Using Log2 = New LogAplicacion2020(MethodBase.GetCurrentMethod().Module.Name)
                        Log2.WriteEntryError((oListadoDir.ResultadoOperacion.ErrorContent).ToString(), "D:\NET\Definitivos2026\H_CifraAfin2026\03_Vistas_Layer\03_92_MenuAyudaVerde_ParaCopiarseEnGUI2024\WindowAyudaLicencia02.xaml.vb")
                    End Using
                    Exit Sub
                End If
            End Using
        Else
            CType(sender, Documents.Hyperlink).IsEnabled = False
            Exit Sub
        End If

    End Sub
#End Region

End Class
