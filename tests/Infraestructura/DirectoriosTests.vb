Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Extension
Imports Dll_Infraestructura2026.Util.NomFic

Public Class DirectoriosTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named by a new GUID. xUnit
    ''' builds one instance per test, so tests never see each other's files.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after every test. The recursive delete removes the source tree, the copy
        ' destination and anything else the test wrote.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' UnDirectoryInfoValidacionRule refuses Unix paths (its rule [07]), so the copy runs only on Windows.
    ''' </summary>
    Public NotInheritable Class FactEnWindowsAttribute
        Inherits FactAttribute
        Public Sub New()
            ' Setting Skip makes xUnit report the test as skipped instead of running it. The check
            ' runs when the attribute is built, so it needs no setup inside the test.
            If Not OperatingSystem.IsWindows() Then Skip = "CopiarDirectorioCQS no trata rutas Unix"
        End Sub
    End Class

    <FactEnWindows>
    Public Sub CopiarDirectorio_CopiaElArbolSinSuPropioLog()
        Dim origen As String = Path.Combine(dir, "origen")
        ' The tree is a.txt at the top and b.txt one level down in sub. This gives the recursive
        ' copy a file at each depth.
        Directory.CreateDirectory(Path.Combine(origen, "sub"))
        File.WriteAllText(Path.Combine(origen, "a.txt"), "a")
        File.WriteAllText(Path.Combine(origen, "sub", "b.txt"), "b")
        Dim destino As String = Path.Combine(dir, "destino")
        ' The test does not assume the copy has finished when Execute returns. The event is set
        ' from ZTaskTerminada, and the test waits on that.
        Using terminado As New Threading.ManualResetEventSlim(),
              copia As New CopiarDirectorioCQS(New DirectoryInfo(origen & Path.DirectorySeparatorChar), New DirectoryInfo(destino),
                                               CopiarDirectorioCQS.FormaDeHacerlaCopiaE.CopiaRecursiva)
            AddHandler copia.ZTaskTerminada, Sub() terminado.Set()
            copia.Execute()
            ' The 30-second ceiling turns a copy that never raises ZTaskTerminada into a failed
            ' test rather than a hung run.
            Assert.True(terminado.Wait(TimeSpan.FromSeconds(30)))
            ' On failure the assert message shows the validation error content, so the report says
            ' why the copy was rejected.
            Assert.True(copia.IsValid, copia.ResultadoValidacion.ErrorContent.ToString())
        End Using
        Assert.Equal("a", File.ReadAllText(Path.Combine(destino, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(destino, "sub", "b.txt")))
        ' The top of destino must hold exactly one file, a.txt. Any extra file the copy left
        ' there, such as a log, would make the count two.
        Assert.Single(Directory.GetFiles(destino))
    End Sub

    ''' <summary>Cancela al segundo aviso de progreso, el que da la copia al entrar en la carpeta.</summary>
    Private NotInheritable Class CancelaEnElSegundoAviso
        Implements IProgress(Of Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs)
        ''' <summary>
        ''' The token source is cancelled from inside Report. The test hands its Token to the copy.
        ''' </summary>
        Public ReadOnly Fuente As New Threading.CancellationTokenSource()
        Private avisos As Integer
        Public Sub Report(value As Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs) Implements IProgress(Of Dll_Infraestructura2026.Util.Numeros.PorcentajeRealizadoEventArgs).Report
            avisos += 1
            ' Cancelling only on the second report lets the copy start before the token trips. The
            ' test therefore covers cancellation during the run, not before it.
            If avisos = 2 Then Fuente.Cancel()
        End Sub
    End Class

    <FactEnWindows>
    Public Sub CopiarDirectorio_CanceladaDuranteLaCopia_NoSeDaPorBuena()
        Dim origen As String = Path.Combine(dir, "origen")
        Directory.CreateDirectory(origen)
        File.WriteAllText(Path.Combine(origen, "a.txt"), "a")
        Dim aviso As New CancelaEnElSegundoAviso()
        Using terminado As New Threading.ManualResetEventSlim(),
              copia As New CopiarDirectorioCQS(New DirectoryInfo(origen & Path.DirectorySeparatorChar), New DirectoryInfo(Path.Combine(dir, "destino")),
                                               CopiarDirectorioCQS.FormaDeHacerlaCopiaE.CopiaRecursiva)
            ' Progress and token are both set before Execute. The cancellation source is driven by
            ' the progress reports, so one is no use without the other.
            copia.Progress = aviso
            copia.TokenCancelacion = aviso.Fuente.Token
            AddHandler copia.ZTaskTerminada, Sub() terminado.Set()
            copia.Execute()
            ' ZTaskTerminada is expected to fire even when the copy is cancelled, otherwise this
            ' wait would time out.
            Assert.True(terminado.Wait(TimeSpan.FromSeconds(30)))
            Assert.False(copia.IsValid)
            ' A status of Canceled, rather than Faulted or RanToCompletion, shows the run stopped
            ' because of the token.
            Assert.Equal(Threading.Tasks.TaskStatus.Canceled, copia.TaskStatus)
        End Using
    End Sub

    <Fact>
    Public Sub Equals_ComparanRutasNoReferencias()
        Dim ruta As String = Path.Combine(dir, "Datos")
        ' The folder Datos is never created, so the comparison works on the path text alone. A
        ' trailing separator does not matter, but a different name such as Datos2 does.
        Assert.True(UtilDirectorios.Equals(New DirectoryInfo(ruta), New DirectoryInfo(ruta & Path.DirectorySeparatorChar)))
        Assert.False(UtilDirectorios.Equals(New DirectoryInfo(ruta), New DirectoryInfo(ruta & "2")))
        Dim fichero As String = Path.Combine(dir, "a.txt")
        ' a.txt is never written either. Both file helpers are held to the same two results: the
        ' same path is equal and an added "x" is not.
        Assert.True(UtilExtension.Equals(New FileInfo(fichero), New FileInfo(fichero)))
        Assert.False(UtilExtension.Equals(New FileInfo(fichero), New FileInfo(fichero & "x")))
        Assert.True(UtilFicheroFI.Equals(New FileInfo(fichero), New FileInfo(fichero)))
        Assert.False(UtilFicheroFI.Equals(New FileInfo(fichero), New FileInfo(fichero & "x")))
    End Sub

End Class
