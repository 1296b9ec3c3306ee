Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Control de las palabras clave (Keywords) EXIF de una imagen: gemelo de UC_ExifAutoresFotos.
''' Las palabras se guardan en una sola línea separada por ';' en el control multilínea interior.
''' </summary>
Partial Public Class UC_ExifKeyWordsFotos
    Inherits UserControl

#Region "Para generar eventos de modificación del control"

    ''' <summary>
    ''' Handlers of ZValueChanged are kept in this plain list, as in UC_ExifAutoresFotos, and are
    ''' called in the order they were added.
    ''' </summary>
    Private EventHandlerList As New ArrayList

    Public Shared ReadOnly ValueChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ExifKeyWordsFotos))

    ''' <summary>
    ''' Evento generado cuando el valor de la propedad cambia su valor.
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            EventHandlerList.Add(value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            EventHandlerList.Remove(value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            For Each handler As RoutedEventHandler In EventHandlerList
                If handler IsNot Nothing Then
                    handler.Invoke(sender, e)
                End If
            Next
        End RaiseEvent
    End Event
    Protected Sub OnValueChanged()
        RaiseEvent ZValueChanged(Me, New RoutedEventArgs(UC_ExifKeyWordsFotos.ValueChangedEvent))
    End Sub

#End Region ' Para generar eventos de modificación del control


    ''' <summary>
    ''' Inicializa una nueva instancia del control UC_ExifKeyWordsFotos.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim aux As String

        Using ZStringWriter = New StringWriter
            ZStringWriter.WriteLine("")
            ZStringWriter.WriteLine("Este control, recibe el valor EXIF de las ")
            ZStringWriter.WriteLine("palabras clave de las imágenes")
            ZStringWriter.WriteLine("Permite introducir y/o modificar las mismas")
            ZStringWriter.WriteLine("pulsa F1 para ver la ayuda")
            ZStringWriter.Flush()
            aux = ZStringWriter.ToString
        End Using
        ControlPrincipalTextBox.ZToolTip = aux
        ControlPrincipalTextBox.ZClave = "Exif palabras clave de la imagen"
    End Sub


#Region "Para generar los eventos de los botones del Control Multilinea"

    ''' <summary>
    ''' El botón Borrar del control multilínea borra el control.
    ''' </summary>
    Private Sub ControlMultilinea2026_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZBotonBorrarPulsado
        ZClear()
    End Sub

    ''' <summary>
    ''' Expandir y ValorPorDefecto abren, los dos, la ventana de las palabras clave.
    ''' </summary>
    Private Sub ControlMultilinea2026_ZBotonExpandirPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZBotonExpandirPulsado,
                                                                                                          ControlPrincipalTextBox.ZBotonValorPorDefectoPulsado
        AccionBotonAdd()
    End Sub

    ''' <summary>
    ''' Abre la ventana de selección de palabras clave y actualiza el control con el resultado.
    ''' </summary>
    Private Sub AccionBotonAdd()
        ' Keywords are exchanged with the dialog as one ';'-separated line held in the inner
        ' control's ZText.
        Dim KeyWordsTop As String = ControlPrincipalTextBox.ZText
        Dim MiVentana = New WindowExifKeyWordsDialog

        Dim miListaOrigen As List(Of String)
        If Not String.IsNullOrWhiteSpace(KeyWordsTop) Then
            miListaOrigen = Dll_Infraestructura2026.Util.Cadenas.CSV.LineaCsvToListOfString(";"c, KeyWordsTop)
            MiVentana.ZFrom_ListOfString(miListaOrigen)
        End If

        If MiVentana.ShowDialog() Then
            miListaOrigen = MiVentana.ZToRead_ListOfString
            KeyWordsTop = Dll_Infraestructura2026.Util.Cadenas.CSV.ToLineaCsv(";"c, miListaOrigen)
            If Not String.IsNullOrWhiteSpace(KeyWordsTop) Then
                If KeyWordsTop.EndsWith(Environment.NewLine) Then
                    KeyWordsTop = KeyWordsTop.Remove(KeyWordsTop.Length - Environment.NewLine.Length, Environment.NewLine.Length)
                End If
            Else
                KeyWordsTop = String.Empty
            End If
        End If
        ControlPrincipalTextBox.ZText = KeyWordsTop
    End Sub

#End Region 'Para generar los eventos de los botones del Control Multilinea


    ''' <summary>
    ''' Interface del Control de usuario.
    ''' </summary>
    Public Shadows Property ZText As String
        Get
            Return System.Convert.ToString(Me.GetValue(UC_ExifKeyWordsFotos.ZTextProperty))
        End Get
        Set(value As String)
            Me.SetValue(UC_ExifKeyWordsFotos.ZTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Propiedad de dependencia. Su valor sale o entra al control multilínea interior.
    ''' </summary>
    Public Shared ReadOnly ZTextProperty As DependencyProperty = DependencyProperty.Register("ZText", GetType(String), GetType(UC_ExifKeyWordsFotos), New PropertyMetadata(String.Empty, New PropertyChangedCallback(AddressOf OnZTextPropertyChanged)))

    Private Shared Sub OnZTextPropertyChanged(target As System.Windows.DependencyObject, e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim MiControl = TryCast(target, UC_ExifKeyWordsFotos)
        If Not e.NewValue Is Nothing AndAlso Not MiControl Is Nothing AndAlso Not MiControl.ControlPrincipalTextBox Is Nothing Then
            MiControl.ControlPrincipalTextBox.ZText = e.NewValue.ToString
        End If
    End Sub

    ''' <summary>
    ''' Recoge el nuevo valor del control multilínea y avisa al escuchador.
    ''' </summary>
    Private Sub ControlPrincipalTextBox_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles ControlPrincipalTextBox.ZValueChanged
        ZText = ControlPrincipalTextBox.ZText
        OnValueChanged()
    End Sub

    ''' <summary>
    ''' Borrado del formulario.
    ''' </summary>
    Public Sub ZClear()
        ControlPrincipalTextBox.ZClear()
    End Sub

    ''' <summary>
    ''' F1 (ApplicationCommands.Help) abre la ayuda de las palabras clave.
    ''' </summary>
    Private Sub ButtonOpenVentanaHelpCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim MiVentana = New WindowExifKeyWordsHelp
        MiVentana.ShowDialog()
        MiVentana.Close()
    End Sub

End Class
