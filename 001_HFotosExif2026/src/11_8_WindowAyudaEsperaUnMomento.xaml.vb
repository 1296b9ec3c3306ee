Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Ini

''' <summary>
''' Lógica de interacción para WindowAyudaEsperaUnMomento.xaml
''' </summary>
Public Class WindowAyudaEsperaUnMomento


#Region "  1 - Declaracion de Constantes"

    ''' <summary>
    ''' Same key names as the help-contents window; they don't collide because the section name is
    ''' this class's name.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left" 'posicion X izquierda
    Private Const CADENA_WIN_TOP As String = "Top" 'posicion Y superior
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"

    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"

    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState" 'Estado: Maximizado, Minimizado, Normal
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility" 'Visibilidad habitual

    ''' <summary>
    ''' Defaults for missing keys and for infinite RestoreBounds parts; 460 matches the XAML Width
    ''' and Height.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20 '20 posicion x por defecto
    Private Const VALOR_WIN_TOP As Integer = 20  '20 posicion y superior defecto
    Private Const VALOR_WIN_WIDTH As Integer = 460 'ancho por defecto en pixeles
    Private Const VALOR_WIN_HEIGHT As Integer = 460 'alto por defecto en pixeles

#End Region

#Region "  2 - Constructores y ObjetoActual"

    ''' <summary>
    ''' InitializeComponent also attaches the MouseDown and MouseRightButtonDown handlers declared
    ''' in the XAML.
    ''' </summary>
    Public Sub New()

        '1 - Inicializar las propiedades
        InitializeComponent()

    End Sub

#End Region

#Region "  3 - Eventos de la ventana"

    ''' <summary>
    ''' Evento MainWindow_Initialized
    ''' Condiciones para que se produzca el evento
    ''' - Inmediatamente antes de que se muestre una ventana por primera vez
    ''' </summary>
    ''' <param name="sender">Objeto que produece el evento</param>
    ''' <param name="e">EventArgs</param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized

        '1 Inicializar campos formulario
        Me.InicializacionCamposFormulario()

        '2 Leer datos de la ventana .Ini
        Me.LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Any close, including the right-click close, passes through here, so the position the window
    ''' was dragged to is written before it goes.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        '1 Guardar datos ventana en archivo de IniFileXml
        GuardarDatosVentanaEnIni()

    End Sub


#End Region

#Region "  4 - Metodos para la Inicializacion de datos, apertura y cerrado de la ventana"

    ''' <summary>
    ''' Método para la Inicializacion datos del formulario
    ''' </summary>
    Private Sub InicializacionCamposFormulario()


    End Sub

    ''' <summary>
    ''' Método para cargar los datos de la ventana desde el fichero .ini
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        ' Failures while reading or applying settings are logged and rethrown as
        ' InvalidOperationException, wrapping the original.
        Try

            '1 - Inicializar
            Dim ZsFriendlyName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            ' The section comes from this class name and the file from the module name, so this
            ' window shares the file with the other help window in its own section.
            Dim ZsNomSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using ZoLdr_iniFile As IIniFile = New IniFileXml(ZsFriendlyName)

                '2 - Cargar los datos de la ventana
                '2 - Datos de la ventana
                If ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then

                    ' The same position rule applies: Left and Top are restored only if the stored
                    ' Left is above zero and the XAML startup location is Manual. A window dragged
                    ' to Left 0 or further left reopens at its default place.
                    If Me.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual Then
                        Me.Left = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If

                End If
                ' Size is applied on every read even though the XAML sets ResizeMode to NoResize;
                ' without saved keys it stays 460 by 460.
                Me.Width = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = ZoLdr_iniFile.GetBoolean(ZsNomSeccion, CADENA_WIN_TOP_MOST, False)

                ' State and visibility are stored as enum integers (for example Maximized 2,
                ' Hidden 1) and assigned back through implicit conversion.
                Me.WindowState = ZoLdr_iniFile.GetInt32(ZsNomSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                Me.Visibility = ZoLdr_iniFile.GetInt32(ZsNomSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)


            End Using

        Catch ex As Exception
            '1 - Generar Log de error
            Dim ZsMensajeError As String
            ' Builds the log entry: separator, local time in "F" format, module > class > method,
            ' read-stage text, exception type and message, then "/ Eof".
            Using ZoStr_Writer As IO.StringWriter = New IO.StringWriter(CultureInfo.CurrentCulture)
                ZoStr_Writer.WriteLine("----")
                ZoStr_Writer.WriteLine("{0,-16} [{1}]",
                                       "Fecha local ",
                                       Date.Now().ToString("F", CultureInfo.CurrentCulture))
                ZoStr_Writer.WriteLine("ERROR {0} > {1} > {2}",
                                       MethodBase.GetCurrentMethod.Module.Name,
                                       MethodBase.GetCurrentMethod.DeclaringType.Name,
                                       MethodBase.GetCurrentMethod.Name)
                ZoStr_Writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                ZoStr_Writer.WriteLine("----")
                ZoStr_Writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    ZoStr_Writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        ZoStr_Writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ZoStr_Writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    ZoStr_Writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                ZoStr_Writer.WriteLine("/ Eof")
                ZoStr_Writer.Flush()
                ZsMensajeError = ZoStr_Writer.ToString
            End Using

            '2 - Generar Log de error
            Using ZoLog_File As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                ' Logged to the module-named application log before rethrowing, so the record
                ' survives even if the exception is caught higher up.
                ZoLog_File.WriteEntryError(ZsMensajeError)
            End Using

            ' Callers always receive InvalidOperationException, with the cause in InnerException.
            Throw New InvalidOperationException(ZsMensajeError, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Método para guardar los datos de la ventana en el fichero .ini
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        ' Same log-and-rethrow pattern for the write and flush of settings.
        Try

            '1 - Inicializar
            Dim ZsFriendlyName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim ZsNomSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using ZoLdr_iniFile As IIniFile = New IniFileXml(ZsFriendlyName)

                '1 - Guardar los datos de la ventana, siempre que no esté maximizada o minimizada
                If WindowState = WindowState.Normal Then
                    ' In Normal state the live Left and Top are saved, and DragMove changes these,
                    ' so a drag is remembered for the next opening.
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_LEFT, Left)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP, Top)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WIDTH, Width)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_HEIGHT, Height)
                Else
                    ' Maximized or minimized windows save RestoreBounds. Rect.Empty, for a
                    ' never-shown window, has +Infinity Left and Top and -Infinity Width and
                    ' Height, and each of these is replaced by its VALOR_ default.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_LEFT, RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP, RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WIDTH, RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                    End If
                End If

                ' Saved as a boolean to match GetBoolean on read.
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP_MOST, Topmost)

                ' Converted to Integer so the read side's GetInt32 parses it; for example Normal
                ' writes 0.
                Dim ZiWindowState As Integer = WindowState
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WINDOW_STATE, ZiWindowState)

                ' Visibility is saved as its integer in the same way to match GetInt32.
                Dim ZiVisibility As Integer = Visibility
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WINDOW_VISIBILITY, ZiVisibility)


                '3 - Flush
                ZoLdr_iniFile.Flush()

            End Using

        Catch ex As Exception
            '1 - Generar Log de error
            Dim ZsMensajeError As String
            ' Same message layout as the read method, with the write-stage text.
            Using ZoStr_Writer As IO.StringWriter = New IO.StringWriter(CultureInfo.CurrentCulture)
                ZoStr_Writer.WriteLine("----")
                ZoStr_Writer.WriteLine("{0,-16} [{1}]",
                                       "Fecha local ",
                                       Date.Now().ToString("F", CultureInfo.CurrentCulture))
                ZoStr_Writer.WriteLine("ERROR {0} > {1} > {2}",
                                       MethodBase.GetCurrentMethod.Module.Name,
                                       MethodBase.GetCurrentMethod.DeclaringType.Name,
                                       MethodBase.GetCurrentMethod.Name)
                ZoStr_Writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                ZoStr_Writer.WriteLine("----")
                ZoStr_Writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    ZoStr_Writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        ZoStr_Writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ZoStr_Writer.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    ZoStr_Writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                ZoStr_Writer.WriteLine("/ Eof")
                ZoStr_Writer.Flush()
                ZsMensajeError = ZoStr_Writer.ToString
            End Using

            '2 - Generar Log de error
            Using ZoLog_File As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                ' Writes the message to the application log named after the module.
                ZoLog_File.WriteEntryError(ZsMensajeError)
            End Using

            ' Because this runs from Closing, a failed save surfaces as an exception during close.
            Throw New InvalidOperationException(ZsMensajeError, ex)

        End Try

    End Sub

#End Region

#Region "  5 - Eventos de acceso a la aplicacion"

    ''' <summary>
    ''' Evento CloseCommandBinding_Executed.
    ''' Condiciones para que se produzca el evento,
    ''' - Se ejecute el botón asociado al comando "Close"
    ''' </summary>
    ''' <param name="sender">Objeto que produce el evento</param>
    ''' <param name="e">ExecutedRoutedEventArgs</param>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        'Cerrar la ventana
        AccionCerrarVentana()

    End Sub

    ''' <summary>
    ''' Evento CloseCommandBinding_CanExecute.
    ''' Condiciones para que se produzca el evento,
    ''' - Se consulta si el comando "Close" puede ejecutarse
    ''' </summary>
    ''' <param name="sender">Objeto que produce el evento</param>
    ''' <param name="e">CanExecuteRoutedEventArgs</param>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        '1 - Activar de forma incondicional - Siempre activo el botón salir
        e.CanExecute = True

    End Sub

#End Region

#Region "  7 - Acciones sobre el XAML - Metodos"

    ''' <summary>
    ''' Método que ejecuta la acción de cerrar la ventana
    ''' </summary>
    Private Sub AccionCerrarVentana()

        'Cerrar la ventana
        Me.Close()

    End Sub

#End Region

#Region "  9 - Funciones"

    Friend ReadOnly Property ZIsClosed As Boolean = False

    ''' <summary>
    ''' With WindowStyle None there is no title bar, so pressing on the window body is how it is
    ''' moved; DragMove follows the mouse while the left button is held and expects that button to
    ''' be down.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.ChangedButton = Input.MouseButton.Left AndAlso e.ButtonState = Input.MouseButtonState.Pressed Then
            DragMove()
        End If
    End Sub

    ''' <summary>
    ''' Right-click closes the window through Close, which raises Closing and so saves its settings.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub

#End Region


End Class
