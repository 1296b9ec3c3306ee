Namespace Util.Enumeraciones
    ''' <summary>
    ''' Se dispara en el [Case Else] de un Select Case sobre una enumeración, cuando llega un valor
    ''' que ningún Case recoge.
    ''' </summary>
    Public Class EnumeracionElseException2020
        Inherits Exception

        Public Sub New(paramValor As [Enum])
            Me.New(paramValor, paramValor.GetType.Name)
        End Sub

        Public Sub New(paramValor As [Enum], paramNombreEnumeracion As String)
            MyBase.New($"La enumeración [{paramNombreEnumeracion}] tiene un valor no previsto [{paramValor}]")
        End Sub

        Public Sub New(paramValor As [Enum], paramNombreMetodo As String, paramRutaFicheroFuente As String, paramNumeroLinea As Integer)
            MyBase.New($"La enumeración [{paramValor.GetType.Name}] tiene un valor no previsto [{paramValor}] en el método [{paramNombreMetodo}] ({paramRutaFicheroFuente}, línea {paramNumeroLinea})")
        End Sub

    End Class
End Namespace
