Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Lanzar

''' <summary>
''' Contiene la interacción lógica para WPF_UserControl_OpenFolder2024.xaml
''' </summary>
<Serializable>
Partial Public Class UC_OpenFolder2024
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Constructor de la clase.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub


    Private Sub TextBoxDirectorio_MouseLeave(sender As Object, e As MouseEventArgs)
        ' Validación.
        If Me.TextBoxDirectorio Is Nothing Then
            Return
        ElseIf Me.TextBoxDirectorio.Text.Length = 0 Then
            ' Empty text must return here. The next step sets SelectionStart to Length - 1, which
            ' would be -1, and TextBox rejects a negative start.
            Return
        End If

        ' Quitamos cualquier selección...
        Me.TextBoxDirectorio.SelectionStart = Me.TextBoxDirectorio.Text.Length - 1
        ' Setting the start first and then a zero length leaves only a caret, with no highlighted
        ' text.
        Me.TextBoxDirectorio.SelectionLength = 0
    End Sub

#Region " EVENTOS ROUTED, RECURSOS "

    ''' <summary>
    ''' Bubble routing lets any ancestor handle these events. Each name can be registered only once
    ''' for this owner type.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_OpenFolder2024))

    ''' <summary>
    ''' Evento de que el Text ha sido cambiado.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Handlers are stored by the WPF routed-event system. The RaiseEvent block is empty,
            ' so the event must be raised through OnValueChanged.
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Evento manipulador (handler) que maneja que el Text de este control ya ha sido cambiado. 
    ''' Es invocado por este mismo control cuando ha detectado (internamente) algún cambio de 
    ''' texto, selección, cursor, etc.; no es invocado por Binding ni desde la consola.
    ''' </summary>
    Protected Overloads Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub  ' Eof/

    ''' <summary>
    ''' Evento de que el botón de borrar ha sido pulsado.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Lanza el evento de que el botón de borrar ha sido pulsado.
    ''' </summary>
    Protected Sub OnZBotonBorrarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub  ' Eof/

    ''' <summary>
    ''' Evento de que el botón de examinar el disco ha sido pulsado.
    ''' </summary>
    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Lanza el evento de que el botón de examinar el disco ha sido pulsado.
    ''' </summary>
    Protected Sub OnZBotonExaminarDiscoPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub  ' Eof/

#End Region  ' Eof/ "EVENTOS ROUTED, RECURSOS " 

#Region " INTERFACE NOTIFY PROPERTY CHANGED "


    ''' <summary>
    ''' Evento que se desencadena cuando cambia el valor de la propiedad.
    ''' </summary>
    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overloads Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        ' A null argument throws, rather than raising an event with no name.
        If e Is Nothing Then Throw New ArgumentException("No se admiten valores Nothing")
        OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Lanza el evento para indicar que el valor de la propiedad ha cambiado.
    ''' </summary> 
    ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad cuyo valor ha cambiado.</param>
    Protected Overloads Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)

        ' A blank name returns without raising anything, so no "all properties changed"
        ' notification can be sent through this method.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then Return
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))

    End Sub  ' Eof/OnPropertyChanged(property.Name)


#End Region  ' Eof/Interface NOTIFY PROPERTY CHANGED 


#Region " GESTIÓN DE COMANDOS EN TIEMPO DE EJECUCIÓN (RUN) "

    Private Function Auxiliar_HayAlgunTextoSeleccionado() As Boolean
        ' Validamos el textBox.
        If Me.TextBoxDirectorio Is Nothing Then Return False

        ' Probamos...
        If Me.TextBoxDirectorio.SelectionLength > 0 Then Return True

        Return False
    End Function

    Private Sub OpcionMenuTieneQueHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Cut, Copy, Find and the clear-selection command all share this rule.
        e.CanExecute = Auxiliar_HayAlgunTextoSeleccionado()
        e.Handled = True
    End Sub

    Private Sub OpcionMenuNoPuedeHaberTextoSeleccionadoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Not Me.Auxiliar_HayAlgunTextoSeleccionado
        e.Handled = True
    End Sub

    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Paste and Delete stay enabled even with an empty clipboard or empty text.
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Validamos el textBox.
        If Me.TextBoxDirectorio Is Nothing Then
            ' Until InitializeComponent has created the TextBox, the command stays disabled.
            e.CanExecute = False
        ElseIf Me.TextBoxDirectorio.Text.Length > 0 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If

        e.Handled = True
    End Sub

    Private Sub MenuEdicionUndoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Execute can be reached without a prior CanExecute check, so CanUndo is tested again
        ' here.
        If Me.TextBoxDirectorio.CanUndo Then
            Call Me.TextBoxDirectorio.Undo()
        End If

        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        If Me.TextBoxDirectorio.CanRedo Then
            Call Me.TextBoxDirectorio.Redo()
        End If

        e.Handled = True
    End Sub

    Private Sub MenuEdicionUndoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' This assumes TextBoxDirectorio already exists, because there is no null check.
        e.CanExecute = Me.TextBoxDirectorio.CanUndo
        e.Handled = True
    End Sub

    Private Sub MenuEdicionRedoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = Me.TextBoxDirectorio.CanRedo
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCutCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call Me.TextBoxDirectorio.Cut()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call Me.TextBoxDirectorio.Copy()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call Me.TextBoxDirectorio.SelectAll()
        ' SelectAll sets start 0 and length equal to the text length. For "C:\Datos" that is start
        ' 0, length 8, so once the length is cleared the caret stays at position 0.
        Call Me.TextBoxDirectorio.Copy()

        ' Quitamos la selección una vez copiado el texto.
        Me.TextBoxDirectorio.SelectionLength = 0

        ' Producimos el sonido de confirmación de que todo se ha realizado correctamente.
        System.Media.SystemSounds.Beep.Play()

        e.Handled = True
    End Sub

    Private Sub MenuEdicionSelectAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call Me.TextBoxDirectorio.SelectAll()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionQuitarSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' CUIDADO con la prioridad del evento OnChanged(e)...
        ' 1º Seleccionar (tal) y
        ' 2º clickar en la propiedad editar de la ventana.
        ' 3º Ya no tenemos la selección y no salta ningún evento OnChanged(e).

        Me.TextBoxDirectorio.SelectionLength = 0
        e.Handled = True
    End Sub

    Private Sub MenuEdicionPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call Me.TextBoxDirectorio.Paste()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Borra el texto que había en el texbox.
        Dim habiaTexto As Boolean = Me.TextBoxDirectorio.Text.Length > 0
        Me.ZText = String.Empty
        Call Me.OnZBotonBorrarPulsado()
        ' When the text was not already empty, clearing ZText has already raised ZValueChanged
        ' through TextChanged, so it is raised here only if the text was already empty.
        If Not habiaTexto Then Call Me.OnValueChanged()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionBuscarEnGoogleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Try

            Dim loSeleccionadoStr As String = Me.TextBoxDirectorio.SelectedText

            ' Quitamos espacios antes y después del texto.
            loSeleccionadoStr = loSeleccionadoStr.Trim()

            ' Sustituimos los espacios por '+'.
            loSeleccionadoStr = loSeleccionadoStr.Replace(" "c, "+"c)

            ' The search is sent to Bing.
            Dim urlSustantivo As String = $"https://www.bing.com/search?q={loSeleccionadoStr}&form=NPCTXT"

            ' Lanza navegador con la url indicada!.
            Using cqs As New LanzarLinkProcessStartCqs(urlSustantivo)
                cqs.Execute()
            End Using

        Catch ex As Exception
            Dim msg As String
            Using sw As New StringWriter
                Call sw.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                Call sw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                Call sw.WriteLine("DESCRIPCION  : ")
                Call sw.WriteLine("El proceso de búsqueda en BING ha fallado.")
                Call sw.WriteLine("Error no previsto.")
                Call sw.WriteLine("Mensaje de error del sistema:")
                Call sw.WriteLine("[{0}]", ex.Message)
                Call sw.WriteLine("/Eof")
                Call sw.Flush()
                msg = sw.ToString()
            End Using
            MessageBox.Show(msg, "Error", MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Abre el diálogo de búsqueda de ficheros (archivos).
    ''' </summary>
    Public Sub ZOpenBusquedaFicherosDialog()
        Call AccionMenuArchivoOpen()
    End Sub

    Private Sub MenuArchivoOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Call AccionMenuArchivoOpen()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Creamos un pequeño bloque repetido en dos ocasiones, para conseguir llegar antes a cerrar.
    ''' </summary>
    Private Sub AccionMenuArchivoOpen()
        ' Abrimos el navegador de directorios.
        Dim openFolderDialog2024 As New UC_OpenFolderDialog2024()

        ' Si ya hay un directorio indicado, el diálogo parte de él.
        If Me.TextBoxDirectorio.Text.Length > 0 Then
            ' The current text is passed as the starting path without validation.
            openFolderDialog2024.ZSelectedPath = Me.TextBoxDirectorio.Text
        End If

        Dim result = openFolderDialog2024.ShowDialog()
        If result Then
            Me.ZText = openFolderDialog2024.ZText  ' propiedad
        End If
        ' This is raised whether the dialog was accepted or cancelled.
        Call Me.OnZBotonExaminarDiscoPulsado()
    End Sub

    Private Sub MenuArchivoOpenCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub EhPreviewDragOverDirectorio(sender As Object, args As DragEventArgs)

        ' Obtenemos el directorio...
        Dim directorio As String = Me.GetDirectorioArrastrado(args)

        ' Validamos y permitimos arrastrar en dicha zona.
        If Not String.IsNullOrWhiteSpace(directorio) Then
            ' Copy is the effect that lets the drop be accepted. None shows the no-drop cursor.
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        ' Handled is set in the preview phase so the TextBox's own drag handling, which would
        ' refuse a file drop, does not override the effect chosen here.
        args.Handled = True
    End Sub

    Private Sub EhPreviewDragEnter(sender As Object, args As DragEventArgs)

        ' Obtenemos el directorio...
        Dim directorio As String = Me.GetDirectorioArrastrado(args)

        ' Validamos y permitimos arrastrar en dicha zona.
        If Not String.IsNullOrWhiteSpace(directorio) Then
            args.Effects = DragDropEffects.Copy
        Else
            args.Effects = DragDropEffects.None
        End If

        args.Handled = True
    End Sub

    Private Sub EhPreviewDropDirectorio(sender As Object, args As DragEventArgs)

        ' Obtenemos el directorio...
        Dim directorio As String = Me.GetDirectorioArrastrado(args)

        If Not String.IsNullOrWhiteSpace(directorio) Then
            ' Se ha soltado el ratón (ya no tenemos arrastrado el objeto) y dejamos el contenido.
            Me.ZText = directorio
        End If

        ' Handled is set even for a rejected drop, so the dragged data is never inserted as text.
        args.Handled = True
    End Sub

    ''' <summary>
    ''' Obtención del directorio, si lo hubiera, que viene arrastrado.
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns>Informado/toma un valor si proviene de él; en caso de no existir dicho directorio sale ¡Nothing!.</returns>
    Private Function GetDirectorioArrastrado(args As DragEventArgs) As String
        Dim directorio As String = String.Empty

        If args.Data.GetDataPresent(DataFormats.FileDrop, True) = True Then
            Dim dropcontainer() As String = TryCast(args.Data.GetData(DataFormats.FileDrop, True), String())
            ' Only a single dropped item is accepted. Two or more files fall through to the Text
            ' format below.
            If dropcontainer.Length = 1 Then
                directorio = dropcontainer (0)
            End If
        End If

        ' Obtiene el texto... proveniente de cualquier archivo arrastrado...
        If String.IsNullOrWhiteSpace(directorio) Then
            ' A dragged plain-text path is used only when no single FileDrop item gave a non-blank
            ' value.
            If args.Data.GetDataPresent(DataFormats.Text, True) = True Then
                directorio = TryCast(args.Data.GetData(DataFormats.Text, True), String)
            End If
        End If

        ' Nothing is returned when neither a folder nor a file exists. Callers test the result
        ' with IsNullOrWhiteSpace.
        Dim resultado As String = Nothing
        If Not String.IsNullOrWhiteSpace(directorio) Then
            ' Comprobar si se ha arrastrado un directorio.
            Dim di As New DirectoryInfo(directorio)
            di.Refresh()
            If di.Exists Then
                ' FullName makes the path absolute. For example, "datos" with current directory
                ' C:\App becomes "C:\App\datos", and the existence check uses that same base.
                resultado = di.FullName
            Else
                ' Comprobar si se ha arrastrado un fichero.
                Dim fi As New FileInfo(directorio)
                fi.Refresh()
                If fi.Exists Then
                    ' A dropped file yields its folder, so "C:\Datos\a.txt" gives "C:\Datos".
                    resultado = fi.DirectoryName
                End If
            End If

            ' ZValueChanged is not raised here. A drop sets ZText, which raises it through
            ' TextChanged.
        End If
        ' FIN

        ' Ajustes...
        Return resultado
    End Function

#End Region  ' Eof/ "GESTIÓN DE COMANDOS EN TIEMPO DE EJECUCIÓN (RUN)"

#Region " ZText "

    ''' <summary>
    ''' Lee/escribe el texto con el directorio.
    ''' </summary>
    Public Property ZText As String
        Get
            ' Convert.ToString turns a Nothing value into String.Empty, so this getter never
            ' returns Nothing.
            Return Convert.ToString(Me.GetValue(ZTextProperty))
        End Get
        Set(value As String)
            Me.SetValue(ZTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' DP (zText) con el directorio a emplear.
    ''' </summary> 
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
        DependencyProperty.Register("ZText",
                                    GetType(String),
                                    GetType(UC_OpenFolder2024),
                                    New PropertyMetadata(String.Empty, AddressOf OnZTextPropertyChanged))
    ''' <summary>
    ''' Control que notifica (invoca) cuando se produce un cambio en el valor.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Obtenemos el control a gestionar su contenido.
        Dim uc As UC_OpenFolder2024 = TryCast(target, UC_OpenFolder2024)

        ' Validamos 1º que existe el control (by system); 2º el control es nuestro; 3º Está disponible (no es NULL)...
        If e.NewValue IsNot Nothing AndAlso uc IsNot Nothing AndAlso uc.TextBoxDirectorio IsNot Nothing Then
            ' Setting Text raises TextChanged, which writes the same string back to ZText. The
            ' loop stops there because SetValue with an equal value does not call this callback
            ' again. A Nothing value skips this line, so the TextBox keeps its old text while
            ' ZText reads back as empty.
            uc.TextBoxDirectorio.Text = e.NewValue.ToString
        End If
    End Sub

    ''' <summary>
    ''' El texto en el textbox ha cambiado y llamamos a nuestra propiedad.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TextBoxDirectorio_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxDirectorio.TextChanged
        ' Actualizamos la propiedad.
        Me.ZText = Me.TextBoxDirectorio.Text
        ' This is raised for every text change, typing included.
        Call Me.OnValueChanged()
    End Sub

#End Region  ' Eof/ "ZText()" "

#Region " ZMétodos "


    ''' <summary>
    ''' Borra el contenido del control...
    ''' </summary>
    Public Sub ZClear()
        ' Only the TextBox is cleared here. ZText follows through TextChanged, and
        ' ZBotonBorrarPulsado is not raised.
        Me.TextBoxDirectorio.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Devuelve el directorio indicado como DirectoryInfo, o Nothing si no es válido.
    ''' </summary>
    ''' <returns></returns>
    Public Function ZToDirectoryInfo() As DirectoryInfo
        Try
            If Me.ZIsValid Then
                ' The path is built from the TextBox text, which ZIsValid has just checked.
                Return New DirectoryInfo(Me.TextBoxDirectorio.Text)
            End If
            Return Nothing

        Catch ex As Exception
            ' Any exception gives Nothing, the same result as an invalid path.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Verifica si el control está inicializado (desde cabecera y posterior Binding).
    ''' </summary>
    ''' <returns></returns>
    Public Function IsEmpty() As Boolean
        ' Es posible que aún no esté pintado (render) en pantalla (estemos en mitad del proceso de inicializado)...
        If Me.TextBoxDirectorio Is Nothing Then
            ' Before InitializeComponent has found the TextBox, the control counts as empty.
            Return True
        End If

        ' Text made only of whitespace also counts as empty.
        If String.IsNullOrWhiteSpace(Me.TextBoxDirectorio.Text) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Evaluación si la cadena corresponde a un formato PATH válido.
    ''' </summary>
    ''' <returns></returns>
    Public Function ZValidate() As ValidationResult2026
        ' Validamos el control.
        If Me.TextBoxDirectorio Is Nothing Then
            ' El control está fuera de rango y NO puede validar su contenido...
            Return New ValidationResult2026(False, "El control (TextBoxDirectorio) tiene un valor NULL")
        Else
            ' Realizamos la validación de contenido...
            Using validationRule As New Dll_Infraestructura2026.Util.Directorios.ValidationRule.StringConvertToDirectoryInfoValidationRule()
                ' The result depends on the current culture. The rule object is disposed as soon
                ' as it returns.
                Return validationRule.Validate(Me.TextBoxDirectorio.Text, System.Globalization.CultureInfo.CurrentCulture)
            End Using
        End If
    End Function

    ''' <summary>
    ''' Verifica si la cadena de entrada es válida.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZIsValid As Boolean
        Get
            ' A new validation runs on every read, with nothing cached.
            Return Me.ZValidate.IsValid
        End Get
    End Property


#Region " IFile "

    ''' <summary>
    ''' Nuevo archivo (opción menú).
    ''' </summary>
    Public Sub ZAccionMenuFicheroNew()
        Me.ZClear()
    End Sub

    Public Sub ZAccionMenuFicheroPrint()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

#End Region  ' Eof/  Interface IFile.

#Region " IEdit "


    ''' <summary>
    ''' Deshacer (opción menú).
    ''' </summary>
    ''' <retunrs>Devuelve si es posible ejecutar la acción.</retunrs>
    Public Function ZMenuEdicionUndo() As Boolean

        ' Undo is only called when CanUndo is True. Otherwise False is returned without touching
        ' the text.
        Return If(Me.TextBoxDirectorio.CanUndo, Me.TextBoxDirectorio.Undo(), False)

    End Function

    ''' <summary>
    ''' Rehacer (opción menú).
    ''' </summary>
    ''' <retunrs>Devuelve si es posible ejecutar la acción.</retunrs>
    Public Function ZMenuEdicionRedo() As Boolean

        ' Redo is only called when CanRedo is True. Otherwise False is returned without touching
        ' the text.
        Return If(Me.TextBoxDirectorio.CanRedo, Me.TextBoxDirectorio.Redo(), False)

    End Function

    ''' <summary>
    ''' Cortar al portapapeles y borrar (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionCut()

        Me.TextBoxDirectorio.Cut()

    End Sub

    ''' <summary>
    ''' Copiar al portapapeles (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionCopy()

        ' On a read-only TextBox the whole text is copied, whatever the selection.
        If Me.TextBoxDirectorio.IsReadOnly Then
            Call Me.ZMenuEdicionCopyAll()
        Else
            Call Me.TextBoxDirectorio.Copy()
        End If

    End Sub

    ''' <summary>
    ''' Copiar todo el contenido (estaríamos en estado selección ALL/MarcaTodasLasLíneas).
    ''' </summary>
    Public Sub ZMenuEdicionCopyAll()

        Call Me.TextBoxDirectorio.SelectAll()
        ' The order matters: Copy takes the current selection, so SelectAll must come first.
        Call Me.TextBoxDirectorio.Copy()

        ' Quitamos la selección una vez copiado el texto.
        Me.TextBoxDirectorio.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Seleccionar todo el contenido (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionSelectAll()
        Call Me.TextBoxDirectorio.SelectAll()
    End Sub

    ''' <summary>
    ''' Quitar seleccionado (avtivo estado selección de línea) (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionQuitarSeleccion()

        ' CUIDADO con la prioridad del evento OnChanged(e)...
        ' 1º Seleccionar (tal) y
        ' 2º clickar en la propiedad editar de la ventana.
        ' 3º Ya no tenemos la selección y no salta ningún evento OnChanged(e).

        Me.TextBoxDirectorio.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Pegar desde el portapapeles (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionPaste()

        Me.TextBoxDirectorio.Paste()

    End Sub

    ''' <summary>
    ''' Borrar (opción menú).
    ''' </summary>
    Public Sub ZMenuEdicionDelete()
        ' Borra el texto seleccionado del textBox.
        Me.TextBoxDirectorio.SelectedText = String.Empty
    End Sub

    ''' <summary>
    ''' Buscar en GOOGLE.
    ''' </summary>
    Public Sub ZMenuEdicionBuscarEnGoogle()
        System.Media.SystemSounds.Asterisk.Play()


        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

#End Region  ' Eof/ "IEdit"

#Region " IButton "

    ''' <summary>
    ''' El botón ACEPTAR Ha sido pulsado.
    ''' </summary>
    Private Sub ZAccionBotonAceptar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

    ''' <summary>
    ''' El botón CANCELAR Ha sido pulsado.
    ''' </summary>
    Private Sub ZAccionBotonCancelar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

    ''' <summary>
    ''' El botón TERMINAR Ha sido pulsado.
    ''' </summary>
    Private Sub ZAccionBotonTerminar()
        System.Media.SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

#End Region  ' Eof/ "IButton"

#End Region  ' Eof/ "ZMétodos"

End Class  ' Eof/ UC_OpenFolder2024.vb
