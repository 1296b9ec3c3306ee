Option Strict On
Option Explicit On
Option Infer Off

#Region "Imports"
Imports System.Globalization
Imports System.IO
#End Region

''' <summary>
''' Base de los diálogos que alojan un control de metadatos: guarda en el INI la posición, el tamaño
''' y el estado de la ventana al cerrarse y los recupera al abrirse, en una sección con el nombre
''' de cada ventana.
''' </summary>
Public Class WindowMetadatosDialogBase
	Inherits System.Windows.Window

#Region "Const Propiedades de windows"
	''' <summary>
	''' These keys name the values inside the window's settings section, and both the read and the
	''' save method use these same constants, so changing a key means a value saved under the old
	''' key is no longer found.
	''' </summary>
	Private Const CADENA_WIN_LEFT As String = "Left"
	Private Const CADENA_WIN_TOP As String = "Top"
	Private Const CADENA_WIN_WIDTH As String = "Width"
	Private Const CADENA_WIN_HEIGHT As String = "Height"
	Private Const CADENA_WIN_TOP_MOST As String = "TopMost"
	Private Const CADENA_WIN_WINDOW_STATE As String = "WindowState"
	Private Const CADENA_WIN_WINDOW_VISIBILITY As String = "WindowsVisibility"


''' <summary>
''' Posición izquierda por defecto de una ventana
''' </summary>
	Private Const VALOR_WIN_LEFT As Integer = 20
''' <summary>
''' Posición superior por defecto de una ventana
''' </summary>
	Private Const VALOR_WIN_TOP As Integer = 20
''' <summary>
''' Ancho inicial de una ventana
''' </summary>
	Private Const VALOR_WIN_WIDTH As Integer = 560
''' <summary>
''' Alto inicial de una ventana
''' </summary>
	Private Const VALOR_WIN_HEIGHT As Integer = 560





#End Region 'Const Propiedades de windows

#Region "Eventos del Windows"

	''' <summary>
	''' OnInitialized is executed to enable you to modify data context, or override properties on other controls, before the initial layout pass. 
	''' You should not read actual sizes and locations at this stage, because the layout system has not yet determined these sizes and locations.
	''' </summary>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Initialized
		' The empty field setup runs first, then the saved geometry is applied; Initialized fires
		' before the first layout pass, so the window opens at the stored size and position.
		InicializacionCamposFormulario()
		LeerDatosVentanaDeIni()
	End Sub

	''' <summary>
	''' Guarda la posición, el tamaño y el estado de la ventana al cerrarse.
	''' </summary>
	''' <remarks></remarks>
	Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Closing runs on every close path, including the Terminar button and the Close command,
		' so the geometry is saved however the dialog ends; a save failure reaches the caller as
		' the InvalidOperationException built in GuardarDatosVentanaEnIni.
		GuardarDatosVentanaEnIni()
	End Sub


	''' <summary>
	''' Inicializacion de los campos del formulario.
	''' </summary>
	''' <remarks></remarks>
	Private Sub InicializacionCamposFormulario()

	End Sub

#End Region 'Eventos del Windows

#Region "Eventos del menu"

	''' <summary>
	''' Indica que la acción Nuevo siempre se puede ejecutar.
	''' </summary>
	''' <param name="sender">Control que provoca el Evento</param>
	''' <param name="e">Argumentos del Evento</param>
	''' <remarks></remarks>
	Protected Sub MenuArchivoNewCmd_CanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
		' New is always reported as executable, so its menu item stays enabled whatever the
		' control's state.
		e.CanExecute = True
		e.Handled = True
	End Sub 'MenuArchivoNewCmd_CanExecute


	''' <summary>
	''' MenuArchivoCloseCmd_Executed
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e">Evento</param>
	''' <remarks></remarks>
	Protected Sub MenuArchivoCloseCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
		' The Close command shares ZAccionMenuArchivoClose with the Terminar button, so both end
		' the dialog the same way.
		ZAccionMenuArchivoClose()
		e.Handled = True
	End Sub 'MenuArchivoCloseCmd_Executed

#End Region 'Eventos del menu

#Region "Auto Eventos"

	''' <summary>
	''' ZAccionMenuArchivoClose
	''' </summary>
	''' <remarks></remarks>
	Public Sub ZAccionMenuArchivoClose()
		' Close raises Closing, which is where the window geometry is written to the settings
		' file.
		Close()
	End Sub

#End Region 'Auto Eventos

#Region "Funciones y Subs"

#Region "Funciones de tratamiento de ficheros de propiedades del programa"

	''' <summary>
	''' LeerDatosVentanaDeIni 
	''' </summary>
	''' <remarks></remarks>
	Private Sub LeerDatosVentanaDeIni()
		' Any failure while reading is turned into an InvalidOperationException with a formatted
		' report and the original exception as its inner exception, so initialization fails
		' instead of quietly showing default geometry.
		Try
			' The settings file is named after the module that contains this method, minus its
			' extension, so a module named H_FotosExif2026.exe gives H_FotosExif2026; the section
			' is the name of the window's own class, so each window keeps its own values in that file.
			Dim iniFileName As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
			Dim sectionName As String = Me.GetType().Name

			' The settings object is disposed when the Using block ends, after all values have
			' been read.
			Using ini As Dll_Infraestructura2026.Util.Ini.IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(iniFileName)
				' A stored Left above zero is treated as proof that a position was saved, and Top
				' is only restored together with it; a stored Left of 0 or -300 keeps the default
				' position, and CenterScreen startup also keeps its centering.
				If ini.GetDouble(sectionName, CADENA_WIN_LEFT, 0) > 0 Then
					If WindowStartupLocation <> WindowStartupLocation.CenterScreen Then
						Me.Left = ini.GetDouble(sectionName, CADENA_WIN_LEFT, 0)
						Me.Top = ini.GetDouble(sectionName, CADENA_WIN_TOP, 0)
					End If
				End If
				' Size is always applied, with 450 when no value is stored; the 560 constants are
				' used only when saving a window whose restore bounds are empty.
				Me.Width = ini.GetDouble(sectionName, CADENA_WIN_WIDTH, 450)
				Me.Height = ini.GetDouble(sectionName, CADENA_WIN_HEIGHT, 450)
				Me.Topmost = ini.GetBoolean(sectionName, CADENA_WIN_TOP_MOST, False)
				' The state is stored as an integer and cast back without a range check, so a
				' stored 2 reopens the window maximized; a stored 1 (minimized) reopens it normal.
				Me.WindowState = CType(ini.GetInt32(sectionName, CADENA_WIN_WINDOW_STATE, CInt(WindowState.Normal)), WindowState)
				If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
				' Visibility is restored the same way, as 0 Visible, 1 Hidden or 2 Collapsed.
				Me.Visibility = CType(ini.GetInt32(sectionName, CADENA_WIN_WINDOW_VISIBILITY, CInt(System.Windows.Visibility.Visible)), System.Windows.Visibility)
			End Using

		Catch ex As Exception
			' The report holds a separator, the local time in the full "F" pattern, module > type
			' > method, a description, and the exception type and message, and it ends with an end
			' marker.
			Dim msgTxt As String
			Using currentLogString As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
				currentLogString.WriteLine("----")
				currentLogString.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
				currentLogString.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
				currentLogString.WriteLine("Problemas durante el proceso de Lectura de datos de 'INI' ")
				currentLogString.WriteLine("----")
				currentLogString.WriteLine("Mensaje de error del sistema:")
				If ex Is Nothing Then
					currentLogString.WriteLine("Problema, el valor de la excepción recibida es Null")
				Else
					If ex.GetType() Is Nothing Then
						currentLogString.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
					Else
						currentLogString.WriteLine("GetType: [{0}]", ex.GetType().ToString())
					End If
					currentLogString.WriteLine("Message: [{0}]", ex.Message)
				End If
				currentLogString.WriteLine("/ Eof")
				currentLogString.Flush()
				msgTxt = currentLogString.ToString
			End Using
			' The report becomes the new message, and the original exception is kept as the inner
			' exception for the stack trace.
			Throw New InvalidOperationException(msgTxt, ex)
		End Try
	End Sub

	''' <summary>
	''' GuardarDatosVentanaEnIni 
	''' </summary>
	''' <remarks></remarks>
	Private Sub GuardarDatosVentanaEnIni()
		Try

			' This is the same file and section derivation as in LeerDatosVentanaDeIni, so what
			' is written here is what the next opening of the same window reads.
			Dim iniFileName As String = Path.GetFileNameWithoutExtension(Reflection.MethodBase.GetCurrentMethod.Module.Name)
			Dim sectionName As String = Me.GetType().Name

			Using ini As Dll_Infraestructura2026.Util.Ini.IIniFile = New Dll_Infraestructura2026.Util.Ini.IniFileXml2026(iniFileName)
				' In the Normal state the live bounds are stored. When the window is maximized or
				' minimized, those live values describe that state, so RestoreBounds supplies the
				' normal rectangle to return to.
				If Me.WindowState = WindowState.Normal Then
					ini.WriteValue(sectionName, CADENA_WIN_LEFT, Me.Left)
					ini.WriteValue(sectionName, CADENA_WIN_TOP, Me.Top)
					ini.WriteValue(sectionName, CADENA_WIN_WIDTH, Me.Width)
					ini.WriteValue(sectionName, CADENA_WIN_HEIGHT, Me.Height)
				Else
					' An empty RestoreBounds reports infinite coordinates and sizes, so each side
					' falls back to its default: 20 for Left and Top, 560 for Width and Height.
					If Double.IsPositiveInfinity(Me.RestoreBounds.Left) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Left) Then
						ini.WriteValue(sectionName, CADENA_WIN_LEFT, VALOR_WIN_LEFT)
					Else
						ini.WriteValue(sectionName, CADENA_WIN_LEFT, Me.RestoreBounds.Left)
					End If

					If Double.IsPositiveInfinity(Me.RestoreBounds.Top) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Top) Then
						ini.WriteValue(sectionName, CADENA_WIN_TOP, VALOR_WIN_TOP)
					Else
						ini.WriteValue(sectionName, CADENA_WIN_TOP, Me.RestoreBounds.Top)
					End If

					If Double.IsPositiveInfinity(Me.RestoreBounds.Width) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Width) Then
						ini.WriteValue(sectionName, CADENA_WIN_WIDTH, VALOR_WIN_WIDTH)
					Else
						ini.WriteValue(sectionName, CADENA_WIN_WIDTH, Me.RestoreBounds.Width)
					End If

					If Double.IsPositiveInfinity(Me.RestoreBounds.Height) OrElse Double.IsNegativeInfinity(Me.RestoreBounds.Height) Then
						ini.WriteValue(sectionName, CADENA_WIN_HEIGHT, VALOR_WIN_HEIGHT)
					Else
						ini.WriteValue(sectionName, CADENA_WIN_HEIGHT, Me.RestoreBounds.Height)
					End If
				End If
				' Topmost, state and visibility are saved in every state. Closing while maximized
				' stores state 2 plus the restore rectangle, so the next opening maximizes, and
				' restoring the window returns it to that rectangle.
				ini.WriteValue(sectionName, CADENA_WIN_TOP_MOST, Me.Topmost)
				Dim estadoVentana As Integer = CInt(Me.WindowState)
				ini.WriteValue(sectionName, CADENA_WIN_WINDOW_STATE, estadoVentana)
				Dim visibilidad As Integer = CInt(Me.Visibility)
				ini.WriteValue(sectionName, CADENA_WIN_WINDOW_VISIBILITY, visibilidad)
				' Flush runs once, after every value is written, before the Using block disposes
				' the settings object.
				ini.Flush()
			End Using
		Catch ex As Exception
			Dim msgTxt As String
			Using currentLogString As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
				currentLogString.WriteLine("----")
				currentLogString.WriteLine("{0,-16} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
				currentLogString.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
				currentLogString.WriteLine("Problemas durante el proceso de escritura de datos de 'INI' ")
				currentLogString.WriteLine("----")
				currentLogString.WriteLine("Mensaje de error del sistema:")
				If ex Is Nothing Then
					currentLogString.WriteLine("Problema, el valor de la excepción recibida es Null")
				Else
					If ex.GetType() Is Nothing Then
						currentLogString.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
					Else
						currentLogString.WriteLine("GetType: [{0}]", ex.GetType().ToString())
					End If
					currentLogString.WriteLine("Message: [{0}]", ex.Message)
				End If
				currentLogString.WriteLine("/ Eof")
				currentLogString.Flush()
				msgTxt = currentLogString.ToString
			End Using
			Throw New InvalidOperationException(msgTxt, ex)
		End Try
	End Sub

#End Region 'Funciones de tratamiento de ficheros de propiedades del programa



#End Region 'Funciones y Subs

End Class
