' Hides ProgressBar.Value with a property whose setter hands ValueProperty and the new value to
' the control's Dispatcher at Background priority, while reads come straight from the base.
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading

Public Class MyWpfProgressBar
    Inherits ProgressBar

    Private ReadOnly updatePbDelegate As UpdateProgressBarDelegate

    ''' <summary>
    ''' Because this is Shadows, writes made through a ProgressBar or RangeBase reference bypass
    ''' this setter.
    ''' </summary>
    Public Shadows Property Value As Double
        Get
            Return MyBase.Value
        End Get
        Set(value As Double)
            MyBase.Dispatcher.Invoke(updatePbDelegate, DispatcherPriority.Background, New Object() {RangeBase.ValueProperty, value})
        End Set
    End Property

    Private Delegate Sub UpdateProgressBarDelegate(dp As System.Windows.DependencyProperty, value As Object)

End Class
