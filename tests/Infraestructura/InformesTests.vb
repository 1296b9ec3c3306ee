Imports Dll_Infraestructura2026.Util.Log

Public Class InformesTests

    ''' <summary>
    ''' The values given for the client and heading properties are the strings the test later
    ''' searches for in the saved report.
    ''' </summary>
    Private Class InformePrueba
        Inherits LogParaInformesBase2025
        Protected Overrides ReadOnly Property SoloNombreDeFicheroSinRutaSinExtension As String
            Get
                Return "InformePrueba"
            End Get
        End Property
        Protected Overrides ReadOnly Property ClienteQueEjecutaEsteLog As String
            Get
                Return "ClientePrueba"
            End Get
        End Property
        Protected Overrides ReadOnly Property TextoEncabezadoDelInfome As String
            Get
                Return "Encabezado de prueba"
            End Get
        End Property
    End Class

    <Fact>
    Public Sub LogParaInformes_CuentaAceptadosYRechazadosEnElInforme()
        ' The folder is never created before Save, so Save is expected to create it. The Finally
        ' block deletes it only if it exists.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim fi As New FileInfo(Path.Combine(dir, "informe.LandavelLog"))
        Try
            Using informe As New InformePrueba()
                ' Two .jpg names are accepted and one .txt is rejected. The test updates the
                ' counters itself; the report only prints them.
                For Each nombre In {"a.jpg", "b.jpg", "c.txt"}
                    If nombre.EndsWith(".jpg") Then
                        informe.WriteEntryInfo("Aceptado " & nombre)
                        informe.Contadores.SumarUnoTotalAceptados()
                    Else
                        informe.WriteEntryError("Rechazado " & nombre)
                        informe.Contadores.SumarUnoTotalRechazados()
                    End If
                Next
                informe.Save(fi)
            End Using
            Dim texto As String = File.ReadAllText(fi.FullName)
            Assert.Contains("[ClientePrueba]", texto)
            Assert.Contains("Encabezado de prueba", texto)
            ' " +" allows for padding after the level name. WriteEntryInfo is expected to print
            ' Information and WriteEntryError to print Error, each followed by "| message".
            Assert.Matches("Information +\| Aceptado b\.jpg", texto)
            Assert.Matches("Error +\| Rechazado c\.txt", texto)
            ' Counts appear padded inside brackets. TotalTratados is expected to be 3, the two
            ' accepted plus the one rejected.
            Assert.Matches("TotalTratados +: \[ +3\]", texto)
            Assert.Matches("TotalAceptados +: \[ +2\]", texto)
            Assert.Matches("TotalRechazados +: \[ +1\]", texto)
        Finally
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Async Function LogParaInformes_ErrorDeFormatoEnUnaEscrituraAsincrona_LlegaAQuienLaEspera() As Task
        Using informe As New InformePrueba()
            ' "{0} {1}" with a single argument makes the formatting fail. The test expects this to
            ' surface as LogParaInformesBaseException2025 from the awaited task.
            Await Assert.ThrowsAsync(Of LogParaInformesBaseException2025)(Function() informe.WriteErrorAsync("{0} {1}", "solo uno"))
        End Using
    End Function

End Class
