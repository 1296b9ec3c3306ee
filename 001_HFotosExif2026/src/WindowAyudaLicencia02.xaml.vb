Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Ini
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

''' <summary>
''' Inicialmente esta ventana tenía que contener el formulario de cobro para que salieran todos los datos en una sola ventana.
''' Parece ser que con los datos que se mostraban sobre ir al formulario de datos que te cobraban 1 dolar, hubo gente que entró y salió sin pagar 1 dolar y aperecían como usuarios inscritos y legales en la lista de ´usuarios legales.
''' </summary>
''' <remarks></remarks>
Partial Public Class WindowAyudaLicencia02
    Inherits System.Windows.Window


#Region " 1. Constantes nombres configuración y valores por Defecto"

    ''' <summary>
    ''' Key names within the window's section of the settings store. LeerDatosVentanaDeIni reads
    ''' them and GuardarDatosVentanaEnIni writes them back, so renaming one orphans the value saved
    ''' under the old name.
    ''' </summary>
    Private Const CADENA_WIN_LEFT As String = "Left"              'windowsAyudaLicencia02 left="20"
    Private Const CADENA_WIN_TOP As String = "Top"               'windowsAyudaLicencia02 top="20"
    Private Const CADENA_WIN_WIDTH As String = "Width"           'windowsAyudaLicencia02 width="460"
    Private Const CADENA_WIN_HEIGHT As String = "Height"          'windowsAyudaLicencia02 height="460"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"   'windowsAyudaLicencia02 state="0" ==> (Usado Enum) >>>> Normal=0, Minimized=1, Maximized=2.
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"
    Private Const CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE As String = "FlowDocumentReaderViewingMode"
    Private Const CADENA_WIN_ZOOM As String = "FlowZoom"

    ''' <summary>
    ''' Fallbacks used when a key is missing on read and when RestoreBounds is infinite on save.
    ''' They match the XAML attributes, so a first run and a fallback look the same.
    ''' </summary>
    Private Const VALOR_WIN_LEFT As Integer = 20                'windowsAyudaLicencia02 left="20"
    Private Const VALOR_WIN_TOP As Integer = 20                'windowsAyudaLicencia02 top="20"
    Private Const VALOR_WIN_WIDTH As Integer = 460               'windowsAyudaLicencia02 width="460"
    Private Const VALOR_WIN_HEIGHT As Integer = 460                'windowsAyudaLicencia02 height="460"

#End Region


#Region "2. Constructores."

    ''' <summary>
    ''' InitializeComponent builds the XAML tree and raises Initialized, whose handler loads the
    ''' saved settings. Because of that order, stored values override the XAML attributes, and
    ''' ControlVisorTexto already exists when ZViewingMode and Zzoom are set.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub

#End Region

#Region "3. Eventos Sobre-escritos del los controles."

    ''' <summary>
    ''' 1º Evento que se lanza, una vez lanzados los constructores,
    ''' sirve para incializar todos los componentes de la ventana, menos los que se tengan que inicializar
    ''' antes que la ventana.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainWindow_Initialized(ByVal sender As Object, e As EventArgs) Handles Me.Initialized

        'Incializar RadioButton
        InicializacionCamposFormulario()

        'Inicializar tamaño y posicion de la ventana con valores por defecto
        LeerDatosVentanaDeIni()

    End Sub

    ''' <summary>
    ''' Evento invocado cuando la ventana se está cerrando.
    ''' Aquí se llama al proceso que guarda su tamaño, posición y estado en el archivo de configuración .ini.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        'ESCRITURA 
        GuardarDatosVentanaEnIni()

    End Sub

    ''' <summary>
    '''Incializar RadioButton
    ''' </summary>
    Private Sub InicializacionCamposFormulario()
    End Sub

#End Region

#Region "4.Ini File utilities.>"

    ''' <summary>
    ''' Lectura de los datos de la ventana desde el archivo de configuración .ini.
    ''' Si no hay datos, se usan valores por defecto.
    ''' Si hay datos, se convierten a los tipos adecuados y se restauran el tamaño, la posición y el estado de la ventana.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()

        ' Any failure in the block below is logged and rethrown, so a read error surfaces while
        ' the window is being created instead of leaving it half-restored.
        Try

            ' The settings file is named after the running module without its extension; for
            ' example, a module Fotos.exe gives Fotos.
            Dim nombreArchivoConfiguracion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            Using ini As IIniFile = New IniFileXml(nombreArchivoConfiguracion)
                ' The section name is the declaring class name, and the save method computes it
                ' the same way so both address the same section.
                Dim nombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
                'windowsAyudaLicencia02 left="20"
                If ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT) > 0 AndAlso
    Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterScreen AndAlso
    Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then
                    ' Position is restored only when the stored Left is above zero and the window
                    ' is not set to centre itself. A stored Left of 0 or -8, for instance, leaves
                    ' the XAML 20,20 in place, and Top is never restored on its own.
                    Me.Left = ini.GetDouble(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Me.Top = ini.GetDouble(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                End If
                ' Size is restored in every case, even when the position was skipped.
                Me.Width = ini.GetDouble(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                Me.Height = ini.GetDouble(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)

                Me.Topmost = ini.GetBoolean(nombreSeccion, CADENA_WIN_TOP_MOST, False)

                ' The state is stored as its integer value, so a stored 2 opens the window
                ' maximized.
                Me.WindowState = CType(ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_STATE, CType(System.Windows.WindowState.Normal, Integer)), System.Windows.WindowState)
                If Me.WindowState = System.Windows.WindowState.Minimized Then Me.WindowState = System.Windows.WindowState.Normal
                ' Visibility round-trips the same way, through its integer value.
                Me.Visibility = CType(ini.GetInt32(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, CType(System.Windows.Visibility.Visible, Integer)), System.Windows.Visibility)

                Dim enumPropiedadVisorTextoViewingMode As System.Windows.Controls.FlowDocumentReaderViewingMode
                ' The default text "0" parses to the enum member whose value is 0. A stored name
                ' such as "Scroll" or "scroll" parses because case is ignored. Only text that
                ' fails to parse falls back to Scroll.
                If [Enum].TryParse(ini.GetString(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, "0"), True, enumPropiedadVisorTextoViewingMode) Then
                    ' Setting the property pushes the mode straight to the reader control.
                    Me.ZViewingMode = enumPropiedadVisorTextoViewingMode
                Else
                    Me.ZViewingMode = System.Windows.Controls.FlowDocumentReaderViewingMode.Scroll
                End If

                Dim Zoom As Double
                Dim ok As Boolean
                ' Parsing uses the current culture, the same one that formats the value on save;
                ' the saved value is already a whole number, such as "125".
                ok = Double.TryParse(ini.GetString(nombreSeccion, CADENA_WIN_ZOOM, "100"), Zoom)
                If ok Then
                    ' Zzoom rounds before applying, so a hand-edited 112.5 becomes 113.
                    Me.Zzoom = Zoom
                Else
                    Me.Zzoom = 100
                End If

            End Using

        Catch ex As Exception

            ' The catch builds a multi-line report: a separator, the local time in the full
            ' date-time pattern, module > class > method, the exception type and message, and an
            ' end marker.
            Dim msgError As String
            Using writer As System.IO.StringWriter = New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                writer.WriteLine(New String("-"c, 4))
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine(New String("-"c, 4))
                writer.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                msgError = writer.ToString()
            End Using
            ' The report goes to the application log named after the module before being rethrown,
            ' with the original exception kept as the inner exception.
            Using log As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                log.WriteEntryError(msgError)
            End Using
            ' Rethrowing here sends the exception out of the Initialized handler, so the code
            ' creating the window has to deal with it.
            Throw New InvalidOperationException(msgError, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Escritura de los datos de la ventana en el archivo de configuración .ini.
    ''' Guardar en IniFile la posición y tamaño de la ventana que se está cerrando
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()

        Try
            ' Uses the same file and section as the read method; the two must stay in step or the
            ' saved values will not be found.
            Dim nombreArchivoConfiguracion As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)
            Using ini As IIniFile = New IniFileXml(nombreArchivoConfiguracion)
                Dim nombreSeccion As String = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
                ' In Normal state the live bounds are the ones to keep. When minimized or
                ' maximized, Left, Top, Width and Height describe the current state, so
                ' RestoreBounds supplies the normal rectangle instead.
                If (Me.WindowState = System.Windows.WindowState.Normal) Then
                    'You must still retrieve the value of the size and position settings from the RestoreBounds property if it is invalid, as is the case when the initial WindowState is WindowState.Maximized.
                    'If the WindowState property is WindowState.Normal, RestoreBounds specifies the same rectangle as the Left, Top, Width, and Height properties
                    'https://learn.microsoft.com/en-us/dotnet/desktop/wpf/windows/how-to-restore-window-size-position-and-state?view=netframeworkdesktop-4.8
                    ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when there is no restore rectangle: its Left and
                    ' Top are positive infinity and its Width and Height negative infinity. Each
                    ' coordinate is checked so that an infinity is replaced by its default instead
                    ' of being written.
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
                        ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        ini.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost is written as a Boolean and read back with GetBoolean, which falls back
                ' to False.
                ini.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                'https://www.sysadmit.com/2016/08/wpf-wpf-visual-c.html
                Dim value As Integer = CType(Me.WindowState, System.Windows.WindowState)
                ' The state is saved too; a window closed while minimized opens normal next time.
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, value)

                Dim value1 As Integer = CType(Me.Visibility, System.Windows.Visibility)
                ini.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, value1)

                'https://stackoverflow.com/questions/576623/setting-enum-using-string
                'https://www.geeksforgeeks.org/c-sharp/c-sharp-enum-to-string-method/
                'https://learn.microsoft.com/en-us/dotnet/api/system.enum.tostring?view=net-10.0#system-enum-tostring(system-string)
                Dim valor1 As String = Me.ZViewingMode.ToString()
                ' Saved as the member name, such as "Scroll", which the case-insensitive
                ' Enum.TryParse on read accepts.
                ini.WriteValue(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, valor1)

                ' Zzoom returns the zoom already rounded, so this string is a whole number
                ' formatted with the current culture.
                Dim valor2 As String = $"{Zzoom}"
                ini.WriteValue(nombreSeccion, CADENA_WIN_ZOOM, valor2)

                ini.Flush()
            End Using



        Catch ex As Exception

            ' Same report format as the read method, differing only in the phrase about writing,
            ' so log entries from both read alike.
            Dim msgError As String
            Using writer As System.IO.StringWriter = New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                writer.WriteLine(New String("-"c, 4))
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name)
                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine(New String("-"c, 4))
                writer.WriteLine("Mensaje de error del sistema:")
                If (ex Is Nothing) Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If (ex.GetType() Is Nothing) Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString)
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")
                writer.Flush()
                msgError = writer.ToString()
            End Using
            Using log As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                log.WriteEntryError(msgError)
            End Using
            ' Because this runs from the Closing handler, a save failure is raised out of the
            ' closing sequence after being logged.
            Throw New InvalidOperationException(msgError, ex)

        End Try


    End Sub

#End Region

#Region "5. Ejemplo 001_Carga de Documento Flow "

    Public Property ZViewingMode() As System.Windows.Controls.FlowDocumentReaderViewingMode
        Get
            ' Getter and setter pass straight through to the reader, so the property always
            ' reflects any mode the user picked in the reader's own toolbar.
            Return ControlVisorTexto.ViewingMode
        End Get
        Set(ByVal value As FlowDocumentReaderViewingMode)
            ControlVisorTexto.ViewingMode = value
        End Set
    End Property

    Public Property Zzoom() As Double
        Get
            ' The reader's zoom is rounded to a whole percent with halves away from zero, so 112.5
            ' reads as 113, and the value saved is the one restored.
            Return Math.Round(ControlVisorTexto.Zoom, 0, MidpointRounding.AwayFromZero)
        End Get
        Set(ByVal value As Double)
            ' Rounding in the setter as well keeps the applied zoom a whole number whatever the
            ' settings file contains.
            Dim val As Double = Math.Round(value, 0, MidpointRounding.AwayFromZero)
            ControlVisorTexto.Zoom = val
        End Set
    End Property

    ''' <summary>
    ''' fin de la aplicacion por presion ctrl+F4 comando user defined
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Both Ctrl+F4 and the Salir button reach this handler through ApplicationCommands.Close.
        ' Closing the window here raises Closing, which saves the settings.
        AccionCerrarVentana()

    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always True, so the close command, and the Salir button bound to it, are never disabled.
        e.CanExecute = True
    End Sub

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

#End Region


#Region "7. Hyperlink sin Control.. Con CommbandExternalProcessStartUrlCommnad_ClickOnce"

    ''' <summary>
    ''' Both hyperlinks in the document share this handler. Each carries its own NavigateUri, so the
    ''' address comes from whichever link was clicked.
    ''' </summary>
    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)

        ExecuteHypeLink(sender)

    End Sub

    ''' <summary>
    ''' Ejecución del Hyperlink mediante el comando NET Windows Presentation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub ExecuteHypeLink(ByVal sender As Object)
        ' CType throws if sender is not a Hyperlink, so this handler may only be attached to
        ' Hyperlink elements.
        Dim hyperlink As Hyperlink = CType(sender, Hyperlink)
        If (hyperlink IsNot Nothing) Then
            ' Only absolute addresses work here, because Uri.AbsoluteUri throws for a relative
            ' NavigateUri.
            Dim uri As Uri = New Uri(hyperlink.NavigateUri.AbsoluteUri)
            Using cmd As Dll_Infraestructura2026.Util.Command.InternetProcessStartUrlCommnad = New InternetProcessStartUrlCommnad()
                cmd.Execute(uri.AbsoluteUri)
                ' A failed result is logged and nothing is shown to the user; the link stays
                ' enabled so it can be clicked again.
                If cmd.ResultadoOperacion.IsValid = False Then
                    Using log As Dll_Infraestructura2026.Util.Log.LogAplicacion2020 = New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(Reflection.MethodInfo.GetCurrentMethod().Module.Name)
                        log.WriteEntryError((CType(cmd.ResultadoOperacion.ErrorContent, Object)).ToString())
                    End Using
                    Return
                End If
            End Using
        Else
            hyperlink.IsEnabled = False
        End If

    End Sub

#End Region

End Class
