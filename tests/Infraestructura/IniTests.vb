Imports Dll_Infraestructura2026.Util.Ini

Public Class IniTests

    <Fact>
    Public Sub IniFileXml_GrabaCadaTipoYOtraInstanciaLoLee()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim fi As New FileInfo(Path.Combine(dir, "opciones.IniXml"))
        Try
            ' The first instance writes a double, an integer, a boolean, and a string containing
            ' <, >, & and quotes. Flush persists them before disposal, and the folder is never
            ' created by the test.
            Using ini As New IniFileXml(fi)
                ini.WriteValue("Ventana", "Left", 12.5)
                ini.WriteValue("Ventana", "Estado", 2)
                ini.WriteValue("Ventana", "Topmost", True)
                ini.WriteValue("Ventana", "Titulo", "Año <ñ> & ""x""")
                ini.Flush()
            End Using
            ' A second instance reads from disk, so each value must come back with its type and
            ' characters intact.
            Using ini As New IniFileXml(fi)
                Assert.Equal(12.5, ini.GetDouble("Ventana", "Left", 0))
                Assert.Equal(2, ini.GetInt32("Ventana", "Estado", 0))
                Assert.True(ini.GetBoolean("Ventana", "Topmost", False))
                Assert.Equal("Año <ñ> & ""x""", ini.GetString("Ventana", "Titulo", ""))
                ' A key that was never written returns the supplied default, 7.
                Assert.Equal(7, ini.GetInt32("Ventana", "NoExiste", 7))
            End Using
        Finally
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        End Try
    End Sub

End Class
