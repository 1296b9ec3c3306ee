Imports System.ComponentModel     'para el controlador de eventos de MainWindow_Closing(object sender, CancelEventArgs e)
Imports System.Globalization      'para poder manipular cultura en formateo numeros y fechas
Imports System.IO                 'para StringWriter/StreamWriter
Imports System.Reflection         'para acceder a la info del ensamblado (version,etc)
Imports System.Windows.Markup     'para la instanciacion de componentes en Xaml
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Ini

''' <summary>
''' Help window that restores its geometry from its settings section on Initialized and saves it
''' again on Closing.
''' </summary>
Public Class WindowAyudaWindowEntraUriDialog
#Region "Constantes tipicas de programa WPF"
    ''' <summary>
    ''' These key names are shared by the read and save code. Changing one text leaves the value
    ''' stored under the old key unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' These fallbacks apply only when saving a window that is not Normal and whose RestoreBounds
    ''' is infinite. Reading uses its own defaults.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

#End Region 'Constantes tipicas de progama wpf

#Region "Constructor y desctructor de window "

    ''' <summary>
    ''' Loading the XAML here raises Initialized. The saved geometry is therefore applied during
    ''' this call, and a read failure surfaces from New.
    ''' </summary>
    Sub New()

        ' Llamada necesaria para el diseñador.
        Me.InitializeComponent()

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
    ''' Runs whenever the window closes, including through the Cerrar button, so the state is always
    ''' saved at close.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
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
            ' The section name is this class's name, and the file name is the module name minus
            ' its extension, so "Biblio.dll" gives "Biblio". Renaming the class or the assembly
            ' leaves older values behind.
            Dim strNombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            'Llamamos a la clase IniFileXml
            'que implementa los metodos necesarios para leer y escribir en el fichero XML convertido en INI
            '"Using" se asegura de que se ejecute el metodo Dispose al salir de alcance de "Using"
            Using myIni As New IniFileXml(strNombreProc)
                With myIni
                    ' Cargamos posicion y estado ventana
                    If .GetDouble(strNombreSeccion, CADENA_WIN_LEFT, 0.0) > 0.0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = .GetDouble(strNombreSeccion, CADENA_WIN_LEFT, 0.0)
                        Me.Top = .GetDouble(strNombreSeccion, CADENA_WIN_TOP, 0.0)
                    End If

                    ' With no stored key, the size becomes 450 by 450. That is neither the XAML
                    ' 700 by 450 nor the 700 by 400 fallbacks used when saving.
                    Me.Width = .GetDouble(strNombreSeccion, CADENA_WIN_WIDTH, 450.0)
                    Me.Height = .GetDouble(strNombreSeccion, CADENA_WIN_HEIGHT, 450.0)
                    Me.Topmost = .GetBoolean(strNombreSeccion, CADENA_WIN_TOP_MOST, False)
                    ' The integer is cast directly to WindowState: 0 Normal, 1 Minimized, 2
                    ' Maximized. No range check happens here, and a missing key gives Normal.
                    Me.WindowState = CType(.GetInt32(strNombreSeccion, CADENA_WIN_WINDOW_STATE, 0), WindowState)
                    If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
                    ' A missing key gives 0, which is Visible.
                    Me.Visibility = CType(.GetInt32(strNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, 0), Visibility)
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

                ' Any failure becomes an InvalidOperationException carrying the formatted report,
                ' with the original error kept as InnerException. The error is never swallowed and
                ' leaves the Initialized handler.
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

                    ' Left, Top, Width and Height match the user's chosen size only in the Normal
                    ' state. A maximized or minimized window has its restored rectangle saved
                    ' instead.
                    If Me.WindowState = System.Windows.WindowState.Normal Then
                        .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, Me.Left)
                        .WriteValue(strNombreSeccion, CADENA_WIN_TOP, Me.Top)
                        .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                        .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                    Else
                        'la ventana no esta en estado normal, hay que guardar valores originales, no los de toda la pantalla
                        If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_LEFT, RestoreBounds.Left)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_TOP, RestoreBounds.Top)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_WIDTH, RestoreBounds.Width)
                        End If

                        If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                            .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                        Else
                            .WriteValue(strNombreSeccion, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                        End If
                    End If

                    .WriteValue(strNombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)
                    ' State and visibility are saved as integer enum values, so closing while
                    ' maximized makes the next opening maximized too.
                    Dim intEstadoVentana As Integer = CInt(Me.WindowState)
                    .WriteValue(strNombreSeccion, CADENA_WIN_WINDOW_STATE, intEstadoVentana)
                    Dim intVisibilidad As Integer = CInt(Me.Visibility)
                    .WriteValue(strNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, intVisibilidad)
                    ' Flush is reached only when every earlier write succeeded; any exception
                    ' skips it.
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

                ' A save failure is rethrown the same way and leaves the Closing handler.
                Throw New InvalidOperationException(strErr.ToString(), ex)
            End Using
        End Try
    End Sub 'GuardarDatosVentanaEnIni

    Private Sub ButtonCerrarVentana_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Close raises Closing, which stores the window settings.
        Me.Close()
    End Sub 'ButtonCerrarVentana_Click

#End Region 'Metodos publicos de la clase

End Class
