Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Dll_Infraestructura2026.Util

''' <summary>
''' Extends the WPF Label so a title stretches across its container, centres large bold text and
''' always stores assigned text upper-cased. The constructor applies the blue gradient and
''' placeholder text, after which ZFondoDegradado swaps the Background brush and the shadowed
''' Content upper-cases each string.
''' </summary>
Public Class LabelTitulo
    Inherits Label
    Public Enum FondoDegradadoE
        None
        Azul
        AzulDegradado
        Verde
        VerdeDegradado
    End Enum

    Public Sub New()
        Me.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.VerticalAlignment = VerticalAlignment.Stretch
        Me.HorizontalContentAlignment = HorizontalAlignment.Center
        Me.VerticalContentAlignment = VerticalAlignment.Center
        Me.FontSize = 24
        Me.FontWeight = System.Windows.FontWeights.Bold
        ' Gives the same background as setting ZFondoDegradado to AzulDegradado.
        AplicarDegradadoAzul()
        ' Goes through the shadowing Content property, so the label shows "TITULO A CAMBIAR".
        Me.Content = "Titulo a cambiar"
    End Sub

    ' ZLinea 1: posición del degradado para azul
    Private Sub AplicarDegradadoAzul()
        ' Relative points (0.5,0) to (0.5,1) run the gradient straight down the full height at any
        ' size.
        Dim grad As New LinearGradientBrush() With {
            .StartPoint = New Point(0.5, 0),
            .EndPoint = New Point(0.5, 1)
        }
        ' ZLinea 2: stops negro y azules
        grad.GradientStops.Add(New GradientStop(Colors.Black, 1)) ' Black
        ' Stops render by offset, not by order added, so the top is this pale cyan and black fills
        ' only the band from 0.996 to 1.
        grad.GradientStops.Add(New GradientStop(Color.FromArgb(255, 177, 245, 240), 0)) ' rgb(177, 245, 240)
        grad.GradientStops.Add(New GradientStop(Color.FromArgb(255, 180, 232, 236), 0.504)) ' rgb(180, 232, 236)
        grad.GradientStops.Add(New GradientStop(Color.FromArgb(255, 28, 219, 232), 0.996)) ' rgb(28, 219, 232)
        Me.Background = grad
    End Sub

    ' ZLinea 3: posición del degradado para verde
    Private Sub AplicarDegradadoVerde()
        Dim grad As New LinearGradientBrush() With {
            .StartPoint = New Point(0.5, 0),
            .EndPoint = New Point(0.5, 1)
        }
        ' The black stop at 1 darkens only the thin band below the 0.992 green stop.
        grad.GradientStops.Add(New GradientStop(Colors.Black, 1)) ' Black
        grad.GradientStops.Add(New GradientStop(Color.FromArgb(255, 242, 251, 231), 0)) ' rgb(242, 251, 231)
        grad.GradientStops.Add(New GradientStop(Color.FromArgb(255, 202, 242, 152), 0.992)) ' rgb(202, 242, 152)
        Me.Background = grad
    End Sub

    ''' <summary>
    ''' Write-only, so the current choice cannot be read back; each assignment replaces Background
    ''' with a new brush.
    ''' </summary>
    Public WriteOnly Property ZFondoDegradado As FondoDegradadoE
        Set(zvalue As FondoDegradadoE)
            Select Case zvalue
                Case FondoDegradadoE.None
                    Me.Background = New SolidColorBrush(Colors.White)
                Case FondoDegradadoE.Azul
                    Me.Background = New SolidColorBrush(Colors.LightSkyBlue)
                Case FondoDegradadoE.AzulDegradado
                    AplicarDegradadoAzul()
                Case FondoDegradadoE.Verde
                    Me.Background = New SolidColorBrush(Colors.LightGreen)
                Case FondoDegradadoE.VerdeDegradado
                    AplicarDegradadoVerde()
                Case Else
                    ' Reached only by an integer cast to the enum that matches none of the five
                    ' members.
                    Throw New Enumeraciones.EnumeracionElseException2020(zvalue)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides rather than overrides, so code holding this control as a plain Label skips
    ''' upper-casing.
    ''' </summary>
    Public Shadows Property Content As String
        Get
            Return CStr(MyBase.Content)
        End Get
        Set(value As String)
            ' Assigning Nothing throws a NullReferenceException here.
            MyBase.Content = value.ToUpper
        End Set
    End Property

End Class
