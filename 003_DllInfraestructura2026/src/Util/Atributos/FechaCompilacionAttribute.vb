Namespace Util.Atributos

    ''' <summary>
    ''' Atributo personalizado para embeber la fecha de compilación
    ''' </summary>
    ''' <remarks></remarks>
    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class FechaCompilacionAttribute
        Inherits Attribute

        'PROPIEDADES

        ''' <summary>
        ''' Devuelve o establece la fecha de compilación del ensamblado
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FechaDeCompilacion As DateTime

        ''' <summary>
        ''' CONSTRUCTOR
        ''' </summary>
        ''' <param name="paramFechaCompilacionString"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramFechaCompilacionString As String)
            ' The constructor argument is read with Date.Parse under the current culture. A string
            ' that culture cannot parse throws FormatException when the attribute is instantiated,
            ' for example by GetCustomAttributes.
            MyBase.New()

            'Conversión del string de la hora de compilación
            Me.FechaDeCompilacion = CDate(Date.Parse(paramFechaCompilacionString))

        End Sub

    End Class

End Namespace
