Imports System.ComponentModel
Imports System.Reflection

Namespace Util.Enumeraciones
    Public NotInheritable Class UtilEnumHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Los textos [Description] de todos los miembros de la enumeración del valor recibido, en
        ''' el orden de declaración. Un miembro sin [Description] da su nombre.
        ''' </summary>
        Public Shared Function GetDescriptionAttributes(paramValorEnumeracion As [Enum]) As String()
            Dim miembros = paramValorEnumeracion.GetType.GetFields(BindingFlags.Public Or BindingFlags.Static)
            Return miembros.Select(Function(miembro) If(miembro.GetCustomAttribute(Of DescriptionAttribute)()?.Description, miembro.Name)).ToArray()
        End Function
    End Class
End Namespace
