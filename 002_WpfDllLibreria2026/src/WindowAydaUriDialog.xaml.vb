Imports Dll_Infraestructura2026.Util.Ini
Imports System.ComponentModel     'para el controlador de eventos de MainWindow_Closing(object sender, CancelEventArgs e)
Imports System.Globalization      'para poder manipular cultura en formateo numeros y fechas
Imports System.IO                 'para StringWriter/StreamWriter
Imports System.Reflection         'para acceder a la info del ensamblado (version,etc)
Imports System.Windows.Markup     'para la instanciaciOn de componentes en Xaml
Imports System.Windows
Imports System.Windows.Controls


''' <summary>
''' Help window that restores its geometry from its settings section on Initialized and saves it on
''' Closing.
''' </summary>
Class WindowAydaUriDialog


#Region "Constantes tipicas de progama WPF"
    ''' <summary>
    ''' These are the key names inside the settings section. Reading and saving share them, so
    ''' changing one text orphans the stored value.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' These fallbacks are used only when saving a window that is not Normal and whose
    ''' RestoreBounds is infinite. Reading uses its own defaults.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

#End Region 'Constantes tipicas de progama wpf

#Region "Constructor y desctructor de window "

    ''' <summary>
    ''' Loading the XAML here raises Initialized. The stored geometry is therefore applied inside
    ''' this call, and a read failure surfaces from New.
    ''' </summary>
    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
#End Region 'Constructor y desctructor de window 

#Region "Metodos publicos de la clase "

    'metodos formularios
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'procedemos a inicializar todos los campos del formulario
        Call InicializacionCamposFormulario()

        'procemos a leer los datos de la ventana en el fichero INI
        Call LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the Cerrar button, so the state is saved however the window
    ''' is shut.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        'procemos a guardar datos de la ventana en fichero INI
        Call GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        '-------------------------------------------
        'Rutina que lee datos de Ini
        'Input: Posicion y estado ventana en Fich INI
        'Output: Form WPF situado segun posiciones leidas de Fich. INI
        '-------------------------------------------
        Try

            '-------------------------------
            'Definimos las variables que obtienen el nombre del fichero y de la seccion
            'para poder acceder a las secciones del fichero INI (metodos publicos implementados en IniFileXml)
            Dim strNombreProc = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            ' The section is this class's name, and the file is the module name without its
            ' extension, so "Biblio.dll" gives "Biblio". Renaming either leaves earlier values
            ' unread.
            Dim strNombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            'Llamamos a la clase IniFileXml
            'que implementa los metodos necesarios para leer y escribir en el fichero XML convertido en INI
            '"Using" se asegura de que se ejecute el metodo Dispose al salir de alcance de "Using"
            Using myIni As New IniFileXml(strNombreProc)
                With myIni
                    ' Cargamos posicion y estado ventana
                    If .GetDouble(strNombreSeccion, CADENA_WIN_LEFT, 0.0) > 0.0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Left = .GetDouble(strNombreSeccion, CADENA_WIN_LEFT, 0.0)
                        Top = .GetDouble(strNombreSeccion, CADENA_WIN_TOP, 0.0)
                    End If

                    ' A missing key gives 450 by 450 here. That differs from the XAML size of 700
                    ' by 450 and from the 700 by 400 fallbacks used when saving.
                    Width = .GetDouble(strNombreSeccion, CADENA_WIN_WIDTH, 450.0)
                    Height = .GetDouble(strNombreSeccion, CADENA_WIN_HEIGHT, 450.0)
                    Topmost = .GetBoolean(strNombreSeccion, CADENA_WIN_TOP_MOST, False)
                    ' The stored integer is cast straight to the enum: 0 Normal, 1 Minimized, 2
                    ' Maximized. No range check is made here, and a missing key gives Normal.
                    WindowState = CType(.GetInt32(strNombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                    If WindowState = System.Windows.WindowState.Minimized Then WindowState = System.Windows.WindowState.Normal
                    ' A missing key gives 0, which is Visible.
                    Visibility = CType(.GetInt32(strNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
                End With
            End Using

        Catch ex As Exception

            Using strErr As New StringWriter(CultureInfo.CurrentCulture)

                strErr.WriteLine("----")
                strErr.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strErr.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name)
                strErr.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                strErr.WriteLine("----")
                strErr.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strErr.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        strErr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strErr.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    strErr.WriteLine("Message: [{0}]", ex.Message)
                End If
                strErr.WriteLine("/ Eof")
                strErr.Flush()

                ' Every failure is rethrown as InvalidOperationException, with the formatted
                ' report as its message and the original error as InnerException. Nothing is
                ' swallowed, so the error leaves the Initialized handler.
                Throw New InvalidOperationException(strErr.ToString(), ex)
            End Using
        End Try
    End Sub 'LeerDatosVentanaDeIni


    Private Sub GuardarDatosVentanaEnIni()
        ' ------------------------------------------
        ' Guardamos los valores en fichero INI
        ' ------------------------------------------
        Try
            '-------------------------------
            'Definimos las variables que obtienen el nombre del fichero y de la seccion
            'para poder acceder a las secciones del fichero INI (metodos publicos implementados en IniFileXml)
            Dim strNombreProc = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            Dim strNombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            'Llamamos a la clase IniFileXml
            'que implementa los metodos necesarios para leer y escribir en el fichero XML convertido en INI
            '"Using" se asegura de que se ejecute el metodo Dispose al salir de alcance de "Using"
            Using myIni As New IniFileXml(strNombreProc)
                With myIni

                    ' Only in the Normal state do Left, Top, Width and Height hold the size the
                    ' user chose. When maximized or minimized, the restored rectangle from
                    ' RestoreBounds is stored instead of the full-screen values.
                    If WindowState = System.Windows.WindowState.Normal Then
                        .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, Left)
                        .WriteValue(strNombreSeccion, CADENA_WIN_TOP, Top)
                        .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, Width)
                        .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, Height)
                    Else
                        'la ventana no esta en estado normal, hay que guardar valores originales, no los de toda la pantalla
                        If Double.IsPositiveInfinity(RestoreBounds.Left) OrElse Double.IsNegativeInfinity(RestoreBounds.Left) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, RestoreBounds.Left)
                        End If

                        If Double.IsPositiveInfinity(RestoreBounds.Top) OrElse Double.IsNegativeInfinity(RestoreBounds.Top) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_TOP, RestoreBounds.Top)
                        End If

                        If Double.IsPositiveInfinity(RestoreBounds.Width) OrElse Double.IsNegativeInfinity(RestoreBounds.Width) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, RestoreBounds.Width)
                        End If

                        If Double.IsPositiveInfinity(RestoreBounds.Height) OrElse Double.IsNegativeInfinity(RestoreBounds.Height) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                        End If
                    End If

                    .WriteValue(strNombreSeccion, CADENA_WIN_TOP_MOST, Topmost)
                    ' State and visibility are kept as integer enum values, so a window closed
                    ' while maximized reopens maximized.
                    Dim intEstadoVentana As Integer = CInt(WindowState)
                    .WriteValue(strNombreSeccion, CADENA_WIN_WINDOW_STATE, intEstadoVentana)
                    Dim intVisibilidad As Integer = CInt(Visibility)
                    .WriteValue(strNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, intVisibilidad)
                    ' Flush is reached only if every earlier write succeeded; an exception from
                    ' any write skips it.
                    .Flush()
                End With
            End Using

        Catch ex As Exception
            Using strErr As New StringWriter(CultureInfo.CurrentCulture)

                strErr.WriteLine("----")
                strErr.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strErr.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name)
                strErr.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                strErr.WriteLine("----")
                strErr.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strErr.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        strErr.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strErr.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    strErr.WriteLine("Message: [{0}]", ex.Message)
                End If
                strErr.WriteLine("/ Eof")
                strErr.Flush()

                ' A write failure is rethrown the same way, so it leaves the Closing handler
                ' rather than being ignored.
                Throw New InvalidOperationException(strErr.ToString(), ex)
            End Using
        End Try
    End Sub 'GuardarDatosVentanaEnIni

    ''' <summary>
    ''' Close raises Closing, which saves the window settings.
    ''' </summary>
    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub 'ButtonCerrarVentana_Click

#End Region 'Metodos publicos de la clase

End Class
