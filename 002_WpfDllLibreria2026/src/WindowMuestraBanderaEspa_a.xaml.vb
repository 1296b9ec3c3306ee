' This WPF window restores its own position, size, topmost flag, window state and visibility from
' an XML-backed INI store when it initializes, and saves them again when it closes. The read and
' write paths both name the store after this module's file name without extension, and both use
' the class name as the section, so the two must stay in step. Every way of closing the window
' passes through Closing and therefore saves: the close command, a right click or Close itself. A
' left-button drag moves the window, and a double click opens a fixed web page. A read or write
' failure is rethrown as an InvalidOperationException that carries a formatted text report.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Lanzar


Public Class WindowMuestraBanderaEspaña

    ' Posicion de la Ventana
    Private Const CADENA_WIN_LEFT = "Left"
    Private Const CADENA_WIN_TOP = "Top"

    ' Dimension de la ventana
    Private Const CADENA_WIN_WIDTH = "Width"
    Private Const CADENA_WIN_HEIGHT = "Height"

    ' Propiedades de la ventana
    Private Const CADENA_WIN_TOP_MOST = "TopMost"

    Private Const CADENA_WIN_WINDOW_STATE = "WindowState"
    ''' <summary>
    ''' The stored key is spelled "WindowsVisibility"; files written earlier rely on this exact
    ''' text.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY = "WindowsVisibility"

    ''' <summary>
    ''' Fallback position written only when the window is not Normal and RestoreBounds reports an
    ''' infinite coordinate.
    ''' </summary>
    Private Const VALOR_WIN_LEFT = 20
    Private Const VALOR_WIN_TOP = 20

    ''' <summary>
    ''' Fallback size for the same case. Reading uses 450 as its own default instead, so a missing
    ''' key and a saved fallback give different sizes.
    ''' </summary>
    Private Const VALOR_WIN_WIDTH = 700
    Private Const VALOR_WIN_HEIGHT = 400


    Public Sub New()

        ' Inicializa componentes
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Initialized is raised after the XAML has been applied, so the values read from the INI
    ''' override those set in markup.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) _
                                        Handles Me.Initialized

        'Inicializaniza campos del formulario
        InicializacionCamposFormulario()

        'Leemos datos del archivo de configuración INI
        LeerDatosVentanaDeIni()


    End Sub

    ''' <summary>
    ''' If saving throws, the exception leaves this handler, so the window is not closed quietly.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        'Escribimos datos del archivo de configuración INI
        GuardarDatosVentanaEnIni()


    End Sub

    Private Sub InicializacionCamposFormulario()


    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' Module.Name is the module's file name, for example "Libreria.dll", which becomes the
            ' store name "Libreria".
            Dim nombreArchivo As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' Position is restored only when the stored Left is above 0 and the window is not
            ' centred on its owner. A missing key gives 0, and a stored Left of -1200 (a monitor
            ' left of the primary one) is skipped as well, leaving the XAML placement.
            Using DatosIni = New IniFileXml(nombreArchivo)

                ' Si Left > 0 leemos los datos del archivo de configuración. Un Left < 0 es que
                ' todavia no se guardo valor de Left en archivo INI
                If DatosIni.GetDouble(nombreClase, CADENA_WIN_LEFT, 0) > 0 AndAlso WindowStartupLocation <> WindowStartupLocation.CenterOwner Then

                    ' Posicion
                    Me.Left = DatosIni.GetDouble(nombreClase, CADENA_WIN_LEFT, 0)
                    Me.Top = DatosIni.GetDouble(nombreClase, CADENA_WIN_TOP, 0)

                End If


                'Dimension
                Me.Width = DatosIni.GetDouble(nombreClase, CADENA_WIN_WIDTH, 450)
                ' Size is always applied, falling back to 450 by 450 when the keys are missing.
                Me.Height = DatosIni.GetDouble(nombreClase, CADENA_WIN_HEIGHT, 450)

                ' Propiedades de la ventana
                Me.Topmost = DatosIni.GetBoolean(nombreClase, CADENA_WIN_TOP_MOST, False)

                ' The stored integer is converted to the WindowState enum, and a saved Minimized
                ' (1) is turned into Normal so the window never opens minimized.
                Me.WindowState = DatosIni.GetInt32(nombreClase, CADENA_WIN_WINDOW_STATE, CInt(System.Windows.WindowState.Normal))
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal

                ' A stored Hidden (1) or Collapsed (2) leaves the window not visible after it
                ' starts.
                Me.Visibility = DatosIni.GetInt32(nombreClase, CADENA_WIN_WINDOW_VISIBILITY, CInt(Visibility.Visible))

            End Using

        Catch ex As Exception
            ' The report gives the local time, the module, class and method, then the exception
            ' type and message.
            Dim errorMsg As String

            Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If

                sw.WriteLine("/ Eof")
                sw.Flush()
                errorMsg = sw.ToString()

            End Using

            ' The original exception is kept as InnerException. Because this runs from
            ' Initialized, the error surfaces while the window is being created.
            Throw New InvalidOperationException(errorMsg, ex)

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreArchivo As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim nombreClase As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using DatosIni = New IniFileXml(nombreArchivo)


                ' In Normal state the live bounds are the real ones. When maximized or minimized
                ' they are not, so the size to restore is taken from RestoreBounds.
                If (Me.WindowState = System.Windows.WindowState.Normal) Then
                    DatosIni.WriteValue(nombreClase, CADENA_WIN_LEFT, Me.Left)
                    DatosIni.WriteValue(nombreClase, CADENA_WIN_TOP, Me.Top)

                    DatosIni.WriteValue(nombreClase, CADENA_WIN_WIDTH, Me.Width)
                    DatosIni.WriteValue(nombreClase, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds can be Rect.Empty, whose X and Y are positive infinity and
                    ' whose Width and Height are negative infinity, so both signs are checked
                    ' before falling back to the constants.
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_TOP, Me.RestoreBounds.Top)

                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        DatosIni.WriteValue(nombreClase, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                ' Propiedades de la ventana
                DatosIni.WriteValue(nombreClase, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' Stored as the enum's integer, for example Maximized becomes 2, to match the
                ' GetInt32 read at start-up.
                Dim winstate As Integer = CInt(Me.WindowState)
                DatosIni.WriteValue(nombreClase, CADENA_WIN_WINDOW_STATE, CInt(winstate))

                Dim WindowVisibilidad As Integer = CInt(Me.Visibility)
                DatosIni.WriteValue(nombreClase, CADENA_WIN_WINDOW_VISIBILITY, CInt(WindowVisibilidad))

                ' Flush commits the written values to the store before it is disposed.
                DatosIni.Flush()


            End Using

        Catch ex As Exception
            ' Same report format as the read path, except that the message names writing.
            Dim errorMsg As String

            Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If

                sw.WriteLine("/ Eof")
                sw.Flush()
                errorMsg = sw.ToString()

            End Using

            Throw New InvalidOperationException(errorMsg, ex)

        End Try


    End Sub

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub


    ''' <summary>
    ''' This handler is attached from the markup and has no Handles clause. Closing here goes
    ''' through MainWindow_Closing and saves the settings.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCerrarVentana()

        ' Asignamos el valor del evento
        e.Handled = True
    End Sub


    ''' <summary>
    ''' A right click anywhere on the window closes it and saves the settings, with no confirmation.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)

        AccionCerrarVentana()

        ' Asignamos el valor del evento
        e.Handled = True

    End Sub

    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' DragMove returns only after the mouse button is released, moving the window with the
        ' pointer meanwhile. It needs the left button, so other buttons do not start it.
        If e.ChangedButton = MouseButton.Left Then Me.DragMove()

        ' Asignamos el valor del evento
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Any exception from launching the link is swallowed, so a failed launch does nothing visible.
    ''' The event is still marked handled.
    ''' </summary>
    Private Sub Window_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Try
            Using objLanzar = New LanzarLinkProcessStartCqs("https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a")
                objLanzar.Execute()

            End Using

        Catch ex As Exception

        End Try

        ' Asignamos el valor del evento
        e.Handled = True

    End Sub

End Class
