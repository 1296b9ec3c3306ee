Namespace Util.Directorios

  ''' <summary>
  ''' Utilidades para rutas de directorios.
  ''' </summary>
  Public NotInheritable Class UtilDirectorios

    Private Sub New()
    End Sub

    ''' <summary>
    ''' "C:\Datos" da "C:\Datos\"; una ruta que ya acaba en separador queda igual. Una ruta vacía
    ''' sigue vacía, para que una ruta relativa no se convierta en la raíz.
    ''' </summary>
    Public Shared Function RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramRuta As String) As String
      If String.IsNullOrEmpty(paramRuta) OrElse AcabaEnSeparador(paramRuta) Then Return paramRuta
      Return paramRuta & System.IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' "C:\Datos\" da "C:\Datos". La raíz ("C:\", "/") se deja como está, porque sin su separador
    ''' sería otra ruta.
    ''' </summary>
    Public Shared Function RutaQuitarDelFinalElCaracterDirectorySeparatorChar(paramRuta As String) As String
      If String.IsNullOrEmpty(paramRuta) OrElse paramRuta = System.IO.Path.GetPathRoot(paramRuta) Then Return paramRuta
      Return paramRuta.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
    End Function

    Private Shared Function AcabaEnSeparador(paramRuta As String) As Boolean
      Dim ultimo As Char = paramRuta(paramRuta.Length - 1)
      Return ultimo = System.IO.Path.DirectorySeparatorChar OrElse ultimo = System.IO.Path.AltDirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Dos Nothing son iguales; si no, compara las rutas completas sin separador final y sin
    ''' distinguir mayúsculas, así "C:\Datos" y "C:\datos\" son el mismo directorio.
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As System.IO.DirectoryInfo, item2 As System.IO.DirectoryInfo) As Boolean
      If item1 Is Nothing OrElse item2 Is Nothing Then Return item1 Is item2
      Return String.Equals(RutaQuitarDelFinalElCaracterDirectorySeparatorChar(item1.FullName),
                           RutaQuitarDelFinalElCaracterDirectorySeparatorChar(item2.FullName),
                           StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Propone un directorio que aún no existe, al lado del recibido, para copiarlo: "C:\Fotos" da
    ''' "C:\Fotos (2)\", o "(3)" si ese ya existe (<see cref="IO.Varios.RutaGenerarNombreUnicoCqs2021"/>).
    ''' Si vale, la ruta nueva viaja en ErrorContent; si no, el mensaje del error.
    ''' </summary>
    Public Shared Function GeneraRutaNuevaParaCopiarElDirectorio(paramRutaDirectorio As String) As ValidationResult2026
      Try
        Using generador As New IO.Varios.RutaGenerarNombreUnicoCqs2021(paramRutaDirectorio)
          generador.Execute()
          Return New ValidationResult2026(True, generador.RutaGenerada)
        End Using
      Catch ex As Exception
        Return New ValidationResult2026(False, ex.Message)
      End Try
    End Function

  End Class

End Namespace
