Imports System.Windows.Media
Imports System.Windows.Threading

Public Class UC_Wpf_ProgressBarConPorcentaje

    Public Sub New()
        InitializeComponent()
    End Sub

    'CONSTANTES UPDATA DE PROGRESSBAR
    Private updatePbDelegate As UpdateProgressBarDelegate
    Private Delegate Sub UpdateProgressBarDelegate(dp As System.Windows.DependencyProperty, value As Object)

    ''' <summary>
    ''' The setter marshals through Dispatcher.Invoke, so any thread may set it, and the caller
    ''' waits until the UI applies it. The getter and the other properties must be used on the UI
    ''' thread.
    ''' </summary>
    Public Overloads Property Value As Double 'ASI SE HACE CON SHADOW
        Get
            Return Me.ProgressBarBarra.Value
        End Get
        Set(value As Double)
            Me.Dispatcher.Invoke(Sub()
                                     Me.ProgressBarBarra.Value = value
                                     ' Shows Value as it is, e.g. 7.5 gives "07.50 %". It reads as
                                     ' a percentage only with Minimum 0 and Maximum 100, as in the
                                     ' XAML.
                                     Me.TextBlockPorcentaje.Text = String.Format("{0,5:00.00} %", value)
                                 End Sub)
            'USO UN DISPACH PORQUE PUEDE VENIR DESDE UN HILO
            'USO UNA ACTION PARA NO PERDER CONTROL DEL HILO
            'COMO AL EJECUTAR UN HILO SE PIERDE EL CONTROL DE LO SUCEDIDO L BARRA DE PROGRESO
            'NECESITO LLAMAR AL HILO DE LA INTERFAZ NUEVAMENTE, PARA ELLO UTILIZO DISPACH
            'ES UN DISPACH QUE EXPONE LA BARRA DE PROGRESO DE PROGRESO
            '2024.10.22
        End Set
    End Property

    Public Overloads Property Maximum() As Double
        Get
            Return ProgressBarBarra.Maximum
        End Get
        Set(ByVal value As Double)
            ProgressBarBarra.Maximum = value
        End Set
    End Property

    Public Overloads Property Minimum() As Double
        Get
            Return ProgressBarBarra.Minimum
        End Get
        Set(ByVal value As Double)
            ProgressBarBarra.Minimum = value
        End Set
    End Property

    Public Property ZBackground() As System.Windows.Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property

    ''' <summary>
    ''' Same brush as ZBackground. Both set the inner bar, not this control.
    ''' </summary>
    Public Overloads Property Background() As System.Windows.Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property

End Class
