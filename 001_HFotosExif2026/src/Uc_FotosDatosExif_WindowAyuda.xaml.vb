Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Documents

Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Log



''' <summary>
''' Help window whose settings are kept in one per-user XML INI store. Initialized loads them and
''' Closing saves them. Both paths derive the same file name and section through reflection, so
''' renaming the class or the module starts again from defaults.
''' </summary>
Public Class Uc_FotosDatosExif_WindowAyuda

#Region "Definicion de las constantes" 'Fin de constantes -----------------------------------------------------------------------------------------
    ' Son los valores que se escribiran en el fichero ini
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Key names inside the section. Reading and saving must use the same constant for a value to
    ''' round-trip, so changing a string orphans the value already stored under the old key.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    ''' <summary>
    ''' The viewing mode is stored by enum name and the zoom as text, unlike the numeric keys above.
    ''' </summary>
    Private Const CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE As String = "FlowDocumentReaderViewingMode"
    Private Const CADENA_WIN_ZOOM As String = "FlowZoom"
    ' Valores mínimos 
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' Used as defaults when a key is missing, and by the save path when RestoreBounds holds
    ''' infinite values; nothing here clamps a stored value to these.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460

#End Region 'Fin del apartado de constantes ------------------------------------------------------------------------------------------------------


    '    Inicio trabajo

#Region "Manejadores de eventos " 'Inicio Manejadores Controles
    ''' <summary>
    ''' Initialized runs after the XAML has created ControlVisorTexto and before the window is
    ''' shown, so the reader's mode and zoom can be set here and a restored Left/Top takes effect on
    ''' first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        ' A read failure comes back as InvalidOperationException, so it stops the window from
        ' being built.
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Every close path, whether the Salir button, the Close command or the title bar, passes
    ''' through Closing, so the state is saved once per close. An exception from the save surfaces
    ''' from the Close call.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub


    ''' <summary>
    ''' Called before the settings are read, so anything set here for the same properties is
    ''' overwritten by stored values.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub
#End Region 'Inicio Manejadores Controles


    ' Codigo para el manejo de INI 
    Private Sub LeerDatosVentanaDeIni()
        Try
            Dim NombreFicheroSinExtensonQueAplica As String
            Dim NombreSeccion As String

            'estos dos se quedan fijos y solo se cambia la clase
            NombreFicheroSinExtensonQueAplica = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            NombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            ' Using disposes the store at the end; this read path never calls Flush, since nothing
            ' is written.
            Using archivoIni As IIniFile = New IniFileXml(NombreFicheroSinExtensonQueAplica)

                ' Analisis con [Left] ---------------------------------------------------
                If ((archivoIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, DefaultValue:=VALOR_WIN_LEFT))) > 0 Then
                    ' Es la primera vez , no tenemos ningun valor en el almacen
                    ' ----- Si no aplicar estos dos
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
                        ' Position is restored only when the stored Left is above zero and the
                        ' window is not set to start centred. A stored Left of 0, or a negative
                        ' one, leaves the default placement, while Top is applied as stored.
                        Me.Left = archivoIni.GetDouble(NombreSeccion, CADENA_WIN_LEFT, DefaultValue:=VALOR_WIN_LEFT)
                        Me.Top = archivoIni.GetDouble(NombreSeccion, CADENA_WIN_TOP, DefaultValue:=VALOR_WIN_TOP)
                    End If
                End If

                ' Size is applied unconditionally; with no stored value the window opens at 460 by
                ' 460.
                Me.Width = archivoIni.GetDouble(NombreSeccion, CADENA_WIN_WIDTH, DefaultValue:=VALOR_WIN_WIDTH)
                Me.Height = archivoIni.GetDouble(NombreSeccion, CADENA_WIN_HEIGHT, DefaultValue:=VALOR_WIN_HEIGHT)
                Me.Topmost = archivoIni.GetBoolean(NombreSeccion, CADENA_WIN_TOP_MOST, DefaultValue:=False)
                ' WindowState and Visibility are stored as their integer values, so 0 means Normal
                ' and Visible, and e.g. a stored 2 restores Maximized.
                Me.WindowState = archivoIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_STATE, DefaultValue:=0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                Me.Visibility = archivoIni.GetInt32(NombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, DefaultValue:=0)


                ' Lectura DEL Visor FlowDocumentReader
                Dim valorLeidoStringEnumFlowDocumentReaderViewingMode As String
                ' Saved as the enum name, such as "Scroll". TryParse ignores case and also accepts
                ' a number, so the default "0" maps to Page.
                valorLeidoStringEnumFlowDocumentReaderViewingMode = archivoIni.GetString(NombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, "0")
                Dim parseEnumFlowDocumentReaderViewingMode As FlowDocumentReaderViewingMode
                If [Enum].TryParse(Of FlowDocumentReaderViewingMode)(valorLeidoStringEnumFlowDocumentReaderViewingMode, True, parseEnumFlowDocumentReaderViewingMode) Then
                    ZViewingMode = parseEnumFlowDocumentReaderViewingMode
                Else
                    ' Any unrecognised text falls back to 0, which is Page.
                    ZViewingMode = 0
                End If

                Dim valorLeidoString As String
                valorLeidoString = archivoIni.GetString(NombreSeccion, CADENA_WIN_ZOOM, "100")
                Dim parseDouble As Double
                ' Double.TryParse uses the current culture, like String.Format on save. Because
                ' Zzoom is rounded to a whole number, the text carries no decimal separator and
                ' survives a culture change.
                If [Double].TryParse(valorLeidoString, parseDouble) Then
                    Zzoom = parseDouble
                Else
                    ' The fallback goes through the Zzoom setter, just as a parsed value does.
                    Zzoom = 100
                End If

            End Using


        Catch ex As Exception
            Dim sMsg As String
            ' Builds one multi-line text block holding a timestamp, module > class > method, the
            ' step that failed, and the exception type and message.
            Using writersalida As New StringWriter(CultureInfo.CurrentCulture)
                writersalida.WriteLine("----")
                writersalida.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writersalida.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writersalida.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")

                writersalida.WriteLine("----")
                writersalida.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    writersalida.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writersalida.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writersalida.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writersalida.WriteLine("Message: [{0}]", ex.Message)
                End If
                writersalida.WriteLine("/ Eof")
                writersalida.Flush()
                sMsg = writersalida.ToString()
            End Using

            ' The same text is written to the application log and then thrown as the message of an
            ' InvalidOperationException that wraps the original, so callers see the failure as
            ' well as the log.
            Using LogAplicacion2020 As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                LogAplicacion2020.WriteEntryError(sMsg, System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName)
            End Using

            Throw New InvalidOperationException(sMsg, ex)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        'https://stackoverflow.com/questions/8994924/c-sharp-and-saving-window-positions

        Try

            Dim nombreFicheroSinExtensonQueAplica As String
            Dim nombreSeccion As String
            'estos dos se quedan fijos y solo se cambia la clase
            nombreFicheroSinExtensonQueAplica = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            nombreSeccion = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name


            Using archivoIni As IIniFile = New IniFileXml(nombreFicheroSinExtensonQueAplica)
                ' In Normal state the live bounds are the ones to keep. When maximized or
                ' minimized, RestoreBounds gives the size the window returns to, so a maximized
                ' size is not saved as the normal one.
                If Me.WindowState = WindowState.Normal Then
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.Left)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.Top)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.Width)
                    archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when there are no restore bounds, and Rect.Empty
                    ' has infinite coordinates and size. Each infinite value is replaced by its
                    ' default, e.g. a Left of +∞ is saved as 20.
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left)) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top)) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, VALOR_WIN_TOP)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP, Me.RestoreBounds.Top)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width)) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
                    End If
                    If (Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height)) Then
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
                    Else
                        archivoIni.WriteValue(nombreSeccion, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
                    End If
                End If

                ' Topmost, state and visibility are saved whatever the state, so a window closed
                ' maximized reopens maximized with the normal size stored above.
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_TOP_MOST, Me.Topmost)

                Dim valorTipoEnumerado As New Integer
                ' The enum is stored as its number, e.g. Minimized is written as 1, matching the
                ' GetInt32 read.
                valorTipoEnumerado = CType(Me.WindowState, Integer)
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_STATE, valorTipoEnumerado)

                Dim valorTipoEnumerado2 As New Integer
                valorTipoEnumerado2 = CType(Me.Visibility, Integer)
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_WINDOW_VISIBILITY, valorTipoEnumerado2)

                ' Guardar ViewingMode
                Dim valorEnumestilo As String
                ' ToString gives the name, e.g. TwoPage, which the read side parses back
                ' case-insensitively.
                valorEnumestilo = ZViewingMode.ToString()
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_FLOW_DOCUMENT_READER_VIEWING_MODE, valorEnumestilo)

                Dim valortextDouble As String
                ' Zzoom is already rounded, so e.g. a zoom of 112.6 is written as "113".
                valortextDouble = String.Format("{0}", Zzoom)
                archivoIni.WriteValue(nombreSeccion, CADENA_WIN_ZOOM, valortextDouble)

                'terminada la grabación grabar y cerrar archivo
                archivoIni.Flush()
            End Using 'archivoIni

        Catch ex As Exception
            Dim sMsg As String
            Using writersalida As New StringWriter(CultureInfo.CurrentCulture)
                writersalida.WriteLine("----")
                writersalida.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writersalida.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                writersalida.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writersalida.WriteLine("----")
                writersalida.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    writersalida.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writersalida.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writersalida.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    writersalida.WriteLine("Message: [{0}]", ex.Message)
                End If
                writersalida.WriteLine("/ Eof")
                writersalida.Flush()
                sMsg = writersalida.ToString()
            End Using
            Using LogAplicacion2020 As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                LogAplicacion2020.WriteEntryError(sMsg, System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName)
            End Using

            Throw New InvalidOperationException(sMsg, ex)
        End Try
    End Sub

#Region "Propiedades complejas methodes" 'Inicio de propiedades complejas

    ''' <summary>
    ''' Passes straight through to the reader control, so it can be used only after
    ''' InitializeComponent has created ControlVisorTexto.
    ''' </summary>
    Public Property ZViewingMode() As FlowDocumentReaderViewingMode
        Get
            Return ControlVisorTexto.ViewingMode
        End Get
        Set(value As FlowDocumentReaderViewingMode)
            ControlVisorTexto.ViewingMode = value
        End Set
    End Property

    ''' <summary>
    ''' Rounds half away from zero on both get and set, e.g. 112.5 becomes 113, so only whole zoom
    ''' values are stored or applied.
    ''' </summary>
    Public Property Zzoom() As Double
        Get
            Return Math.Round(ControlVisorTexto.Zoom, 0, MidpointRounding.AwayFromZero)
        End Get
        Set(value As Double)
            Dim valorDecimales As Double
            valorDecimales = Math.Round(value, 0, MidpointRounding.AwayFromZero)
            ControlVisorTexto.Zoom = valorDecimales
        End Set
    End Property

#End Region 'fin de propiedades complejas
#Region "Implementacion de comandos" 'Inicio comandos

    ''' <summary>
    ''' Bound in XAML to ApplicationCommands.Close, which the Salir button issues.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled, so the Salir button is never greyed out.
        e.CanExecute = True
    End Sub

#End Region 'Fin de implementacion de comandos

#Region "methodes" 'Inicio FuncionesMetodos Varios

    ' Accion para cerrar la ventana.
    Private Sub AccionCerrarVentana()
        ' Operacion de cierre de la ventana
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handler for a Hyperlink's Click; the hyperlink itself arrives as sender and is passed on.
    ''' </summary>
    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    Private Sub ExecuteHypeLink(sender As Object)
        'https://stackoverflow.com/questions/5538807/how-to-get-href-of-hyperlink-in-wpf/5539652#5539652
        Dim hp As Hyperlink
        ' CType throws InvalidCastException when sender is not a Hyperlink, so this must be wired
        ' only to Hyperlink elements.
        hp = CType(sender, Hyperlink)
        If (hp IsNot Nothing) Then
            ' AbsoluteUri requires an absolute NavigateUri; a relative one throws here.
            Dim targetUri As New Uri(hp.NavigateUri.AbsoluteUri)
            Using comandoUrl As New InternetProcessStartUrlCommnad
                ' The outcome is read from ResultadoOperacion, and a failure is only logged, with
                ' nothing shown to the user.
                comandoUrl.Execute(targetUri.AbsoluteUri)
                If Not (comandoUrl.ResultadoOperacion.IsValid) Then
                    Using logAplicacion As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                        logAplicacion.WriteEntryError(comandoUrl.ResultadoOperacion.ErrorContent.ToString(), "D:\NET\Definitivos2026\H_FotosExif2026\03_Vistas_Layer\03_30_UC_ControlesUsuario_Locales\Uc_FotosDatosExif_WindowAyuda.xaml.vb")
                    End Using
                End If
            End Using
        Else
            hp.IsEnabled = False
        End If 'if


    End Sub

#End Region 'Fin FuncionesMetodos varios 


End Class
