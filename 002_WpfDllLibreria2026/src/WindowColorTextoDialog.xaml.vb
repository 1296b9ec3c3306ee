' A WPF dialog that lets the user pick a background color and a text color for a sample TextBox,
' using two color-picker controls. It also remembers its own position, size, topmost flag, state
' and visibility between runs. When the window is initialized, those settings are read from an XML
' INI file named after the running module, in a section named after this class. On Closing they
' are written back. Each picker's ZValueChanged event repaints the sample. The public Z properties
' let a caller seed both colors before showing the dialog and read the chosen brushes and hex
' strings afterwards. Failures while loading or saving settings are rethrown as
' InvalidOperationException carrying a formatted report.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Dll_Infraestructura2026
Public Class WindowColorTextoDialog

#Region "Valores de configuracion de la ventana"

    ''' <summary>
    ''' Key names inside the class's INI section; the read and save paths must use identical
    ''' strings, including 'WindowsVisibility' for the visibility key.
    ''' </summary>
    Private Const CADENA_WIN_LEFT = "Left"
    Private Const CADENA_WIN_TOP = "Top"
    Private Const CADENA_WIN_WIDTH = "Width"
    Private Const CADENA_WIN_HEIGHT = "Height"
    Private Const CADENA_WIN_TOP_MOST = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY = "WindowsVisibility"
    ''' <summary>
    ''' Fallback bounds written on save when RestoreBounds holds an infinite value; they differ from
    ''' the 450 by 450 defaults used on read when a size key is missing.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

#End Region

#Region "Procedimientos de ventana y Botones"

    Public Sub New()

        ' Llamada necesaria al diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Runs once after InitializeComponent: form field setup first, then the saved window settings
    ''' are applied over the XAML values.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Every close raises Closing, including one caused by setting DialogResult, so the layout is
    ''' saved each time; an exception from the save leaves this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Me.GuardarDatosVentanaEnIni()

    End Sub

    ''' <summary>
    ''' Contains no steps; anything added here runs before the saved window settings are applied.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub


    Private Sub LeerDatosVentanaDeIni()

        Try

            ' Cree un archivo INI maestro predeterminado separado de los archivos específicos del usuario. 
            Dim paramIniFile = System.IO.Path.GetFileNameWithoutExtension(
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name)

            ' File name is the module name without extension and section is this class's name,
            ' matching exactly what GuardarDatosVentanaEnIni writes.
            Dim paramNombreClase = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' Declaraciones de nombres

            ' Seleccione el archivo que ya ha creado y que se encuentra en la misma carpeta de aplicación. 
            Using paramIniEscritura As New Dll_Infraestructura2026.Util.Ini.IniFileXml(paramIniFile)

                ' Obtenemos el tamaño de la ventana en el archivo
                If (paramIniEscritura.GetDouble(paramNombreClase, CADENA_WIN_LEFT, 0.0) > 0) Then

                    ' Position is restored only when the stored Left is greater than zero; a
                    ' missing key returns 0.0 and keeps the startup position, and a window
                    ' centered on its owner ignores stored positions. Top is not tested, so a
                    ' stored Left of 100 with Top 0 places the window at 100, 0.
                    If (Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner) Then

                        Me.Left =
                            paramIniEscritura.GetDouble(paramNombreClase, CADENA_WIN_LEFT, 0.0)

                        Me.Top =
                            paramIniEscritura.GetDouble(paramNombreClase, CADENA_WIN_TOP, 0.0)

                    End If

                End If

                ' Establece los valores para el Ancho y el Alto.
                Me.Width =
                    paramIniEscritura.GetDouble(paramNombreClase, CADENA_WIN_WIDTH, 450.0)

                ' Width and Height fall back to 450 when their keys are missing, whether or not a
                ' position was restored.
                Me.Height =
                    paramIniEscritura.GetDouble(paramNombreClase, CADENA_WIN_HEIGHT, 450.0)

                ' Topmost defaults to False. The state and visibility integers below are cast back
                ' to their enums: a missing key gives 0, which is WindowState.Normal and
                ' Visibility.Visible, and a saved 2 restores Maximized or Collapsed.
                Me.Topmost =
                    paramIniEscritura.GetBoolean(paramNombreClase, CADENA_WIN_TOP_MOST, False)

                ' Establece el estado de la ventana en Normal, Mínimo o Maximizado.
                Me.WindowState =
                    CType(paramIniEscritura.GetInt32(paramNombreClase, CADENA_WIN_WINDOW_STATE, 0), WindowState)

                ' Esta estableciendo el estado de visibilidad.
                Me.Visibility =
                    (CType(paramIniEscritura.GetInt32(paramNombreClase, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility))

            End Using

        Catch ex As Exception

            ' Builds a multi-line report with the local date in the 'F' pattern, 'Module > Class >
            ' Method', the failing phase, the exception type and its message, ending with a '/
            ' Eof' line.
            Dim paramMensaje As String

            ' The current culture drives the full date pattern written in the report.
            Using paramSW As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture())
                paramSW.WriteLine("----")
                paramSW.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))
                ' GetCurrentMethod inside the Catch still names this method, so the report points
                ' at the INI read.
                paramSW.WriteLine("ERROR {0} > {1} > {2}",
                                  System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                  System.Reflection.MethodBase.GetCurrentMethod().Name)
                paramSW.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                paramSW.WriteLine("----")
                paramSW.WriteLine("Mensaje de error del sistema:")

                If (ex Is Nothing) Then

                    paramSW.WriteLine("Problema, el valor de la excepción recibida es Null")

                Else

                    If (ex.GetType() Is Nothing) Then

                        paramSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")

                    Else

                        paramSW.WriteLine("GetType: [{0}]", ex.GetType().ToString())

                    End If

                    paramSW.WriteLine("Message: [{0}]", ex.Message)

                End If

                paramSW.WriteLine("/ Eof")

                paramSW.Flush()

                paramMensaje = paramSW.ToString()

            End Using

            ' The caught exception becomes InnerException, so its own stack trace is kept beside
            ' the report used as Message.
            Throw New InvalidOperationException(paramMensaje, ex)

        End Try

    End Sub


    Private Sub GuardarDatosVentanaEnIni()

        Try

            ' Cree un archivo INI maestro predeterminado separado de los archivos específicos del usuario. 
            Dim paramIniFile = System.IO.Path.GetFileNameWithoutExtension(
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name)

            ' Same file and section as LeerDatosVentanaDeIni, so the next load finds exactly these
            ' entries.
            Dim paramNombreClase = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' Declaraciones de nombres

            ' Seleccione el archivo que ya ha creado y que se encuentra en la misma carpeta de aplicación. 
            Using paramIniEscritura As New Dll_Infraestructura2026.Util.Ini.IniFileXml(paramIniFile)

                ' Estamos almacenando la posición y el tamaño de la ventana. El estado 
                ' de la ventana se almacena para que podamos oreste la ventana a su 
                ' capacidad máxima o mínima, que es la forma en que el usuario la cerró. 
                If (Me.WindowState = WindowState.Normal) Then

                    ' In the Normal state the live Left, Top, Width and Height are the bounds to
                    ' restore next time.
                    paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_LEFT, Me.Left)
                    paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_TOP, Me.Top)
                    paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_WIDTH, Me.Width)
                    paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_HEIGHT, Me.Height)

                Else
                    'Solución para controlar el valor de infinito.
                    'https://stackoverflow.com/a/29976978

                    ' Use la propiedad RestoreBounds, que devuelve el tamaño de la ventana antes de que se 
                    ' cerrara. Esto ayuda a devolver la ventana al tamaño en el que se encontraba. 
                    If Double.IsPositiveInfinity(RestoreBounds.Left) _
                        OrElse Double.IsNegativeInfinity(RestoreBounds.Left) Then

                        ' When minimized or maximized, the live bounds are not the normal-size
                        ' ones, so RestoreBounds is used. An empty Rect reports infinite
                        ' coordinates and sizes, and each infinite value is replaced by its own
                        ' fallback: an infinite Left is saved as 20, an infinite Width as 700.
                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_LEFT, VALOR_WIN_LEFT)

                    Else

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_LEFT, RestoreBounds.Left)

                    End If

                    If Double.IsPositiveInfinity(RestoreBounds.Top) _
                        OrElse Double.IsNegativeInfinity(RestoreBounds.Top) Then

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_TOP, VALOR_WIN_TOP)

                    Else

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_TOP, RestoreBounds.Top)

                    End If

                    If Double.IsPositiveInfinity(RestoreBounds.Width) _
                        OrElse Double.IsNegativeInfinity(RestoreBounds.Width) Then

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)

                    Else

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_WIDTH, RestoreBounds.Width)

                    End If

                    If Double.IsPositiveInfinity(RestoreBounds.Height) _
                        OrElse Double.IsNegativeInfinity(RestoreBounds.Height) Then

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                    Else

                        paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_HEIGHT, RestoreBounds.Height)

                    End If

                End If

                'Indica que la Ventana debe permanecer en primer plano.
                paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_TOP_MOST, Me.Topmost)

                'Cogemos el Estado de la Ventana para saber como esta la ventana si Normal, Minimizada o Maximizada.
                Dim paramWindowState As Integer = Me.WindowState
                ' The enum is stored as its integer (Normal 0, Minimized 1, Maximized 2), which
                ' the read path casts back. A window closed maximized therefore reopens maximized,
                ' with the saved restore bounds as its normal size.
                paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_WINDOW_STATE, paramWindowState)

                'Cogemos el valor de la Visibilidad
                Dim paramVisible As Integer = Me.Visibility
                ' Visibility is stored the same way (Visible 0, Hidden 1, Collapsed 2), and
                ' whatever value the window has at closing is reapplied on the next load.
                paramIniEscritura.WriteValue(paramNombreClase, CADENA_WIN_WINDOW_VISIBILITY, paramVisible)

                ' Explicit Flush on the INI object before the Using disposes it; the read path
                ' makes no such call.
                paramIniEscritura.Flush()

            End Using

        Catch ex As Exception

            ' Same report layout as the read path, labelled as a write failure and wrapped the
            ' same way.
            Dim paramMensaje As String

            Using paramSW As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture())
                paramSW.WriteLine("----")
                paramSW.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))
                paramSW.WriteLine("ERROR {0} > {1} > {2}",
                                  System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                  System.Reflection.MethodBase.GetCurrentMethod().Name)
                paramSW.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                paramSW.WriteLine("----")
                paramSW.WriteLine("Mensaje de error del sistema:")

                If (ex Is Nothing) Then

                    paramSW.WriteLine("Problema, el valor de la excepción recibida es Null")

                Else

                    If (ex.GetType() Is Nothing) Then

                        paramSW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")

                    Else

                        paramSW.WriteLine("GetType: [{0}]", ex.GetType().ToString())

                    End If

                    paramSW.WriteLine("Message: [{0}]", ex.Message)

                End If

                paramSW.WriteLine("/ Eof")

                paramSW.Flush()

                paramMensaje = paramSW.ToString()

            End Using

            Throw New InvalidOperationException(paramMensaje, ex)

        End Try

    End Sub


    Private Sub ButtonAceptar_Click(sender As Object, e As RoutedEventArgs)

        ' Setting DialogResult on a window opened with ShowDialog closes it and returns True to
        ' the caller, which also raises Closing and saves the layout.
        Me.DialogResult = True
        Me.Hide()

    End Sub


    Private Sub ButtonCancelar_Click(sender As Object, e As RoutedEventArgs)

        ' Same as accept, except ShowDialog returns False; the colors chosen so far stay readable
        ' through the Z properties either way.
        Me.DialogResult = False
        Me.Hide()

    End Sub

#End Region

#Region "Procedimientos Menú Ayuda "

    Private Sub MenuAyudaAyuda_Click(sender As Object, e As RoutedEventArgs)

        ' Shows a fixed informational message box with a single OK button; the text includes the
        ' '/Eof' marker line written into it.
        Dim paramCaption As String = "Ayuda"
        Dim paramMensaje As String

        Using paramSW As IO.StringWriter = New IO.StringWriter()

            paramSW.WriteLine("Esta pantalla de dialogo permite cambiar")
            paramSW.WriteLine("los colores de fondo y del texto de un control TextBox.")
            paramSW.WriteLine("/Eof")
            paramSW.Flush()

            paramMensaje = paramSW.ToString()

        End Using

        Dim paramButtons = MessageBoxButton.OK
        Dim paramIcon = MessageBoxImage.Information
        Dim paramDefault = MessageBoxResult.OK
        Dim paramRightAlign = MessageBoxOptions.None

        MessageBox.Show(paramMensaje, paramCaption, paramButtons, paramIcon, paramDefault, paramRightAlign)

    End Sub

    Private Sub ButtonValoresPorDefecto_Click(sender As Object, e As RoutedEventArgs)

        Dim paramNuevoColorBackgroundPorDefecto As SolidColorBrush = New SolidColorBrush()
        ' Resets to an opaque white background and opaque black text. SolidColorBrush.ToString
        ' gives the '#AARRGGBB' form, so the background picker receives '#FFFFFFFF' and the text
        ' picker '#FF000000'.
        paramNuevoColorBackgroundPorDefecto.Color = Color.FromArgb(255, 255, 255, 255)
        Me.TextBoxMuestraResultado.Background = paramNuevoColorBackgroundPorDefecto
        ControlEligeColorFondo.ZValorHexadecimalRGB = paramNuevoColorBackgroundPorDefecto.ToString

        Dim paramNuevoColorForegroundPorDefecto As SolidColorBrush = New SolidColorBrush()
        paramNuevoColorForegroundPorDefecto.Color = Color.FromArgb(255, 0, 0, 0)
        Me.TextBoxMuestraResultado.Foreground = paramNuevoColorForegroundPorDefecto
        ControlEligeColorTexto.ZValorHexadecimalRGB = paramNuevoColorForegroundPorDefecto.ToString

    End Sub

    Private Sub ControlEligeColorFondo_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlEligeColorFondo.ZValueChanged

        ' Repaints the sample background with the picker's current brush each time the picker
        ' reports a change.
        TextBoxMuestraResultado.Background = Me.ControlEligeColorFondo.ZColorBrocha

    End Sub

    Private Sub ControlEligeColorTexto_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlEligeColorTexto.ZValueChanged

        ' Repaints the sample text with the text picker's current brush on each change.
        TextBoxMuestraResultado.Foreground = Me.ControlEligeColorTexto.ZColorBrocha

    End Sub


#End Region

#Region "Métodos públicos Getter y Setter"


    ''' <summary>
    ''' The setter paints the sample and passes the brush's ToString to the background picker; value
    ''' must not be Nothing, since ToString is called on it.
    ''' </summary>
    Public Property ZTextoBackground As Brush
        Get
            Return TextBoxMuestraResultado.Background
        End Get
        Set(value As Brush)
            TextBoxMuestraResultado.Background = value
            ControlEligeColorFondo.ZValorHexadecimalRGB = value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the text color, keeping the sample and the text picker in step when a
    ''' caller seeds the dialog.
    ''' </summary>
    Public Property ZTextoForeground As Brush
        Get
            Return TextBoxMuestraResultado.Foreground
        End Get
        Set(value As Brush)
            TextBoxMuestraResultado.Foreground = value
            ControlEligeColorTexto.ZValorHexadecimalRGB = value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' These four read-only properties return the pickers' own hex strings, for use after the
    ''' dialog closes; their exact format comes from the picker control.
    ''' </summary>
    Public ReadOnly Property ZColorBackgroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalARGB
        End Get
    End Property

    Public ReadOnly Property ZColorForegroundValorHexadecimalARGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalARGB
        End Get
    End Property

    Public ReadOnly Property ZColorBackgroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorFondo.ZValorHexadecimalRGB
        End Get
    End Property

    Public ReadOnly Property ZColorForegroundValorHexadecimalRGB As String
        Get
            Return ControlEligeColorTexto.ZValorHexadecimalRGB
        End Get
    End Property

#End Region

End Class
