Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Imports System.IO
Imports System.Globalization
Imports Dll_Infraestructura2026.Util.Ini
Imports System.Reflection


''' <summary>
''' Modal dialog that builds one text value from two controls: the date comes from ControlCalendario
''' and the time from ControlTimePicker2020, and the result is shown in the read-only LocalTextBox.
''' Its window geometry is read from an IniFileXml store once initialization completes and written
''' back on every close, whether the user accepted or cancelled.
''' </summary>
Friend Class Window_Wpf_EntraFechaDialog


#Region "Constantes"

    'Nombres de elementos en el Fichero Ini (Secciones y claves)
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' All keys live in one section of the Ini store. Reader and writer use the same constants, so
    ''' renaming a key string, including the spelling WindowsVisibility, orphans values that are
    ''' already stored.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    'Valores por defecto para una ventana standard, por si ocurre alguna anormalidad
    'de funcionamiento, que no quita la ventana fuera de la pantalla
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' These defaults are written only when RestoreBounds holds infinity while saving.
    ''' LeerDatosVentanaDeIni has its own fallbacks: 0 for position and 450 for size.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 700
    Private Const VALOR_WIN_HEIGHT As Integer = 400

#End Region

    ''' <summary>
    ''' The composite format receives year, month, day, hour, minute and second as arguments 0 to 5,
    ''' zero-padded to 4 and 2 digits. For example, 2024, 3, 7, 9, 5, 2 gives "2024-03-07 T
    ''' 09:05:02". The ZDateTime getter parses this text with Date.Parse, so any new format must
    ''' stay parseable under the current culture.
    ''' </summary>
    Protected Friend Property ZCadenaFormato As String = "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"


#Region "Constructor"
    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Public Sub New()
        ' Initialized is raised during construction, so MainWindow_Initialized and the Ini read
        ' happen here, before the controls get the current date.
        MyBase.New()

        ' InitializeComponent must run first, because it creates ControlCalendario,
        ' ControlTimePicker2020 and LocalTextBox.
        Me.InitializeComponent()

        'Situa el dia por defecto a fecha actual
        ControlCalendario.DisplayDate = DateTime.Now
        ' DisplayDate is set before SelectedDate, and any EscribeTextoHora call from that change
        ' returns early while SelectedDate is still Nothing. Setting SelectedDate raises
        ' SelectedDatesChanged, which writes the text.
        ControlCalendario.SelectedDate = DateTime.Now

        'Situa la hora por defecto a hora actual
        ControlTimePicker2020.ZDateTime = DateTime.Now

    End Sub 'Constructor
#End Region

    ''' <summary>
    ''' While True, EscribeTextoHora returns without doing anything. This stops nested change events
    ''' from re-entering it while it writes LocalTextBox.Text.
    ''' </summary>
    Private localSemafaroEstoyEscribiendoTextoHora As Boolean


#Region "_INICIALIZACION_FORMULARIO_"

    ''' <summary>
    ''' Operaciones de Inicializacion 
    ''' y presentacion de ventana formulario
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        InicializacionCamposFormulario()

        ' An InvalidOperationException thrown by the read leaves this Initialized handler, and
        ' therefore leaves the constructor.
        LeerDatosVentanaDeIni()

    End Sub 'MainWindow_Initialized


    ''' <summary>
    ''' Evento de control para el cierre de la ventana
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        'Px Procesos necesarios para guardar el estado de los 
        'diferentes controles antes de cerrar la ventana.
        GuardarDatosVentanaEnIni()

    End Sub 'MainWindow_Closing

    ''' <summary>
    ''' Operaciones de inicialización de todos los 
    ''' controles que forman parte del formulario.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub 'InicializacionCamposFormulario

#End Region

#Region "_OPERACIONES_GUARDAR_LEER_INI_XML_"
    ''' <summary>
    ''' Lee los datos de ventana de configuración en Ini 
    ''' no hay que usar estos datos para conf. posición ventana.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            'Lee los datos de ventana de configuración en Ini
            Dim LocalNombreFicheroIniXml As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            ' The section is the declaring type's name, Window_Wpf_EntraFechaDialog.
            Dim LocalNombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            Using LocalFicheroIniXml As IniFileXml = New IniFileXml(LocalNombreFicheroIniXml)

                'Lee los datos de ubicación Left/Top/Width/Heigth/(opcional WindowsState)
                If LocalFicheroIniXml.GetDouble(LocalNombreSeccion, CADENA_WIN_LEFT, 0) > 0 AndAlso Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                    Me.Left = LocalFicheroIniXml.GetDouble(LocalNombreSeccion, CADENA_WIN_LEFT, 0)
                    Me.Top = LocalFicheroIniXml.GetDouble(LocalNombreSeccion, CADENA_WIN_TOP, 0)
                End If

                'Lee los datos de tamaño Width/Heigth/(opcional WindowsState)
                Me.Width = LocalFicheroIniXml.GetDouble(LocalNombreSeccion, CADENA_WIN_WIDTH, 450)
                Me.Height = LocalFicheroIniXml.GetDouble(LocalNombreSeccion, CADENA_WIN_HEIGHT, 450)

                Me.Topmost = LocalFicheroIniXml.GetBoolean(LocalNombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The stored integer is converted to the enum: 0 is Normal (the default), 1 is
                ' Minimized and 2 is Maximized.
                Me.WindowState = LocalFicheroIniXml.GetInt32(LocalNombreSeccion, CADENA_WIN_WINDOW_STATE, WindowState.Normal)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
                ' The stored integer is converted the same way: 0 is Visible, 1 is Hidden and 2 is
                ' Collapsed.
                Me.Visibility = LocalFicheroIniXml.GetInt32(LocalNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, Visibility.Visible)

            End Using 'FichIni

        Catch ex As Exception
            ' The message gathers local time, module, type, method, exception type and exception
            ' message. It is rethrown with the original exception kept as InnerException.
            Dim Msg As String
            Using strwrite As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                strwrite.WriteLine("----")
                strwrite.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                ' GetCurrentMethod inside the Catch still returns this method, so the line names
                ' LeerDatosVentanaDeIni.
                strwrite.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                strwrite.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                strwrite.WriteLine("----")
                strwrite.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strwrite.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strwrite.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strwrite.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    strwrite.WriteLine("Message: [{0}]", ex.Message)
                End If
                strwrite.WriteLine("/ Eof")
                strwrite.Flush()
                Msg = strwrite.ToString()
            End Using
            Throw New InvalidOperationException(Msg, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Runs from the Closing handler on every close, so accepting and cancelling both persist the
    ''' geometry.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim LocalNombreFicheroIniXml As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
            Dim LocalNombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name

            Using LocalFicheroIniXml As IniFileXml = New IniFileXml(LocalNombreFicheroIniXml)

                ' In the Normal state the live Left, Top, Width and Height are the real geometry.
                ' When maximized or minimized they describe that state instead, so RestoreBounds
                ' is used below.
                If Me.WindowState = WindowState.Normal Then

                    'Caso de estado normal, se utilizan valores de posición y tamaño actuales
                    LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_TOP, Me.Top)

                    LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds can be Rect.Empty, whose Left and Top are positive infinity
                    ' and whose Width and Height are negative infinity. Both infinities are
                    ' checked on each coordinate so a default is written instead.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If

                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                ' The enum is stored as Int32 so it round-trips through GetInt32 in
                ' LeerDatosVentanaDeIni; Maximized is stored as 2.
                Dim LocalWindowStateTemp As System.Int32 = Me.WindowState
                LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_WINDOW_STATE, LocalWindowStateTemp)

                Dim LocalWindowVisibilityTemp As System.Int32 = Me.Visibility
                LocalFicheroIniXml.WriteValue(LocalNombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, LocalWindowVisibilityTemp)

                ' Flush is called on the pending writes before the Using block disposes the store.
                LocalFicheroIniXml.Flush()
            End Using 'FichIni
        Catch ex As Exception
            Dim Msg As String
            Using strwrite = New System.IO.StringWriter(CultureInfo.CurrentCulture)
                strwrite.WriteLine("----")
                strwrite.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strwrite.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                strwrite.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                strwrite.WriteLine("----")
                strwrite.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    strwrite.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        strwrite.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strwrite.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    strwrite.WriteLine("Message: [{0}]", ex.Message)
                End If
                strwrite.WriteLine("/ Eof")
                strwrite.Flush()
                Msg = strwrite.ToString()
            End Using
            ' Because this runs inside Closing, the exception surfaces from the Close call in the
            ' command handlers.
            Throw New InvalidOperationException(Msg, ex)
        End Try
    End Sub

#End Region


#Region "ControlComandosMenuBarraBotones"

    ''' <summary>
    ''' Accion del comando para el botón
    ''' de aceptar el dialogo y cerrar la ventana en curso
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        'Cierra la ventana (como usuario ha aceptado el dialogo), y se hace esta comprobación
        ' con éxito por el programador que ha lanzado
        Me.DialogResult = True
        ' Assigning DialogResult is valid only for a window opened with ShowDialog, and that value
        ' is what ShowDialog returns to the caller.
        Close()
        ' Marking the command handled stops it from routing further, so the Help command is
        ' consumed here and nowhere else.
        e.Handled = True

    End Sub 'BotonAceptarCommandBinding_Executed

    ''' <summary>
    ''' Accept is bound to the Help command, reached by the F1 key and by ButtonAceptar, which is
    ''' IsDefault so Enter also triggers it. Always returning True keeps it enabled whatever the
    ''' text holds.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub 'BotonAceptarCommandBinding_CanExecute


    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        'Cierra la ventana (como usuario ha cancelado el dialogo), y se hace esta comprobación
        ' por el programador que ha lanzado
        Me.DialogResult = False
        Close()
        e.Handled = True

    End Sub 'BotonCancelarCommandBinding_Executed

    ''' <summary>
    ''' Cancel is bound to the Close command through ButtonCancelar, which is IsCancel so Escape
    ''' triggers it. It is always enabled.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub 'BotonCancelarCommandBinding_CanExecute

#End Region


#Region "Public_utilidades"


    ''' <summary>
    ''' Returns an empty string instead of failing if LocalTextBox has not been created.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            If (LocalTextBox Is Nothing) Then Return String.Empty
            Return (LocalTextBox.Text)
        End Get
    End Property


    Public Property ZDateTime As Date
        Get
            ' Empty text, which is what the setter produces for DateTime.MinValue, is returned
            ' as DateTime.MinValue.
            If String.IsNullOrEmpty(LocalTextBox.Text) Then Return DateTime.MinValue
            Return Date.Parse(LocalTextBox.Text)
        End Get
        Set(ByVal value As Date)
            ' Updating the controls can raise their change events and rewrite the text through
            ' EscribeTextoHora. The assignment on the last line then sets the final text.
            ControlCalendario.SelectedDate = value
            ControlCalendario.DisplayDate = value
            ControlTimePicker2020.ZDateTime = value

            LocalTextBox.Text = ZEscribeFechaToString(value)
        End Set
    End Property


    Public Function ZEscribeFechaToString(ByVal paramDateTime As Date) As String
        ' DateTime.MinValue is treated as "no date" and yields empty text; every other value is
        ' formatted with ZCadenaFormato.
        If (paramDateTime = DateTime.MinValue) Then Return String.Empty
        Return String.Format(Me.ZCadenaFormato, paramDateTime.Year, paramDateTime.Month, paramDateTime.Day, paramDateTime.Hour, paramDateTime.Minute, paramDateTime.Second)
    End Function


#End Region


#Region "Eventos_Controles"

    Private Sub ControlCalendario_SelectedDatesChanged(sender As Object, e As SelectionChangedEventArgs)
        EscribeTextoHora()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Changing the displayed month also rebuilds the text. The result depends only on SelectedDate
    ''' and the picker's time, so it comes out unchanged.
    ''' </summary>
    Private Sub ControlCalendario_DisplayDateChanged(sender As Object, e As System.Windows.Controls.CalendarDateChangedEventArgs) Handles ControlCalendario.DisplayDateChanged
        EscribeTextoHora()
    End Sub


    Private Sub ControlTimePicker2020_ZTextChanged(sender As Object, e As EventArgs) Handles ControlTimePicker2020.ZTextChanged
        EscribeTextoHora()
    End Sub

    Private Sub EscribeTextoHora()


        ' Guards against calls arriving before the ControlCalendario field has been assigned.
        If (ControlCalendario Is Nothing) Then Exit Sub

        ' When no date is selected, the previous text is left as it was.
        If ControlCalendario.SelectedDate IsNot Nothing AndAlso ControlTimePicker2020 IsNot Nothing AndAlso Not Me.localSemafaroEstoyEscribiendoTextoHora Then

            localSemafaroEstoyEscribiendoTextoHora = True 'Antirecursividad

            Dim UnaFecha As Date = ControlCalendario.SelectedDate.Value
            Dim UnaHora As Date = ControlTimePicker2020.ZDateTime

            ' Only the date part is taken from the calendar and only the time part from the
            ' picker. For example, calendar 2024-03-07 and picker 09:05:02 give "2024-03-07 T
            ' 09:05:02".
            Dim EnDateTimeString As String = String.Format(Me.ZCadenaFormato, UnaFecha.Year, UnaFecha.Month, UnaFecha.Day, UnaHora.Hour, UnaHora.Minute, UnaHora.Second)

            LocalTextBox.Text = EnDateTimeString

            localSemafaroEstoyEscribiendoTextoHora = False 'Antirecursividad
        End If

    End Sub


    ''' <summary>
    ''' Resets both controls to the current moment. DisplayDate is set first so the calendar also
    ''' scrolls to the current month.
    ''' </summary>
    Private Sub ButtonFechaAhora_Click(sender As Object, e As RoutedEventArgs)
        ControlCalendario.DisplayDate = DateTime.Now
        ControlCalendario.SelectedDate = DateTime.Now

        ControlTimePicker2020.ZDateTime = DateTime.Now
    End Sub
#End Region

End Class 'Window_Wpf_EntraFechaDialog
