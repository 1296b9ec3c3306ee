' A WPF user control that turns the text typed in ControlTextoEnClaro into a converted form in
' ControltextoConvertido, using the ConvertEntidades helpers with a TXT, HTML, XML or URL
' destination. Every option checkbox change, every destination radio button check and switching to
' the converted view rerun AccionConvertirTexto, which rebuilds the output and then copies it to
' the clipboard. The Close command does not close anything itself; it raises the bubbling
' ZBotonClosePulsado routed event so a host can react. A host menu can reach the control through
' IMisUCMenuFichero, where New resets all text and options.
Imports System.Windows
Imports Wpf_Dll_Libreria_2026
Imports Dll_Infraestructura2026.Util
Imports System.Windows.Input
Imports Dll_Infraestructura2026.Util.Converter
Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
''' Implements IMisUCMenuFichero so a host's File menu can call into this control without knowing
''' its concrete type.
''' </summary>
Public Class UC_Principal
    Implements IMisUCMenuFichero

    ''' <summary>
    ''' Evento ClosePulsado, para disparar con el método ZOnBotonClosePulsado().
    ''' </summary>
    ''' <remarks></remarks>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Handlers are kept in WPF's routed-event handler store under the registered key, not
            ' in a delegate field, so they can be attached anywhere up the element tree.
            [AddHandler](ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Registered once per type with Bubble routing, so the event travels from this control up
    ''' through its parents until one of them marks it handled.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Principal))

    Protected Sub ZOnBotonClosePulsado()
        ' This is the only way the event is raised, because the custom RaiseEvent block of the
        ' event is empty.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Evento disparado por el botón menús Aceptar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Translates the Close command into the routed event, leaving the actual closing to
        ' whoever handles it higher up.
        ZOnBotonClosePulsado()
    End Sub
    ''' <summary>
    ''' Habilita el botón menús Aceptar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

#Region "Métodos de Edición"
    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCopiarTodo()
        ' Marking the command handled stops it from being routed further to outer command
        ' bindings.
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Copy All is enabled only when there is non-blank converted text and the converted view
        ' is the one selected.
        If String.IsNullOrWhiteSpace(ControltextoConvertido.ZText) Then
            e.CanExecute = False
        Else
            e.CanExecute = CBool(RadioButtonVerTextoConvertido.IsChecked)
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Copíar todo el texto convertido al portapapeles
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionCopiarTodo()
        ' Clipboard.Flush keeps the copied text on the clipboard even after the application exits.
        Clipboard.Clear()
        Clipboard.SetText(ControltextoConvertido.ZText)
        Clipboard.Flush()
        ' Selecting the whole converted text shows the user exactly what was just copied.
        ControltextoConvertido.ZSelectionStart = 0
        ControltextoConvertido.ZSelectionLength = ControltextoConvertido.ZText.Length
    End Sub
#End Region

#Region "Propiedades"
    Private Sub RadioButtonVerTextoOriginal_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonVerTextoOriginal.Checked

    End Sub

    Private Sub RadioButtonVerTextoConvertido_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonVerTextoConvertido.Checked
        ' Switching to the converted view recomputes the output, so it reflects the current
        ' original text rather than a stale result.
        AccionConvertirTexto()
    End Sub

    Private Sub AccionConvertirTexto()
        ' Checked handlers can fire while the XAML is still loading, before every named control is
        ' assigned, so the method quits until all of them exist.
        If CheckBoxConvertirAmpersand Is Nothing OrElse CheckBoxConvertirAngulitos Is Nothing OrElse CheckBoxConvertirComillasDobles Is Nothing OrElse CheckBoxConvertirComillasSencillas Is Nothing OrElse RadioButtonEntidadDeDestinoTXT Is Nothing OrElse RadioButtonEntidadDeDestinoHTML Is Nothing OrElse RadioButtonEntidadDeDestinoXML Is Nothing OrElse RadioButtonEntidadDeDestinoURL Is Nothing Then
            Exit Sub
        End If

        ' Options start empty and each ticked checkbox ORs in its flag; for example, ampersand
        ' plus double quotes gives Ampersand Or ComillasDobles. Comparing IsChecked = True keeps
        ' an unset or indeterminate state from counting as ticked.
        Dim ConvertirOpciones As EConvertir = EConvertir.Ninguno
        If CheckBoxConvertirAmpersand.IsChecked = True Then
            ConvertirOpciones = ConvertirOpciones Or EConvertir.Ampersand
        End If
        If CheckBoxConvertirAngulitos.IsChecked = True Then
            ConvertirOpciones = ConvertirOpciones Or EConvertir.MenorQueMayorQue
        End If
        If CheckBoxConvertirComillasDobles.IsChecked = True Then
            ConvertirOpciones = ConvertirOpciones Or EConvertir.ComillasDobles
        End If
        If CheckBoxConvertirComillasSencillas.IsChecked = True Then
            ConvertirOpciones = ConvertirOpciones Or EConvertir.ComillasSencillas
        End If
        ' The destination branches are independent Ifs; normally only one radio button in the
        ' group is checked, so only one branch writes the output.
        If RadioButtonEntidadDeDestinoTXT.IsChecked = True Then
            ' The TXT path runs two steps: first UrlConEscapesToCadena on the original text, then
            ' EntidadToCaracter on that intermediate result. Only the second step uses the
            ' selected options.
            ControltextoConvertido.ZText = ConvertEntidades.UrlConEscapesToCadena(ControlTextoEnClaro.ZText)

            ControltextoConvertido.ZText = ConvertEntidades.EntidadToCaracter(ControltextoConvertido.ZText, ConvertirOpciones)
        End If
        If RadioButtonEntidadDeDestinoHTML.IsChecked = True Then
            ControltextoConvertido.ZText = ConvertEntidades.CaracterToEntidad(ControlTextoEnClaro.ZText, ConvertirOpciones, EEntidades.HTML)
        End If
        If RadioButtonEntidadDeDestinoXML.IsChecked = True Then
            ControltextoConvertido.ZText = ConvertEntidades.CaracterToEntidad(ControlTextoEnClaro.ZText, ConvertirOpciones, EEntidades.XML)
        End If
        If RadioButtonEntidadDeDestinoURL.IsChecked = True Then
            ' The URL path passes the original text through UrlConEscapesToCadena and then through
            ' CadenaToUrlConEscapes. It ignores the checkbox options entirely.
            ControltextoConvertido.ZText = ConvertEntidades.UrlConEscapesToCadena(ControlTextoEnClaro.ZText)
            ControltextoConvertido.ZText = ConvertEntidades.CadenaToUrlConEscapes(ControltextoConvertido.ZText)
        End If


        ' The result is copied every time it is recomputed, so any option change overwrites the
        ' clipboard.
        AccionCopiarTodo()
    End Sub


    Private Sub RadioButtonEntidadDeDestinoHTML_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoHTML.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoTXT_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoTXT.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoURL_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoURL.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoXML_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoXML.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAmpersand_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAmpersand.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAmpersand_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAmpersand.Unchecked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAngulitos_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAngulitos.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAngulitos_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAngulitos.Unchecked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasDobles_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasDobles.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasDobles_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasDobles.Unchecked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasSencillas_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasSencillas.Checked
        AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasSencillas_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasSencillas.Unchecked
        AccionConvertirTexto()
    End Sub


#End Region


#Region "MenuFichero"
    ''' <summary>
    ''' File &gt; New simply resets the control through ZClear.
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew() Implements IMisUCMenuFichero.ZAccionMenuFicheroNew
        ZClear()
    End Sub

    ''' <summary>
    ''' No implementado
    ''' </summary>
    Friend Sub ZAccionMenuFicheroPrint() Implements IMisUCMenuFichero.ZAccionMenuFicheroPrint
        Throw New NotImplementedException("Menu [Imprimir] no implementada.")
    End Sub

    ''' <summary>
    ''' No Implementado
    ''' </summary>
    Friend Sub ZAccionMenuFicheroClose() Implements IMisUCMenuFichero.ZAccionMenuFicheroClose
        Throw New NotImplementedException("Menu [Close] no implementada.")
    End Sub
#End Region

#Region "Operaciones"
    Public Sub ZPrint()
        ' Prints the original text, not the converted text. The message box title takes the
        ' declaring type's name, UC_Principal, through reflection.
        If String.IsNullOrWhiteSpace(ControlTextoEnClaro.ZText) Then
            MessageBox.Show("No hay ningún texto (informe) grabado en el fichero.", $"Control [{System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}]", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
            Exit Sub
        Else
            ControlTextoEnClaro.ZPrint()
        End If
    End Sub
    ''' <summary>
    ''' Both texts are cleared first, so any Checked or Unchecked handlers triggered by the option
    ''' resets below reconvert empty text. Those handlers also copy that empty result to the
    ''' clipboard.
    ''' </summary>
    Public Sub ZClear()
        ControlTextoEnClaro.ZClear()
        ControltextoConvertido.ZClear()
        ' The handler for the original-text view does nothing, so this line only switches the
        ' visible view.
        RadioButtonVerTextoOriginal.IsChecked = True
        ' XML is the default destination after a reset. Checking it fires its handler only if
        ' another destination was selected before.
        RadioButtonEntidadDeDestinoXML.IsChecked = True
        CheckBoxConvertirAmpersand.IsChecked = False
        CheckBoxConvertirAngulitos.IsChecked = False
        CheckBoxConvertirComillasDobles.IsChecked = False
        CheckBoxConvertirComillasSencillas.IsChecked = False
    End Sub
#End Region

End Class
