' Backs a help window that shows a document and keeps its appearance between runs. When WPF raises
' Initialized, the window reads its position, size, topmost flag, state, visibility and document
' zoom from an XML-backed settings file. When Closing is raised, it writes the same values back
' and flushes them. Both paths open the file named after the running module and use a section
' named after this class, and they share the CADENA_ key names, so renaming a key on one side
' breaks the match. A failure in either path is logged and rethrown as InvalidOperationException,
' and a close command and a hyperlink handler complete the window.
Imports System.Reflection
Imports System.IO
Imports System.Globalization
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Documents

Partial Public Class WindowAyudaContenidos02

#Region "Constantes Privadas"

    ''' <summary>
    ''' Key names under which each window property is stored in the settings section. The reader and
    ''' the saver must use the same strings, and changing one leaves values saved under the old name
    ''' unread.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    Private Const CADENA_WIN_WINDOW_TAMAÑOFUENTE As String = "SliderFontSize"

    ''' <summary>
    ''' Fallback position and size in device-independent pixels. They are passed as default
    ''' arguments when reading, and written on save when a restore-rectangle coordinate is infinite.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region

#Region "Constructor"

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Inserte cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

#End Region

#Region "Ventana - Eventos - MainWindow"

    ''' <summary>
    ''' Runs when WPF raises Initialized, after the elements declared in markup, such as
    ''' ElDocumentoMostrado, exist. Form setup runs first, so values read from the settings file
    ''' take precedence over anything it sets.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        ' Codigo de inicialización de la ventana
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Closing is raised before the window is gone, so its geometry, state and zoom can still be
    ''' read. An exception from the save propagates out of this handler.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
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

    ' Aqui las propiedades que podemos gestionar desde fuera como publicas

#End Region

#Region "Persistencia en INI de las propiedades graficas de la Ventana"

    ''' <summary>
    ''' Applies saved settings to the window. Each Get call passes a default argument: the matching
    ''' VALOR_ constant, False, Normal, Visible or 100.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        ' Proceso
        Try
            ' Identificar elementos traza y Ubicacion en el INI
            Dim fileName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The file name is the module name without its extension, so a module App.exe gives
            ' App. The section is the declaring type name, WindowAyudaContenidos02, so each window
            ' class keeps its own section even when classes share a file.
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name
            ' The Using block disposes the settings object when reading ends, including when a Get
            ' call throws.
            Using _IniFile As Dll_Infraestructura2026.Util.Ini.IIniFile = _
                                        New Dll_Infraestructura2026.Util.Ini.IniFileXml(fileName)
                ' Saved Left and Top are applied only when the stored Left is above 0 and the
                ' window is not centred on its owner. A stored Left of 0 or -300 leaves placement
                ' to WPF, and Top is never applied on its own.
                If _IniFile.GetDouble(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso
                     Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                    Me.Left = _IniFile.GetDouble(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = _IniFile.GetDouble(sectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If
                Me.Width = _IniFile.GetDouble(sectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = _IniFile.GetDouble(sectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                Me.Topmost = _IniFile.GetBoolean(sectionName, CADENA_WIN_TOP_MOST, False)
                ' The integer read is converted implicitly to WindowState, where 0 is Normal, 1 is
                ' Minimized and 2 is Maximized, matching the values the saver writes.
                Me.WindowState = _IniFile.GetInt32(sectionName, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                ' A window closed while minimized saved 1. Resetting that to Normal keeps the
                ' window from reopening minimized to the taskbar.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' The same implicit conversion applies to Visibility, where 0 is Visible, 1 is
                ' Hidden and 2 is Collapsed.
                Me.Visibility = _IniFile.GetInt32(sectionName, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)

                ' Document zoom is read from the key SliderFontSize, with 100 passed as the
                ' default. The saver stores it rounded to a whole number.
                ElDocumentoMostrado.Zoom = _IniFile.GetDouble(sectionName, CADENA_WIN_WINDOW_TAMAÑOFUENTE, 100)

            End Using
        Catch ex As Exception
            ' Variables
            Dim MensajeTexto As String
            ' Proceso
            Using _StringWriter As New StringWriter(CultureInfo.CurrentCulture)
                ' Construccion del mensaje de error de excepcion
                _StringWriter.WriteLine("----")
                ' The label is left-aligned and padded to 16 characters, followed by the local
                ' time in the current culture's full date/time pattern.
                _StringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ",
                                         DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod inside the Catch still refers to this method, so the line reads
                ' module > WindowAyudaContenidos02 > LeerDatosVentanaDeIni.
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
                ' This multi-line text becomes both the log entry and the message of the rethrown
                ' exception.
                MensajeTexto = _StringWriter.ToString()
            End Using
            ' Escritura en el Log
            Using eventLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                ' The error is logged before the rethrow, so the details are recorded whatever the
                ' caller then does with the exception.
                eventLog.WriteEntryError(MensajeTexto)
            End Using
            ' throw Exception
            Throw New InvalidOperationException(MensajeTexto, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window settings to the same file and section the reader uses. It calls Flush
    ''' before the Using block disposes the settings object.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        ' Proceso
        Try
            ' Identificar elementos traza y Ubicacion en el INI
            Dim fileName As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim sectionName As String = MethodBase.GetCurrentMethod.DeclaringType.Name

            Using _IniFile As Dll_Infraestructura2026.Util.Ini.IIniFile = _
                                                     New Dll_Infraestructura2026.Util.Ini.IniFileXml(fileName)

                ' In Normal state, the live Left, Top, Width and Height are the bounds to keep.
                ' Otherwise RestoreBounds supplies the rectangle the window returns to, so a
                ' window closed maximized reopens with its pre-maximize size once restored.
                If Me.WindowState = WindowState.Normal Then
                    _IniFile.WriteValue(sectionName, CADENA_WIN_LEFT, Me.Left)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_TOP, Me.Top)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_WIDTH, Me.Width)
                    _IniFile.WriteValue(sectionName, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when there is no restore rectangle, with X and Y
                    ' at positive infinity and Width and Height at negative infinity. Each
                    ' coordinate is checked separately and replaced by its default, so an empty
                    ' Left is saved as 20 and an empty Width as 460.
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
                ' Topmost is saved whatever the window state, and it is read back with GetBoolean.
                _IniFile.WriteValue(sectionName, CADENA_WIN_TOP_MOST, Me.Topmost)
                Dim ValorGrabadoWinStateVentana As Integer
                ' Enums are stored as plain integers, so Maximized is written as 2, to match the
                ' GetInt32 reads in LeerDatosVentanaDeIni.
                ValorGrabadoWinStateVentana = CType(Me.WindowState, Integer)
                _IniFile.WriteValue(sectionName, CADENA_WIN_WINDOW_STATE, ValorGrabadoWinStateVentana)
                Dim ValorGrabadoWinVisibilidadVentana As Integer
                ValorGrabadoWinVisibilidadVentana = CType(Me.Visibility, Integer)
                _IniFile.WriteValue(sectionName, CADENA_WIN_WINDOW_VISIBILITY, ValorGrabadoWinVisibilidadVentana)

                Dim ValorGrabadoTamañoFuente As Integer
                ' Math.Round returns a Double rounded half to even, which is then converted to
                ' Integer. For example, 112.6 becomes 113 and 112.5 becomes 112.
                ValorGrabadoTamañoFuente = Math.Round(ElDocumentoMostrado.Zoom, 0)
                _IniFile.WriteValue(sectionName, CADENA_WIN_WINDOW_TAMAÑOFUENTE, ValorGrabadoTamañoFuente)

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
                ' Uses the same report layout as the reader, but names GuardarDatosVentanaEnIni
                ' and adds a line specific to writing.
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
                ' Logged and then rethrown. Because this runs from the Closing handler, the
                ' exception leaves that handler.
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
    ''' The single close path used by the command handler. Close raises Closing, which saves the
    ''' settings.
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

#End Region

#Region "Manejo de Element Hiperlink - control IU"

    ''' <summary>
    ''' Clicking the licence link passes the clicked element on to ExecuteHypeLink.
    ''' </summary>
    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    Private Sub ExecuteHypeLink(sender As Object)
        ' CType throws InvalidCastException when sender is not a Hyperlink, and yields Nothing
        ' only when sender is Nothing.
        Dim Link As Hyperlink = CType(sender, Hyperlink)
        If Link IsNot Nothing Then
            ' Ejecutar el enlace
            Dim abrirEnlace As New Uri(Link.NavigateUri.AbsoluteUri)
            ' NavigateUri must be absolute, because AbsoluteUri is read to build the address. A
            ' failed launch, read from ResultadoOperacion, is logged and not rethrown, so a bad
            ' link leaves the window open.
            Using LaunchUrlBrowser As New Dll_Infraestructura2026.Util.Command.InternetProcessStartUrlCommnad
                LaunchUrlBrowser.Execute(abrirEnlace.AbsoluteUri)
                ' Si se produce una excepcion se escribe en el log
                If Not LaunchUrlBrowser.ResultadoOperacion.IsValid Then
                    Using eventLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                        eventLog.WriteEntryError(LaunchUrlBrowser.ResultadoOperacion.ErrorContent.ToString)
                    End Using
                End If
            End Using
        Else
            Link.IsEnabled = False
        End If
    End Sub

#End Region

End Class
