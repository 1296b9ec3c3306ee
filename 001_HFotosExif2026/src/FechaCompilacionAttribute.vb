''' <summary>
''' Atributo de ensamblado que guarda la fecha de compilación
''' </summary>
<System.AttributeUsage(System.AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits System.Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(ByVal paramFechaCompilacion As String)
        ' DateTime.Parse reads the text using the current culture. The string given in the
        ' assembly attribute must be in a format that culture accepts, or FormatException is
        ' thrown.
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

End Class
