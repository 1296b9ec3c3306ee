Imports Dll_Infraestructura2026.Util.Log

''' <summary>
''' xUnit never runs tests of the same named collection in parallel, so these log tests run one at a
''' time.
''' </summary>
<Collection("LogAplicacion")>
Public Class LogTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub LogAplicacion_EscribeLineasEnLotesDeDiezYAlFlushOClose()
        Dim fi As New FileInfo(Path.Combine(dir, "app.log"))
        ' Returns an empty string while the file does not yet exist, so the asserts before the
        ' first write still work.
        Dim leer = Function() If(File.Exists(fi.FullName), File.ReadAllText(fi.FullName), "")
        Dim linea As New LineaLog2020(MyEventLogEntryType.Warning, "Lugar", "linea directa")
        ' The exact text of the line is computed beforehand, so the test can look for it once the
        ' log writes it.
        Dim esperada As String = linea.WriteLineaLog()
        Using log As New LogAplicacion2020(fi)
            For i = 1 To 9
                log.WriteEntry("entrada {0}", i)
            Next
            ' Nine entries stay buffered, and none has reached the file yet.
            Assert.DoesNotContain("entrada 9", leer())
            log.WriteEntry("entrada 10")
            ' The tenth entry flushes the batch. The trailing space in "entrada 1 " keeps it from
            ' matching "entrada 10".
            Assert.Contains("entrada 1 ", leer())
            Assert.Contains("entrada 10", leer())
            log.WriteEntry(linea)
            ' The eleventh entry starts a new batch and waits until Flush.
            Assert.DoesNotContain(esperada, leer())
            log.Flush()
            Assert.Contains(esperada, leer())
            ' This error is written only on disposal, so it is checked after the Using block.
            log.WriteEntryError("fallo final", "Origen")
        End Using
        Assert.Matches("\| Error +\| Origen +\| fallo final", leer())
    End Sub

    <Theory>
    <InlineData(102400, False)>
    <InlineData(102401, True)>
    Public Sub LogAplicacion_CopiaDeSeguridadSoloPorEncimaDe100KB(tamaño As Integer, hayCopia As Boolean)
        Dim fi As New FileInfo(Path.Combine(dir, "app.log"))
        File.WriteAllText(fi.FullName, New String("x"c, tamaño))
        Using log As New LogAplicacion2020(fi)
            log.WriteEntry("nueva")
        End Using
        Dim back As String = Path.Combine(dir, "app_Back.log")
        Assert.Equal(hayCopia, File.Exists(back))
        If hayCopia Then Assert.Equal(tamaño, New FileInfo(back).Length)
        Assert.Equal(Not hayCopia, File.ReadAllText(fi.FullName).StartsWith("xxx"))
        Assert.Contains("nueva", File.ReadAllText(fi.FullName))
    End Sub

End Class
