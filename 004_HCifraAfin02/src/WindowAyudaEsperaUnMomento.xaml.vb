' Backs a wait window that keeps its position, size, topmost flag, state and visibility between
' runs. When WPF raises Initialized, it reads those values from the XML-backed settings file named
' after the running module, in a section named after this class. Closing writes the values back
' and flushes them. Failures in either path are logged and rethrown as InvalidOperationException.
' A left mouse press drags the window, and a right press closes it, which passes through Closing
' and so saves the geometry.
Imports System.Reflection
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Partial Public Class WindowAyudaEsperaUnMomento

#Region "Constantes Privadas"

    ''' <summary>
    ''' Key names under which each window property is stored. The reader and the saver must use
    ''' identical strings, or values saved under an old name are no longer read.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' Fallback position and size in device-independent pixels. They are used as read defaults and
    ''' written when a restore coordinate is infinite.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Nuevo Constructor de la Ventana que dpone las acciones por defecto
    ''' de: Initialized y Closing
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Inserte cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Runs when WPF raises Initialized, after the markup elements exist. Settings are read after
    ''' form setup, so the stored values take precedence.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) _
                                                                    Handles Me.Initialized
        ' Codigo de inicialización de la ventana
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' The window is still intact during Closing, so its bounds and state can be saved. A save
    ''' failure propagates out of this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) _
                                                            Handles Me.Closing
        ' Codigo de liberacion de recurso
        GuardarDatosVentanaEnIni()
    End Sub

#End Region

#Region "Inicializacion Control Ventana - Ambito Formulario"

    Private Sub InicializacionCamposFormulario()
        ' Precondicion :
        ' No Precisa
        ' PostCondicion :
        ' No Precisa
    End Sub

#End Region

#Region "Propiedades - Gestion Propiedades Publicas"

#End Region

#Region "Persistencia en INI de las propiedades graficas de la Ventana"

    ''' <summary>
    ''' Applies saved settings, passing the VALOR_ constants, False, Normal or Visible as default
    ''' arguments.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        ' Proceso
        Try
            ' Identificar elementos traza y Ubicacion en el INI
            Dim fileName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the declaring type name, WindowAyudaEsperaUnMomento, so this window's
            ' values stay separate from other window classes in the same module file.
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            Using _IniFile As Dll_Infraestructura2026.Util.Ini.IIniFile = _
                                        New Dll_Infraestructura2026.Util.Ini.IniFileXml(fileName)
                ' Position is applied only when the stored Left is above 0 and the window is not
                ' centred on its owner. A stored Left of 0 keeps WPF's own placement, and Top is
                ' not applied.
                If _IniFile.GetDouble(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso
                     Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    Me.Left = _IniFile.GetDouble(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = _IniFile.GetDouble(sectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If
                Me.Width = _IniFile.GetDouble(sectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = _IniFile.GetDouble(sectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = _IniFile.GetBoolean(sectionName, CADENA_WIN_TOP_MOST, False)
                ' The integer is converted implicitly to WindowState, where 0 is Normal, 1 is
                ' Minimized and 2 is Maximized.
                Me.WindowState = _IniFile.GetInt32(sectionName, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                ' A saved 1 (Minimized) is reset to Normal so the window does not reopen
                ' minimized.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' Visibility uses 0 for Visible, 1 for Hidden and 2 for Collapsed, mirroring the
                ' integer the saver writes.
                Me.Visibility = _IniFile.GetInt32(sectionName, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)

            End Using
        Catch ex As Exception
            ' Variables
            Dim MensajeTexto As String
            ' Proceso
            Using _StringWriter As New StringWriter(CultureInfo.CurrentCulture)
                ' Construccion del mensaje de error de excepcion
                _StringWriter.WriteLine("----")
                _StringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ",
                                         DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Inside the Catch, GetCurrentMethod still names LeerDatosVentanaDeIni, so the log
                ' shows where the read failed.
                _StringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name,
                    MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                _StringWriter.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                _StringWriter.WriteLine("----")
                _StringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    _StringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        _StringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        _StringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    _StringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                _StringWriter.WriteLine("/ Eof")
                _StringWriter.Flush()
                ' The finished text is used both for the log entry and as the message of the
                ' rethrown exception.
                MensajeTexto = _StringWriter.ToString()
            End Using
            ' Escritura en el Log
            Using eventLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                ' Logging happens before the rethrow, so the report exists even if the caller
                ' discards the exception.
                eventLog.WriteEntryError(MensajeTexto)
            End Using
            ' throw Exception
            Throw New InvalidOperationException(MensajeTexto, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the settings to the file and section the reader uses, then flushes before disposal.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        ' Proceso
        Try
            ' Identificar elementos traza y Ubicacion en el INI
            Dim fileName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name

            Using _IniFile As Dll_Infraestructura2026.Util.Ini.IIniFile = _
                                                     New Dll_Infraestructura2026.Util.Ini.IniFileXml(fileName)

                ' In Normal state the live bounds are saved. In any other state, RestoreBounds
                ' gives the rectangle the window returns to, so a window closed maximized keeps
                ' its earlier normal size.
                If Me.WindowState = WindowState.Normal Then
                    _IniFile.WriteValue(sectionName, CADENA_WIN_LEFT, Me.Left)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_TOP, Me.Top)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_WIDTH, Me.Width)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' With no restore rectangle, RestoreBounds is Rect.Empty: X and Y are positive
                    ' infinity, and Width and Height are negative infinity. Each infinite value is
                    ' replaced by its default, so Top becomes 20 and Height becomes 460.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        _IniFile.WriteValue(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        _IniFile.WriteValue(sectionName, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        _IniFile.WriteValue(sectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        _IniFile.WriteValue(sectionName, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        _IniFile.WriteValue(sectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        _IniFile.WriteValue(sectionName, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        _IniFile.WriteValue(sectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        _IniFile.WriteValue(sectionName, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If

                End If
                ' Topmost is saved regardless of window state.
                _IniFile.WriteValue(sectionName, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim ValorGrabadoWinStateVentana As Integer
                ' WindowState is stored as an integer, so Maximized is written as 2, which is the
                ' form GetInt32 reads back.
                ValorGrabadoWinStateVentana = CType(Me.WindowState, Integer)
                _IniFile.WriteValue(sectionName, CADENA_WIN_WINDOW_STATE, ValorGrabadoWinStateVentana)
                Dim ValorGrabadoWinVisibilidadVentana As Integer
                ValorGrabadoWinVisibilidadVentana = CType(Me.Visibility, Integer)
                ' Visibility is stored the same way, so Hidden is written as 1.
                _IniFile.WriteValue(sectionName, CADENA_WIN_WINDOW_VISIBILITY, ValorGrabadoWinVisibilidadVentana)

                ' Garantizar valores a disco
                _IniFile.Flush()
            End Using

        Catch ex As Exception
            ' Variables
            Dim MensajeTexto As String
            ' Proceso
            Using _StringWriter As New StringWriter(CultureInfo.CurrentCulture)
                ' Construccion del mensaje de error de excepcion
                _StringWriter.WriteLine("----")
                _StringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ",
                                         DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Reports the module, WindowAyudaEsperaUnMomento and GuardarDatosVentanaEnIni,
                ' followed by a line specific to writing.
                _StringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod.Module.Name,
                    MethodBase.GetCurrentMethod.DeclaringType.Name, MethodBase.GetCurrentMethod.Name)
                _StringWriter.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                _StringWriter.WriteLine("----")
                _StringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    _StringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        _StringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        _StringWriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    End If
                    _StringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If
                _StringWriter.WriteLine("/ Eof")
                _StringWriter.Flush()
                MensajeTexto = _StringWriter.ToString()
            End Using
            ' Escritura en el Log
            Using eventLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                ' Logged and then rethrown from within the Closing handler.
                eventLog.WriteEntryError(MensajeTexto)
            End Using
            ' throw Exception
            Throw New InvalidOperationException(MensajeTexto, ex)
        End Try
    End Sub

#End Region

#Region "Command Window Attachadas"

    ''' <summary>
    ''' Cerrar la ventana cuando se invoca el Commando que tine esta Ventana como enlace
    ''' Commando de cierre de la ventana - Boton de cierre de la ventana
    ''' </summary>
    ''' <remarks>Invoca al comando Close de la ventana</remarks>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' Acciones de cierre de la ventana
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' Boton que que siempre disponible
    ''' Disponibilidad del Commando de cierre de la ventana - Boton de cierre de la ventana
    ''' </summary>
    ''' <remarks>Invoca al comando Close de la ventana</remarks>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Siempre se puede cerrar la Ventana
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' A shared close path for the close command and a right mouse press. Close raises Closing,
    ''' which saves the settings.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

#End Region

#Region "Miebros Gestionables Privadas"

    Friend ReadOnly Property ZIsClosed() As Boolean = False

    ''' <summary>
    ''' DragMove requires the left button to be down and throws InvalidOperationException otherwise,
    ''' so the state is checked first. While pressed, the user can drag the window around.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' Any right button press closes the window without asking, and its settings are saved through
    ''' Closing.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub

#End Region

End Class
