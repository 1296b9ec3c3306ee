' Holds one named color: an English name, a Spanish name, a hex RGB string and separate red, green
' and blue integers, all set by the constructor and writable afterwards. Two read-only properties
' derive display forms. ValorHexadecimalARgb builds an opaque ARGB string from the hex text alone.
' ColorBrocha builds an opaque brush from the three integers alone, so the two results follow
' separate sources.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

Friend Class UnColor

    Private _NombreIngles As String
    Private _NombreEspañol As String
    Private _ValorHexadecimalRgb As String
    Private _ValorDecimalRojo As Integer
    Private _ValorDecimalVerde As Integer
    Private _ValorDecimalAzul As Integer

    Public Property NombreIngles As String
        Get
            Return _NombreIngles
        End Get
        Set(value As String)
            _NombreIngles = value
        End Set
    End Property

    Public Property NombreEspañol As String
        Get
            Return _NombreEspañol
        End Get
        Set(value As String)
            _NombreEspañol = value
        End Set
    End Property

    Public Property ValorHexadecimalRgb As String
        Get
            Return _ValorHexadecimalRgb
        End Get
        Set(value As String)
            _ValorHexadecimalRgb = value
        End Set
    End Property


    ''' <summary>
    ''' Assumes the stored string starts with a one-character prefix such as '#'. It drops that
    ''' character and writes '#FF' in front of the rest, so '#A1B2C3' becomes '#FFA1B2C3'. Null,
    ''' empty or whitespace input returns an empty string.
    ''' </summary>
    Public ReadOnly Property ValorHexadecimalARgb As String
        Get
            Dim paramResultado As String = String.Empty

            If Not String.IsNullOrWhiteSpace(ValorHexadecimalRgb) Then

                paramResultado = ValorHexadecimalRgb

                paramResultado = paramResultado.Remove(0, 1)
                paramResultado = String.Format("#FF{0}", paramResultado)

            End If

            Return paramResultado

        End Get

    End Property


    ''' <summary>
    ''' Builds a new brush on every read, with alpha fixed at 255. CByte throws OverflowException
    ''' for a component outside 0 to 255, so the integers must stay in that range; for example 0, 0,
    ''' 255 gives an opaque pure blue.
    ''' </summary>
    Public ReadOnly Property ColorBrocha As Brush
        Get

            Dim paramColorPinceloTemp As New SolidColorBrush()
            paramColorPinceloTemp.Color = System.Windows.Media.Color.FromArgb(255, CByte(Me.ValorDecimalRojo), CByte(Me.ValorDecimalVerde), CByte(Me.ValorDecimalAzul))
            Return paramColorPinceloTemp

        End Get

    End Property


    Public Property ValorDecimalRojo As Integer
        Get
            Return _ValorDecimalRojo
        End Get
        Set(value As Integer)
            _ValorDecimalRojo = value
        End Set
    End Property

    Public Property ValorDecimalVerde As Integer
        Get
            Return _ValorDecimalVerde
        End Get
        Set(value As Integer)
            _ValorDecimalVerde = value
        End Set
    End Property

    Public Property ValorDecimalAzul As Integer
        Get
            Return _ValorDecimalAzul
        End Get
        Set(value As Integer)
            _ValorDecimalAzul = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns each value through its property without range checks and without comparing the hex
    ''' string to the three integers.
    ''' </summary>
    Public Sub New(ByVal paramNombreIngles As String,
                   ByVal paramNombreEspañol As String,
                   ByVal paramValorHexadecimal As String,
                   ByVal paramValorDecimalRojo As Integer,
                   ByVal paramValorDecimalVerde As Integer,
                   ByVal paramValorDecimalAzul As Integer)

        Me.NombreIngles = paramNombreIngles
        Me.NombreEspañol = paramNombreEspañol
        Me.ValorHexadecimalRgb = paramValorHexadecimal
        Me.ValorDecimalRojo = paramValorDecimalRojo
        Me.ValorDecimalVerde = paramValorDecimalVerde
        Me.ValorDecimalAzul = paramValorDecimalAzul

    End Sub

    Public Overrides Function ToString() As String

        ' With 'Red' and 'Rojo' this returns '[Red] Rojo ', keeping the trailing space.
        Return String.Format("[{0}] {1} ", Me.NombreIngles, Me.NombreEspañol)

    End Function


End Class
