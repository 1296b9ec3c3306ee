Namespace Extension
    ''' <summary>
    ''' Texto localizado que se escribe dentro de un Paragraph de un FlowDocument:
    ''' <![CDATA[<control_Extension:TextBlockLang Key="FotosFechas_Help_1"/>]]>.
    ''' Key es el nombre de un recurso String de la aplicación (Application.Resources); si no
    ''' existe se muestra la propia Key.
    ''' </summary>
    Public Class TextBlockLang
        Inherits Run

        Private campoKey As String

        Public Property Key As String
            Get
                Return campoKey
            End Get
            Set(value As String)
                campoKey = value
                Me.Text = If(TryCast(System.Windows.Application.Current?.TryFindResource(value), String), value)
            End Set
        End Property

    End Class
End Namespace
