Option Explicit On
Option Strict On
Option Infer Off
Imports System.IO
Imports System.Reflection
Imports System.Globalization
Imports System.ComponentModel
Imports System.Windows
''' <summary>
''' Cuadro de dialogo para introducir el valor del exif de la
''' foto que se está editando
''' </summary>
Partial Public Class WindowTextBoxUnaLineaDialog

    'Información para la persistencia de las propiedades de la ventana 
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

    ''' <summary>
    ''' Evento durante la inicializacion
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()

        Call LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Evento cuando la ventana se esta cerrando
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub

    ''' <summary>
    ''' Inicializacion de los controles del formulario
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Se leen los datos del directorio IniFiles situado
    ''' '/user/datos_usuario/h-fotosexif2026'
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        Try
            Dim miNombreArchivoInitXML As String
            ' The settings file name is the running module's file name without its extension, so a
            ' module named App.dll reads and writes the file App, and every window in that module
            ' shares one file.
            miNombreArchivoInitXML = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)

            Dim miNombreClaseInitXML As String
            ' The section is the class name, WindowTextBoxUnaLineaDialog, so each window keeps its
            ' own keys inside the shared file, and the read and write methods must build the same
            ' two names to round-trip.
            miNombreClaseInitXML = MethodInfo.GetCurrentMethod().DeclaringType.Name

            ' Using disposes the settings object when the block ends, including when a Get call
            ' throws.
            Using iniFileParamApp As Dll_Infraestructura2026.Util.Ini.IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(miNombreArchivoInitXML)

                Dim Is_Window_Left_Ok As Boolean
                ' Position is restored only when the saved Left is greater than 0 and the window
                ' is not set to CenterScreen; a saved Left of 0 or -300 (a monitor to the left) is
                ' skipped and the CenterOwner placement from the XAML stays.
                Is_Window_Left_Ok = (
                    iniFileParamApp.GetDouble(miNombreClaseInitXML, CADENA_WIN_LEFT, 0) > 0 AndAlso
                    Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen
                )
                If Is_Window_Left_Ok Then
                    Me.Left = iniFileParamApp.GetDouble(miNombreClaseInitXML, CADENA_WIN_LEFT, 0)
                    ' Top is applied only together with Left, so a valid saved Top is ignored
                    ' whenever Left fails the check.
                    Me.Top = iniFileParamApp.GetDouble(miNombreClaseInitXML, CADENA_WIN_TOP, 0)
                End If
                ' These saved sizes replace the 500 by 110 set in the XAML, because Initialized
                ' fires after the XAML properties are applied.
                Me.Width = iniFileParamApp.GetDouble(miNombreClaseInitXML, CADENA_WIN_WIDTH, Me.Width)
                Me.Height = iniFileParamApp.GetDouble(miNombreClaseInitXML, CADENA_WIN_HEIGHT, Me.Height)
                Me.Topmost = iniFileParamApp.GetBoolean(miNombreClaseInitXML, CADENA_WIN_TOP_MOST, False)
                ' The stored integer maps onto WindowState as 0 Normal, 1 Minimized, 2 Maximized,
                ' so the fallback 0 opens the window normal.
                Me.WindowState = CType(iniFileParamApp.GetInt32(miNombreClaseInitXML, CADENA_WIN_WINDOW_STATE, 0), System.Windows.WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility has a Byte underlying type, so the Int32 is narrowed first; a stored
                ' value above 255 raises an overflow that the Catch turns into the
                ' InvalidOperationException, while 0 gives Visible, 1 Hidden and 2 Collapsed.
                Me.Visibility = CType(CType(iniFileParamApp.GetInt32(miNombreClaseInitXML, CADENA_WIN_WINDOW_VISIBILITY, 0), Byte), System.Windows.Visibility)
            End Using
        Catch ex As Exception
            ' The error text is assembled in memory and rethrown with the original exception as
            ' inner, so a read failure escapes the Initialized handler and stops the window from
            ' opening.
            Dim miSb As String
            Using miStrWrt As New StringWriter(CultureInfo.CurrentCulture)
                'escribiendo un texto en la instancia writer
                miStrWrt.WriteLine("----")
                ' The F pattern gives the full long date and time in the current culture, matching
                ' the culture given to the writer.
                miStrWrt.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod inside the Catch still reports this method, so the text names
                ' module, class and LeerDatosVentanaDeIni.
                miStrWrt.WriteLine(
                    "ERROR {0} > {1} > {2}",
                    MethodInfo.GetCurrentMethod().Module.Name,
                    MethodInfo.GetCurrentMethod().DeclaringType.Name,
                    MethodInfo.GetCurrentMethod().Name
                )
                miStrWrt.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                miStrWrt.WriteLine("----")
                miStrWrt.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    miStrWrt.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    '---- Returns the Type of the current instance
                    If ex.[GetType]() Is Nothing Then
                        miStrWrt.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        miStrWrt.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If
                    miStrWrt.WriteLine("Message: [{0}]", ex.Message)
                End If
                miStrWrt.WriteLine("/ Eof")
                miStrWrt.Flush()
                miSb = miStrWrt.ToString()
            End Using
            Throw New InvalidOperationException(miSb, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Se graban los datos para el mantenimiento del tamaño
    ''' y posición de la ventana
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            Dim miNombreArchivoInitXML As String
            miNombreArchivoInitXML = Path.GetFileNameWithoutExtension(MethodInfo.GetCurrentMethod().Module.Name)

            Dim miNombreClaseInitXML As String
            miNombreClaseInitXML = MethodInfo.GetCurrentMethod().DeclaringType.Name

            Using iniFileParamApp As Dll_Infraestructura2026.Util.Ini.IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(miNombreArchivoInitXML)
                ' In Normal state the live Left, Top, Width and Height are the real bounds; when
                ' maximized or minimized those values do not describe the normal window, so
                ' RestoreBounds is used instead.
                If Me.WindowState = WindowState.Normal Then
                    '--esta en su estado normal
                    iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_LEFT, Me.Left)
                    iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_TOP, Me.Top)
                    iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_WIDTH, Me.Width)
                    iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    '--la pantalla no esta en modo Normal durante el cierre
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost, state and visibility are written in every branch, so a window closed
                ' maximized reopens maximized with its normal bounds already saved for restoring.
                iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim valor_ventana As Integer
                ' Enums are stored as Integer so LeerDatosVentanaDeIni can read them back with
                ' GetInt32 and cast them.
                valor_ventana = CType(Me.WindowState, Integer)
                iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_WINDOW_STATE, valor_ventana)
                ' A window closed while hidden stores Hidden, and the next read applies it, so it
                ' opens hidden.
                valor_ventana = CType(Me.Visibility, Integer)
                iniFileParamApp.WriteValue(miNombreClaseInitXML, CADENA_WIN_WINDOW_VISIBILITY, valor_ventana)
                ' Flush is called before Using disposes the object, so the values written above
                ' are pushed out while it is still open.
                iniFileParamApp.Flush()
            End Using
        Catch ex As Exception
            ' Same error text as the read path, with the write wording; the exception propagates
            ' out of the Closing handler.
            Dim miSb As String
            Using miStrWrt As New StringWriter(CultureInfo.CurrentCulture)
                'escribiendo un texto en la instancia writer
                miStrWrt.WriteLine("----")
                miStrWrt.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                miStrWrt.WriteLine(
                    "ERROR {0} > {1} > {2}",
                    MethodInfo.GetCurrentMethod().Module.Name,
                    MethodInfo.GetCurrentMethod().DeclaringType.Name,
                    MethodInfo.GetCurrentMethod().Name
                )
                miStrWrt.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                miStrWrt.WriteLine("----")
                miStrWrt.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    miStrWrt.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    '---- Returns the Type of the current instance
                    If ex.[GetType]() Is Nothing Then
                        miStrWrt.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        miStrWrt.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If
                    miStrWrt.WriteLine("Message: [{0}]", ex.Message)
                End If
                miStrWrt.WriteLine("/ Eof")
                miStrWrt.Flush()
                miSb = miStrWrt.ToString()
            End Using
            Throw New InvalidOperationException(miSb, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Evento de aceptar el valor introducido y cerrar esta ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BotonAceptarCmd_Executed(
            sender As Object,
            e As System.Windows.Input.ExecutedRoutedEventArgs
        )

        'Cerrando la ventana con exito

        DialogResult = True
        ' DialogResult True is what ShowDialog returns to the opener; setting it on a window
        ' opened with Show throws InvalidOperationException.
        Me.Close()
        ' Marking the command handled stops it routing to bindings higher in the tree.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Evento de cancelar editar el exif y cerrar esta ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BotonCancelarCmd_Executed(
            sender As Object,
            e As System.Windows.Input.ExecutedRoutedEventArgs
        )

        'Cerrando la ventana con una cancelación
        'No se usaran los datos introducidos por el usuario

        DialogResult = False
        ' False makes ShowDialog return False, so the opener can ignore ZText.
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' ApplicationCommands.Find serves as the accept command, so this check enables or disables
    ''' both the Aceptar button and the Archivo menu item that use it.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(
        sender As Object,
        e As System.Windows.Input.CanExecuteRoutedEventArgs
        )

        'si el textbox tiene algo escrito
        e.CanExecute = Not String.IsNullOrWhiteSpace(Me.ControlPrincipalTextBox.ZText)
        ' WPF requeries this on focus and input changes; text of only spaces, empty text or
        ' Nothing keeps Accept disabled.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Programación del elemento de menú AYUDA>>CONTENIDO
    ''' </summary>
    ''' <param name="sender">Objeto que produce el evento</param>
    ''' <param name="e">Argumentos</param>
    Private Sub MenuAyudaContenidosCmd_Executed(
            sender As Object,
            e As System.Windows.Input.ExecutedRoutedEventArgs
        )

        ' The class name becomes the caption of the help box.
        Dim miNombreClaseInits As String = MethodInfo.GetCurrentMethod().DeclaringType.Name
        Dim miSb As String
        Using miStrWrt As New StringWriter(CultureInfo.CurrentCulture)
            'escribiendo un texto en la instancia writer
            miStrWrt.WriteLine("----")
            miStrWrt.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
            miStrWrt.WriteLine("Ventana de dialogo")
            miStrWrt.WriteLine("Completa los datos que se piden y pulsa")
            miStrWrt.WriteLine("[Aceptar] para tratar los datos")
            miStrWrt.WriteLine("[Cancelar] para rechazar los datos introducidos")
            'para terminar
            miStrWrt.WriteLine("/ Eof")
            miStrWrt.Flush()
            miSb = miStrWrt.ToString()
        End Using

        ' The button result is not used; the box only informs.
        ShowMessageBox(miSb, miNombreClaseInits)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' MsgBox para la presentación de mensajes
    ''' </summary>
    ''' <param name="paramMensaje">Mensaje que muestra la MsgBox</param>
    ''' <param name="paramCaption">Titulo de la ventana a mostrar</param>
    ''' <returns>Botón pulsado por el usuario</returns>
    Private Shared Function ShowMessageBox(
            paramMensaje As String,
            paramCaption As String
        ) As MessageBoxResult

        ' Only OK is offered with an information icon, so the box cannot change the dialog's
        ' outcome.
        Dim button As MessageBoxButton
        button = MessageBoxButton.OK

        Dim icon As MessageBoxImage
        icon = MessageBoxImage.Information

        Dim resultadoUsuario As MessageBoxResult
        resultadoUsuario = MessageBoxResult.No

        Dim paramMsgBoxOptions As MessageBoxOptions
        ' No owner window is passed, and DefaultDesktopOnly shows the box on the active desktop
        ' rather than tied to this dialog.
        paramMsgBoxOptions = MessageBoxOptions.DefaultDesktopOnly

        resultadoUsuario = MessageBox.Show(
            paramMensaje,
            paramCaption,
            button,
            icon,
            resultadoUsuario,
            paramMsgBoxOptions
        )

        ' Assigning to the function name sets its return value.
        ShowMessageBox = resultadoUsuario
    End Function

    ''' <summary>
    ''' No copy of the text is kept in the window; every get and set goes straight to
    ''' ControlPrincipalTextBox, so the opener can set the initial value and read the accepted one.
    ''' </summary>
    Public Property ZText As String
        Set(value As String)
            Me.ControlPrincipalTextBox.ZText = value
        End Set
        Get
            ZText = Me.ControlPrincipalTextBox.ZText
        End Get
    End Property

    ''' <summary>
    ''' Clearing is delegated to the text control, which also makes Accept disabled on the next
    ''' requery.
    ''' </summary>
    Public Sub ZClear()
        Me.ControlPrincipalTextBox.ZClear()
    End Sub

End Class
'Eof windowtextboxunalineadialog.xaml.vb
