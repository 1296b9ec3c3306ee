' Provides a progress panel for long tasks. It combines a log text box, a progress bar with a
' percentage, and two text boxes for remaining items and remaining time. Many setters and write
' methods run their work through Dispatcher.Invoke, so worker threads can update the panel and
' wait until the UI thread has applied the change. Getters read the inner controls directly, and
' several return a default while the inner log box is Nothing. ZActualizaDatos feeds progress
' event data into all four parts, ZActualizaDatosProcesoTerminado marks completion, and ZClear
' resets the panel.
Imports System.ComponentModel
Imports System.Windows

Partial Public Class Uc_Wpf_TextBoxMultilineaMensajesInformativosTask

    ' Si creas esta propiedad puedes modificar los elementos del XAML desde hilos que no sean el de la interface.
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(ZText), GetType(String),
            GetType(Uc_Wpf_TextBoxMultilineaMensajesInformativosTask),
            New PropertyMetadata(String.Empty, AddressOf OnZTextPropertyChanged))

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Turns spell checking off on every Loaded event, so a ZSpellCheck value set before the
    ''' control loads is overwritten here.
    ''' </summary>
    Private Sub Uc_Wpf_TextBoxMultilineaMensajesInformativosTask_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ControlTextBoxMultilinea.ZSpellCheck = False
    End Sub

    ''' <summary>
    ''' The setter blocks the calling thread until the UI thread has applied the value; the getter
    ''' reads on whatever thread calls it.
    ''' </summary>
    Public Property ZSpellCheck As Boolean
        Get
            Return ControlTextBoxMultilinea.ZSpellCheck
        End Get
        Set(value As Boolean)
            Me.Dispatcher.Invoke(Sub()
                                     ControlTextBoxMultilinea.ZSpellCheck = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' Passes the start and length unchanged to the inner box, so range checks are left to the
    ''' inner box's own Select.
    ''' </summary>
    Public Sub [Select](paramStart As Integer, paramLength As Integer)
        Me.Dispatcher.Invoke(Sub()
                                 ControlTextBoxMultilinea.[Select](paramStart, paramLength)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Returns an empty string while the inner box does not exist yet; setting the property
    ''' replaces the current selection with the given text.
    ''' </summary>
    Public Property ZSelectedText As String
        Get
            If (ControlTextBoxMultilinea Is Nothing) Then
                Return String.Empty
            End If
            Return ControlTextBoxMultilinea.SelectedText
        End Get
        Set(value As String)
            Me.Dispatcher.Invoke(Sub()
                                     ControlTextBoxMultilinea.SelectedText = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 while the inner box does not exist yet.
    ''' </summary>
    Public Property ZSelectionStart As Integer
        Get
            If (ControlTextBoxMultilinea Is Nothing) Then
                Return 0
            End If
            Return ControlTextBoxMultilinea.SelectionStart
        End Get
        Set(value As Integer)
            Me.Dispatcher.Invoke(Sub()
                                     ControlTextBoxMultilinea.SelectionStart = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 while the inner box does not exist yet.
    ''' </summary>
    Public Property ZSelectionLength As Integer
        Get
            If (ControlTextBoxMultilinea Is Nothing) Then
                Return 0
            End If
            Return ControlTextBoxMultilinea.SelectionLength
        End Get
        Set(value As Integer)
            Me.Dispatcher.Invoke(Sub()
                                     ControlTextBoxMultilinea.SelectionLength = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' Delegates to the inner box's ZScrollToEnd and does nothing while that box is missing.
    ''' </summary>
    <Obsolete("[Obsoleto]  Usar ZScrollToEnd")>
    Public Sub ZPonerElCursorAlFinalDelTexto()
        If (ControlTextBoxMultilinea Is Nothing) Then
            Exit Sub
        End If
        Me.Dispatcher.Invoke(Sub()
                                 ControlTextBoxMultilinea.ZScrollToEnd()
                             End Sub)
    End Sub
    ''' <summary>
    ''' Null or empty text is ignored, so this call cannot add a blank line.
    ''' </summary>
    Public Sub ZAppendLine(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Exit Sub
        End If
        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZAppendLine(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Null or empty text is ignored before any thread switch happens.
    ''' </summary>
    Public Sub ZWrite(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If

        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWrite(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Null or empty text is ignored, so an empty line cannot be written this way.
    ''' </summary>
    Public Sub ZWriteLine(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If

        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' The getter returns the dependency property value, not the box's live content. Text added
    ''' through ZWrite or ZAppendLine therefore does not show up here. Convert.ToString turns a
    ''' Nothing value into an empty string.
    ''' </summary>
    Public Property ZText As String
        Get
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(value As String)
            Me.Dispatcher.Invoke(Sub()
                                     Me.SetValue(ZTextProperty, value)
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' The dependency property system calls this only when the stored value actually changes. A
    ''' Nothing value is skipped, so setting ZText to Nothing leaves the displayed text as it was.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(target As DependencyObject,
                                             e As DependencyPropertyChangedEventArgs)
        Dim sender = TryCast(target, Uc_Wpf_TextBoxMultilineaMensajesInformativosTask)

        If e.NewValue Is Nothing OrElse sender Is Nothing OrElse sender.ControlTextBoxMultilinea Is Nothing Then
            Exit Sub
        End If

        sender.ControlTextBoxMultilinea.Text = e.NewValue.ToString()
    End Sub


    ''' <summary>
    ''' Reads and writes the inner box's ZText directly, without going through the ZTextProperty
    ''' dependency property or its change callback.
    ''' </summary>
    Public Property ZTextoInformes As String
        Get
            If (ControlTextBoxMultilinea Is Nothing) Then
                Return String.Empty
            End If

            Return ControlTextBoxMultilinea.ZText
        End Get
        Set(value As String)
            Me.Dispatcher.Invoke(Sub()
                                     Me.ControlTextBoxMultilinea.ZText = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' The setter is skipped entirely while the inner box is missing, and the getter reports False
    ''' in that case.
    ''' </summary>
    Public Property ZIsReadOnly As Boolean
        Get
            If (Me.ControlTextBoxMultilinea Is Nothing) Then
                Return False
            End If
            Return Me.ControlTextBoxMultilinea.IsReadOnly
        End Get
        Set(value As Boolean)
            If (Me.ControlTextBoxMultilinea Is Nothing) Then
                Exit Property
            End If
            Me.Dispatcher.Invoke(Sub()
                                     Me.ControlTextBoxMultilinea.IsReadOnly = value
                                 End Sub)
        End Set
    End Property
    ''' <summary>
    ''' Affects only the log box, while ZBackground also recolours the progress bar and both counter
    ''' boxes.
    ''' </summary>
    Public Property ZTextoInformesBackground As System.Windows.Media.Brush
        Get
            Return ControlTextBoxMultilinea.ZBackground
        End Get
        Set(value As System.Windows.Media.Brush)
            Me.Dispatcher.Invoke(Sub()
                                     Me.ControlTextBoxMultilinea.ZBackground = value
                                 End Sub)
        End Set
    End Property



    ''' <summary>
    ''' One Invoke applies the same brush to all four child controls together.
    ''' </summary>
    Public Property ZBackground As System.Windows.Media.Brush
        Get
            Return ControlTextBoxMultilinea.ZBackground
        End Get
        Set(value As System.Windows.Media.Brush)
            Me.Dispatcher.Invoke(Sub()
                                     Me.ControlTextBoxMultilinea.ZBackground = value
                                     Me.ControlProgressBarConPorcentaje.ZBackground = value
                                     Me.TextBoxElementosRestantes.Background = value
                                     Me.TextBoxTiempoRestante.Background = value
                                 End Sub)
        End Set
    End Property

    ''' <summary>
    ''' Unlike ZWriteLine, there is no empty check here, so null or empty text reaches the inner
    ''' ZWriteLine.
    ''' </summary>
    Public Sub ZTextoInformesAppendLine(paramTextoQueSeAñade As String)
        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWriteLine(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Empty text is dropped; otherwise the inner box formats the text as an info entry.
    ''' </summary>
    Public Sub ZWriteEntryInfo(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Exit Sub
        End If

        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWriteEntryInfo(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Empty text is dropped; otherwise the inner box formats the text as a warning entry.
    ''' </summary>
    Public Sub ZWriteEntryWarning(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If

        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWriteEntryWarning(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Empty text is dropped; otherwise the inner box formats the text as an error entry.
    ''' </summary>
    Public Sub ZWriteEntryError(paramTextoQueSeAñade As String)
        If String.IsNullOrEmpty(paramTextoQueSeAñade) Then
            Return
        End If

        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZWriteEntryError(paramTextoQueSeAñade)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Forwards to the inner box on the UI thread.
    ''' </summary>
    Public Sub ZClearErrror()
        Me.Dispatcher.Invoke(Sub()
                                 Me.ControlTextBoxMultilinea.ZClearErrror()
                             End Sub)
    End Sub

    ''' <summary>
    ''' Places the caret after the last character by selecting a zero-length range at the text
    ''' length; for a 120-character text that is Select(120, 0). The nested Invoke inside Select
    ''' runs inline because it is already on the UI thread. Focus is then given to this control.
    ''' </summary>
    Public Sub ZScrollToEnd()
        Me.Dispatcher.Invoke(Sub()
                                 Me.Select(Me.ControlTextBoxMultilinea.ZText.Length, 0)
                                 Me.Focus()
                             End Sub)
    End Sub

    ''' <summary>
    ''' CStr and CDbl use the current culture, and a non-numeric string makes CDbl throw
    ''' InvalidCastException. There is no Dispatcher call, so the property must be used from the UI
    ''' thread.
    ''' </summary>
    Public Property ZProgressBarValueString As String
        Get
            Return CStr(ControlProgressBarConPorcentaje.Value)
        End Get
        Set(value As String)
            ControlProgressBarConPorcentaje.Value = CDbl(value)
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through with no thread switch.
    ''' </summary>
    Public Property ZTextBoxElementosRestantes As String
        Get
            Return TextBoxElementosRestantes.Text
        End Get
        Set(value As String)
            TextBoxElementosRestantes.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through with no thread switch.
    ''' </summary>
    Public Property ZTextBoxTiempoRestante As String
        Get
            Return TextBoxTiempoRestante.Text
        End Get
        Set(value As String)
            TextBoxTiempoRestante.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Runs without the Dispatcher. It resets the log, the progress value and both counters, and
    ''' sets the three text backgrounds to white; the progress bar's brush is left unchanged.
    ''' </summary>
    Public Sub ZClear()
        ControlTextBoxMultilinea.ZClear()
        ControlProgressBarConPorcentaje.Value = 0
        TextBoxElementosRestantes.Clear()
        TextBoxTiempoRestante.Clear()

        ControlTextBoxMultilinea.ZBackground = System.Windows.Media.Brushes.White
        Me.TextBoxElementosRestantes.Background = System.Windows.Media.Brushes.White
        Me.TextBoxTiempoRestante.Background = System.Windows.Media.Brushes.White
    End Sub
    ''' <summary>
    ''' Null or disposed event data is ignored before any control is touched.
    ''' </summary>
    Public Sub ZActualizaDatos(paramDatos As Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs)
        If (paramDatos Is Nothing) Then Exit Sub
        If (paramDatos.IsDisposed) Then Exit Sub

        ' The identifier is logged only when it has visible characters.
        If (Not String.IsNullOrWhiteSpace(paramDatos.Identificador)) Then
            ControlTextBoxMultilinea.ZWriteEntryInfo($"{paramDatos.Identificador}")
        End If
        ControlTextBoxMultilinea.ZScrollToEnd()
        ControlProgressBarConPorcentaje.Value = Convert.ToDouble(paramDatos.ProcentajeRealizado)
        ' Alignment width 5 right-aligns the count, so 42 becomes "   42"; longer values are not
        ' truncated.
        TextBoxElementosRestantes.Text = $"{paramDatos.ValorParcialNoRealizado,5}"
        TextBoxTiempoRestante.Text = paramDatos.TiempoRestanteParaAcabarToString()

    End Sub

    ''' <summary>
    ''' Adds a line break to the log first, so the completion entry starts on its own line.
    ''' </summary>
    Public Sub ZActualizaDatosProcesoTerminado(Optional paramTexto As String = Nothing)
        ControlTextBoxMultilinea.ZText &= Environment.NewLine

        ' Uses "Terminado" when no text, or only whitespace, is passed.
        If (String.IsNullOrWhiteSpace(paramTexto)) Then
            ControlTextBoxMultilinea.ZWriteEntryInfo($"{"Terminado"}")
        Else
            ControlTextBoxMultilinea.ZWriteEntryInfo($"{paramTexto}")
        End If


        ControlTextBoxMultilinea.ZScrollToEnd()
        ControlProgressBarConPorcentaje.Value = 100
        ' Produces four spaces followed by 0, matching the width that ZActualizaDatos uses.
        TextBoxElementosRestantes.Text = $"{0,5}"
        TextBoxTiempoRestante.Clear()
    End Sub

    ''' <summary>
    ''' Opens a modal viewer holding the log text as it is at that moment. ShowDialog blocks until
    ''' the viewer is dismissed, and Close then runs on the already closed window.
    ''' </summary>
    Private Sub DobleClickMostrarVisorTexto(sender As Object, e As Input.MouseButtonEventArgs) Handles ControlTextBoxMultilinea.MouseDoubleClick
        Dim windowVisor As WindowsVisorDeUnTextoDialog = New WindowsVisorDeUnTextoDialog()
        windowVisor.ZText = Me.ControlTextBoxMultilinea.ZText
        windowVisor.ShowDialog()
        windowVisor.Close()
    End Sub

End Class
