Imports System.Reflection

Namespace Util.Ensamblado
    ''' <summary>
    ''' Datos del atributo de ensamblado del ensamblado en ejecución (Assembly.GetExecutingAssembly).
    ''' </summary>
    Public Class WrapperClaseAssemblyInfo

        Private ReadOnly campoEnsamblado As Assembly

        Public Sub New()
            campoEnsamblado = Assembly.GetExecutingAssembly
        End Sub

        ''' <summary>
        ''' El [AssemblyTitle]; sin ese atributo, el nombre del ensamblado.
        ''' </summary>
        Public ReadOnly Property AssemblyTitle As String
            Get
                Dim atributo = campoEnsamblado.GetCustomAttribute(Of AssemblyTitleAttribute)()
                If atributo Is Nothing OrElse String.IsNullOrWhiteSpace(atributo.Title) Then
                    Return campoEnsamblado.GetName.Name
                End If
                Return atributo.Title
            End Get
        End Property

    End Class
End Namespace
