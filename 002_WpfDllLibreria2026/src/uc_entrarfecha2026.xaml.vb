Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

''' <summary>
''' Lógica de interacción para UC_EntrarFecha2026.xaml
''' </summary>
Partial Public Class UC_EntrarFecha2026
    Inherits UserControl
    '
    ' EVENTO OPCIONAL
    '
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent =
        EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_EntrarFecha2026))
    ''' <summary>
    ''' ZValueChanged is a routed event backed by the shared registration above. The custom
    ''' accessors store handlers in the element's routed-event table, so both handlers attached by
    ''' parent elements and the Handles Me.ZValueChanged method are reached through Me.RaiseEvent in
    ''' OnValueChanged. The empty RaiseEvent block is not on that path.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(UC_EntrarFecha2026.ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(UC_EntrarFecha2026.ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Raises ZValueChanged as a bubbling routed event with this control as its source, so parent
    ''' elements can catch it too. It is called by every field's TextChanged handler, by ZClear and
    ''' by the ZValueChanged handler near the end.
    ''' </summary>
    Protected Sub OnValueChanged()
        Me.RaiseEvent(New RoutedEventArgs(UC_EntrarFecha2026.ZValueChangedEventArgs))
    End Sub
    '
    ' PROPIEDAD PARA QUITAR LA LÍNEA SUPERIOR E INFERIOR DE BOTONES
    '
    Public Property ZBotonesAngulitosVisibles As Boolean
        Get
            ' Hidden state is read from the top row only: a zero height there means the setter
            ' below has collapsed the arrow-button rows.
            If LineaSuperiorBotones.Height.Value = 0.0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(value As Boolean)
            ' False collapses both arrow-button rows to 0 pixels, leaving only the text boxes.
            ' True puts them back to Auto sizing, so they take the height of their arrow buttons.
            ' The centre row is set to Auto in both branches.
            If value = False Then
                LineaSuperiorBotones.Height = New GridLength(0.0, GridUnitType.Pixel)
                LineaInferiorBotones.Height = New GridLength(0.0, GridUnitType.Pixel)
                LineaCentralTextBox.Height = New GridLength(30.0, GridUnitType.Auto)
            Else
                LineaSuperiorBotones.Height = New GridLength(16.0, GridUnitType.Auto)
                LineaInferiorBotones.Height = New GridLength(16.0, GridUnitType.Auto)
                LineaCentralTextBox.Height = New GridLength(30.0, GridUnitType.Auto)
            End If
        End Set
    End Property
    '
    ' PROPIEDAD PARA VISUALIZAR O NO EL BOTÓN DE HELP
    '
    Public Property ZButtonIconoF1HelpBlancaVisible As Visibility
        Get
            ' The four visibility properties pass straight through to the action buttons.
            ' Collapsed also frees their Auto-width grid columns, while Hidden keeps the space.
            Return ButtonIconoF1HelpBlanca.Visibility
        End Get
        Set(value As Visibility)
            ButtonIconoF1HelpBlanca.Visibility = value
        End Set
    End Property
    '
    ' PROPIEDAD PARA VISUALIZAR O NO EL BOTÓN DE BORRAR FECHA
    '
    Public Property ZButtonIconoCuboBasuraVisible As Visibility
        Get
            Return ButtonIconoCuboBasura.Visibility
        End Get
        Set(value As Visibility)
            ButtonIconoCuboBasura.Visibility = value
        End Set
    End Property
    '
    ' PROPIEDAD PARA VISUALIZAR O NO EL BOTÓN DE HORA ACTUAL
    '
    Public Property ZButtonIconoRelojVisible As Visibility
        Get
            Return ButtonIconoReloj.Visibility
        End Get
        Set(value As Visibility)
            ButtonIconoReloj.Visibility = value
        End Set
    End Property
    '
    ' PROPIEDAD PARA VISUALIZAR O NO EL BOTÓN DE CALENDARIO
    '
    Public Property ZButtonIconoCalendario As Visibility
        Get
            Return ButtonIconoCalendario.Visibility
        End Get
        Set(value As Visibility)
            ButtonIconoCalendario.Visibility = value
        End Set
    End Property
    '
    ' CONSTANTES
    '
    Public Property ZFiltosDelAño As Boolean
    ''' <summary>
    ''' Re-entrancy flag shared by the six TextChanged handlers, ZClear and the ZValueChanged
    ''' handler. While it is True, text edits do not raise ZValueChanged, which lets a multi-field
    ''' update raise the event once.
    ''' </summary>
    Dim semaforoTextChanged As Boolean
    ''' <summary>
    ''' Length of the month currently shown in the boxes; the month and day setters refresh it
    ''' before they clip or wrap the day.
    ''' </summary>
    Dim diasDelMes As Integer
    ''' <summary>
    ''' The null date is DateTime.MinValue, whose string form is the constant below. Clearing, blank
    ''' text and unparsable text all fall back to it.
    ''' </summary>
    Dim FECHA_HORA_NULA_DT As DateTime = DateTime.MinValue
    Dim FECHA_HORA_NULA_STRING As String = "0001-01-01T00:00:00"
    ''' <summary>
    ''' The year limits are fixed in the constructor, relative to the year at creation, and only
    ''' matter when ZFiltosDelAño is True.
    ''' </summary>
    Dim AÑO_ACTUAL_INT As Integer
    Dim AÑO_MINIMO_INT As Integer
    Dim AÑO_MAXIMO_INT As Integer
    '
    ' CONSTRUCTURES
    '
    Public Sub New()
        '
        ' INICIALIZA TODAS LAS PROPIEDADES DEL CONTROL
        '
        Me.InitializeComponent()
        '
        ' INICIALIZAR LAS CONSTANTES
        '
        AÑO_ACTUAL_INT = DateTime.Now.Year
        ' With the current year Y, the filtered window runs from Y-100 through Y+10.
        AÑO_MINIMO_INT = AÑO_ACTUAL_INT - 100
        AÑO_MAXIMO_INT = AÑO_ACTUAL_INT + 10
        ' Filtering starts off, so by default only the unfiltered year rules in the ZAñoInt setter
        ' apply.
        ZFiltosDelAño = False
        '
        ' Activa los eventos de cambio en los controles de texto.
        '
        semaforoTextChanged = False
        ' Starts as the length of the current month; it is recomputed from the boxes on every
        ' month or day assignment.
        diasDelMes = DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)
    End Sub
    '
    ' PROPIEDAD ZAÑO
    '
    Public Property ZAñoInt As Integer
        Get

            ' All six field getters share one rule. When the text box does not exist yet, or its
            ' text is blank or not an integer, the value reads as 1 (a blank hour, minute or second
            ' reads as 0, so a blank control gives the null date). Otherwise the typed number is
            ' returned as it stands, with no range check, so "99" in the hour box reads as 99.
            If TextBoxAño Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxAño.Text) Then
                Return 1
            Else
                Dim AÑOint As Integer
                If Integer.TryParse(TextBoxAño.Text, AÑOint) Then
                    Return AÑOint
                Else
                    AÑOint = 1
                    ' With filters on, unparsable year text reads as the minimum year instead of
                    ' 1.
                    If ZFiltosDelAño Then AÑOint = AÑO_MINIMO_INT
                    Return AÑOint
                End If
            End If
        End Get
        Set(value As Integer)
            If Not TextBoxAño Is Nothing Then
                ' Year 1 is kept as is because it belongs to the null date; without this branch,
                ' clearing would replace it with the current year. Any other value of 1 or less,
                ' such as 0 from stepping down past 1, becomes the current year.
                If value = 1 Then
                    value = 1
                Else
                    If value <= 1 Then
                        value = DateTime.Now.Year
                    End If
                    ' With filters on, the year wraps inside the window. For current year Y,
                    ' stepping up from Y+10 gives Y+11, which is above the maximum and becomes
                    ' Y-100. Stepping down from Y-100 becomes Y+10. A value of 2 is also mapped to
                    ' the current year here.
                    If ZFiltosDelAño = True Then
                        If value <= 2 Then
                            value = DateTime.Now.Year
                        End If
                        If value > AÑO_MAXIMO_INT Then
                            value = AÑO_MINIMO_INT
                        End If
                        If value < AÑO_MINIMO_INT Then
                            value = AÑO_MAXIMO_INT
                        End If
                    End If
                End If
                ' Writing only when the parsed value differs avoids a TextChanged, and so a
                ' ZValueChanged, when nothing changed. The year is padded to four digits, e.g. 7
                ' becomes "0007".
                If Not ZAñoInt = value Then
                    TextBoxAño.Text = $"{value:0000}"
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stepping goes through the property, so its wrap and range rules apply to +1 and -1 alike.
    ''' Without filters, stepping down from 1 gives 0, which becomes the current year; stepping up
    ''' from 1 gives 2.
    ''' </summary>
    Private Sub SumarUnAño()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN AÑO
        '
        ZAñoInt += 1
    End Sub
    Private Sub RestarUnAño()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN AÑO
        '
        ZAñoInt -= 1
    End Sub
    ''' <summary>
    ''' Marking the Click handled stops it from routing further up to the control's ancestors.
    ''' </summary>
    Private Sub ButtonAñoArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnAño()
        e.Handled = True
    End Sub
    Private Sub ButtonAñoAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnAño()
        e.Handled = True
    End Sub
    ''' <summary>
    ''' One step per wheel event, however large Delta is; a Delta of zero changes nothing. Marking
    ''' it handled keeps the wheel from also reaching parent elements such as an enclosing scroll
    ''' viewer.
    ''' </summary>
    Private Sub TextBoxAño_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnAño()
        End If
        If e.Delta < 0 Then
            RestarUnAño()
        End If
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Any year text change, typed or set by code, raises ZValueChanged unless the flag is already
    ''' set. The Finally resets the flag even if a handler throws, so later edits still notify.
    ''' </summary>
    Private Sub TextBoxAño_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxAño.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rewrites the year as four digits from the parsed value: "25" becomes "0025", and "ab"
    ''' becomes "0001" (or the minimum year with filters on). This handler is attached in the XAML;
    ''' the other fields attach theirs through Handles clauses.
    ''' </summary>
    Private Sub TextBoxAño_LostFocus(sender As Object, e As RoutedEventArgs)
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxAño.Text = $"{ZAñoInt:0000}"
    End Sub
    '
    ' PROPIEDAD ZMESINT
    '
    Public Property ZMesInt As Integer
        Get
            If TextBoxMes Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxMes.Text) Then
                Return 1
            Else
                Dim MESint As Integer
                If Integer.TryParse(TextBoxMes.Text, MESint) Then
                    Return MESint
                Else
                    Return 1
                End If
            End If
        End Get
        Set(value As Integer)
            ' Months wrap instead of clamping: 0 becomes 12 and 13 becomes 1, with no carry into
            ' the year.
            If Not TextBoxMes Is Nothing Then
                '
                ' MES valor desde 1 hasta 12 
                '
                '
                ' Si el mes es inferior a 1, pone 12
                '
                If (value < 1) Then value = 12
                '
                ' SI EL MES ES SUPERIOR A 12, SE PONE 1
                '
                If value > 12 Then value = 1
                '
                ' SI LOS 2 MESES SON DIFERENTES SE ACTUALIZA EL OBJETO TEXTBOXMES
                '
                If Not ZMesInt = value Then
                    ' After the text is written, the month length is recomputed from the year and
                    ' month read back from the boxes, and the day is clipped. For example, day 31
                    ' becomes 30 when moving to April, and 29 when moving to February of a leap
                    ' year. The clip only runs when the month actually changed.
                    TextBoxMes.Text = FormatearUnNumeroConDosCifras(value)
                    '
                    ' RECOMPRUEBA QUE EL DIA SEA CORRECTO
                    '
                    Me.diasDelMes = DateTime.DaysInMonth(ZAñoInt, ZMesInt)
                    If Me.ZDiaInt > Me.diasDelMes Then
                        ZDiaInt = diasDelMes
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both the month text and a clipped day text can change in one step, so a single click may
    ''' raise ZValueChanged twice.
    ''' </summary>
    Private Sub SumarUnMes()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN MES
        '
        ZMesInt += 1
    End Sub
    Private Sub RestarUnMes()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN MES
        '
        ZMesInt -= 1
    End Sub
    Private Sub ButtonMesArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnMes()
        e.Handled = True
    End Sub
    Private Sub ButtonMesAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnMes()
        e.Handled = True
    End Sub
    Private Sub TextBoxMes_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnMes()
        End If
        If e.Delta < 0 Then
            RestarUnMes()
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Same notification rule as the year box, guarded by the shared flag.
    ''' </summary>
    Private Sub TextBoxMes_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxMes.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Pads the shown month to two digits, e.g. "3" becomes "03"; non-numeric text becomes "01".
    ''' </summary>
    Private Sub TextBoxMes_LostFocus(sender As Object, e As RoutedEventArgs) Handles TextBoxMes.LostFocus
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxMes.Text = FormatearUnNumeroConDosCifras(ZMesInt)
    End Sub
    '
    ' PROPIEDAD ZDIAINT
    '
    Public Property ZDiaInt As Integer
        Get
            If TextBoxDia Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxDia.Text) Then
                Return 1
            Else
                Dim DiaInt As Integer
                If Integer.TryParse(TextBoxDia.Text, DiaInt) Then
                    Return DiaInt
                Else
                    Return 1
                End If
            End If
        End Get
        Set(value As Integer)
            If Not TextBoxDia Is Nothing Then
                '
                ' Obtiene el número de dias del mes
                '
                diasDelMes = DateTime.DaysInMonth(ZAñoInt, ZMesInt)

                ' The day wraps within the month currently in the boxes. In a 30-day month, 0
                ' becomes 30 and 31 becomes 1. Because the bound comes from the year and month
                ' boxes, those must be set before the day.
                If value < 1 Then
                    value = Me.diasDelMes
                End If

                If value > Me.diasDelMes Then
                    value = 1
                End If
                If Not ZDiaInt = value Then
                    TextBoxDia.Text = FormatearUnNumeroConDosCifras(value)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The day wraps without carrying into the month: stepping up from the last day gives day 1 of
    ''' the same month.
    ''' </summary>
    Private Sub SumarUnDia()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN DIA
        '
        ZDiaInt += 1
    End Sub
    Private Sub RestarUnDia()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN DIA
        '
        ZDiaInt -= 1
    End Sub
    Private Sub ButtonDiaArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnDia()
        e.Handled = True
    End Sub
    Private Sub ButtonDiaAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnDia()
        e.Handled = True
    End Sub
    Private Sub TextBoxDia_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnDia()
        End If
        If e.Delta < 0 Then
            RestarUnDia()
        End If
        e.Handled = True
    End Sub
    Private Sub TextBoxDia_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxDia.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Pads the day to two digits on leaving the box; blank or non-numeric text becomes "01".
    ''' </summary>
    Private Sub TextBoxDia_LostFocus(sender As Object, e As RoutedEventArgs) Handles TextBoxDia.LostFocus
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxDia.Text = FormatearUnNumeroConDosCifras(ZDiaInt)
    End Sub
    '
    ' PROPIEDAD ZHORAINT
    '
    Public Property ZHoraInt As Integer
        Get
            If TextBoxHora Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxHora.Text) Then
                Return 0
            Else
                Dim HoraInt As Integer
                If Integer.TryParse(TextBoxHora.Text, HoraInt) Then
                    Return HoraInt
                Else
                    Return 1
                End If
            End If
        End Get
        Set(value As Integer)
            ' Hours wrap: 24 becomes 0 and -1 becomes 23, with no carry into the day.
            If Not TextBoxHora Is Nothing Then
                '
                ' Si la Hora es superior a 23, se pone a 0
                '
                If value > 23 Then value = 0
                '
                ' Si la Hora es inferior a 0, pone 23
                '
                If (value < 0) Then value = 23
                '
                ' SI LAS 2 HORAS SON DIFERENTES SE ACTUALIZA EL OBJETO TEXTBOXHORA
                '
                If Not ZHoraInt = value Then
                    TextBoxHora.Text = FormatearUnNumeroConDosCifras(value)
                End If
            End If
        End Set
    End Property
    Private Sub SumarUnHora()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN HORA
        '
        ZHoraInt += 1
    End Sub
    Private Sub RestarUnHora()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN HORA
        '
        ZHoraInt -= 1
    End Sub
    Private Sub ButtonHoraArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnHora()
        e.Handled = True
    End Sub
    Private Sub ButtonHoraAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnHora()
        e.Handled = True
    End Sub
    Private Sub TextBoxHora_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnHora()
        End If
        If e.Delta < 0 Then
            RestarUnHora()
        End If
        e.Handled = True
    End Sub
    Private Sub TextBoxHora_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxHora.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reformats the hour on leaving the box; note that a blank hour reads as 1, so it is shown as
    ''' "01", not "00".
    ''' </summary>
    Private Sub TextBoxHora_LostFocus(sender As Object, e As RoutedEventArgs) Handles TextBoxHora.LostFocus
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxHora.Text = FormatearUnNumeroConDosCifras(ZHoraInt)
    End Sub
    '
    ' PROPIEDAD ZMINUTOSINT
    '
    Public Property ZMinutosInt As Integer
        Get
            If TextBoxMinutos Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxMinutos.Text) Then
                Return 0
            Else
                Dim MINUTOSInt As Integer
                If Integer.TryParse(TextBoxMinutos.Text, MINUTOSInt) Then
                    Return MINUTOSInt
                Else
                    Return 1
                End If
            End If
        End Get
        Set(value As Integer)
            ' Minutes wrap: 60 becomes 0 and -1 becomes 59, with no carry into the hour.
            If Not TextBoxMinutos Is Nothing Then
                '
                ' Si la Minutos es superior a 59, se pone a 0
                '
                If value > 59 Then value = 0
                '
                ' Si la Minutos es inferior a 0, pone 59
                '
                If (value < 0) Then value = 59
                '
                ' SI LOS 2 VALORES SON DIFERENTES SE ACTUALIZA EL OBJETO TEXTBOXMINUTOS
                '
                If Not ZMinutosInt = value Then
                    TextBoxMinutos.Text = FormatearUnNumeroConDosCifras(value)
                End If
            End If
        End Set
    End Property
    Private Sub SumarUnMinutos()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN MINUTOS
        '
        ZMinutosInt += 1
    End Sub
    Private Sub RestarUnMinutos()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN MINUTOS
        '
        ZMinutosInt -= 1
    End Sub
    Private Sub ButtonMinutosArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnMinutos()
        e.Handled = True
    End Sub
    Private Sub ButtonMinutosAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnMinutos()
        e.Handled = True
    End Sub
    Private Sub TextBoxMinutos_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnMinutos()
        End If
        If e.Delta < 0 Then
            RestarUnMinutos()
        End If
        e.Handled = True
    End Sub
    Private Sub TextBoxMinutos_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxMinutos.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    Private Sub TextBoxMinutos_LostFocus(sender As Object, e As RoutedEventArgs) Handles TextBoxMinutos.LostFocus
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxMinutos.Text = FormatearUnNumeroConDosCifras(ZMinutosInt)
    End Sub
    '
    ' PROPIEDAD ZSEGUNDOSINT
    '
    Public Property ZSegundosInt As Integer
        Get
            If TextBoxSegundos Is Nothing Then
                Return 1
            ElseIf String.IsNullOrWhiteSpace(TextBoxSegundos.Text) Then
                Return 0
            Else
                Dim SEGUNDOSInt As Integer
                If Integer.TryParse(TextBoxSegundos.Text, SEGUNDOSInt) Then
                    Return SEGUNDOSInt
                Else
                    Return 1
                End If
            End If
        End Get
        Set(value As Integer)
            ' Seconds wrap the same way as minutes, 60 to 0 and -1 to 59, with no carry into the
            ' minute.
            If Not TextBoxSegundos Is Nothing Then
                '
                ' Si la Segundos es superior a 59, se pone a 0
                '
                If value > 59 Then value = 0
                '
                ' Si la Segundos es inferior a 0, pone 59
                '
                If (value < 0) Then value = 59
                '
                ' SI LOS 2 VALORES SON DIFERENTES SE ACTUALIZA EL OBJETO TEXTBOXSEGUNDOS
                '
                If Not ZSegundosInt = value Then
                    TextBoxSegundos.Text = FormatearUnNumeroConDosCifras(value)
                End If
            End If
        End Set
    End Property
    Private Sub SumarUnSegundos()
        '
        ' FUNCION PRIVADA PARA INCREMENTAR EN UN SEGUNDOS
        '
        ZSegundosInt += 1
    End Sub
    Private Sub RestarUnSegundos()
        '
        ' FUNCION PRIVADA PARA DECREMENTAR EN UN SEGUNDOS
        '
        ZSegundosInt -= 1
    End Sub
    Private Sub ButtonSegundosArriba_Click(sender As Object, e As RoutedEventArgs)
        SumarUnSegundos()
        e.Handled = True
    End Sub
    Private Sub ButtonSegundosAbajo_Click(sender As Object, e As RoutedEventArgs)
        RestarUnSegundos()
        e.Handled = True
    End Sub
    Private Sub TextBoxSegundos_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        '
        ' Incrementa o decrementa según el giro de la rueda del ratón
        '
        If e.Delta > 0 Then
            SumarUnSegundos()
        End If
        If e.Delta < 0 Then
            RestarUnSegundos()
        End If
        e.Handled = True
    End Sub
    Private Sub TextBoxSegundos_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBoxSegundos.TextChanged
        '
        ' DETECTA EL EVENTO DE CAMBIO EN EL CONTROL DE TEXTO
        '
        If Not semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    Private Sub TextBoxSegundos_LostFocus(sender As Object, e As RoutedEventArgs) Handles TextBoxSegundos.LostFocus
        '
        ' Al perder el foco, vuelve a formatear el valor
        '
        TextBoxSegundos.Text = FormatearUnNumeroConDosCifras(ZSegundosInt)
    End Sub
    '
    ' FUNCION PRIVADAS
    '
    Private Function FormatearUnNumeroConDosCifras(Value As Integer) As String
        '
        ' Los valores negativos se ponen a 0
        '
        If Value < 0 Then
            ' Negative values print as "00". Values of 100 or more keep all their digits, because
            ' the "00" format only sets a minimum width.
            Value = 0
        End If
        ' E.g. 5 gives "05" and 12 gives "12".
        Return $"{Value:00}"
    End Function

    Public Property ZValorDateTime As DateTime
        Get
            ' Combines the six parsed fields. The DateTime constructor accepts only a real
            ' calendar date with hour 0..23 and minute and second 0..59, so the boxes must hold
            ' such values.
            Dim FECHAHORA_DT = New DateTime(ZAñoInt, ZMesInt, ZDiaInt, ZHoraInt, ZMinutosInt, ZSegundosInt)
            Return FECHAHORA_DT
        End Get
        Set(value As DateTime)
            ' Order matters: year and month go in before the day, because the day setter wraps
            ' against the month length of what the boxes already show. Setting day 31 while the
            ' month still read February would turn it into 1. Each changed box raises its own
            ' ZValueChanged unless the caller holds the flag, as ZClear does.
            ZAñoInt = value.Year
            ZMesInt = value.Month
            ZDiaInt = value.Day
            ZHoraInt = value.Hour
            ZMinutosInt = value.Minute
            ZSegundosInt = value.Second
        End Set
    End Property
    Public Property ZValorFechaHoraToString As String
        '  "0001-01-01T00:00:00"
        Get
            ' Formats the parsed fields directly as yyyy-MM-ddTHH:mm:ss without building a
            ' DateTime. For example, year 7, month 3, day 9 at 14:05:00 gives
            ' "0007-03-09T14:05:00".
            Dim texto As String = $"{ZAñoInt,4:0000}-{ZMesInt,2:00}-{ZDiaInt,2:00}T{ZHoraInt,2:00}:{ZMinutosInt,2:00}:{ZSegundosInt,2:00}"
            Return texto
        End Get
        Set(value As String)
            ' Blank and unparsable strings both clear to the null date rather than keeping the old
            ' value. The getter's own format parses back through DateTime.TryParse.
            If String.IsNullOrWhiteSpace(value) Then
                ZValorDateTime = FECHA_HORA_NULA_DT
            Else
                Dim ResultadoDt As DateTime
                If DateTime.TryParse(value, ResultadoDt) Then
                    ZValorDateTime = ResultadoDt
                Else
                    ZValorDateTime = FECHA_HORA_NULA_DT
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The flag is held while all six fields are reset, so the field TextChanged handlers stay
    ''' silent. Exactly one ZValueChanged is then raised, and the ZValueChanged handler updates
    ''' ZText without raising again.
    ''' </summary>
    Public Sub ZClear()
        '
        ' PROPIEDAD PARA BORRAR EL CONTENIDO DEL CONTROL DE FECHAS
        '
        Try
            semaforoTextChanged = True
            ZValorDateTime = FECHA_HORA_NULA_DT
            Me.OnValueChanged()
        Finally
            semaforoTextChanged = False
        End Try
    End Sub
    Public Property ZText As String
        Get
            ' Convert.ToString turns a null stored value into an empty string, so readers never
            ' get Nothing.
            Return Convert.ToString(GetValue(ZTextProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ZTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the empty string, and AffectsRender re-renders the control on change. The
    ''' callback copies each new value into the fields.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty =
        DependencyProperty.Register("ZText", GetType(String), GetType(UC_EntrarFecha2026),
                                    New FrameworkPropertyMetadata(String.Empty, FrameworkPropertyMetadataOptions.AffectsRender,
                                                                  New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))


    ''' <summary>
    ''' When ZText changes, for example through a binding, the string is pushed into the fields via
    ''' ZValorFechaHoraToString, unless it already matches the string the fields form. An empty or
    ''' unparsable value that differs from the fields therefore clears the control to the
    ''' null date. Null values and targets of another type are ignored.
    ''' </summary>
    Private Shared Sub OnZTextPropertyChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim Control As UC_EntrarFecha2026 = TryCast(target, UC_EntrarFecha2026)

        If e.NewValue IsNot Nothing AndAlso Control IsNot Nothing AndAlso
           e.NewValue.ToString <> Control.ZValorFechaHoraToString Then
            Control.ZValorFechaHoraToString = e.NewValue.ToString
        End If
    End Sub
    ''' <summary>
    ''' Runs for each ZValueChanged this control raises and keeps ZText in step with the fields.
    ''' Setting ZText reaches OnZTextPropertyChanged, which skips a string that already matches
    ''' the fields, so nothing is written back, even while a box holds an invalid value. Called from a
    ''' TextChanged handler or ZClear, the flag is already True, so no second event is raised here.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.ZValueChanged
        Me.ZText = Me.ZValorFechaHoraToString()
        If Not Me.semaforoTextChanged Then
            Try
                Me.semaforoTextChanged = True
                Me.OnValueChanged()
            Finally
                Me.semaforoTextChanged = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' These Executed handlers let routed commands reach the same actions that the buttons call.
    ''' </summary>
    Private Sub MenuFicheroHelpCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' ABRIR LA VENTAMA DE MENSAJES DE AYUDA EN UNA VENTANA MODAL
        '
        AccionMostrarMensajeAyuda()
    End Sub
    ''' <summary>
    ''' The help window is modal, so execution waits here until it closes. The XAML Click binds
    ''' directly to this parameterless Sub, which VB's relaxed delegate conversion allows.
    ''' </summary>
    Private Sub AccionMostrarMensajeAyuda()
        '
        ' ABRIR LA VENTAMA DE MENSAJES DE AYUDA EN UNA VENTANA MODAL
        '
        Dim dialog As New WindowUC_EntrarFecha2026Help()
        dialog.ShowDialog()
        dialog.Close()
    End Sub
    Private Sub MenuFicheroDeleteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' BORRA EL REGISTRO DEL CONTROL DE FECHAS
        '
        AccionMenuFicheroDelete()
    End Sub
    ''' <summary>
    ''' The trash button clears through ZClear, so it raises a single ZValueChanged instead of one
    ''' per field.
    ''' </summary>
    Private Sub AccionMenuFicheroDelete()
        '
        ' BORRA EL REGISTRO DEL CONTROL DE FECHAS
        '
        ZClear()
    End Sub
    Private Sub BotonHoraActualCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' PONE LA FECHA Y HORA ACTUAL EN EL CONTROL DE FECHAS
        '
        AccionHoraActual()
    End Sub
    ''' <summary>
    ''' Sets all six fields from the local clock through ZValorDateTime, so the year-month-day order
    ''' and the per-field change events apply.
    ''' </summary>
    Private Sub AccionHoraActual()
        '
        ' PONE LA FECHA Y HORA ACTUAL EN EL CONTROL DE FECHAS
        '
        Me.ZValorDateTime = DateTime.Now
    End Sub


    Private Sub BotonCalendarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' ABRE LA VENTANA DE CALENDARIO
        '
        AccionCalendar()
    End Sub
    ''' <summary>
    ''' The dialog starts from the control's current value, and its choice is copied back only when
    ''' ShowDialog returns True. False or Nothing leave the fields unchanged.
    ''' </summary>
    Private Sub AccionCalendar()
        '
        ' ABRE LA VENTANA DE CALENDARIO PARA SELECCIONAR UNA FECHA
        ' EN UNA VENTANA DE DIALOGO MODALS
        '
        Dim dialog As New Window_Wpf_EntraFechaDialog()
        dialog.ZDateTime = Me.ZValorDateTime
        Dim ok As Boolean? = dialog.ShowDialog()
        If ok = True Then
            Me.ZValorDateTime = dialog.ZDateTime
        End If
        dialog.Close()
    End Sub
    ''' <summary>
    ''' Copies the string form, e.g. "0007-03-09T14:05:00", which the paste handler of this control
    ''' turns back into the same fields.
    ''' </summary>
    Private Sub MenuFicheroCopyCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' COPYA EL DATO DEL TEXTBOX AL CLIPBOARD
        '
        Clipboard.SetText(Me.ZValorFechaHoraToString)
    End Sub
    ''' <summary>
    ''' Pasted text goes through the string setter, so anything DateTime.TryParse rejects, including
    ''' an empty clipboard, clears the control to the null date.
    ''' </summary>
    Private Sub MenuFicheroPasteCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        '
        ' PEGAR EL CONTINUIO DEL CLIPBOARD EN EL CONTROL DE TEXTO
        '
        Dim dataInClipboard As String = Clipboard.GetText()
        Me.ZValorFechaHoraToString = dataInClipboard
    End Sub
End Class
