Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports H_FotosExif2026.Ficheros
Imports H_FotosExif2026.Idiomas
Imports H_FotosExif2026.IdiomasAyudantes


Imports Dll_Infraestructura2026.Win32

''' <summary>
''' Settings move at two moments. Initialized reads this class's section and pushes values into the
''' window and ControlVisorTexto. Closing pulls them back out through the same keys and through
''' ZViewingMode and Zzoom.
''' </summary>
Public Class UC_FotosFechas_WindowAyuda
    Inherits Window

#Region "CONSTANTES"
    '
    ' Gestiona el estado de MAXIMIZADO, NORMAL, MINIMIZADO
    '
    ' La primera vez que se maximiza la ventana desde la barra de titulo    (referencia desde .INI)
    '   --> Official
    '       Left:   0
    '       Top:    0
    '       Width:  477
    '       Height: 891
    '       State:  Maximized
    '   --> sospechoso. Top deberia ser de 10 (diez)
    '
    ' La segunda vez que se maximiza la ventana desde la barra de titulo    (referencia desde .INI)
    '   --> sospechoso, Left deberia ser de 370
    '   --> sospechoso, Top deberia ser de 10
    '
    '
    ' La primera vez que se minimiza y desde la barra de iconos de windows se
    ' vuelve a mostrar la aplicacion    (referencia desde .INI)
    '   --> Official
    '
    ' La segunda vez que se minimiza y desde la barra de iconos de windows se
    ' vuelve a mostrar la aplicacion    (referencia desde .INI)
    '
    ' Proceso de cambio de estado desde "AutoPoneLibres" hasta que vuelve a su estado

    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Entry names in this class's section, together with "Left" above. Changing a name orphans the
    ''' stored value, and the next read falls back to the default.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    Private Const CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE As String = "FlowDocumentReaderViewingMode"
    Private Const CADENA_WIN_ZOOM As String = "FlowZoom"

    ''' <summary>
    ''' These serve as read defaults when a key is absent and as save substitutes when RestoreBounds
    ''' is infinite. With no file at all, Left 20 passes the above-zero test, so the window gets
    ''' 20,20 and 460 by 460.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region

#Region "Constructores y ovberrides"

    ''' <summary>
    ''' Creates the XAML elements, ControlVisorTexto among them. The settings routines reach that
    ''' control through ZViewingMode and Zzoom, so this call must come first.
    ''' </summary>
    Public Sub New()
        ' 2023/11/18
        ' incialización de los componentes graficos existentes en el diseñador
        ' la llamada debe estar en primera línea
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs once, when initialization completes and before the first show, so the restored values
    ''' shape the first layout. An InvalidOperationException from LeerDatosVentanaDeIni passes
    ''' through here.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Every close path passes through Closing, whether the Cerrar button or the title bar, so the
    ''' settings are saved each time. A write error propagates out of this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

#End Region

#Region "BINDING WINDOW"


#Region "INICIALIZAR EL FORMULARIO con datos del Sistema"

    Private Sub InicializacionCamposFormulario()

    End Sub

#End Region

#Region "GUARDAR Y LEER DATOS DEL INI relativos a la ventana"

    ''' <summary>
    ''' Each value is read with a default beside it. A first run therefore gets 20,20, 460 by 460,
    ''' Normal, Visible, not Topmost, Page view mode and zoom 100.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        '
        ' Leemos los datos que tenemos en el .INI para darle valor a los controles del
        ' formulario y con ello conseguimos que se reproduzcan las posiciones y los
        ' tamaños de la ventana que teniamos al cerrar el ultimo uso.
        '
        ' Cada vez que se cambia el tamaño decimos que NO varia las posiciones Left y    TOP
        ' Esta función la llamamos desde  'MainWindow_Initialized' por lo tanto se ejecuta
        ' cuando se inicia el formulario.
        '
        ' Tendremos momentos en que las variables TOP, LEFT, HEIGHT, WIDTH están a CERO
        ' Esto pasaría en la primera ejecución
        '
        '
        ' (Estamos usando nuestro sistema de Librerias.dll para la gestión del fichero INI)
        '
        '
        Try

            Dim fichero As String
            Dim nombreSeccion As String

            ' The file comes from the module name without extension, and the section from the
            ' class name. Windows in the same module share the file but not the section, and the
            ' save routine derives both strings the same way so its entries land where this read
            ' looks.
            fichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As Dll_Infraestructura2026.Util.Ini.IIniFile =
            New Dll_Infraestructura2026.Util.Ini.IniFileXml(fichero)

                ' Position is applied only when the stored Left exceeds zero and startup is not
                ' CenterOwner. A saved Left of 0 or -800 keeps the startup placement for both Left
                ' and Top.
                If ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    Me.Left = ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    ' Top is taken without its own test. Left 250 with no Top key gives Top 20.
                    Me.Top = ini.GetDouble(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                ' Size is applied on every run, whichever way the position test went.
                Me.Width = ini.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = ini.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = ini.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The integers map to WPF enum values. WindowState uses 0 Normal, 1 Minimized and
                ' 2 Maximized; Visibility uses 0 Visible, 1 Hidden and 2 Collapsed. Closing while
                ' maximized means reopening maximized.
                Me.WindowState = ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                Me.Visibility = ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0)

                Dim result As FlowDocumentReaderViewingMode
                Dim resultado2 As Boolean
                Dim valor As String
                Dim valor2 As Double

                ' The stored text is an enum name such as "Page". TryParse ignores case and
                ' accepts numeric text, so "0" yields Page, and unmatched text falls back to 0,
                ' also Page.
                valor = ini.GetString(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, "0")
                resultado2 = [Enum].TryParse(valor, True, result)
                If resultado2 Then
                    Me.ZViewingMode = result
                Else
                    ' valor por defecto
                    Me.ZViewingMode = 0
                End If

                ' Numeric text such as "95" parses under the current culture. Unparsable text
                ' gives 100, and in either case Zzoom rounds before the reader receives it.
                valor = ini.GetString(nombreSeccion, CADENA_WIN_ZOOM, "100")
                resultado2 = Double.TryParse(valor, valor2)
                If resultado2 Then
                    Me.Zzoom = valor2
                Else
                    Me.Zzoom = 100
                End If

            End Using

        Catch ex As Exception

            ' Assembles a multi-line report with the local time, the module, class and method
            ' names, and the exception's type and message.
            Dim ms As String
            Using sw As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", (ex.GetType.ToString))
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                ms = sw.ToString()
            End Using

            ' The report is written to the module's application log. It is then rethrown as
            ' InvalidOperationException, keeping the original exception as InnerException, so the
            ' failure still reaches the caller.
            Using log As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(
                System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(ms, "D:\NET\Definitivos2026\H_FotosExif2026\03_Vistas_Layer\03_30_UC_ControlesUsuario_Locales\UC_FotosFechas_WindowAyuda.xaml.vb")
            End Using

            Throw New InvalidOperationException(ms, ex)

        End Try
    End Sub

    ''' <summary>
    ''' The counterpart of LeerDatosVentanaDeIni, with the same file, section and keys. Values are
    ''' written in forms the reader parses, and Flush is reached only if every write succeeds.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        '
        ' 2023/11/18
        ' Guardamos los datos con los que deja el formulario en el momento de cerrarlo
        ' para que en el siguiente uso se sienta cómodo y pueda empezar a trabajar donde lo
        ' dejó.
        '
        ' (Estamos usando nuestro sistema de Librerias.dll para la gestión del fichero INI)
        '
        '
        ' Problema de HEIGHT y WIDTH con valores "NOT A NUMBER"
        ' podemos leer de esta manera System.Double.IsNaN(HEIGHT) 
        ' En ese caso estamos mostrando solo 35px del formulario en la pantalla
        ' porque se ha congelado en la consulta, tenemos que poner HEIGHT y WIDTH =460
        '
        Try

            Dim fichero As String
            Dim nombreSeccion As String

            fichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As Dll_Infraestructura2026.Util.Ini.IIniFile =
            New Dll_Infraestructura2026.Util.Ini.IniFileXml(fichero)

                ' When Normal, the live bounds are the ones to keep. When Maximized or Minimized,
                ' RestoreBounds supplies the normal-state rectangle, so restoring after the next
                ' start returns to the normal size.
                If Me.WindowState = WindowState.Normal Then
                    ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' Tenemos que evitar valores    "NOT A NUMBER"
                    ' en el fichero INI
                    '
                    ' No he visto más y se que puede pasar con HEIGHT o con WIDTH
                    ' Bueno, me lo habré encontrado más veces  
                    '
                    If System.Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse System.Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ' Rect.Empty has +Infinity for X and Y and -Infinity for Width and Height,
                        ' hence both signs are tested. Each infinite coordinate is replaced by its
                        ' default, so an infinite Width is written as 460.
                        ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If System.Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse System.Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If System.Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse System.Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If System.Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse System.Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If

                ' WindowState and Visibility are stored as integers in both branches, so the next
                ' read's GetInt32 restores the same enum values, except that Minimized (stored as 1)
                ' reopens as Normal.
                ini.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim estadoVentana As Integer = Me.WindowState
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, estadoVentana)
                Dim visibilidad As Integer = Me.Visibility
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, visibilidad)

                Dim valor As String
                ' Saved by name, for example "Scroll", which the case-insensitive TryParse on read
                ' turns back into the enum.
                valor = Me.ZViewingMode.ToString
                ini.WriteValue(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, valor)
                Dim valor2 As String
                ' Zzoom returns a rounded value, so the text has no fractional part and reads back
                ' identically under any culture. A zoom of 99.5 is saved as "100".
                valor2 = String.Format("{0}", Me.Zzoom)
                ini.WriteValue(nombreSeccion, CADENA_WIN_ZOOM, valor2)


                ini.Flush()

            End Using

        Catch ex As Exception

            ' Uses the read routine's report layout, labelled as a write failure. After logging,
            ' the rethrow carries it out of Closing.
            Dim ms As String
            Using sw As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        sw.WriteLine("GetType: [{0}]", (ex.GetType.ToString))
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If
                sw.WriteLine("/ Eof")
                sw.Flush()
                ms = sw.ToString()
            End Using

            Using log As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(
                System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(ms, "D:\NET\Definitivos2026\H_FotosExif2026\03_Vistas_Layer\03_30_UC_ControlesUsuario_Locales\UC_FotosFechas_WindowAyuda.xaml.vb")
            End Using

            Throw New InvalidOperationException(ms, ex)

        End Try

    End Sub

#End Region

#Region "VARIOS"

    ''' <summary>
    ''' Passes the reader's view mode straight through, so the save and read code deal only with
    ''' FlowDocumentReaderViewingMode.
    ''' </summary>
    Public Property ZViewingMode As FlowDocumentReaderViewingMode
        Get
            Return Me.ControlVisorTexto.ViewingMode
        End Get
        Set(value As FlowDocumentReaderViewingMode)
            Me.ControlVisorTexto.ViewingMode = value
        End Set
    End Property
    ''' <summary>
    ''' Rounds on both get and set, with midpoints away from zero: 99.5 becomes 100 and 99.4 becomes
    ''' 99. The stored zoom is therefore a whole number.
    ''' </summary>
    Public Property Zzoom As Double
        Get
            Return Math.Round(ControlVisorTexto.Zoom, 0, MidpointRounding.AwayFromZero)
        End Get
        Set(value As Double)
            Dim resu As Double
            resu = Math.Round(value, 0, MidpointRounding.AwayFromZero)
            Me.ControlVisorTexto.Zoom = resu
        End Set
    End Property

#End Region

#End Region

#Region "WINDOW COMMANDS"

#Region "Window Command Close"

    ''' <summary>
    ''' Handles the Close command from the Cerrar button. Closing follows, and MainWindow_Closing
    ''' saves the settings.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' Señal: (comando) al pulsar
        '
        Call Me.AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Always true, so the Close command, and with it the Cerrar button, stays enabled.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        '
        ' Señal: habilitar el comando CLOSE
        '
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Cerrar la ventana
    ''' </summary>
    Private Sub AccionCerrarVentana()
        ' Close raises Closing, and the settings are written there before the window disappears.
        Me.Close()
    End Sub

#End Region

#End Region

End Class
