Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Ini

Partial Public Class WindowsVisorDeUnTextoDialog

#Region "Constantes de la ventana principal"

    ''' <summary>
    ''' The same key names as the viewer, but written under this class's own section, so the two
    ''' windows never overwrite each other.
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
    ''' falls back to 0 for position and 450 for size.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400
#End Region

    ''' <summary>
    ''' InitializeComponent raises Initialized, so the stored geometry is applied during
    ''' construction, before ZText can be set.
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
    ''' Closing also fires when setting DialogResult closes the window, so both Accept and Cancel
    ''' save the settings.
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
            ' The file is named after this module without its extension, and the section after
            ' this declaring class.
            Dim psCurrentAssemblyModuleName = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim psCurrentMethodDeclaringTypeName = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using objDatosDeConfiguracionAplicacion = New IniFileXml(psCurrentAssemblyModuleName)

                'Si forzamos la posicion del window --- WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner
                'Esta instruccion produciria un error cuando el usuario quiere guardar la posicion y tamaño de la ventana.
                'Si no hay valor almacenado en el fichero ini todos los valores leidos son cero
                '--- Para evitarlo incluimos la condicion de no leer en ini la posicion de la ventana si 
                '--- forzamos a que el window aparezca siempre en el centro de la ventana propietaria
                If (objDatosDeConfiguracionAplicacion.GetDouble(psCurrentMethodDeclaringTypeName, CADENA_WIN_LEFT, 0) > 0 AndAlso WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner) Then
                    ' Position is applied only for a stored Left above 0 and when the window is
                    ' not centred on its owner. A missing value reads as 0 and leaves the default
                    ' position. Top is never applied without Left.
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
                ' WindowState and Visibility come back from their stored enum integers, e.g. 2 for
                ' Maximized or Collapsed.
                Visibility = objDatosDeConfiguracionAplicacion.GetInt32(psCurrentMethodDeclaringTypeName, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)
            End Using
        Catch ex As Exception
            ' A read failure is rethrown as an InvalidOperationException that carries this report,
            ' with the original as InnerException.
            Using swSalidaMensajeError = New StringWriter(CultureInfo.CurrentCulture)
                swSalidaMensajeError.WriteLine("----")
                ' The 12-character label is padded to 16 columns. "F" gives the full date and long
                ' time pattern of the current culture.
                swSalidaMensajeError.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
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
    ''' Live bounds are used only in Normal state. Minimized or Maximized windows save RestoreBounds
    ''' instead.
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
                        ' An empty RestoreBounds has +Infinity position and -Infinity size. Each
                        ' value is replaced separately by 20, 20, 700 or 400.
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
                ' The state is saved as an integer even when Minimized or Maximized, and is
                ' reapplied on the next open, Minimized as Normal.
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
    ''' Accept's enabled state is computed from this value; get and set pass through to the inner
    ''' control.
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
    ''' Setting DialogResult closes the modal window and makes ShowDialog return True. WPF throws
    ''' InvalidOperationException if the window was opened with Show instead.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '###################################################################################
        'Con esta propiedad: DialogResult = True el boton Aceptar cierra la ventana modal
        DialogResult = True
        '###################################################################################

        'Establecemos que el comando ha sido procesado, no se notificara mas el evento
        'recibido. No seguira buscando otros Binging en otros niveles que coincidan
        'con el evento lanzado.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' For example, "   " disables Accept and " a" enables it.
    ''' </summary>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        'Condicional para habilitar los botones de pantalla
        'Valores posibles: Null, Empty o WhiteSpace ---> CanExecute = False
        e.CanExecute = Not (String.IsNullOrWhiteSpace(ControlTxtBoxMultiLinea.ZText))

    End Sub
    ''' <summary>
    ''' Cancel makes ShowDialog return False. Closing from the title bar leaves DialogResult unset,
    ''' and ShowDialog also returns False.
    ''' </summary>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '###############################################################################
        'Con esta propiedad: DialogResult = False el boton Cancelar cierra la ventana modal
        DialogResult = False
        '###############################################################################

        'Establecemos que el comando de 'cerrar la ventana' ha sido procesado, no se notificara mas el evento
        'recibido. No seguira buscando otros Binging en otros niveles que coincidan
        'con el evento lanzado.
        e.Handled = True
    End Sub

#End Region

#Region "Manejadores de eventos visuales de los controles / Button / Checkbox / etc..."

    'Eventos visuales generados por los controles de la ventana.

    Private Sub ControlTxtBoxMultiLinea_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlTxtBoxMultiLinea.ZValueChanged
        ' Each value change in the inner control puts keyboard focus back on it.
        ControlTxtBoxMultiLinea.Focus()
    End Sub

#End Region

End Class
