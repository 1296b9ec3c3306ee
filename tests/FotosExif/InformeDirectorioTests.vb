Imports Dll_Infraestructura2026.Util.Log
Imports H_FotosExif2026

Public Class InformeDirectorioTests

    ''' <summary>
    ''' Como FotosFechasCambiaTodoElDirectorioTask.Execute: el informe se graba en el propio directorio de las fotos.
    ''' </summary>
    <Fact>
    Public Sub InformeDelDirectorio_SeGrabaEnElFicheroRecibido()
        ' A GUID-named folder keeps runs from colliding, and the Finally block deletes it
        ' recursively even when an assertion fails.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(dir)
        Dim fi As New FileInfo(Path.Combine(dir, "Informe_CambioFechasImagenesDelDirectorio.LogLandavel"))
        Try
            ' The log calls run in the same order FotosFechasCambiaTodoElDirectorioTask.Execute
            ' uses: WriteEntryInfo, Flush, Save, Close.
            Using log As ILogParaInformes2025 = New FotosFechasCambiaTodoElDirectorioTask_Informe(fi)
                log.WriteEntryInfo("Fichero tratado a.jpg")
                log.Flush()
                log.Save()
                log.Close()
            End Using
            ' The file is read only after Using has disposed the log, and it must contain the
            ' class name and the title in square brackets, followed by the entry.
            Dim texto As String = File.ReadAllText(fi.FullName)
            Assert.Contains("[FotosFechasCambiaTodoElDirectorioTask_Informe]", texto)
            Assert.Contains("[Modificaciones De las fechas de las imágenes de un directorio]", texto)
            Assert.Contains("Fichero tratado a.jpg", texto)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
