Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Imports H_FotosExif2026.Ficheros
Imports H_FotosExif2026.Idiomas
Imports H_FotosExif2026.IdiomasAyudantes


Imports Dll_Infraestructura2026.Win32



Partial Public Class UC_FotosFechasCambiaTodoElDirectorio_WindowsAyuda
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
    ''' Key names inside this window's section of the settings file, alongside "Left" just above.
    ''' Renaming one makes the next read miss the stored entry and fall back to its default.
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
    ''' These defaults are used in two places: when a key is missing on read, and on save when
    ''' RestoreBounds holds infinities. A first run with no file gives Left 20, which passes the
    ''' greater-than-zero test, so Left and Top become 20 and the size becomes 460 by 460.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region

#Region "Constructores y ovberrides"

    ''' <summary>
    ''' InitializeComponent builds the XAML tree, including ControlVisorTexto. It must run before
    ''' ZViewingMode or Zzoom are touched by the settings code.
    ''' </summary>
    Public Sub New()
        ' 2023/11/18
        ' incialización de los componentes graficos existentes en el diseñador
        ' la llamada debe estar en primera línea
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs once, when WPF finishes initializing the window and before it is first shown, so the
    ''' stored values are in place before the first layout. A read failure arrives here as the
    ''' InvalidOperationException rethrown below.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Closing fires for the Cerrar button's Close command and for the title-bar close alike, so
    ''' the settings are written on every close. An error while writing is rethrown out of this
    ''' handler.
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
    ''' Every entry is read with a fallback. A missing file or key therefore yields position 20,20,
    ''' size 460 by 460, Normal state, Visible, not Topmost, Page view mode and zoom 100.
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

            ' The file name is the running module's name without extension, and the section is the
            ' class name. Windows of the same module share one file but keep separate sections,
            ' and GuardarDatosVentanaEnIni must build the same two strings for its values to be
            ' read back.
            fichero = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using ini As Dll_Infraestructura2026.Util.Ini.IIniFile =
            New Dll_Infraestructura2026.Util.Ini.IniFileXml(fichero)

                ' Position is restored only when the stored Left is above zero and the window does
                ' not centre on its owner. A saved Left of 0 or -1200 leaves both Left and Top at
                ' their startup values.
                If ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    Me.Left = ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    ' Top gets no check of its own. A stored Left of 300 with no Top key gives Top
                    ' 20.
                    Me.Top = ini.GetDouble(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If

                ' Width and Height are applied on every run, whatever the position test decided.
                Me.Width = ini.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = ini.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = ini.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The stored integers become WPF enum values. For WindowState, 0 is Normal, 1
                ' Minimized and 2 Maximized; for Visibility, 0 is Visible, 1 Hidden and 2
                ' Collapsed. A window closed while maximized reopens maximized; one closed while
                ' minimized reopens normal.
                Me.WindowState = ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                Me.Visibility = ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0)

                Dim result As FlowDocumentReaderViewingMode
                Dim resultado2 As Boolean
                Dim valor As String
                Dim valor2 As Double

                ' The mode is saved by enum name, such as "Scroll". TryParse ignores case and also
                ' accepts numbers, so the default "0" gives Page. Text matching neither form falls
                ' back to 0, which is Page too.
                valor = ini.GetString(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, "0")
                resultado2 = [Enum].TryParse(valor, True, result)
                If resultado2 Then
                    Me.ZViewingMode = result
                Else
                    ' valor por defecto
                    Me.ZViewingMode = 0
                End If

                ' Text such as "112" parses under the current culture. Anything unparsable becomes
                ' 100, and in both cases Zzoom rounds the value before it reaches the reader.
                valor = ini.GetString(nombreSeccion, CADENA_WIN_ZOOM, "100")
                resultado2 = Double.TryParse(valor, valor2)
                If resultado2 Then
                    Me.Zzoom = valor2
                Else
                    Me.Zzoom = 100
                End If

            End Using

        Catch ex As Exception

            ' Builds a multi-line report with the local time, the module, class and method names,
            ' and the exception's type and message.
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

            ' The report goes to the application log named after the module. It is then rethrown
            ' as InvalidOperationException, with the report as message and the original exception
            ' as InnerException, so the caller still sees the failure.
            Using log As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(
                System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                log.WriteEntryError(ms, "D:\NET\Definitivos2026\H_FotosExif2026\03_Vistas_Layer\03_30_UC_ControlesUsuario_Locales\UC_FotosFechasCambiaTodoElDirectorio_WindowsAyuda.xaml.vb")
            End Using

            Throw New InvalidOperationException(ms, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LeerDatosVentanaDeIni, using the same file, section and keys. Each value is written
    ''' in a form the reader parses back, and Flush runs only after every write has succeeded.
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

                ' In Normal state the live Left, Top, Width and Height are the rectangle to keep.
                ' Otherwise RestoreBounds, the window's normal-state rectangle, is saved, so a
                ' maximized window still reopens with its normal size when restored.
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
                        ' Rect.Empty holds +Infinity in X and Y and -Infinity in Width and Height,
                        ' which is why each check tests both signs. Any infinite coordinate is
                        ' replaced by its default; for example, an infinite Left is written as 20.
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

                ' WindowState and Visibility are written as integers in both branches. GetInt32 on
                ' the next read turns them back into the same enum values, so Maximized travels as
                ' 2.
                ini.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim estadoVentana As Integer = Me.WindowState
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, estadoVentana)
                Dim visibilidad As Integer = Me.Visibility
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, visibilidad)

                Dim valor As String
                ' The mode goes out by name, for example "TwoPage", which the case-insensitive
                ' TryParse on read accepts.
                valor = Me.ZViewingMode.ToString
                ini.WriteValue(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, valor)
                Dim valor2 As String
                ' Zzoom already returns a whole number, so the text carries no decimal separator
                ' and parses back under any culture. A reader zoom of 112.5 is written as "113".
                valor2 = String.Format("{0}", Me.Zzoom)
                ini.WriteValue(nombreSeccion, CADENA_WIN_ZOOM, valor2)


                ini.Flush()

            End Using

        Catch ex As Exception

            ' Uses the same report layout as the read routine, labelled as a write failure. After
            ' logging, the rethrow leaves the Closing handler.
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
                log.WriteEntryError(ms, "D:\NET\Definitivos2026\H_FotosExif2026\03_Vistas_Layer\03_30_UC_ControlesUsuario_Locales\UC_FotosFechasCambiaTodoElDirectorio_WindowsAyuda.xaml.vb")
            End Using

            Throw New InvalidOperationException(ms, ex)

        End Try

    End Sub

#End Region

#Region "VARIOS"

    ''' <summary>
    ''' Passes the reader's view mode straight through, so the settings code handles it as a
    ''' FlowDocumentReaderViewingMode value.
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
    ''' Rounds both ways to a whole number, with midpoints away from zero: 112.5 becomes 113 and
    ''' 112.4 becomes 112. What gets saved is therefore always an integer.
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
    ''' Handles the Close command raised by the Cerrar button. Closing then triggers the save in
    ''' MainWindow_Closing.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' Señal: (comando) al pulsar
        '
        Call Me.AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Always true, so the Cerrar button is never disabled.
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
        ' Close raises Closing, where GuardarDatosVentanaEnIni runs before the window goes away.
        Me.Close()
    End Sub

#End Region

#End Region

End Class
