Imports System.ComponentModel
Imports System.Windows.Interop
Imports System.Windows.Threading

Imports Dll_Infraestructura2026.Util.Net

Public Class UC_Wpf_StatusBar2024

    'CONSTANTES
    Private Const AÑO_VALOR_POR_DEFECTO As Integer = 2026

    'UN DEPENDENCIA PROPERTY PARA PODER PASARSELO COMO PARAMETRO (VER MAIN WINDOWS)
    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty

    Shared Sub New()
        ' The default is "0001", since New Date() has year 1. The constructor replaces it with
        ' AÑO_VALOR_POR_DEFECTO before the control is shown.
        ZAñoCreacionProperty = DependencyProperty.Register("ZAñoCreacion", GetType(String),
                                GetType(UC_Wpf_StatusBar2024), New PropertyMetadata($"{New Date().Year,4:0000}", AddressOf OnSomeTextPropertyChanged))
    End Sub

    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        '
        '//// CONFIGURACIONES COMUNES DE WPF UserControl: INICIO ////
        '
        Me.VerticalAlignment = VerticalAlignment.Stretch : Me.VerticalContentAlignment = VerticalAlignment.Stretch
        Me.HorizontalAlignment = HorizontalAlignment.Stretch : Me.HorizontalContentAlignment = HorizontalAlignment.Stretch
        '
        '//// CONFIGURACIONES COMUNES DE WPF UserControl: FIN ////
        '
    End Sub

    Private Sub UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HacerTrabajo()
        temporizador.Start()
    End Sub

    Private Sub UC_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        temporizador.Stop()
    End Sub

    'UN TEMPORIZADOR PARA MEJORAR LOS ICONOS DE ESTATUS DE RED (ONLINE/OFFLINE) E (INTERNET DISPONIBLE / NO DISPONIBLE)
    Private ReadOnly temporizador As DispatcherTimer

    ''' <summary>
    ''' InitializeComponent must run first, because setting ZAñoCreacion fires the change callback,
    ''' which writes StatusBarTextoCopyright. ManejoIconos runs before the timer starts so the icons
    ''' are right without waiting two seconds.
    ''' </summary>
    Public Sub New()

        ' Llamada obligatoria para inicializar los componentes.
        InitializeComponent()

        ' Se establece el año de creación por defecto.
        ZAñoCreacion = AÑO_VALOR_POR_DEFECTO

        ' Se procede con el manejo de iconos.
        ManejoIconos()

        'DEFINIMOS EL TEMPORIZADOR
        temporizador = New DispatcherTimer() : temporizador.Interval = TimeSpan.FromSeconds(2)
        ' DispatcherTimer ticks on the UI thread, so ManejoIconos can set Visibility directly.
        ' An exception in ManejoIconos or unloading the control stops it.
        AddHandler temporizador.Tick, AddressOf Temporizador_Tick ' Hora de iniciar
        temporizador.Start()

    End Sub

    ''' <summary>
    ''' Shadows: this reaches the inner StatusBar only through a UC_Wpf_StatusBar2024 reference. A
    ''' reference typed as Control or UserControl sets the UserControl's own Background.
    ''' </summary>
    Shadows Property Background As System.Windows.Media.Brush
        Get
            Return StatusBarQuadedex.Background
        End Get
        Set(value As System.Windows.Media.Brush)
            StatusBarQuadedex.Background = value
        End Set
    End Property

    Public Property ZAñoCreacion As String
        Get
            Return Convert.ToString(GetValue(ZAñoCreacionProperty))
        End Get
        Set(value As String)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property
    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject,
                                                    ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        ' Re-assigning the same string raises no further change, so this does not recurse. The
        ' redraw below is the real work.
        TryCast(target, UC_Wpf_StatusBar2024).ZAñoCreacion = CStr(e.NewValue)
        TryCast(target, UC_Wpf_StatusBar2024).HacerTrabajo()
    End Sub

    ''' <summary>
    ''' A creation year below the current year ends the text with "creation - current". An equal or
    ''' later year shows only the current year.
    ''' </summary>
    Private Sub HacerTrabajo()
        StatusBarTextoCopyright.Text = String.Empty
        ' Convert.ToInt32 throws FormatException for non-numeric text, empty included, and nothing
        ' here catches it.
        Dim AÑO_CREACION As Integer = Convert.ToInt32(ZAñoCreacion)
        Dim strTextoCopyright As String = String.Empty
        If Date.Now.Year < AÑO_CREACION Then
            strTextoCopyright = $" Copyright © Desde [1997] - Pedro ('autor01') Ruiz Gómez - {Date.Now.Year:0000}"
        End If
        If Date.Now.Year = AÑO_CREACION Then
            strTextoCopyright = $" Copyright © Desde [1997] - Pedro ('autor01') Ruiz Gómez - {Date.Now.Year:0000}"
        End If
        If Date.Now.Year > AÑO_CREACION Then
            strTextoCopyright = $" Copyright © Desde [1997] - Pedro ('autor01') Ruiz Gómez - {AÑO_CREACION:0000} - {Date.Now.Year:0000}"
        End If
        StatusBarTextoCopyright.Text = strTextoCopyright
    End Sub

    ' Manejador del evento Tick
    Private Sub Temporizador_Tick(sender As Object, e As EventArgs)
        ' Coloca aquí el código que se ejecutará periódicamente
        ManejoIconos()
    End Sub

    ''' <summary>
    ''' RedOnLine and RedOffLine show administrator rights, not network state. The internet check
    ''' runs synchronously on the UI thread on every tick.
    ''' </summary>
    Private Sub ManejoIconos()
        Try
            ' VER SI TENEMOS PERMISOS DE ADMNISTRADOR
            If IsAdministrador.IsRunningAsLocalAdmin() Then
                Me.RedOnLine.Visibility = System.Windows.Visibility.Visible
                Me.RedOffLine.Visibility = System.Windows.Visibility.Collapsed
            Else
                Me.RedOnLine.Visibility = System.Windows.Visibility.Collapsed
                Me.RedOffLine.Visibility = System.Windows.Visibility.Visible
            End If
            ' VER SI TENEMOS CONEXIÓN A INTERNET
            Using internet As ConexionInternetCqs2023 = ConexionInternetCqs2023.CreateNew()
                internet.Execute()
                If internet.IsAvailable Then
                    Me.CloudNormal.Visibility = System.Windows.Visibility.Visible
                    Me.CloudAlerta.Visibility = System.Windows.Visibility.Collapsed
                Else
                    Me.CloudNormal.Visibility = System.Windows.Visibility.Collapsed
                    Me.CloudAlerta.Visibility = System.Windows.Visibility.Visible
                End If
            End Using
        Catch ex As Exception
            ' After any exception the timer stops until the control is loaded again and the icons keep their last state.
            Console.WriteLine("Error en el evento: " & ex.Message)
            ' Detener el temporizador si hay un error grave
            temporizador.Stop()
        End Try
    End Sub

    'LA BANDERA DE ESPAÑA
    Private Sub StatusBarImagen_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' Creamos una instancia de la ventana secundaria
        Dim chWindowSecundaria As New WindowMuestraBanderaEspaña

        ' Establecemos la posición de la ventana secundaria en el centro de la pantalla
        chWindowSecundaria.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen
        ' Topmost keeps the flag window above others. ShowDialog blocks here until it closes.
        chWindowSecundaria.Topmost = True

        ' Abrimos la ventana secundaria en modo modal
        chWindowSecundaria.ShowDialog()

        ' Una vez cerrada la ventana secundaria, la cerramos
        chWindowSecundaria.Close()

    End Sub

End Class
