Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2026.Util.Ini
Imports Wpf_Dll_Libreria_2026
Imports System.Windows.Documents


''' <summary>
''' Help window that shows a FlowDocumentReader and keeps its geometry, Topmost flag, window state,
''' visibility, reading mode and zoom between runs. It restores these on Initialized and writes them
''' back on Closing. Both steps use a settings section named after this class, so renaming the class
''' starts it again from the defaults.
''' </summary>
Public Class WindowAyudaContenidos02

#Region "  1 - Declaracion de Constantes"

    ''' <summary>
    ''' The CADENA_ constants are key names inside the section; renaming one leaves earlier saved
    ''' values unread, and each read then falls back to its VALOR_ default.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left" 'posicion X izquierda
    Private Const CADENA_WIN_TOP As String = "Top" 'posicion Y superior
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"

    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"

    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState" 'Estado: Maximizado, Minimizado, Normal
    ''' <summary>
    ''' The key text must be the same for the read and the write, because the saved visibility is
    ''' found by this exact string.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility" 'Visibilidad habitual

    Private Const CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE As String = "FlowDocumentReaderViewingMode" 'FlowDocumentReaderViewingMode
    ''' <summary>
    ''' Zoom is kept as text and parsed by hand rather than read with GetDouble; see the read method
    ''' and the Zzoom property.
    ''' </summary>
    Private Const CADENA_WIN_ZOOM As String = "FlowZoom" 'Decimal

    ''' <summary>
    ''' Defaults serve twice: when a key is missing on read, and when RestoreBounds holds infinities
    ''' on save. 460 matches the Width and Height set in the XAML.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20 '20 posicion x por defecto
    Private Const VALOR_WIN_TOP As Integer = 20  '20 posicion y superior defecto
    Private Const VALOR_WIN_WIDTH As Integer = 460 'ancho por defecto en pixeles
    Private Const VALOR_WIN_HEIGHT As Integer = 460 'alto por defecto en pixeles

#End Region

#Region "  2 - Constructores y ObjetoActual"

    ''' <summary>
    ''' InitializeComponent builds the XAML tree, so ControlVisorTexto exists before
    ''' LeerDatosVentanaDeIni sets ViewingMode and Zoom through the properties.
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
    ''' Closing runs while the window still exists, so Left, Top, WindowState and RestoreBounds can
    ''' still be read; an exception from the save escapes this handler.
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

        ' Any failure while reading or applying a setting is logged and then rethrown as
        ' InvalidOperationException, so settings already applied stay in place and the rest are
        ' skipped.
        Try

            '1 - Inicializar
            Dim ZsFriendlyName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            ' The section is the declaring class name and the file name is the module file name
            ' without its extension, so both help windows share one file but use separate
            ' sections.
            Dim ZsNomSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            ' The Using block disposes the settings object when reading ends; reading needs no
            ' Flush.
            Using ZoLdr_iniFile As IIniFile = New IniFileXml(ZsFriendlyName)

                '2 - Cargar los datos de la ventana
                '2 - Datos de la ventana
                If ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 Then

                    ' Position is restored only when the stored Left is above zero and the startup
                    ' location is Manual, as the XAML sets. For example, a saved Left of 300 and
                    ' Top of 150 are applied. A saved Left of 0 or -1200 skips both Left and Top,
                    ' so the window keeps its default place. A missing key gives 20, so the window
                    ' opens at (20, 20).
                    If Me.WindowStartupLocation = System.Windows.WindowStartupLocation.Manual Then
                        Me.Left = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                        Me.Top = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    End If

                End If
                ' Size is always applied; with no saved keys it is 460 by 460.
                Me.Width = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = ZoLdr_iniFile.GetDouble(ZsNomSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = ZoLdr_iniFile.GetBoolean(ZsNomSeccion, CADENA_WIN_TOP_MOST, False)

                ' State is stored as the enum's integer (WPF: Normal 0, Minimized 1, Maximized 2).
                ' The Int32 is assigned straight to the enum property, which needs permissive
                ' implicit conversion.
                Me.WindowState = ZoLdr_iniFile.GetInt32(ZsNomSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility is an integer too (Visible 0, Hidden 1, Collapsed 2); a saved 1 would
                ' open the window hidden.
                Me.Visibility = ZoLdr_iniFile.GetInt32(ZsNomSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)

                '3 - Cargar los datos del browser y el zoom
                Dim FlowDocumentReaderViewingMode As FlowDocumentReaderViewingMode
                ' TryParse ignores case and accepts either the enum name the save method writes,
                ' such as "Scroll", or a number. The default "0" parses to Page, and text that
                ' does not parse also falls back to Page.
                If [Enum].TryParse(ZoLdr_iniFile.GetString(ZsNomSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, "0"), True, FlowDocumentReaderViewingMode) Then
                    ZViewingMode = FlowDocumentReaderViewingMode
                Else
                    ZViewingMode = FlowDocumentReaderViewingMode.Page
                End If

                Dim DecimalZoom As Double
                ' Double.TryParse uses the current culture, and the save formats with the current
                ' culture as well, so the text round-trips only while the culture is unchanged. A
                ' saved "125" gives a zoom of 125; text that does not parse gives 100.
                If Double.TryParse(ZoLdr_iniFile.GetString(ZsNomSeccion, CADENA_WIN_ZOOM, "100"), DecimalZoom) Then
                    Zzoom = DecimalZoom
                Else
                    Zzoom = 100
                End If

            End Using

        Catch ex As Exception
            '1 - Generar Log de error
            Dim ZsMensajeError As String
            ' Builds one multi-line log entry: a separator, the local time in long "F" format,
            ' module > class > method, a line naming the read stage, then the exception type and
            ' message, ending with "/ Eof".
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
                ' The entry goes to the application log named after the module before the rethrow,
                ' so it is recorded even if the caller swallows the exception.
                ZoLog_File.WriteEntryError(ZsMensajeError)
            End Using

            ' The original exception becomes InnerException; callers always see
            ' InvalidOperationException, whose message is the full log text.
            Throw New InvalidOperationException(ZsMensajeError, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Método para guardar los datos de la ventana en el fichero .ini
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        ' Same logging and rethrow pattern as the read, here for errors while writing or flushing
        ' the settings.
        Try

            '1 - Inicializar
            Dim ZsFriendlyName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod.Module.Name)
            Dim ZsNomSeccion As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using ZoLdr_iniFile As IIniFile = New IniFileXml(ZsFriendlyName)

                '1 - Guardar los datos de la ventana, siempre que no esté maximizada o minimizada
                If WindowState = WindowState.Normal Then
                    ' In Normal state the live bounds are the ones the user sees, so they are
                    ' saved as they are.
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_LEFT, Left)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP, Top)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WIDTH, Width)
                    ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_HEIGHT, Height)
                Else
                    ' When maximized or minimized, RestoreBounds gives the normal-state rectangle
                    ' instead. For a window that was never shown it is Rect.Empty, whose Left and
                    ' Top are +Infinity and whose Width and Height are -Infinity. Each infinite
                    ' part is replaced by its default, so no infinity reaches the file. Example:
                    ' maximized after sitting at (100, 80, 600×500), those four numbers are saved,
                    ' not the screen size.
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

                ' Saved as a boolean and read back with GetBoolean.
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_TOP_MOST, Topmost)

                ' The enum is converted to Integer so the read side's GetInt32 finds numeric text;
                ' a window closed maximized writes 2 and reopens maximized.
                Dim ZiWindowState As Integer = WindowState
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WINDOW_STATE, ZiWindowState)

                ' Converted to Integer for the same reason, to match the read side's GetInt32.
                Dim ZiVisibility As Integer = Visibility
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_WINDOW_VISIBILITY, ZiVisibility)

                '2 - Guardar los datos del browser y el zoom
                Dim ZsFlowDocumentReaderViewingMode As String = ZViewingMode.ToString
                ' The mode is saved by name, for example "TwoPage", which the read side's
                ' case-insensitive Enum.TryParse accepts.
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, ZsFlowDocumentReaderViewingMode)

                ' Formatted with the current culture; Zzoom is already rounded, so this is
                ' normally a whole number such as "150".
                Dim ZsZoom As String = String.Format("{0}", Zzoom)
                ZoLdr_iniFile.WriteValue(ZsNomSeccion, CADENA_WIN_ZOOM, ZsZoom)

                '3 - Flush
                ZoLdr_iniFile.Flush()

            End Using

        Catch ex As Exception
            '1 - Generar Log de error
            Dim ZsMensajeError As String
            ' Same message layout as in the read method, with the stage line naming the write.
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
                ZoLog_File.WriteEntryError(ZsMensajeError)
            End Using

            ' Raised from the Closing handler, so a failed save surfaces as an exception during
            ' close.
            Throw New InvalidOperationException(ZsMensajeError, ex)

        End Try

    End Sub

#End Region

#Region "  4 - Propiedades"

    ''' <summary>
    ''' Has no field of its own: it reads and writes the reader control, so the value saved on close
    ''' is the mode the user chose in the reader.
    ''' </summary>
    Public Property ZViewingMode As FlowDocumentReaderViewingMode
        Get
            Return ControlVisorTexto.ViewingMode
        End Get
        Set(value As FlowDocumentReaderViewingMode)
            ControlVisorTexto.ViewingMode = value
        End Set
    End Property

    ''' <summary>
    ''' Rounds to a whole number both ways with MidpointRounding.AwayFromZero: 112.5 becomes 113 and
    ''' 112.4 becomes 112. Because the getter rounds too, the saved zoom is always an integer value.
    ''' </summary>
    Public Property Zzoom As Double
        Get
            Return Math.Round(ControlVisorTexto.Zoom, 0, MidpointRounding.AwayFromZero)
        End Get
        Set(value As Double)
            Dim ZdZoom As Double = Math.Round(value, 0, MidpointRounding.AwayFromZero)
            ControlVisorTexto.Zoom = ZdZoom
        End Set
    End Property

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

    ''' <summary>
    ''' Método para ejecutar el ir a la página en un navagador,
    ''' de la documentación relativa a las licencias.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)

        '1 - Ejecutar el Hyperlink, si no es nulo
        ExecuteHypeLink(sender)

    End Sub

    ''' <summary>
    ''' Método para ejecutar el ir a la página en un navagador,
    ''' de la documentación relativa a las licencias.
    ''' </summary>
    ''' <param name="sender"></param>
    Private Sub ExecuteHypeLink(sender As Object)

        '1 - Ok, adquirir el acceso 'InternetProcessStart' para llamar a mi navegador por defecto.
        Dim ZoHyperlink As Hyperlink = DirectCast(sender, Hyperlink)
        ' DirectCast has already thrown InvalidCastException if sender is another type, so this
        ' test separates only a Nothing sender.
        If ZoHyperlink IsNot Nothing Then

            '2 - Obtener la uri, ir a mi blog
            Dim ZouriContenido As Uri = New Uri(ZoHyperlink.NavigateUri.AbsoluteUri)

            '3 - Acceder a internet, e iniciar mi página.
            Using ZoCmd_InternetProcessStart As Dll_Infraestructura2026.Util.Command.InternetProcessStartUrlCommnad = New Dll_Infraestructura2026.Util.Command.InternetProcessStartUrlCommnad
                ' The URL comes from NavigateUri.AbsoluteUri, so the hyperlink needs an absolute
                ' NavigateUri; a relative one makes AbsoluteUri throw before this point.
                ZoCmd_InternetProcessStart.Execute(ZouriContenido.AbsoluteUri)
                ' A failed launch is reported through ResultadoOperacion, not an exception. It is
                ' only logged, and the handler returns normally.
                If Not ZoCmd_InternetProcessStart.ResultadoOperacion.IsValid Then

                    '4 - OK, Si ha habido un error lanzarlo.
                    Using ZoLog As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 =
                        New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                        ' Writes the command's error content as text to the application log named
                        ' after the module.
                        ZoLog.WriteEntryError(ZoCmd_InternetProcessStart.ResultadoOperacion.ErrorContent.ToString())
                    End Using
                End If
            End Using

        Else

            '5 - sino (es Nulo) Desactivar el hyperlink.
            ZoHyperlink.IsEnabled = False

        End If


    End Sub


#End Region

#Region "  9 - Funciones"


#End Region


End Class
