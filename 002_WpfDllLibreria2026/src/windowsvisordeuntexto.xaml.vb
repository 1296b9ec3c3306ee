Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Ini

Partial Public Class WindowsVisorDeUnTexto

#Region "Constantes de la ventana principal"
    ''' <summary>
    ''' These key names are written to the settings file exactly as spelled, including
    ''' "WindowsVisibility"; renaming one loses the value already saved under the old key.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    ''' <summary>
    ''' These fallbacks are used only when saving, for an infinite RestoreBounds value. Reading
    ''' falls back to 0 for position and 450 for size instead.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400
#End Region

    ''' <summary>
    ''' InitializeComponent finishes the XAML load and raises Initialized, so the stored geometry is
    ''' applied inside the constructor, before the caller can set ZText.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Manejadores de eventos"
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub
    ''' <summary>
    ''' Runs on every close, whether from Accept or the title bar, so the last geometry is written
    ''' each time.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        GuardarDatosVentanaEnIni()
    End Sub
#End Region

#Region "Declaraciones de rutinas y funciones"

    Private Sub InicializacionCamposFormulario()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The settings file is named after this module without its extension, and the section
            ' after this class. The viewer and the dialog therefore share one file but keep
            ' separate sections, and a derived window would still use this class's section.
            Dim psCurrentAssemblyModuleName = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim psCurrentMethodDeclaringTypeName = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objDatosDeConfiguracionAplicacion = New IniFileXml(psCurrentAssemblyModuleName)

                'Si forzamos la posicion del window --- WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner
                'Esta instruccion produciria un error cuando el usuario quiere guardar la posicion y tamaño de la ventana.
                'Si no hay valor almacenado en el fichero ini todos los valores leidos son cero
                '--- Para evitarlo incluimos la condicion de no leer en ini la posicion de la ventana si 
                '--- forzamos a que el window aparezca siempre en el centro de la ventana propietaria
                If (objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, 0) > 0 AndAlso WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner) Then
                    ' Position is applied only when a stored Left above 0 exists and the window is
                    ' not centred on its owner. With no stored value the read returns 0, so the
                    ' default position stays. Top is never applied without Left.
                    Left = objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, 0)
                    Top = objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP, 0)
                End If
                ' A missing key gives 450 x 450.
                Width = objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_WIDTH, 450)
                Height = objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_HEIGHT, 450)
                Topmost = objDatosDeConfiguracionAplicacion.GetBoolean(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP_MOST, False)
                'Los valores se guardan en Ini con una llamada de tipo: objDatosDeConfiguracionAplicacion.WriteValue(...)
                'Los datos se leen con el metodo: objDatosDeConfiguracionAplicacion.GetInt32(...)
                WindowState = objDatosDeConfiguracionAplicacion.GetInt32(psCurrentMethodDeclaringTypeName, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                If WindowState = System.Windows.WindowState.Minimized Then WindowState = System.Windows.WindowState.Normal
                ' WindowState and Visibility are stored as their enum integers and cast straight
                ' back. For example, Maximized and Collapsed are both stored as 2.
                Visibility = objDatosDeConfiguracionAplicacion.GetInt32(psCurrentMethodDeclaringTypeName, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
            End Using
        Catch ex As Exception
            ' Any read failure is rethrown as an InvalidOperationException that carries this text
            ' report, with the original exception as InnerException, so it propagates out of the
            ' Initialized handler.
            Using swSalidaMensajeError = New StringWriter(CultureInfo.CurrentCulture)
                swSalidaMensajeError.WriteLine("----")
                ' "{0,-16}" left-aligns the 12-character label "Fecha local " in 16 columns,
                ' adding 4 spaces. "F" is the full date and long time pattern of the current
                ' culture.
                swSalidaMensajeError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' Module.Name keeps its extension here, unlike the name used for the settings
                ' file.
                swSalidaMensajeError.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swSalidaMensajeError.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                swSalidaMensajeError.WriteLine("----")
                swSalidaMensajeError.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    swSalidaMensajeError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        swSalidaMensajeError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swSalidaMensajeError.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    swSalidaMensajeError.WriteLine("Message: [{0}]", ex.Message)
                End If
                swSalidaMensajeError.WriteLine("/ Eof")
                swSalidaMensajeError.Flush()
                Throw New InvalidOperationException(swSalidaMensajeError.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Live Left, Top, Width and Height are used only in Normal state. Otherwise RestoreBounds
    ''' supplies the rectangle the window returns to when restored.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim psCurrentAssemblyModuleName = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim psCurrentMethodDeclaringTypeName = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objDatosDeConfiguracionAplicacion = New IniFileXml(psCurrentAssemblyModuleName)

                'Si el window se minimiza el valor de las propiedades es siempre 160
                'Si el window se maximixa no devuelve un valor correcto
                'Left Top Width Height ,

                If (WindowState = WindowState.Normal) Then
                    objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, Left)
                    objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP, Top)
                    objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_WIDTH, Width)
                    objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_HEIGHT, Height)

                Else
                    '--- Si la ventana está minimizada o maximizada no se almacena Width or Height en INI
                    'Si recogemos los valores de la propiedad RestoreBounds
                    'los datos almacenados en el fichero Ini son correctos.

                    If (Double.IsPositiveInfinity(RestoreBounds.Left) OrElse Double.IsNegativeInfinity(RestoreBounds.Left)) Then
                        ' RestoreBounds is Rect.Empty when no restore rectangle exists; its
                        ' position is +Infinity and its size -Infinity. Each of the four values is
                        ' checked on its own and replaced by 20, 20, 700 or 400.
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, RestoreBounds.Left)
                    End If

                    If (Double.IsPositiveInfinity(RestoreBounds.Top) OrElse Double.IsNegativeInfinity(RestoreBounds.Top)) Then
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP, RestoreBounds.Top)
                    End If

                    If (Double.IsPositiveInfinity(RestoreBounds.Width) OrElse Double.IsNegativeInfinity(RestoreBounds.Width)) Then
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_WIDTH, RestoreBounds.Width)
                    End If

                    If (Double.IsPositiveInfinity(RestoreBounds.Height) OrElse Double.IsNegativeInfinity(RestoreBounds.Height)) Then
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_HEIGHT, RestoreBounds.Height)
                    End If

                End If

                objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_TOP_MOST, Topmost)
                ' WindowState is saved even when Minimized or Maximized, so the next open applies
                ' that state (Minimized as Normal) on top of the saved restore bounds.
                Dim estadoVentana As Integer = WindowState
                objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_WINDOW_STATE, estadoVentana)
                Dim visibilidad As Integer = Visibility
                objDatosDeConfiguracionAplicacion.WriteValue(psCurrentMethodDeclaringTypeName, CADENA_WIN_WINDOW_VISIBILITY, visibilidad)
                objDatosDeConfiguracionAplicacion.Flush()
            End Using
        Catch ex As Exception
            Using swSalidaMensajeError = New StringWriter(CultureInfo.CurrentCulture)
                swSalidaMensajeError.WriteLine("----")
                swSalidaMensajeError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                swSalidaMensajeError.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                swSalidaMensajeError.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                swSalidaMensajeError.WriteLine("----")
                swSalidaMensajeError.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    swSalidaMensajeError.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        swSalidaMensajeError.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        swSalidaMensajeError.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    swSalidaMensajeError.WriteLine("Message: [{0}]", ex.Message)
                End If
                swSalidaMensajeError.WriteLine("/ Eof")
                swSalidaMensajeError.Flush()
                Throw New InvalidOperationException(swSalidaMensajeError.ToString, ex)
            End Using
        End Try
    End Sub
#End Region

#Region "Custom properties"

    ''' <summary>
    ''' Has no storage of its own; get and set pass straight to the inner multi-line control.
    ''' </summary>
    Public Property ZText As String
        Get
            Return ControlTxtBoxMultiLinea.ZText
        End Get
        Set(value As String)
            ControlTxtBoxMultiLinea.ZText = value
        End Set
    End Property

    Public Property ZSpellCheck As Boolean
        Get
            Return ControlTxtBoxMultiLinea.ZSpellCheck
        End Get
        Set(value As Boolean)
            ControlTxtBoxMultiLinea.ZSpellCheck = value
        End Set
    End Property

#End Region

#Region "Manejadores evento Command CommandBindings"

    ''' <summary>
    ''' Close raises Closing, which saves the settings. No DialogResult is set, so this works for a
    ''' window opened with Show.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '####################################################################
        '--- Comportamiento de la ventana tipo modeless Dialog_Vs_Modeless
        'Cerramos el formulario
        Close()
        '--- Fin comportamiento de la ventana tipo modeless Dialog_Vs_Modeless
        '####################################################################

        'Establecemos que el comando ha sido procesado, no se notificara mas el evento
        'recibido. No seguira buscando otros Binging en otros niveles que coincidan
        'con el evento lanzado.
        e.Handled = True


    End Sub
    ''' <summary>
    ''' Accept stays enabled even for empty text, unlike in the dialog.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        'El boton Aceptar esta siempre habilitado
        e.CanExecute = True

    End Sub
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'Establecemos que el comando de 'cerrar la ventana' ha sido procesado, no se notificara mas el evento
        'recibido. No seguira buscando otros Binging en otros niveles que coincidan
        'con el evento lanzado.
        e.Handled = True
    End Sub


#End Region


End Class
