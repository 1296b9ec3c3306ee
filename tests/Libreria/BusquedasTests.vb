Imports System.Collections.ObjectModel
Imports Wpf_Dll_Libreria_2026
Imports Wpf_Dll_Libreria_2026.Util.Ficheros.Busquedas

''' <summary>
''' Árbol de prueba: raiz/a.txt, raiz/vacio.txt (0 bytes), raiz/sub/b.txt y raiz/sub/hueca (carpeta vacía).
''' Con las opciones por defecto los ficheros y carpetas vacíos se rechazan.
''' </summary>
Public Class BusquedasTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own root under the temp path. The constructor builds the tree and Dispose
    ''' deletes it recursively.
    ''' </summary>
    Private ReadOnly raiz As New DirectoryInfo(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))

    Public Sub New()
        ' CreateDirectory also creates the intermediate "sub" folder, so one call builds both
        ' levels.
        Directory.CreateDirectory(Path.Combine(raiz.FullName, "sub", "hueca"))
        File.WriteAllText(Path.Combine(raiz.FullName, "a.txt"), "a")
        File.WriteAllText(Path.Combine(raiz.FullName, "vacio.txt"), "")
        File.WriteAllText(Path.Combine(raiz.FullName, "sub", "b.txt"), "b")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        raiz.Delete(True)
    End Sub

    Private Shared Function Nombres(Of T As FileSystemInfo)(coleccion As IEnumerable(Of T)) As String
        ' Trailing slashes are trimmed from the names, which are then sorted and joined, so the
        ' search order does not matter. For example, {b.txt, a.txt} becomes "a.txt,b.txt".
        Return String.Join(",", coleccion.Select(Function(x) x.Name.TrimEnd("/"c, "\"c)).OrderBy(Function(n) n))
    End Function

    <Theory>
    <InlineData(False, "a.txt")>
    <InlineData(True, "a.txt,b.txt")>
    Public Sub BuscarFicheros_EncuentraLosFicherosNoVacios(recursivo As Boolean, esperados As String)
        Dim opciones As New OpcionesDeBusquedaVO With {.PermitirBusquedasRecursivasEnSubdirectorios = recursivo}
        Using tarea As New BuscarFicherosCqsTask(opciones, raiz) With {.SeEscribeElLog = False}
            tarea.Execute()
            ' The status is checked right after Execute, so here the search is expected to have
            ' finished when Execute returns.
            Assert.Equal(Threading.Tasks.TaskStatus.RanToCompletion, tarea.TaskStatus)
            Assert.Equal(esperados, Nombres(tarea.ColeccionFicherosObservableFI))
        End Using
    End Sub

    <Theory>
    <InlineData(False, 1)>
    <InlineData(True, 2)>
    Public Sub BuscarDirectorios_AceptaLaRaizYLasCarpetasNoVacias(recursivo As Boolean, esperados As Integer)
        Dim opciones As New OpcionesDeBusquedaVO With {.PermitirBusquedasRecursivasEnSubdirectorios = recursivo}
        Using tarea As New BuscarDirectoriosCqsTask(opciones, raiz) With {.SeEscribeElLog = False}
            tarea.Execute()
            Assert.True(tarea.IsValid)
            Assert.Equal(esperados, tarea.ColeccionDirectoriosObservableDI.Count)
        End Using
    End Sub

    <Fact>
    Public Sub BuscarDirectorios_RaizQueNoExiste_Falla()
        Using tarea As New BuscarDirectoriosCqsTask(New OpcionesDeBusquedaVO, New DirectoryInfo(Path.Combine(raiz.FullName, "no"))) With {.SeEscribeElLog = False}
            ' For a missing root the task must be invalid and leave the collection empty rather
            ' than partly filled.
            tarea.Execute()
            Assert.False(tarea.IsValid)
            Assert.Empty(tarea.ColeccionDirectoriosObservableDI)
        End Using
    End Sub

    <Theory>
    <InlineData("sub", True)>
    <InlineData("no", False)>
    Public Sub DirectorioStringValidationRule_AceptaElQueExiste(nombre As String, valido As Boolean)
        Using regla As New DirectorioStringValidationRule(New OpcionesDeBusquedaVO)
            Dim resultado = regla.Validate(Path.Combine(raiz.FullName, nombre))
            Assert.Equal(valido, resultado.IsValid)
            ' A valid folder carries TipoProblema None, and a missing one carries
            ' DirectoryNotFoundException.
            Assert.Equal(If(valido, TipoProblemaValidacionE.None, TipoProblemaValidacionE.DirectoryNotFoundException), resultado.TipoProblema)
        End Using
    End Sub

    <Theory>
    <InlineData("a.txt", True)>
    <InlineData("no.txt", False)>
    <InlineData("vacio.txt", False)>
    Public Sub NombreFicheroStringValidationRule_AceptaElQueExisteYNoEstaVacio(nombre As String, valido As Boolean)
        Using regla As New NombreFicheroStringValidationRule(New OpcionesDeBusquedaVO)
            ' With default options, a missing file and a zero-byte file are both rejected.
            Assert.Equal(valido, regla.Validate(Path.Combine(raiz.FullName, nombre)).IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub Reglas_ConLoQueNoExistePermitido_LoAceptan()
        ' With the matching option on, a folder or file that does not exist passes its rule.
        Using regla As New DirectorioStringValidationRule(New OpcionesDeBusquedaVO With {.PermitirDirectoriosQueNoExistenEnDisco = True})
            Assert.True(regla.Validate(Path.Combine(raiz.FullName, "no")).IsValid)
        End Using
        Using regla As New NombreFicheroStringValidationRule(New OpcionesDeBusquedaVO With {.PermitirFicherosQueNoExistenEnDisco = True})
            Assert.True(regla.Validate(Path.Combine(raiz.FullName, "no.txt")).IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub LecturaRecursiva_LeeElArbolYLoResume()
        Using tarea = LecturaRecursivaFicherosTaskCQS.CreateNew()
            tarea.DirectorioInicialDeBusquedaDI = raiz
            tarea.Execute()
            ' Running twice must still give two files, so a second run replaces the results rather
            ' than appending to them.
            tarea.Execute()
            Assert.Equal("a.txt,b.txt", Nombres(tarea.ColeccionFicherosObservableFI))
            Assert.True(tarea.IsValid)
            ' The summary in ErrorContent must report the two files found.
            Assert.Contains("Encontrados [2] Ficheros", tarea.ResultadoValidacion.ErrorContent.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub LecturaRecursiva_VeLaCarpetaCreadaTrasElPrimerCanExecute()
        Using tarea = LecturaRecursivaFicherosTaskCQS.CreateNew()
            tarea.DirectorioInicialDeBusquedaDI = New DirectoryInfo(Path.Combine(raiz.FullName, "nueva"))
            ' CanExecute is checked again on each call. It is false before the folder exists and
            ' true after, so the first answer is not kept.
            Assert.False(tarea.CanExecute())
            Directory.CreateDirectory(tarea.DirectorioInicialDeBusquedaDI.FullName)
            Assert.True(tarea.CanExecute())
        End Using
    End Sub

End Class
