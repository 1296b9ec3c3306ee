Option Strict On
Option Explicit On
Option Infer Off

#Region "Imports"
Imports System.Globalization
Imports System.IO
#End Region

''' <summary>
''' Especifica la forma en que el programa interactuará con el usuario.
''' </summary>
''' <remarks>Aloja el control UC_FotosFechas: consulta y cambia las fechas de una imagen.</remarks>
Public Class WindowMetadatosFechasDialog
	Inherits WindowMetadatosDialogBase
	


#Region "Code"


#Region "Eventos de los controles"

''' <summary>
''' The Terminar button closes the window through the same method as the Close menu command, so the
''' geometry is saved on this path too.
''' </summary>
Private Sub ControlPrincipal_ZBotonTerminarPulsado(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ControlPrincipal.ZBotonTerminarPulsado
	ZAccionMenuArchivoClose()
End Sub 'ControlPrincipal_ZBotonTerminarPulsado

#End Region 'Eventos de los controles

#Region "Eventos del menu"


	''' <summary>
	''' Muestra la ayuda del control principal.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e">Evento</param>
	''' <remarks></remarks>
	Private Sub MenuAyudaContenidosCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
		' The Help command is delegated to the control. Marking it handled stops the routed
		' command from travelling on to outer elements.
		ControlPrincipal.ZAccionMenuAyudaHelp()
		e.Handled = True
	End Sub 'MenuAyudaContenidosCmd_Executed

	''' <summary>
	''' Ejecuta la acción Nuevo del control principal.
	''' </summary>
	''' <param name="sender">Control que provoca el Evento</param>
	''' <param name="e">Argumentos del Evento</param>
	''' <remarks></remarks>
	Private Sub MenuArchivoNewCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
		' The New command resets through the control, which owns the dialog's data.
		ControlPrincipal.ZAccionMenuFicheroNew()
		e.Handled = True
	End Sub 'MenuArchivoNewCmd_Executed

	''' <summary>
	''' Ejecuta la acción Imprimir del control principal.
	''' </summary>
	''' <param name="sender">Control que provoca el Evento</param>
	''' <param name="e">Argumentos del Evento</param>
	''' <remarks></remarks>
	Private Sub MenuArchivoPrintCmd_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
		' The Print command is delegated to the control, which holds what is printed.
		ControlPrincipal.ZAccionMenuFicheroPrint()
		e.Handled = True
	End Sub 'MenuArchivoPrintCmd_Executed

	''' <summary>
	''' Graba las fechas en la imagen, como el botón [Ejecutar] del control.
	''' </summary>
	''' <param name="sender">Control que provoca el Evento</param>
	''' <param name="e">Argumentos del Evento</param>
	Private Sub MenuArchivoAceptar_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		ControlPrincipal.ZAccionMenuArchivoAceptar()
		e.Handled = True
	End Sub 'MenuArchivoAceptar_Click

	''' <summary>
	''' Borra los datos del control, como el botón [Cancelar] del control.
	''' </summary>
	''' <param name="sender">Control que provoca el Evento</param>
	''' <param name="e">Argumentos del Evento</param>
	Private Sub MenuArchivoCancelar_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		ControlPrincipal.ZClear()
		e.Handled = True
	End Sub 'MenuArchivoCancelar_Click

#End Region 'Eventos del menu


#End Region 'Code

End Class
