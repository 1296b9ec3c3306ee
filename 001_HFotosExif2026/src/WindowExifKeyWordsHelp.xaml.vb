Option Strict On
Option Explicit On
Option Infer Off


Imports System
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input

Imports Dll_Infraestructura2026.System2026
Imports Dll_Infraestructura2026.Util.Ini
Imports Dll_Infraestructura2026.Util.Ini.CString
Imports Dll_Infraestructura2026.Util.Ini.CInteger
Imports Dll_Infraestructura2026.Util.Ini.CBoolean

''' <summary>
''' Interaction logic for WindowExifKeyWordsHelp.xaml
''' </summary>
Public Class WindowExifKeyWordsHelp
    Inherits System.Windows.Window

#Region "Constantes"

    'Cadenas de caracteres para leer y grabar el INI file.
    Private Const CADENA_WIN_LEFT As String = "Left"
    ''' <summary>
    ''' Each key name pairs one Get call in LeerDatosVentanaDeIni with one WriteValue in
    ''' GuardarDatosVentanaEnIni. Renaming a key means values already saved under the old name
    ''' are no longer read.
    ''' </summary>
    Private Const CADENA_WIN_TOP As String = "Top"
    Private Const CADENA_WIN_WIDTH As String = "Width"
    Private Const CADENA_WIN_HEIGHT As String = "Height"
    Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
    Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
    ''' <summary>
    ''' The stored key text is "WindowsVisibility", which differs from the constant's name.
    ''' Reading and writing both go through this constant, so they stay consistent.
    ''' </summary>
    Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"

    'Valores por defecto que se guardan en el INI file
    Private Const VALOR_WIN_LEFT As Integer = 20
    ''' <summary>
    ''' These fallbacks are written only by GuardarDatosVentanaEnIni, when the window closes
    ''' while not Normal and a RestoreBounds value is infinite. Reading uses its own fallbacks
    ''' of 0 and 450.
    ''' </summary>
    Private Const VALOR_WIN_TOP As Integer = 20
    Private Const VALOR_WIN_WIDTH As Integer = 460
    Private Const VALOR_WIN_HEIGHT As Integer = 460


#End Region

    ''' <summary>
    ''' Constructor de la clase.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Carga de datos y descarga de datos"
    ''' <summary>
    ''' Manejador del evento Initialized de la ventana. Se ejecuta antes del evento Load.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As System.Object,
                                       ByVal e As EventArgs) Handles Me.Initialized

        ' The order matters: field setup runs first and the saved geometry is applied after
        ' it. Values from the settings file therefore replace anything set earlier, including
        ' the 460x460 size from XAML.
        Me.InicializacionCamposFormulario()

        Me.LeerDatosVentanaDeIni()

    End Sub


    ''' <summary>
    ''' Manejador del evento Closing de la ventana.
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As System.Object,
                                  ByVal e As CancelEventArgs) Handles Me.Closing

        ' Every way of closing raises Closing, including the Cerrar button and the title-bar
        ' X, so the geometry is saved once per close. An exception from the save propagates
        ' out of this handler.
        Me.GuardarDatosVentanaEnIni()

    End Sub

    ''' <summary>
    ''' Has no body. Because it runs before LeerDatosVentanaDeIni, any value set here is
    ''' overwritten where the saved settings cover the same property.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub

    Private Sub LeerDatosVentanaDeIni()

        Try

            Dim FicheroIniStr As String
            ' The settings file name is the running module's name without its extension; a
            ' module named Fotos.exe gives "Fotos". GuardarDatosVentanaEnIni computes the name
            ' the same way, so reading and writing open the same file.
            FicheroIniStr = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)

            Dim SeccionIniStr As String
            ' The section name is the declaring type's name, WindowExifKeyWordsHelp, so this
            ' window's values sit in their own section.
            SeccionIniStr = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            ' The Using block disposes the settings object when it exits, including when a Get
            ' call throws before the catch runs.
            Using ficheroINI As IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(FicheroIniStr)

                'Si la colocación en la ventana es en el centro no usar los valores INI:
                If ficheroINI.GetDouble(SeccionIniStr,
                                        WindowExifKeyWordsHelp.CADENA_WIN_LEFT,
                                        0) > 0 Then

                    ' The position is applied only when the saved Left is greater than 0; a
                    ' missing key (fallback 0), a 0 or a negative Left leaves the startup
                    ' position alone. It is also skipped when startup is centred. This XAML
                    ' sets no WindowStartupLocation, so Manual applies and the check passes.
                    If (Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterScreen _
                            And Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner) Then
                        Me.Left = ficheroINI.GetDouble(SeccionIniStr,
                                                       WindowExifKeyWordsHelp.CADENA_WIN_LEFT,
                                                       0)
                        ' Top has no lower-bound test of its own; only Left decides whether
                        ' the pair is applied.
                        Me.Top = ficheroINI.GetDouble(SeccionIniStr,
                                                      WindowExifKeyWordsHelp.CADENA_WIN_TOP,
                                                      0)
                    End If
                End If

                ' Size is applied on every start, whatever the outcome of the position test. A
                ' missing key falls back to 450.
                Me.Width = ficheroINI.GetDouble(SeccionIniStr,
                                                WindowExifKeyWordsHelp.CADENA_WIN_WIDTH,
                                                450)
                Me.Height = ficheroINI.GetDouble(SeccionIniStr,
                                                 WindowExifKeyWordsHelp.CADENA_WIN_HEIGHT,
                                                 450)

                Me.Topmost = ficheroINI.GetBoolean(SeccionIniStr,
                                                   WindowExifKeyWordsHelp.CADENA_WIN_TOP_MOST,
                                                   False)

                ' The stored integer is cast straight to the enum: 0 Normal, 1 Minimized, 2
                ' Maximized, matching what GuardarDatosVentanaEnIni writes. A saved Minimized
                ' state opens as Normal.
                Me.WindowState = CType(ficheroINI.GetInt32(SeccionIniStr,
                                                           WindowExifKeyWordsHelp.CADENA_WIN_WINDOW_STATE,
                                                           0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                ' The same integer cast is used for Visibility: 0 Visible, 1 Hidden, 2
                ' Collapsed.
                Me.Visibility = CType(ficheroINI.GetInt32(SeccionIniStr,
                                                          WindowExifKeyWordsHelp.CADENA_WIN_WINDOW_VISIBILITY,
                                                          0), Visibility)

            End Using

        Catch ex As Exception

            ' Builds a multi-line report before rethrowing. GetCurrentMethod here still names
            ' this method, so the header reads module > WindowExifKeyWordsHelp >
            ' LeerDatosVentanaDeIni.
            Dim mensajeStr As String
            Using writer As New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                                        System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                                        System.Reflection.MethodInfo.GetCurrentMethod().Name)

                writer.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")

                writer.Flush()

                'Solicitamos construir la cadena de resultados:
                mensajeStr = CStr(writer.ToString())
            End Using

            ' The original exception is kept as InnerException. The new one escapes the
            ' Initialized handler and reaches the code that created the window, so defaults
            ' are not used silently.
            Throw New InvalidOperationException(mensajeStr, ex)

        End Try

    End Sub

    Private Sub GuardarDatosVentanaEnIni()

        Try

            Dim FicheroIniStr As String
            FicheroIniStr = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodInfo.GetCurrentMethod().Module.Name)

            Dim SeccionIniStr As String
            SeccionIniStr = System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name

            Using ficheroINI As IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(FicheroIniStr)

                ' In Normal state, Left, Top, Width and Height are the live geometry. When
                ' minimized or maximized they do not describe the size to restore, so the
                ' other branch reads RestoreBounds instead.
                If Me.WindowState = WindowState.Normal Then
                    ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_LEFT,
                                          Me.Left)
                    ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_TOP,
                                          Me.Top)
                    ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_WIDTH,
                                          Me.Width)
                    ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_HEIGHT,
                                          Me.Height)
                Else
                    ' RestoreBounds is Rect.Empty when no restore rectangle is known. Its Left
                    ' and Top are positive infinity and its Width and Height negative
                    ' infinity, which Double.IsInfinity catches, so 20, 20, 460 and 460 are
                    ' stored instead.
                    If (Double.IsInfinity(Me.RestoreBounds.Left)) Then
                        ficheroINI.WriteValue(SeccionIniStr,
                                            WindowExifKeyWordsHelp.CADENA_WIN_LEFT,
                                            VALOR_WIN_LEFT)
                    Else
                        ficheroINI.WriteValue(SeccionIniStr,
                                            WindowExifKeyWordsHelp.CADENA_WIN_LEFT,
                                            Me.RestoreBounds.Left)
                    End If

                    If (Double.IsInfinity(Me.RestoreBounds.Top)) Then
                        ficheroINI.WriteValue(SeccionIniStr,
                                              WindowExifKeyWordsHelp.CADENA_WIN_TOP,
                                              VALOR_WIN_TOP)
                    Else
                        ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_TOP,
                                          Me.RestoreBounds.Top)
                    End If

                    If (Double.IsInfinity(Me.RestoreBounds.Width)) Then
                        ficheroINI.WriteValue(SeccionIniStr,
                                            WindowExifKeyWordsHelp.CADENA_WIN_WIDTH,
                                            VALOR_WIN_WIDTH)
                    Else
                        ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_WIDTH,
                                          Me.RestoreBounds.Width)
                    End If

                    If (Double.IsInfinity(Me.RestoreBounds.Height)) Then
                        ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_HEIGHT,
                                          VALOR_WIN_HEIGHT)
                    Else
                        ficheroINI.WriteValue(SeccionIniStr,
                                          WindowExifKeyWordsHelp.CADENA_WIN_HEIGHT,
                                          Me.RestoreBounds.Height)
                    End If
                End If

                ' Written in every window state, unlike the geometry branch above.
                ficheroINI.WriteValue(SeccionIniStr,
                                      WindowExifKeyWordsHelp.CADENA_WIN_TOP_MOST,
                                      Me.Topmost)

                ' Saved as the enum's integer; a maximized window stores 2.
                ' LeerDatosVentanaDeIni casts it back after applying the stored bounds, so the
                ' window reopens maximized and those bounds serve as its restored size.
                Dim valor1Int As Integer = CType(Me.WindowState, Integer)
                ficheroINI.WriteValue(SeccionIniStr,
                                      CADENA_WIN_WINDOW_STATE,
                                      valor1Int)

                ' Stored as an integer, in the same way as WindowState, and cast back to
                ' Visibility on the next start.
                Dim valor2Int As Integer = CType(Me.Visibility, Integer)
                ficheroINI.WriteValue(SeccionIniStr,
                                      CADENA_WIN_WINDOW_VISIBILITY,
                                      valor2Int)

                ' Flush is called explicitly before End Using disposes the settings object.
                ficheroINI.Flush()

            End Using


        Catch ex As Exception

            ' Builds the same report as the reading path, except that the header names
            ' GuardarDatosVentanaEnIni and the text refers to writing.
            Dim mensajeStr As String
            Using writer As New StringWriter(CultureInfo.CurrentCulture)
                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                                        System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                                        System.Reflection.MethodInfo.GetCurrentMethod().Name)

                writer.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
                writer.WriteLine("----")
                writer.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If
                    writer.WriteLine("Message: [{0}]", ex.Message)
                End If
                writer.WriteLine("/ Eof")

                writer.Flush()

                'Solicitamos construir la cadena de resultados:
                mensajeStr = CStr(writer.ToString())
            End Using

            ' Raised inside the Closing handler, so a failure to save reaches the code that
            ' called Close. The original exception is kept as InnerException.
            Throw New InvalidOperationException(mensajeStr, ex)

        End Try
    End Sub

#End Region

#Region "Gestion de Manejadores de eventos para comandos"

    ''' <summary>
    ''' Handles ApplicationCommands.Close from the Cerrar button. Close raises Closing, which is
    ''' where the geometry is saved.
    ''' </summary>
    Private Sub ButtonCloseVentanaCmd_Executed(sender As Object,
                                               e As ExecutedRoutedEventArgs)

        Me.Close()
    End Sub

#End Region

End Class 'endclass
