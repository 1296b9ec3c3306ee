Namespace Util.Menus
''' <summary>
''' Un atributo a medida que contiene la FECHA de compilación del proyecto.
''' Se agrega como propiedad del Assembly, 21 Julio 2009
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Private _FechaDeCompilacion As Date
    Public Property FechaDeCompilacion() As Date
        Get
            Return Me._FechaDeCompilacion
        End Get
        Set(ByVal paramFecha As Date)
            Me._FechaDeCompilacion = paramFecha
        End Set
    End Property

    ''' <summary>
    ''' Tenemos que pasar una cadena que podamos convertir a fecha
    ''' </summary>
    ''' <param name="paramFechaCompilacion">código en crudo del assembly que contiene la fecha de compilación</param>
    ''' <remarks>Un atributo a medida que contiene la FECHA de compilación del proyecto
    ''' Se agrega como propiedad del Assembly, 21 Julio 2009</remarks>
    Public Sub New(ByVal paramFechaCompilacion As String)
        ' Date.Parse uses the current culture, so the string must follow its date format. This
        ' constructor runs when the attribute is read by reflection, and an unparseable string
        ' throws FormatException at that moment.
        Me.FechaDeCompilacion = Date.Parse(paramFechaCompilacion)
    End Sub

End Class
End Namespace
