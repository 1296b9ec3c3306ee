<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Sub New(paramFechaCompilacion As String)
        ' Parsed with the current culture; text it cannot read throws when the attribute is
        ' retrieved.
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

    ''' <summary>
    '''     Fecha de compilación del ensamblado.
    ''' </summary>
    ''' <value>
    '''     Fecha de compilación.
    ''' </value>
    Public Property FechaDeCompilacion As Date
End Class
