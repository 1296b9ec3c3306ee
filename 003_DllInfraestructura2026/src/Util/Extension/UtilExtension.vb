Namespace Util.Extension

  ''' <summary>
  ''' Utilidades para extensiones de fichero y para comparar ficheros por su ruta.
  ''' </summary>
  Public NotInheritable Class UtilExtension

    Private Const CADENA_PUNTO As String = "."

    Private Sub New()
    End Sub

    ''' <summary>
    ''' "txt" da ".txt" y ".txt" queda igual. Una extensión vacía sigue vacía, para que un nombre sin
    ''' extensión no acabe en punto.
    ''' </summary>
    Public Shared Function ExtensionAñadirElPuntoInicial(paramExtension As String) As String
      If String.IsNullOrEmpty(paramExtension) Then Return String.Empty
      If paramExtension.StartsWith(CADENA_PUNTO, StringComparison.Ordinal) Then Return paramExtension
      Return CADENA_PUNTO & paramExtension
    End Function

    ''' <summary>
    ''' ".txt" da "txt"; sólo se quita el primer punto.
    ''' </summary>
    Public Shared Function ExtensionQuitarElPuntoInicial(paramExtension As String) As String
      If String.IsNullOrEmpty(paramExtension) Then Return String.Empty
      If paramExtension.StartsWith(CADENA_PUNTO, StringComparison.Ordinal) Then Return paramExtension.Substring(1)
      Return paramExtension
    End Function

    ''' <summary>
    ''' La misma regla que <see cref="NomFic.UtilFichero.Equals(System.IO.FileInfo, System.IO.FileInfo)"/>: dos
    ''' objetos distintos con la misma ruta (sin distinguir mayúsculas) son iguales.
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As System.IO.FileInfo, item2 As System.IO.FileInfo) As Boolean
      Return NomFic.UtilFichero.Equals(item1, item2)
    End Function

  End Class

End Namespace
