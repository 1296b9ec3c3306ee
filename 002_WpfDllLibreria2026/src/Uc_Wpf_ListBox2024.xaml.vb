Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Infraestructura2026.Util.IO.Json
Imports Dll_Infraestructura2026.Util.NomFic

Partial Public Class Uc_Wpf_ListBox2024


#Region "/1 PROPIEDADES, VARIABLES MIEMBRO Y FIELDS"


    ' =============================================
    '   1.1 PROPIEDADES
    ' =============================================


    ' =============================================
    '   1.2 VARIABLES MIEMBRO 
    ' =============================================


    ' =============================================
    '   1.3 FIELDS OBJETOS RELACIONADOS
    ' =============================================


    ' =============================================
    '   1.4 OTROS FIELDS
    ' =============================================


#End Region


#Region "/2_EVENTOS, DE INTERACCCION CON EL kUsuario"

    ' =========================================================================================
    '   Acciones (eventos) para WPF:
    '   PUBLIC ReadOnly Property Commands As CommandBindingCollection
    '   https://docs.microsoft.com/es-es/dotnet/desktop/wpf/advanced/routed-events-overview?view=netframeworkdesktop-4.8
    ' =========================================================================================

    ' =============================================
    '   2.1 CUSTOME_EVENTS kUsuario
    ' =============================================

    ''' <summary>
    ''' Definición del Evento: Dar de alta
    ''' Se lanza para que el que usa el control nos dé hecho el nuevo elemento
    ''' </summary>
    Public Event ZEventoDarDeAlta As EventHandler(Of EventArgs)


    ''' <summary>
    ''' Definición del Evento: Modificar
    ''' Se lanza cuando se quiere modificar el elemento seleccionado
    ''' Class Uc_Wpf_listboxEventArgs
    ''' e.Posicion
    ''' e.Objeto
    ''' </summary>
    Public Event ZEventoModificar As EventHandler(Of Uc_Wpf_listboxEventArgs)


    ''' <summary>
    ''' Definición del Evento: Botón de ayuda pulsado
    ''' </summary>
    Public Event ZEventoBotonAyudaPulsado As EventHandler(Of EventArgs)


    ''' <summary>
    ''' Definición del Evento: SaveFileSoap
    ''' </summary>
    Public Event ZEventoSaveFileSoap As EventHandler(Of EventArgs)


    ''' <summary>
    ''' Definición del Evento: LoadFileSoap
    ''' </summary>
    Public Event ZEventoLoadFileSoap As EventHandler(Of EventArgs)


    ' =============================================
    '   2.2 HANDLER EVENTS kUsuario
    ' =============================================

#Region "/2_3_HANDLERS DE LOS COMMANDS SOPORTADOS"

    '         -    COMMANDS SOPORTADOS   -
    '******************************************************
    ' CONTROLES:
    ' <ListBox x:Name="ListBoxDatos" MouseDoubleClick="ListBoxDatos_MouseDoubleClick" >  
    '******************************************************

    Private Sub ListBoxDatos_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        'Hacer acción y ponerlo como Handled
        Me.AccionBoton_Modificar()
        ' Marks the double-click as handled so it stops bubbling to the host's handlers. A
        ' double-click therefore acts exactly like the Edit button: with no entry selected it
        ' shows the no-selection warning, and on an empty list it does nothing.
        e.Handled = True

    End Sub

#End Region

    ' =============================================
    '   2.2.1 COMMANDS BUTTONS kUsuario
    ' =============================================

#Region "/2_3_2_HANDLERS DE LOS COMMANDS DE MOVIMIENTO DE ITEMS (ver guia 2023)"

    '******************************************************
    ' CONTROLES:
    '   <CommandBinding Executed="NavigationFirstPageCommandBinding_Executed" CanExecute="NavigationFirstPageCommandBinding_CanExecute" Command="NavigationCommands.FirstPage" />
    '******************************************************

    ''' <summary>
    ''' Lo que se hace si se pulsa el botón de mover primero
    ''' el botón de mover primero, mueve el elemento seleccionado a la primera posición
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NavigationFirstPageCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ' Moving an entry to the top is done by AccionBoton_Primero, which handles the zero, one
        ' and many selection cases itself.
        Me.AccionBoton_Primero()

    End Sub


    ''' <summary>
    ''' 	Para determinar si NavigationFirstPageCommandBinding_Executed o no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub NavigationFirstPageCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' WPF asks CanExecute again whenever command state may have changed. Returning False here
        ' disables the "|<" button until at least one entry is selected.
        e.CanExecute = HayElementosSeleccionados()
    End Sub


    '******************************************************
    ' CONTROLES:
    '   <CommandBinding Executed="NavigationPreviousPageCommandBinding_Executed" CanExecute="NavigationPreviousPageCommandBinding_CanExecute" Command="NavigationCommands.PreviousPage" />
    '******************************************************

    ''' <summary>
    '''     el botón de mover ANTERIOR, mueve el elemento seleccionado más hacia el primero
    '''     el botón de mover ANTERIOR, intercambia la posición con el elemento anterior
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NavigationPreviousPageCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Moves the selected entry one place up by calling AccionBoton_Anterior; that method
        ' refuses when the entry is already first.
        Me.AccionBoton_Anterior()
    End Sub

    ''' <summary>
    '''     para determinar si NavigationPreviousPageCommandBinding_Executed  o no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub NavigationPreviousPageCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Uses the same selection rule as the other move commands, so all four move buttons turn
        ' on and off together.
        e.CanExecute = HayElementosSeleccionados()
    End Sub


    '******************************************************
    ' CONTROLES:
    '   <CommandBinding Executed="NavigationNextPageCommandBinding_Executed" CanExecute="NavigationNextPageCommandBinding_CanExecute" Command="NavigationCommands.NextPage" />
    '******************************************************

    ''' <summary>
    '''     Entonces el botón de mover SIguiente,
    '''     hace que el elemento seleccionado suba un puesto hacia la última posición
    '''     intercambiar la posición con el siguiente elemento,
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NavigationNextPageCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Moves the selected entry one place down by calling AccionBoton_Siguiente; that method
        ' refuses when the entry is already last.
        Me.AccionBoton_Siguiente()
    End Sub


    ''' <summary>
    '''     para determinar si NavigationNextPageCommandBinding_Executed o no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub NavigationNextPageCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Enabled as soon as anything is selected, including several entries. The many-selection
        ' case is therefore caught later, inside the action method, with a warning box.
        e.CanExecute = HayElementosSeleccionados()
    End Sub


    '******************************************************
    ' CONTROLES:
    '   <CommandBinding Executed="NavigationNextLastCommandBinding_Executed" CanExecute="NavigationLastPageCommandBinding_CanExecute" Command="NavigationCommands.LastPage" />
    '******************************************************

    ''' <summary>
    '''     el botón de mover ultimo, mueve el elemento seleccionado a la última posición
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NavigationNextLastCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Moves the selected entry to the end by calling AccionBoton_Ultimo.
        Me.AccionBoton_Ultimo()

    End Sub


    ''' <summary>
    ''' para determinar si NavigationNextLastCommandBinding_Executed o no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub NavigationLastPageCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Same selection rule as the other three move commands.
        e.CanExecute = HayElementosSeleccionados()

    End Sub

#End Region

#Region "/2_3_2_metodos analogos a los eventos_COMMND de MOVIMIENTO"

    ''' <summary>
    ''' Devuelve true/false si hay o no algún elemento seleccionado
    ''' Aquí lo he creado para no duplicar el código que iguala a CanExecute        
    '''        e.CanExecute = Me.ListBoxDatos.SelectedItems.Count > 0
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HayElementosSeleccionados() As Boolean

        ' Starts as False so that both a missing ListBox and an empty selection give "cannot
        ' execute".
        Dim kResultado As Boolean = False

        ' AndAlso short-circuits, so SelectedItems is never read when the field is Nothing.
        ' ZAccesoListBox's setter can make the field Nothing.
        If Not Me.ListBoxDatos Is Nothing AndAlso Me.ListBoxDatos.SelectedItems.Count > 0 Then
            ' One selected entry and many selected entries both count as True here. Checking for
            ' exactly one is left to each action method.
            kResultado = True
        End If

        ' Every CanExecute handler except New, Open, Save and Help relies on this single result.
        Return kResultado

    End Function

#End Region

    ' =============================================
    '   2.2.2 COMMANDS BUTTONS kUsuario
    ' =============================================

#Region "/2_3_2_1_EVENTOS DE LOS COMMANDS KUsuario (Creados con create Binding)"

    '******************************************************
    ' CONTROLES:
    '   <Button Click="ButtonAddDocumento_Click" Command="ApplicationCommands.New" ... />
    '       Passa a <CommandBinding Executed="FileNewCommandBinding_Executed" CanExecute="FileNewCommandBinding_CanExecute" Command="ApplicationCommands.New" />
    '******************************************************


    ''' <summary>
    ''' Dar de alta, INCORPORAR un nuevo elemento al control 
    ''' Por ahora lo vinculamos al boton añadir
    ''' Dar de alta, meter un nuevo objeto a la lista. Se lanza un evento para que se lo den hecho
    ''' y se lo damos  nosotros.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonAddDocumento_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        ' Adding is driven from the Click event rather than from the New command. The control
        ' builds no entry itself; it only raises ZEventoDarDeAlta so the host can create one and
        ' put it in, for example through ZAdd.
        Me.AccionBoton_Añadir()
        ' Stops the Click from bubbling further up the element tree once the add request has been
        ' raised.
        e.Handled = True

    End Sub


    '******************************************************
    ' CONTROLES:
    ' <CommandBinding Executed="FileNewCommandBinding_Executed" CanExecute="FileNewCommandBinding_CanExecute" Command="ApplicationCommands.New" />
    '******************************************************
    Private Sub FileNewCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ' The New command's Executed does no work, because the add happens in
        ' ButtonAddDocumento_Click. Marking it handled stops the command from reaching any New
        ' binding higher in the host window.
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Keeps the Add button always enabled, even on an empty list.
    ''' </summary>
    Private Sub FileNewCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Adding needs no selection, so the command is always allowed.
        e.CanExecute = True
        ' Handled stops the CanExecute query from routing further, so no ancestor binding can
        ' disable Add.
        e.Handled = True

    End Sub


    '******************************************************
    ' CONTROLES:
    ' <Button x:Name="buttonEditar" Command="ApplicationCommands.Replace" ToolTip="Editar texto">
    ' <CommandBinding Executed="FileReplaceCommandBinding_Executed" CanExecute="FileReplaceCommandBinding_CanExecute" Command="ApplicationCommands.Replace" />
    '******************************************************

    Private Sub FileReplaceCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        'Hacer acción y ponerlo como Handled
        Me.AccionBoton_Modificar()
        ' Edit and double-click share AccionBoton_Modificar. That method raises ZEventoModificar
        ' only when exactly one entry is selected.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Para activar o desactivar el boton Replace
    ''' Sólo se puede Replace si hay algo seleccionado,
    ''' Es decir: si no hay nada seleccionado, no se puede Replace
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileReplaceCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' The Edit button is enabled for one or more selected entries. With several selected, the
        ' action shows the too-many warning instead of raising the event.
        e.CanExecute = HayElementosSeleccionados()
        'Hacer acción y ponerlo como Handled
        e.Handled = True

    End Sub

    '******************************************************
    ' CONTROLES:
    ' <Button x:Name="buttonBorraDescripcion" Command="ApplicationCommands.Delete" ToolTip="Borrar textos">
    ' <CommandBinding Executed="FileDeleteCommandBinding_Executed" CanExecute="FileDeleteCommandBinding_CanExecute" Command="ApplicationCommands.Delete" />
    '******************************************************

    ''' <summary>
    ''' Borrar elementos de la lista
    ''' Es importante saber que  podemos seleccionar de forma múltiple
    ''' si se selecciona múltiples elementos, 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileDeleteCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Deletion asks for confirmation and then removes every selected entry, so multi-selection
        ' is supported here, unlike the move and edit actions.
        Me.AccionBoton_Borrar()
        ' Handled keeps the Delete command, which is also bound to the Delete key by WPF, from
        ' reaching other bindings in the host.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Cuando seleccionamos un elemento, se puede borrar. Si no hay ninguno selecionado, no se puede borrar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileDeleteCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Delete is disabled when nothing is selected, so the no-selection branch in
        ' AccionBoton_Borrar is reached only through direct calls.
        e.CanExecute = HayElementosSeleccionados()
        ' Handled stops the CanExecute query here, so the host cannot override this enable state.
        e.Handled = True

    End Sub


    '******************************************************
    '   Eventos kUsuario
    ' CONTROL:     
    '      <Button x:Name="buttonLoad" Command="ApplicationCommands.Open" ToolTip="Load Documentos">
    ' <CommandBinding Executed="FileOpenCommandBinding_Executed" CanExecute="FileOpenCommandBinding_CanExecute" Command="ApplicationCommands.Open" />
    '******************************************************

    ''' <summary>
    ''' Deserializar: (rehidratar) un objeto grabado en formato json
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileOpenCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ' Any exception from the dialog, the file read or the type cast is caught here. The user
        ' therefore never sees an unhandled-exception crash from Load; the host only learns of the
        ' failure through the event raised in the Catch.
        Try

            ' Shows the open dialog, reads the chosen file and replaces the list contents. If the
            ' user cancels, the list is left untouched.
            Me.ZDeserializaJsonOpenFileDialog()

        Catch ex As Exception

            ' The exception is not passed on. Handlers of this event receive plain EventArgs, so
            ' they cannot see the error message.
            RaiseEvent ZEventoLoadFileSoap(Me, New EventArgs)

        End Try

        ' Set after the Try, so the command is marked handled whether loading succeeded or failed.
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Load is always allowed, even when the list already has data. Loading a non-empty file
    ''' replaces the current entries.
    ''' </summary>
    Private Sub FileOpenCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' No precondition: an empty list can be loaded into.
        e.CanExecute = True
        ' Handled stops ancestors from disabling the Load button.
        e.Handled = True

    End Sub


    '******************************************************
    ' CONTROLES:
    ' <Button x:Name="buttonSave" Command="ApplicationCommands.Save" ToolTip="Save Documentos">
    ' <CommandBinding Executed="FileSaveCommandBinding_Executed" CanExecute="FileSaveCommandBinding_CanExecute" Command="ApplicationCommands.Save" />
    '******************************************************

    ''' <summary>
    ''' Serializar en formato json
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileSaveCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)

        ' Failures while saving are caught and turned into an event instead of an exception.
        Try

            ' Re-checks the count even though CanExecute already disables Save on an empty list,
            ' because the command can still be invoked while the list is empty. ZToArrayList is
            ' meant to run only on a list that has entries.
            If Me.ListBoxDatos.Items.Count > 0 Then
                ' Asks for a file name and writes all entries as JSON. If the user cancels the
                ' dialog, nothing is written.
                Me.ZSerializaJsonSaveFileDialog()
            Else
                ' ¡¡¡ PROBLEMA !!!
                System.Windows.MessageBox.Show("No hay datos para grabar, La lista esta vacía", "PROBLEMA",
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Warning,
                                               MessageBoxResult.OK,
                                               MessageBoxOptions.None)
            End If

        Catch ex As Exception

            ' The exception is dropped here. The host sees only an EventArgs notification, with no
            ' details of what failed.
            RaiseEvent ZEventoSaveFileSoap(Me, New EventArgs)

        End Try

        ' The command counts as handled on success, on the empty-list warning and on failure
        ' alike.
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Sólo se puede grabar si la lista tiene datos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FileSaveCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Defaults to "cannot save", which also covers a missing ListBox.
        Dim kHayDatos As Boolean = False

        ' Short-circuit guard: Items is read only when the ListBox field is set.
        If Not Me.ListBoxDatos Is Nothing AndAlso Me.ListBoxDatos.Items.Count > 0 Then
            ' Any single entry is enough to enable Save. Selection plays no part.
            kHayDatos = True
        End If

        ' With zero entries the Save button stays disabled, so the empty-list message box in the
        ' Executed handler is normally not reached from the button.
        e.CanExecute = kHayDatos
        ' Handled prevents ancestor bindings from changing the Save enable state.
        e.Handled = True

    End Sub


    '******************************************************
    ' CONTROLES:
    '   <Button Command="ApplicationCommands.Help" x:Name="buttonAyuda" ToolTip="Ayuda">
    '   <CommandBinding Executed="AyudaHelpCommandBinding_Executed" CanExecute="AyudaHelpCommandBinding_CanExecute" Command="ApplicationCommands.Help" />
    '******************************************************

    ''' <summary>
    ''' hacer la ayuda
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AyudaHelpCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Create new window object
        Dim kWindowAyuda As New WindowAyudaUc_Wpf_ListBox2020
        ' Configure new window object
        kWindowAyuda.WindowStartupLocation = WindowStartupLocation.Manual
        ' Launch second window
        kWindowAyuda.ShowDialog()

        ' ShowDialog blocks until the help window closes, so this line runs only after the user
        ' dismisses it. Note that ZEventoBotonAyudaPulsado is not raised on this path.
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Help is always available.
    ''' </summary>
    Private Sub AyudaHelpCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' No precondition is needed to show help.
        e.CanExecute = True
        ' Handled stops the query from reaching Help bindings in the host.
        e.Handled = True

    End Sub


#End Region

#Region "/2_3_2_2_metodos analogos a los eventos_COMMAND de las BUTTON (con CommandBinding)"

    ''' <summary>
    '''     Lo que se hace si se pulsa el botón de mover primero
    '''     el botón de mover primero, mueve el elemento seleccionado a la primera posición
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Primero()

        ' Holds the selection count that decides the branch taken: 0 gives a warning, 1 moves the
        ' entry, anything more gives a warning.
        Dim kSeleccionados As Integer

        ' SelectedItems.Count is used rather than SelectedIndex, because in Extended mode
        ' SelectedIndex shows only the first selected entry and would hide a multiple selection.
        kSeleccionados = Me.ListBoxDatos.SelectedItems.Count

        ' Only a single selection can be moved, because a single target position cannot be defined
        ' for several entries.
        Select Case kSeleccionados

            ' Reached only when called without a selection; the command's CanExecute normally
            ' prevents it.
            Case 0
                ' Shows a beep and a warning box, then falls through to the final clear of the
                ' selection.
                Me.Accion_MensajeErrorNINGUNElementoSeleccionado()

            ' The single-selection case is the only one that changes the list.
            Case 1
                ' ***   ok  ***
                Dim kItem As Object
                ' Index of the entry before the move.
                Dim kPosicion As Integer
                ' Target index, which is always 0 for "move to first".
                Dim kNuevaPost As Integer

                ' ***   controlar el caso en que este en la primera posición  ***
                If Me.ListBoxDatos.SelectedIndex <= 0 Then
                    System.Media.SystemSounds.Beep.Play()
                    Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                        kMensaje.WriteLine("Problema: ")
                        kMensaje.WriteLine("No se puede mover, ya esta en la primera posición")
                        kMensaje.Flush()
                        ' ¡¡¡  Problema !!!
                        System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Information,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
                    End Using
                    ' Clears the selection even on refusal, so the entry that was already first is
                    ' left unselected and every move button turns off.
                    Me.ListBoxDatos.SelectedIndex = -1
                    ' Exit Sub skips the final clear at the end of the method, which is harmless
                    ' because the selection is already cleared here.
                    Exit Sub
                End If

                ' Read only after the guard, so it is at least 1 here. For example, in the list
                ' A,B,C,D with C selected it is 2.
                kPosicion = Me.ListBoxDatos.SelectedIndex

                ' ***   mover  ***
                kNuevaPost = 0
                ' Takes the entry object by index so the same object can be put back in; nothing
                ' is copied.
                kItem = Me.ListBoxDatos.Items.Item(kPosicion)
                ' Removing by index shifts the later entries up by one. With C taken out of
                ' A,B,C,D the list becomes A,B,D.
                Me.ListBoxDatos.Items.RemoveAt(kPosicion)
                ' Inserting at 0 puts the entry in front of all others, so A,B,D becomes C,A,B,D.
                Me.ListBoxDatos.Items.Insert(kNuevaPost, kItem)
                ' Selects the moved entry at its new index 0. The clear at the end of the method
                ' then removes this selection again.
                Me.ListBoxDatos.SelectedIndex = kNuevaPost

            ' Two or more selected entries cannot be moved to a single position.
            Case Else
                ' Warns without changing the list; the selection is then cleared by the last line
                ' of the method.
                Me.Accion_MensajeErrorMuchosElementosSeleccionados()

        End Select

        ' ***   limpiar  ***
        Me.ListBoxDatos.SelectedIndex = -1

    End Sub


    ''' <summary>
    ''' el botón de mover ANTERIOR, intercambia la posición con el elemento anterior,
    ''' el de mover anterior, cambia los elementos de sitio
    ''' Si ya esta en la primera posición no se mueve
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Anterior()

        ' The selection count picks the branch, as in AccionBoton_Primero.
        Dim kSeleccionados As Integer

        ' Counts all selected entries so that a multiple selection in Extended mode is detected.
        kSeleccionados = Me.ListBoxDatos.SelectedItems.Count

        ' Only one selected entry can be swapped with its neighbour.
        Select Case kSeleccionados

            ' Reached only when called with nothing selected; the command is disabled in that
            ' state.
            Case 0
                ' Warns and returns. Unlike Primero and Ultimo, this method does not clear the
                ' selection at its end.
                Me.Accion_MensajeErrorNINGUNElementoSeleccionado()
                ' Leaves right after the warning, so none of the move code runs.
                Exit Sub

            ' Single selection: the entry is swapped with the one just above it.
            Case 1
                ' ***   ok  ***
                Dim kItem As Object
                ' Current index of the selected entry.
                Dim kPosicion As Integer
                ' Target index, one less than the current one.
                Dim kNuevaPosicion As Integer

                ' ***   controlar el caso en que este en la primera posición  ***
                If Me.ListBoxDatos.SelectedIndex <= 0 Then
                    ' The entry is already first, so moving up is refused with a beep and a
                    ' message.
                    System.Media.SystemSounds.Beep.Play()
                    ' The message is built in a culture-aware StringWriter and disposed once the
                    ' box is closed.
                    Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                        kMensaje.WriteLine("Problema: ")
                        kMensaje.WriteLine("No se puede mover, ya esta en la primera posición")
                        kMensaje.Flush()
                        ' ¡¡¡  Problema !!!
                        System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Information,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
                    End Using
                    ' Clears the selection on refusal so the move buttons turn off.
                    Me.ListBoxDatos.SelectedIndex = -1
                    ' Stops before any change to the list is made.
                    Exit Sub
                End If

                ' At least 1 here, because index 0 and -1 were rejected by the guard above.
                kPosicion = Me.ListBoxDatos.SelectedIndex

                ' Calcula la nueva posición.
                kNuevaPosicion = kPosicion - 1
                ' Si esta en la primera posición, no sigue al elemento anterior, 
                ' se queda ahí mismo por la cola de la lista
                If kNuevaPosicion <= 0 Then
                    ' Keeps the target from falling below the first position. Since the guard
                    ' already rejected index 0, the current index is at least 1 and the target is
                    ' never negative.
                    kNuevaPosicion = 0
                End If

                ' Mueve objeto seleccionado de Posicion en la cola al elemento anterior.
                kItem = Me.ListBoxDatos.Items.Item(kPosicion)
                ' Removal shifts the later entries up. For the list A,B,C,D with C at index 2,
                ' removing C gives A,B,D.
                Me.ListBoxDatos.Items.RemoveAt(kPosicion)
                ' Inserting at index 1 gives A,C,B,D, so C and B have traded places.
                Me.ListBoxDatos.Items.Insert(kNuevaPosicion, kItem)
                ' The moved entry stays selected, so pressing "<" again keeps moving it up.
                Me.ListBoxDatos.SelectedIndex = kNuevaPosicion

            ' A multiple selection has no single neighbour to swap with.
            Case Else
                ' Warns; the list and the selection are left as they were.
                Me.Accion_MensajeErrorMuchosElementosSeleccionados()

        End Select

    End Sub


    ''' <summary>
    '''     el botón de mover SIguiente,
    '''     hace que el elemento seleccionado suba un puesto hacia la última posición
    '''     intercambia la posición con el siguiente elemento,
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Siguiente()

        ' The selection count picks the branch, as in the other move methods.
        Dim kSeleccionados As Integer

        ' Uses SelectedItems.Count so that several selected entries are detected.
        kSeleccionados = Me.ListBoxDatos.SelectedItems.Count

        ' Only one entry can be swapped with the entry after it.
        Select Case kSeleccionados

            ' Nothing is selected; the command is normally disabled in this state.
            Case 0
                ' Warns and returns without clearing the selection.
                Me.Accion_MensajeErrorNINGUNElementoSeleccionado()
                ' Leaves before any list change.
                Exit Sub

            ' Single selection: the entry swaps with the one just below it.
            Case 1
                ' ***   ok  ***
                Dim kItem As Object
                ' Current index of the selected entry.
                Dim kPosicion As Integer
                ' Target index, one more than the current one.
                Dim kNuevaPosicion As Integer

                ' ***   controlar el caso en que este en la última posición  ***
                If Me.ListBoxDatos.SelectedIndex >= Me.ListBoxDatos.Items.Count - 1 Then
                    ' The entry is already last, so moving down is refused with a beep and a
                    ' message.
                    System.Media.SystemSounds.Beep.Play()
                    ' Builds the refusal text in a disposable culture-aware writer.
                    Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                        kMensaje.WriteLine("Problema: ")
                        ' This text reports the last position, matching the guard above it.
                        kMensaje.WriteLine("No se puede mover, ya esta en la ultima posición")
                        kMensaje.Flush()
                        ' ¡¡¡  Problema !!!
                        System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Information,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
                    End Using
                    ' Clears the selection after refusing, as the other move methods do.
                    Me.ListBoxDatos.SelectedIndex = -1
                    ' Stops before the list is touched.
                    Exit Sub
                End If

                ' At most Count - 2 here, because the last index was rejected by the guard.
                kPosicion = Me.ListBoxDatos.SelectedIndex

                ' Calcula la nueva posición.
                kNuevaPosicion = kPosicion + 1
                ' Si esta en la última posición, no sigue al elemento siguiente, 
                ' se queda ahí mismo por la cola de la lista
                If kNuevaPosicion > Me.ListBoxDatos.Items.Count - 1 Then
                    ' Clamps the target to the last valid index. After the guard it never
                    ' triggers, because current + 1 is at most Count - 1.
                    kNuevaPosicion = Me.ListBoxDatos.Items.Count - 1
                End If

                ' Mueve objeto seleccionado de Posicion en la cola al elemento siguiente.
                kItem = Me.ListBoxDatos.Items.Item(kPosicion)
                ' For the list A,B,C,D with B at index 1, removing B gives A,C,D.
                Me.ListBoxDatos.Items.RemoveAt(kPosicion)
                ' Inserting at index 2 gives A,C,B,D, so B and C have traded places.
                Me.ListBoxDatos.Items.Insert(kNuevaPosicion, kItem)
                ' Keeps the moved entry selected so that ">" can be pressed again.
                Me.ListBoxDatos.SelectedIndex = kNuevaPosicion

            ' A multiple selection has no single neighbour to swap with.
            Case Else
                ' Warns without changing the list or the selection.
                Me.Accion_MensajeErrorMuchosElementosSeleccionados()

        End Select

    End Sub


    ''' <summary>
    ''' Moves the single selected entry to the end of the list and then clears the selection. As
    ''' with the other moves, 0 or many selected entries give a warning instead.
    ''' </summary>
    Private Sub AccionBoton_Ultimo()

        ' The selection count decides which branch runs.
        Dim kSeleccionados As Integer

        ' Counts every selected entry so that a multiple selection is detected.
        kSeleccionados = Me.ListBoxDatos.SelectedItems.Count

        ' Only one selected entry can be moved to the end.
        Select Case kSeleccionados

            ' Nothing is selected; the command is normally disabled in this state.
            Case 0
                ' Warns, then falls through to the selection clear at the end.
                Me.Accion_MensajeErrorNINGUNElementoSeleccionado()

            ' Single selection: the entry goes to the last position.
            Case 1
                ' ***   ok  ***
                Dim kItem As Object
                ' Current index of the entry.
                Dim kPosicion As Integer
                ' Target index, taken from the count before removal.
                Dim kNuevaPost As Integer

                ' ***   controlar el caso en que este en la última posición  ***
                If Me.ListBoxDatos.SelectedIndex >= Me.ListBoxDatos.Items.Count - 1 Then
                    ' The entry is already last, so the move is refused.
                    System.Media.SystemSounds.Beep.Play()
                    ' Builds the refusal message in a disposable culture-aware writer.
                    Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                        kMensaje.WriteLine("Problema: ")
                        kMensaje.WriteLine("No se puede mover, ya esta en la ultima posición")
                        kMensaje.Flush()
                        ' ¡¡¡  Problema !!!
                        System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Information,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
                    End Using
                    ' Clears the selection on refusal so the move buttons turn off.
                    Me.ListBoxDatos.SelectedIndex = -1
                    ' Stops before any list change.
                    Exit Sub
                End If

                ' At most Count - 2 here.
                kPosicion = Me.ListBoxDatos.SelectedIndex

                ' Calcula la nueva posición.
                kNuevaPost = Me.ListBoxDatos.Items.Count - 1

                ' Mueve objeto seleccionado de Posicion en la cola a la última posición.
                kItem = Me.ListBoxDatos.Items.Item(kPosicion)
                ' Uses the target computed before removal. With A,B,C,D and B selected the target
                ' is 3, and removing B gives A,C,D.
                Me.ListBoxDatos.Items.RemoveAt(kPosicion)
                ' Insert at 3 on a three-entry list appends at the end, giving A,C,D,B. The moved
                ' entry is not re-selected, because the last line clears the selection anyway.
                Me.ListBoxDatos.Items.Insert(kNuevaPost, kItem)

            ' A multiple selection cannot be moved to one place.
            Case Else
                ' Warns; the selection is then cleared by the last line.
                Me.Accion_MensajeErrorMuchosElementosSeleccionados()

        End Select

        ' ***   limpiar  ***
        Me.ListBoxDatos.SelectedIndex = -1

    End Sub


    ''' <summary>
    ''' Borra el o los objetos seleccionados
    ''' Creamos un mensaje para avisar de que lo vamos a borrar
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Borrar()

        ' The number of selected entries decides whether to refuse and which confirmation text to
        ' show.
        Dim kSeleccionados As Integer

        ' Read once to handle the empty case; the count is read again below to pick the
        ' confirmation text.
        kSeleccionados = Me.ListBoxDatos.SelectedItems.Count
        ' No selection means there is nothing to delete, so the user gets the same warning as for
        ' the other actions.
        If kSeleccionados = 0 Then
            ' Shows the no-selection warning, which says that exactly one entry is needed,
            ' although delete accepts several.
            Me.Accion_MensajeErrorNINGUNElementoSeleccionado()
            ' Leaves before any confirmation is asked.
            Exit Sub
        End If

        ' Preparamos un mensaje para que se pueda seleccionar si quiere borrar o no
        Dim resultado As System.Windows.MessageBoxResult = MessageBoxResult.Cancel
        ' Confirmar el borrado. 
        Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            ' Picks the plural question when more than one entry is selected, so the user knows a
            ' group is about to be removed.
            If Me.ListBoxDatos.SelectedItems.Count > 1 Then
                kMensaje.WriteLine("Selección multiple realizada")
                kMensaje.WriteLine("¿Estas seguro de que quieres borrar todos esos elementos ?")
            Else
                kMensaje.WriteLine("¿Estas seguro de que quieres borrar ese elemento ?")
            End If
            ' The default button is Cancel, so pressing Enter does not delete. Only Yes goes on
            ' below; both No and Cancel leave the list unchanged.
            resultado = System.Windows.MessageBox.Show(kMensaje.ToString, "¡¡¡Borrado de información!!!", MessageBoxButton.YesNoCancel, MessageBoxImage.Information, MessageBoxResult.Cancel, MessageBoxOptions.None)
        End Using

        ' Any answer other than Yes skips the removal, but the selection is still cleared
        ' afterwards.
        If (resultado = MessageBoxResult.Yes) Then

            ' Si hay multi seleccionados borrarlos, hay que moverse hacia atrás en la coleccion porque
            ' la seleccion se va moviendo hacia abajo a según se van borrando
            For i As Integer = Me.ListBoxDatos.SelectedItems.Count - 1 To 0 Step -1
                ' Each removal is tried on its own, so one failing entry does not stop the rest
                ' from being removed.
                Try
                    ' SelectedItems is read again on every pass. Removing an entry from Items also
                    ' drops it from SelectedItems, which is why the loop runs from the end: the
                    ' lower indices still to be visited stay valid. With three selected entries
                    ' the loop reads indices 2, 1 and 0, and each read sees the collection one
                    ' entry shorter.
                    Dim kItem = Me.ListBoxDatos.SelectedItems.Item(i)
                    ' Removal is by object, so the matching entry disappears from the list and, as
                    ' a result, from the selection.
                    Me.ListBoxDatos.Items.Remove(kItem)
                Catch ex As Exception
                    ' Si falla un elemento, se sigue con el siguiente
                End Try
            Next

        End If
        ' Runs in every outcome (Yes, No or Cancel), so no selection is left behind after the
        ' dialog.
        Me.ListBoxDatos.SelectedIndex = -1
    End Sub


    ''' <summary>
    ''' Dar de alta, meter un nuevo objeto a la lista. Se lanza un evento para que se lo den hecho
    ''' y se lo damos  nosotros.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Añadir()
        ' The control builds no entry itself. The host handles ZEventoDarDeAlta and adds the new
        ' entry, for example with ZAdd or ZAddSinRepetidos. With no handler attached, nothing
        ' happens.
        RaiseEvent ZEventoDarDeAlta(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' Modificar el objeto seleccionado. Nosotros lanzamos el evento
    ''' y el que usa el control lo modifica
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AccionBoton_Modificar()

        ' On an empty list the edit request is ignored silently, with no warning box, unlike the
        ' move actions.
        If Me.ListBoxDatos.Items.Count > 0 Then
            Dim kSeleccionados As Integer
            Dim kObjeto As Integer

            ' Exactly one selected entry is needed, because the event carries one position and one
            ' object.
            kSeleccionados = Me.ListBoxDatos.SelectedItems.Count
            ' Comprobar que hay exactamente uno seleccionado
            Select Case kSeleccionados

                ' Nothing is selected: the user is warned and no event is raised.
                Case 0
                    Me.Accion_MensajeErrorNINGUNElementoSeleccionado()
                    Exit Sub

                ' A single selection leads to the edit request.
                Case 1
                    ' ***   ok  ***
                    kObjeto = Me.ListBoxDatos.SelectedIndex
                    ' Passes the index and the entry object to the host. The control does not
                    ' replace the entry itself; the host can write the edited value back through
                    ' ZItem(index) or ZReemplazar.
                    RaiseEvent ZEventoModificar(Me, New Uc_Wpf_listboxEventArgs(kObjeto, Me.ListBoxDatos.Items.Item(kObjeto)))

                ' More than one entry is selected, so it is unclear which one to edit.
                Case Else
                    Me.Accion_MensajeErrorMuchosElementosSeleccionados()

            End Select

        End If

    End Sub


    ''' <summary>
    ''' Shared warning for actions that need exactly one entry but found several. It beeps, shows a
    ''' modal box and changes nothing.
    ''' </summary>
    Private Sub Accion_MensajeErrorMuchosElementosSeleccionados()
        System.Media.SystemSounds.Beep.Play()
        Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            kMensaje.WriteLine("Error: ")
            kMensaje.WriteLine("Muchos elementos seleccionados")
            kMensaje.WriteLine("Por diseño, solo puede estar seleccionado un elemento")
            kMensaje.WriteLine("Problema:")
            kMensaje.WriteLine("Hay demasiados elementos seleccionados para poder realizar esta operación")
            kMensaje.Flush()

            ' ¡¡¡  Problema !!!
            System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Warning,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
        End Using
    End Sub


    ''' <summary>
    ''' Shared warning for actions that found no selected entry. It beeps and shows a modal box; the
    ''' calling method decides whether to clear the selection afterwards.
    ''' </summary>
    Private Sub Accion_MensajeErrorNINGUNElementoSeleccionado()

        System.Media.SystemSounds.Beep.Play()
        Using kMensaje As New IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            kMensaje.WriteLine("Problema: ")
            kMensaje.WriteLine("Ningún elemento seleccionado")
            kMensaje.WriteLine("Solución:")
            kMensaje.WriteLine("Por diseño, para realizar esta operación debe haber un único elemento seleccionado")
            kMensaje.Flush()
            ' ¡¡¡  Problema !!!
            System.Windows.MessageBox.Show(kMensaje.ToString, " ¡¡¡ PROBLEMA !!! ",
                                                             MessageBoxButton.OK,
                                                             MessageBoxImage.Warning,
                                                             MessageBoxResult.OK,
                                                             MessageBoxOptions.None)
        End Using

    End Sub

#End Region

#End Region

#Region "/3 PROPIEDADES Y METODOS NUEVOS, agregados por el programador  "


    ' =============================================
    '   3.1 PROPIEDADES COSMETICAS (FRONT) NUEVAS
    ' =============================================


    ''' <summary>
    ''' Propiedad que pone en el control el "texto/label" del título
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZTituloMensaje() As String
        Get
            ' The title is stored directly in the read-only TextBox, so there is no separate field
            ' to keep in step with it.
            Return Me.TextBoxTitulo.Text
        End Get

        Set(ByVal PonerTexto As String)
            ' Any string, including an empty one, is shown as is. The TextBox is read-only only
            ' for the user, not for code.
            Me.TextBoxTitulo.Text = PonerTexto
        End Set

    End Property


    ''' <summary>
    ''' Propiedad para el texto (label), esta visible
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZTituloVisible() As System.Windows.Visibility
        Get
            ' Returns the current Visibility of the title box, which is Visible by default from
            ' the XAML.
            Return Me.TextBoxTitulo.Visibility
        End Get

        Set(ByVal value As System.Windows.Visibility)
            ' Collapsed also frees the space the title takes in the top DockPanel, while Hidden
            ' keeps that space.
            Me.TextBoxTitulo.Visibility = value
        End Set

    End Property


    ''' <summary>
    ''' Design-time attributes: Description and Category only group and explain the member in a
    ''' designer's property list.
    ''' </summary>
    <ComponentModel.Description("Hay algún texto, o esta vació EMPTY")>
    <ComponentModel.Category("Z_DelControl")>
    Public Function ZIsEmpty() As Boolean

        ' True when the list has no entries at all, whatever the selection.
        Dim kVacio As Boolean

        ' Entries are counted in Items directly, so hidden or blank entries still count as
        ' content.
        If Me.ListBoxDatos.Items.Count = 0 Then
            kVacio = True
        Else
            kVacio = False
        End If

        Return kVacio

    End Function


    ''' <summary>
    ''' ZClear and ZEmpty do the same thing: both remove every entry. Clearing also drops the
    ''' selection.
    ''' </summary>
    <ComponentModel.Description("Poner el control con el valor  por defecto (vació EMPTY)")>
    <ComponentModel.Category("Z_DelControl")>
    Public Sub ZClear()
        ' Clears the entries only; the title text and its visibility are not changed.
        Me.ListBoxDatos.Items.Clear()
    End Sub


    ''' <summary>
    ''' Same effect as ZClear.
    ''' </summary>
    <ComponentModel.Description("Poner el control con el valor vació EMPTY")>
    <ComponentModel.Category("Z_DelControl")>
    Public Sub ZEmpty()
        ' After this, ZIsEmpty returns True and the Save command turns off.
        Me.ListBoxDatos.Items.Clear()
    End Sub

    '**************************************************************
    '   METODOS/PROPIEDADES PARA LAS PROPIEDADES DE GLOBALES DEL UC_WPF_LISTBOX2024
    '**************************************************************

    ' =============================================
    '   3.2.1 METODOS PARA LAS PROPIEDADES COSMETICAS (FRONT) DE GLOBALES 
    ' =============================================

    ' =============================================
    '   3.2.2 ACCESO DIRECTO AL CONTROL (LISTBOX) SUBYACENTE
    ' =============================================

    ' Acceso directo (dentro del ensamblado) al ListBox interno
    <ComponentModel.Browsable(False)>
    Friend Property ZAccesoListBox() As System.Windows.Controls.ListBox
        Get
            ' Gives code in the same assembly the ListBox that every method of this class works
            ' on.
            Return Me.ListBoxDatos
        End Get
        Set(ByVal value As System.Windows.Controls.ListBox)
            ' Assigning here only changes which ListBox this class's methods use. The ListBox
            ' placed in the layout by the XAML stays on screen. Assigning Nothing makes most
            ' methods throw, while the CanExecute checks read it as "cannot execute".
            Me.ListBoxDatos = value
        End Set
    End Property


    ' Acceso de sólo lectura al ListBox interno: todos sus miembros públicos son accesibles
    Public ReadOnly Property AccesoAlListBoxInterno As System.Windows.Controls.ListBox
        Get
            ' Public read-only access. Callers cannot swap the ListBox, but they can change its
            ' Items, selection and bindings directly, outside the checks in this class.
            Return Me.ListBoxDatos
        End Get
    End Property


    ' =============================================
    '   3.2.3 PROPIEDADES/METODOS CON EL FRAMEWORK PARCIALMENTE USADAS
    '           (Una propiedad ampliada por el programador para más funcionalidades)
    ' =============================================

#Region "/_3_1_PROPIEDADES/METODOS AÑADE FUNCIONALIDAD 1 A CONTROLES DEL FRAMEWORK "

    ''' <summary>
    ''' Browsable(False) keeps these members out of a designer's property list.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZSelectedIndex() As Int32
        ' Returns -1 when nothing is selected. In Extended mode it gives only the first selected
        ' entry's index.
        Return Me.ListBoxDatos.SelectedIndex

    End Function


    ''' <summary>
    ''' Lets the host choose Single, Multiple or Extended; the XAML starts it as Extended.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Property ZSelectionMode() As SelectionMode
        Get
            Return Me.ListBoxDatos.SelectionMode
        End Get

        Set(ByVal value As SelectionMode)
            ' With Single mode the "too many selected" branches can no longer be reached, because
            ' one entry at most can be selected.
            Me.ListBoxDatos.SelectionMode = value
        End Set

    End Property


    ''' <summary>
    ''' Hidden from the designer, like the other pass-through members.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZSelectedItem() As Object
        ' Nothing when there is no selection. With several selected entries, only the first one is
        ' returned.
        Return Me.ListBoxDatos.SelectedItem
    End Function


#End Region


#Region "/3_2 PROPIEDADES/METODOS AÑADE FUNCIONALIDAD 2 :  A LOS CONTROLES heredados  DEL FRAMEWORK,"

    ' =============================================
    '   3.3.1 PROPIEDADES PARA LAS PROPIEDADES SIN ARGUMENTOS ( Enteros/string, Objetos, DateTime...
    ' =============================================

    <ComponentModel.Browsable(False)>
    Public Function ZCount() As Int32
        ' ZCount is the count that the other Z methods use for bounds checks and for finding the
        ' last entry.
        Return Me.ListBoxDatos.Items.Count
    End Function


    ''' <summary>
    ''' True when there is at least one entry. Any failure is wrapped with the method's location.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZHayAlgunElemento() As Boolean

        ' Wraps the count check so that a failure carries the method's location.
        Try
            ' A plain count test; the selection is not involved.
            If ZCount() > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception     ' Una excepción.

            ' The same wrapper pattern recurs throughout the class. It writes the module name, the
            ' declaring type and the method name, then the original message, and ends the text
            ' with "/Eof".
            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                ' Throws a new general Exception that keeps the original as InnerException, so
                ' callers see the location text but can still reach the original error.
                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

    End Function

    ' =============================================
    '   3.3.2 METODOS PARA LAS PROPIEDADES CON OBJETOS 
    ' =============================================

    ''' <summary>
    ''' Es un método que controla si es un objeto permitido
    ''' No se admiten objetos nulos (Nothing)
    ''' </summary>
    ''' <param name="unObjeto">El objeto a controlar</param>
    ''' <remarks></remarks>
    Private Sub ControlParametroObjeto(ByRef unObjeto As Object)

        ' Every public Z method that takes an object calls this first, so passing Nothing always
        ' throws ArgumentNullException before the list is touched.
        If unObjeto Is Nothing Then
            Throw New ArgumentNullException(NameOf(unObjeto), "no se permiten objetos nulos (Nothing)")
        End If

    End Sub


    ''' <summary>
    ''' Metodo para meter objetos/elementos  sin limites y sin control de las Propiedad de la Lista WPF
    ''' </summary>
    ''' <param name="unObjeto">Cualquier tipo de objeto </param>
    ''' <remarks> 
    '''  < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Sub ZAdd(ByVal unObjeto As Object)

        ' Rejects Nothing before the Try, so callers get the ArgumentNullException itself rather
        ' than the wrapped general Exception.
        Call ControlParametroObjeto(unObjeto)

        ' Any failure while adding is wrapped with the method's location.
        Try

            ' Appends at the end with no duplicate check; see ZAddSinRepetidos for the checked
            ' version.
            Me.ListBoxDatos.Items.Add(unObjeto)

        Catch ex As Exception     ' Una excepción.

            ' Builds the location text for the wrapped exception.
            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using


        End Try

    End Sub


    ''' <summary>
    ''' Método para meter objetos/elementos sin admitir repetidos
    ''' </summary>
    ''' <param name="unObjeto">Cualquier tipo de objeto </param>
    ''' <remarks> 
    '''  < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZAddSinRepetidos(ByVal unObjeto As Object) As Boolean

        ' Rejects Nothing before the duplicate search.
        Call ControlParametroObjeto(unObjeto)

        Dim HanAñadido As Boolean = False

        Try
            ' Duplicates are detected by comparing ToString text, through ZExiste and ZBuscar. Two
            ' distinct objects that print the same text therefore count as the same entry, and the
            ' second one is refused.
            If Me.ZExiste(unObjeto) = False Then
                ' No existe, así que lo añadimos
                Me.ZAdd(unObjeto)
                ' Set only when the entry was actually added, so the caller can tell an add from a
                ' refusal.
                HanAñadido = True
            Else
                ' Existe, no se puede añadir ya que no se admiten repetidos
                ' ¡¡¡ PROBLEMA !!!
                System.Windows.MessageBox.Show("Ese objeto ya existe en el control. No se admiten repetidos", "Repetido",
                                               MessageBoxButton.OK,
                                               MessageBoxImage.Warning,
                                               MessageBoxResult.OK,
                                               MessageBoxOptions.None)

            End If

        Catch ex As Exception     ' Una excepción.

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using


        End Try

        ' False means the entry was already present. The user has then already seen the "Repetido"
        ' box; the caller is not asked to show anything.
        Return HanAñadido

    End Function


    ''' <summary>
    ''' Reads the last entry without removing it.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZMirarUltimo() As Object

        Try

            ' On an empty list ZCount - 1 is -1, which ZMirar treats as out of range, so the
            ' result is Nothing rather than an exception.
            Return Me.ZMirar(Me.ZCount - 1)

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using


        End Try

    End Function


    ''' <summary>
    ''' Metodos transparentes. Devuelve el objeto del indice, sin quitarlo. Si no existe devuelve Nothing.
    ''' </summary>
    ''' <param name="indice"></param>
    ''' <returns></returns>
    ''' <remarks> 
    '''  < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZMirar(ByVal indice As Integer) As Object

        ' Nothing is returned for an empty list or an out-of-range index, so callers must check
        ' for Nothing instead of catching an exception.
        Dim UnObjeto As Object = Nothing
        Try

            ' Bounds are checked before reading. For example, with 3 entries, index 3 or -1
            ' returns Nothing, while 0 to 2 return the entry.
            If ZHayAlgunElemento() AndAlso (indice >= 0 And indice < Me.ZCount) Then

                UnObjeto = New Object

                ' Returns the stored object itself, so changes made to a mutable entry are seen by
                ' the list.
                UnObjeto = Me.ListBoxDatos.Items.Item(indice)

            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

        ' Either the entry at the index or Nothing.
        Return UnObjeto

    End Function


    ''' <summary>
    ''' Default indexer: instance(i) reads through ZMirar, so out-of-range reads give Nothing.
    ''' Out-of-range writes are ignored without an error.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Default Public Overloads Property ZItem(ByVal indice As Integer) As Object
        Get
            Try
                ' Reads inherit ZMirar's rule: no exception for a bad index.
                Return Me.ZMirar(indice)

            Catch ex As Exception     ' Una excepción.(*)

                Using Mensaje As New IO.StringWriter

                    Mensaje.Write("ERROR EN:")
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                    Mensaje.WriteLine(".")
                    Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                    Mensaje.WriteLine(ex.Message)
                    Mensaje.WriteLine("/Eof")
                    Mensaje.Flush()

                    Throw New Exception(Mensaje.ToString, ex)

                End Using

            End Try

        End Get

        Set(ByVal value As Object)
            Try
                ' The same bounds as the getter. An index outside 0 to Count - 1 leaves the list
                ' unchanged and raises no error.
                If indice >= 0 And indice < Me.ZCount Then
                    ' Replaces the entry in place, so the other entries keep their positions.
                    Me.ListBoxDatos.Items.Item(indice) = value
                End If

            Catch ex As Exception     ' Una excepción.(*)

                Using Mensaje As New IO.StringWriter

                    Mensaje.Write("ERROR EN:")
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                    Mensaje.WriteLine(".")
                    Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                    Mensaje.WriteLine(ex.Message)
                    Mensaje.WriteLine("/Eof")
                    Mensaje.Flush()

                    Throw New Exception(Mensaje.ToString, ex)

                End Using

            End Try

        End Set

    End Property


    ''' <summary>
    ''' Removes and returns the last entry, which makes the list usable as a stack.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZExtraerUltimo() As Object

        Try

            ' An empty list gives index -1, so ZExtraer returns Nothing and nothing is removed.
            Return Me.ZExtraer(Me.ZCount - 1)

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

    End Function


    ''' <summary>
    ''' Metodos transparentes. Devuelve el objeto del indice y lo quita de la colección. Si no existe devuelve Nothing.
    ''' </summary>
    ''' <param name="indice"></param>
    ''' <returns></returns>
    ''' <remarks> 
    '''  < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZExtraer(ByVal indice As Integer) As Object

        ' Stays Nothing when the index is out of range or the list is empty.
        Dim UnObjeto As Object = Nothing

        Try

            ' The same bounds check as ZMirar; nothing is removed unless the index is valid.
            If ZHayAlgunElemento() AndAlso (indice >= 0 And indice < Me.ZCount) Then

                UnObjeto = New Object

                ' The object is taken before the removal, because RemoveAt shifts the later
                ' entries down. For example, taking index 1 from A,B,C returns B and leaves A,C.
                UnObjeto = Me.ListBoxDatos.Items.Item(indice)

                ' Quitamos de la colección el elemento "indice" 
                Me.ListBoxDatos.Items.RemoveAt(indice)

            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

        ' The removed entry, or Nothing when nothing was removed.
        Return UnObjeto

    End Function


    ''' <summary>
    ''' Devuelve el número de datos que hay en el ListBoxDatos
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String

        ' Unlike the other methods, any failure is rethrown unchanged here, keeping its original
        ' stack trace.
        Try

            ' Reports only the count. For example, a list of three entries gives "Hay 3 elementos
            ' en la colección".
            Return "Hay " & ZCount() & " elementos en la colección"

        Catch ex As Exception     ' Una excepción.(*)
            Throw

        End Try

    End Function


    ''' <summary>
    ''' Localiza si un objeto está o no en la colección. Si no existe devuelve -1,
    ''' es decir, NO ENCONTRADO.
    ''' Las Busquedas se hacen comparando el texto (ToString) de los objetos.
    ''' </summary>
    ''' <param name="unObjeto">El objeto que deseamos buscar en la propiedad </param>
    ''' <returns> Devuelve el indice encontrado. Si no lo encuentra devuelve -1 </returns>
    ''' <remarks>
    '''  < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZBuscar(ByVal unObjeto As Object) As Int32

        ' Searching for Nothing is rejected with ArgumentNullException.
        Call ControlParametroObjeto(unObjeto)

        Dim Indice As Int32
        Dim HaEncontrado As Boolean = False
        ' -1 for an empty list, in which case the loop below does not run and the search ends as
        ' not found.
        Dim Ultimo As Int32 = Me.ZCount - 1     ' = Me.ListBoxDatos.Items.Count - 1
        ' The text of the searched object is computed once, rather than once per entry.
        Dim textoABucar As String = unObjeto.ToString

        Try

            ' A linear scan from the first entry, so the first match wins. In the list
            ' "a","b","a", searching for "a" returns 0.
            For Indice = 0 To Ultimo

                ' String.Equals on two strings compares ordinally and is case-sensitive, so "Abc"
                ' does not match "abc".
                If String.Equals(Me.ListBoxDatos.Items.Item(Indice).ToString, textoABucar) = True Then
                    ' Buscamos en la colección por el texto

                    HaEncontrado = True
                    ' Stops at the first match, so Indice keeps the matching position.
                    Exit For

                End If

            Next

            ' Without a match, Indice would hold the loop's final value, Count, so it is set to -1
            ' here to signal not found.
            If HaEncontrado = False Then
                Indice = -1
                ' No ha encontrado el objeto en la colección
            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

        ' The zero-based index of the first match, or -1.
        Return Indice
        ' en indice tenemos el Indice encontrado del Objeto en la Colección

    End Function


    ''' <summary>
    ''' Búsqueda de objeto en la colección;  Localiza si un objeto está o no en la colección.
    ''' </summary>
    ''' <param name="unObjeto"></param>
    ''' <returns></returns>
    ''' <remarks>  
    '''     < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZExiste(ByVal unObjeto As Object) As Boolean

        ' Nothing is rejected before searching.
        Call ControlParametroObjeto(unObjeto)

        ' Starts as True and is set to False only when ZBuscar reports -1.
        Dim HaExistido As Boolean = True

        Try

            ' Existence means a text match. An entry of a different type whose ToString gives the
            ' same text is reported as existing.
            If Me.ZBuscar(unObjeto) = -1 Then
                HaExistido = False
            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

        Return HaExistido

    End Function


    ''' <summary>
    ''' Permite reemplazar un Objeto por un Objeto. Pasando los objetos, no los indices.
    '''     el primer objeto, llamado OBJETO VIEJO, sera buscado en la lista, 
    '''     una vez encontrado se sustituye por el OBJETO NUEVO
    '''     Si no existe se mete al FINAL.
    ''' </summary>
    ''' <param name="unObjetoViejo">Ojo. No es el indice, se busca ese objeto sea cual sea el indice</param>
    ''' <param name="unObjetoNuevo">El objeto que lo reemplaza, o que se añade si no se encuentra el viejo</param>
    ''' <remarks>  
    '''   < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Sub ZReemplazar(ByVal unObjetoViejo As Object, ByVal unObjetoNuevo As Object)

        ' Both objects must be non-Nothing. Either being Nothing throws ArgumentNullException
        ' before the list changes.
        Call ControlParametroObjeto(unObjetoViejo)
        Call ControlParametroObjeto(unObjetoNuevo)
        Try

            Dim IndiceEncontrado As Int32

            ' The old entry is located by text, so the first entry printing the same text as
            ' unObjetoViejo is the one replaced.
            IndiceEncontrado = Me.ZBuscar(unObjetoViejo)

            ' When the old entry is not found, the new one is appended instead, so the call never
            ' fails for a missing old entry.
            If IndiceEncontrado = -1 Then
                ' The appended entry is not selected, unlike the replace branch below.
                Me.ZAdd(unObjetoNuevo)
            Else
                ' ***   Ok lo quitamos  ***
                Me.ListBoxDatos.Items.RemoveAt(IndiceEncontrado)
                ' If removing the old entry emptied the list, the new one is simply added as the
                ' only entry.
                If Me.ListBoxDatos.Items.Count = 0 Then
                    ' Si no tenemos ningún ítem
                    Me.ZAdd(unObjetoNuevo)
                Else
                    ' Inserting at the found index keeps the entry's position. For example,
                    ' replacing C in A,B,C,D removes C (leaving A,B,D) and inserts the new entry
                    ' at 2, giving A,B,N,D.
                    Me.ListBoxDatos.Items.Insert(IndiceEncontrado, unObjetoNuevo)
                    ' The new entry is selected, so the Edit and move buttons stay enabled for it.
                    Me.ListBoxDatos.SelectedIndex = IndiceEncontrado
                End If

            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

    End Sub


    ''' <summary>
    ''' Metodo transparente. Devuelve un ArrayList con "Todos" los elementos de la cola
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>    
    '''     < ComponentModel.Browsable(False) >
    ''' </remarks>
    <ComponentModel.Browsable(False)>
    Public Function ZToArrayList() As System.Collections.ArrayList

        ' Entries are copied in display order. The method uses the Items view's current-item
        ' position, which it moves from the first entry to the last.
        Try
            Dim UnArrayList As New ArrayList

            ' Cargamos todos los elementos.
            Me.ListBoxDatos.Items.MoveCurrentToFirst()                  ' enlazamos con el primer/único elemento de la colección
            ' On an empty list the view has no current item, so the ArrayList would hold one
            ' Nothing entry; the save path checks the count before calling this.
            UnArrayList.Add(Me.ListBoxDatos.Items.CurrentItem)          ' Metemos el objeto apuntado actualmente

            ' MoveCurrentToNext returns False once it passes the last entry, which ends the loop
            ' after Count entries.
            Do While Me.ListBoxDatos.Items.MoveCurrentToNext()          ' mientras haya un siguiente elemento
                UnArrayList.Add(Me.ListBoxDatos.Items.CurrentItem)      ' lo metemos en la cola
            Loop

            Return UnArrayList

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        End Try

    End Function

    ''' <summary>
    ''' Replaces every entry with the ArrayList's contents in order. Nothing or an empty ArrayList
    ''' leaves the current entries as they were, so loading an empty file does not clear the list.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Sub ZFromArrayList(ByVal unArrayList As ArrayList)

        Dim kEnumerador As Collections.IEnumerator = Nothing

        Try
            ' The guard on both Nothing and Count = 0 stops the Clear below, so the old entries
            ' survive an empty input.
            If unArrayList IsNot Nothing AndAlso unArrayList.Count > 0 Then

                ' Clears only after the input is known to have entries.
                Me.ListBoxDatos.Items.Clear()

                kEnumerador = unArrayList.GetEnumerator
                ' Reset places the enumerator before the first element, so MoveNext starts at
                ' index 0.
                kEnumerador.Reset()

                ' Each element is added as the object it is; nothing is converted. Entries read
                ' from JSON arrive as whatever objects the deserializer produced.
                Do While kEnumerador.MoveNext = True
                    Me.ListBoxDatos.Items.Add(kEnumerador.Current)
                Loop

            End If

        Catch ex As Exception     ' Una excepción.(*)

            Using Mensaje As New IO.StringWriter

                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()

                Throw New Exception(Mensaje.ToString, ex)

            End Using

        Finally
        End Try

    End Sub

    '####################################################
    ' Paso del control a List of string / ReadOnlyCollection of string
    ' y al revés
    '####################################################


    <ComponentModel.Browsable(False)>
    Public Function ZToRead_ListOfString() As List(Of String)

        ' Returns Nothing only when the ListBox field itself is unset. An empty list gives an
        ' empty List.
        If Me.ListBoxDatos Is Nothing Then
            Return Nothing
        End If

        Try
            Dim kStringBuilder As New List(Of String)
            ' Counted once, only to skip the loop when there are no entries.
            Dim kNumberItems As Integer = Me.ListBoxDatos.Items.Count

            If kNumberItems > 0 Then

                For Each kItem In Me.ListBoxDatos.Items

                    Dim kCadena As String
                    ' Entries loaded from JSON into an ArrayList come from System.Text.Json as
                    ' JsonElement values, so they are unwrapped here instead of being printed
                    ' through ToString.
                    If TypeOf kItem Is System.Text.Json.JsonElement Then

                        ' Extraer el JsonElement
                        Dim kJsonElement As System.Text.Json.JsonElement = CType(kItem, System.Text.Json.JsonElement)

                        ' Si es una cadena, tomamos el contenido. Si no, el texto json literal
                        If kJsonElement.ValueKind = System.Text.Json.JsonValueKind.String Then
                            ' A JSON string gives its plain content without the quotes. For
                            ' example, the element "abc" becomes abc.
                            kCadena = kJsonElement.GetString()

                        Else

                            'For non-string JSON values use GetRawText()
                            kCadena = kJsonElement.GetRawText()
                        End If

                    Else

                        ' Si NO es un elemento json, lo pasamos a cadena y listo
                        kCadena = Convert.ToString(kItem)

                    End If


                    ' Blank results are dropped, so the returned list can be shorter than the
                    ' control. Convert.ToString(Nothing) gives an empty string, so a Nothing entry
                    ' is dropped too.
                    If Not String.IsNullOrWhiteSpace(kCadena) Then
                        kStringBuilder.Add(kCadena)
                    End If

                Next
            End If

            ' A new List, so changing it does not touch the control's entries.
            Return kStringBuilder

        Catch ex As Exception
            Dim kTexto As String
            Using kMensaje As New IO.StringWriter
                kMensaje.Write("ERROR EN:")
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                kMensaje.WriteLine(".")
                kMensaje.WriteLine(".")
                kMensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                kMensaje.WriteLine(ex.Message)
                kMensaje.WriteLine("/Eof")
                kMensaje.WriteLine("/Eof")
                kMensaje.Flush()
                kTexto = kMensaje.ToString
            End Using
            Throw New Exception(kTexto, ex)
        End Try

    End Function


    ''' <summary>
    ''' Replaces every entry with the strings in order. Nothing leaves the list unchanged, but an
    ''' empty List clears it.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Sub ZFrom_ListOfString(ByVal paramListaOfString As List(Of String))

        Try
            Dim kIEnumerator As Collections.IEnumerator = Nothing

            ' Count >= 0 is True for any non-Nothing list, so an empty input still reaches the
            ' Clear below. This differs from ZFrom_ReadOnlyCollectionString, which keeps the old
            ' entries on empty input.
            If paramListaOfString IsNot Nothing AndAlso paramListaOfString.Count >= 0 Then

                ' Old entries are removed before the new strings are added.
                Me.ListBoxDatos.Items.Clear()
                kIEnumerator = paramListaOfString.GetEnumerator
                kIEnumerator.Reset()

                ' recorremos cada objeto de la lista para ponerlo en la cola del control
                Do While kIEnumerator.MoveNext = True
                    Me.ListBoxDatos.Items.Add(kIEnumerator.Current)
                Loop
            End If

        Catch ex As Exception
            Dim kTexto As String
            Using kMensaje As New IO.StringWriter
                kMensaje.Write("ERROR EN:")
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                kMensaje.WriteLine(".")
                kMensaje.WriteLine(".")
                kMensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                kMensaje.WriteLine(ex.Message)
                kMensaje.WriteLine("/Eof")
                kMensaje.WriteLine("/Eof")
                kMensaje.Flush()
                kTexto = kMensaje.ToString
            End Using
            Throw New Exception(kTexto, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Returns every entry as a string in display order, wrapped so that the caller cannot change
    ''' it. Non-string content is refused with InvalidCastException.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Function ZToRead_OnlyCollectionString() As ObjectModel.ReadOnlyCollection(Of String)

        ' Nothing is returned only when the ListBox field is unset.
        If Me.ListBoxDatos Is Nothing Then
            Return Nothing
        End If

        ' En primer lugar consultamos el primer elemento para saber si
        ' realmente es convertible, es decir, es tipo de dato que corresponde
        If Me.ListBoxDatos.Items.Count > 0 AndAlso Me.ListBoxDatos.Items(0).GetType <> GetType(String) Then
            ' Only the first entry's exact runtime type is checked. A list whose first entry is a
            ' String passes even if later entries are not strings, and those later entries then go
            ' through CStr below.
            Dim kMensaje As String
            Using Mensaje As New IO.StringWriter
                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("Los objetos que contiene este control NO son cadenas.")
                Mensaje.WriteLine("No se puede realizar la conversion.")
                Mensaje.WriteLine("Operación detenida.")
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()
                kMensaje = Mensaje.ToString()
            End Using
            ' Thrown before the Try, so the caller receives the InvalidCastException itself, not
            ' the wrapped general Exception.
            Throw New InvalidCastException(kMensaje)
        End If

        Try
            Dim kListOfString As New List(Of String)

            ' An empty list skips the loop and returns an empty collection.
            If Me.ListBoxDatos.Items.Count > 0 Then
                ' Walks the Items view from the first entry, in the same way as ZToArrayList.
                Me.ListBoxDatos.Items.MoveCurrentToFirst()
                kListOfString.Add(CStr(Me.ListBoxDatos.Items.CurrentItem))
                Do While Me.ListBoxDatos.Items.MoveCurrentToNext
                    Dim kCadena As String = CStr(Me.ListBoxDatos.Items.CurrentItem)
                    kListOfString.Add(kCadena)
                Loop
            End If

            ' The ReadOnlyCollection wraps a copy of the list, so the caller gets a fixed snapshot
            ' that neither it nor later changes to the control can alter.
            Dim kListOfStringDentroReadOnlyCollection As New Collections.ObjectModel.ReadOnlyCollection(Of String)(New List(Of String)(kListOfString))

            Return kListOfStringDentroReadOnlyCollection

        Catch ex As Exception
            Dim kTexto As String
            Using kMensaje As New IO.StringWriter
                kMensaje.Write("ERROR EN:")
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                kMensaje.WriteLine(".")
                kMensaje.WriteLine(".")
                kMensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                kMensaje.WriteLine(ex.Message)
                kMensaje.WriteLine("/Eof")
                kMensaje.WriteLine("/Eof")
                kMensaje.Flush()
                kTexto = kMensaje.ToString
            End Using
            Throw New Exception(kTexto, ex)
        End Try
    End Function


    ''' <summary>
    ''' Replaces every entry with the collection's strings in order. Nothing or an empty collection
    ''' leaves the current entries in place.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Sub ZFrom_ReadOnlyCollectionString(ByVal paramReadOnlyCollection As ObjectModel.ReadOnlyCollection(Of String))

        Try
            Dim kIEnumerator As Collections.IEnumerator = Nothing

            ' Requires Count > 0, so an empty collection does not clear the control, unlike
            ' ZFrom_ListOfString.
            If paramReadOnlyCollection IsNot Nothing AndAlso paramReadOnlyCollection.Count > 0 Then

                ' borramos el control para dejarlo limpio para cargar todos los datos
                Me.ListBoxDatos.Items.Clear()

                ' Creamos un iterador para recorrer la colección que recibimos
                ' que contiene los datos que queremos pasar a ser los del control

                kIEnumerator = paramReadOnlyCollection.GetEnumerator
                ' Starts the enumerator before the first string.
                kIEnumerator.Reset()

                ' recorremos cada objeto de la colección para ponerlo en la cola del control
                Do While kIEnumerator.MoveNext = True
                    Me.ListBoxDatos.Items.Add(kIEnumerator.Current)
                Loop
            End If

        Catch ex As Exception
            Dim kTexto As String
            Using kMensaje As New IO.StringWriter
                kMensaje.Write("ERROR EN:")
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                kMensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                kMensaje.WriteLine(".")
                kMensaje.WriteLine(".")
                kMensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                kMensaje.WriteLine(ex.Message)
                kMensaje.WriteLine("/Eof")
                kMensaje.WriteLine("/Eof")
                kMensaje.Flush()
                kTexto = kMensaje.ToString
            End Using
            Throw New Exception(kTexto, ex)
        End Try

    End Sub

#End Region


    ' =============================================
    '   3.4 METODOS NUEVOS SERIALIZACION ( Guardar /leer ficheros)
    ' =============================================

#Region "serialize"

    ''' <summary>
    ''' Serializar Json: grabar fichero
    ''' </summary>
    ''' <remarks></remarks>
    <ComponentModel.Browsable(False)>
    Public Overridable Sub ZSerializaJsonSaveFileDialog()     ' throws IOException

        ' The whole save is wrapped, so dialog, I/O and serialization errors reach
        ' FileSaveCommandBinding_Executed as one Exception with location text.
        Try

            ' ***   En primer lugar pedimos el nombre del fichero  ***
            Using kNombreFicheroSave As New NombreDeFicheroSaveFileDialog2021

                ' The file dialog is set up before it is shown: a .json extension and a window
                ' title.
                kNombreFicheroSave.DefaultExtension = ".json"
                kNombreFicheroSave.DefaultTituloVentanaFileDialog = "Serializar (save) en formato json"

                ' ShowDialog returns a nullable Boolean; comparing with True treats both False
                ' (cancel) and Nothing as "do not save".
                If kNombreFicheroSave.ShowDialog() = True Then
                    ' The serializer object is disposed at End Using, once the write has finished.
                    Using aserializar As New SerializaJson2024CQS
                        ' The chosen file is passed as a FileInfo taken from the dialog.
                        aserializar.ValorEntradaNombreFicheroFI = kNombreFicheroSave.NombreFicheroFileInfo
                        ' The object written is a fresh ArrayList snapshot of the entries in
                        ' display order, so later list changes do not affect this save.
                        aserializar.ValorEntradaObjetoQueSeSerializa = Me.ZToArrayList
                        ' Runs the write; the serializer returns nothing, and a failure reaches
                        ' the Catch below.
                        aserializar.ExecuteTrabajo()     ' aqui no hay salida
                    End Using
                End If

            End Using

        Catch ex As Exception
            Using Mensaje As New IO.StringWriter
                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()
                Throw New Exception(Mensaje.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Deserializar JSON: leer fichero
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ZDeserializaJsonOpenFileDialog()     ' throws IOException ,InvalidCastException,  TypeLoadException
        ' Esta carga un archivo viejo
        Try

            ' Created first so that its type can tell the deserializer to read the file as an
            ' ArrayList.
            Dim UnArrayLrst As ArrayList = New ArrayList()

            Using kNombreFicheroOpen As New NombreDeFicheroOpenFileDialog2021

                kNombreFicheroOpen.DefaultTituloVentanaFileDialog = "Deserializar (load) un objeto grabado en formato json"
                kNombreFicheroOpen.DefaultExtension = ".json"

                ' Only a confirmed dialog loads anything. If the user cancels, the list stays as
                ' it was.
                If kNombreFicheroOpen.ShowDialog = True Then

                    ' Load del Fichero
                    Using kDeserializa As New DeserializaJson2024CQS
                        kDeserializa.ValorEntradaNombreFicheroFI = kNombreFicheroOpen.NombreFicheroFileInfo
                        ' Asks the deserializer to build an ArrayList from the file's JSON.
                        kDeserializa.ValorEntradaTypeObjetoQueSeDeserializa = UnArrayLrst.GetType
                        kDeserializa.ExecuteTrabajo()
                        ' If the result is not an ArrayList, CType throws InvalidCastException,
                        ' which is wrapped by the Catch and leaves the list unchanged.
                        UnArrayLrst = CType(kDeserializa.ValorSalidaObjetoQueSeDeserializa, ArrayList)
                        ' System.Text.Json gives each entry as a JsonElement. Text entries go back to
                        ' String, the type the hosts read when an entry is edited.
                        For kIndice As Integer = 0 To UnArrayLrst.Count - 1
                            If TypeOf UnArrayLrst(kIndice) Is System.Text.Json.JsonElement AndAlso CType(UnArrayLrst(kIndice), System.Text.Json.JsonElement).ValueKind = System.Text.Json.JsonValueKind.String Then
                                UnArrayLrst(kIndice) = CType(UnArrayLrst(kIndice), System.Text.Json.JsonElement).GetString()
                            End If
                        Next
                        ' Replaces the entries with the loaded ones. An empty array in the file
                        ' leaves the old entries in place, because ZFromArrayList skips empty
                        ' input.
                        Me.ZFromArrayList(UnArrayLrst)
                    End Using


                End If

            End Using

        Catch ex As Exception
            Using Mensaje As New IO.StringWriter
                Mensaje.Write("ERROR EN:")
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                Mensaje.Write(">{0}", Reflection.MethodBase.GetCurrentMethod().Name)
                Mensaje.WriteLine(".")
                Mensaje.WriteLine("MENSAJE DEL SISTEMA: ")
                Mensaje.WriteLine(ex.Message)
                Mensaje.WriteLine("/Eof")
                Mensaje.Flush()
                Throw New Exception(Mensaje.ToString, ex)
            End Using
        End Try
    End Sub

#End Region

#End Region

End Class
