Imports Dll_Infraestructura2026.Util.IO
Imports Dll_Infraestructura2026.Util.IO.Varios

Public Class FicherosTests
    Implements IDisposable

    ''' <summary>
    ''' Same per-test temp folder pattern as the directory tests. It is created in the constructor
    ''' and deleted recursively in Dispose.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Writes the text, replacing any existing file of that name, and returns a FileInfo for it.
    ''' The tests use it to set up files that are occupied or that get renamed.
    ''' </summary>
    Private Function Crear(nombre As String, texto As String) As FileInfo
        Dim fi As New FileInfo(Path.Combine(dir, nombre))
        File.WriteAllText(fi.FullName, texto)
        Return fi
    End Function

    <Fact>
    Public Sub FileSaveTxt_YFileLoadTxt_DevuelvenElMismoTextoNoAscii()
        Dim fi As New FileInfo(Path.Combine(dir, "texto.txt"))
        ' The text mixes accented letters, a euro sign, an em dash, CJK characters and a line
        ' break. A narrower encoding on either the save or the load side would break the round
        ' trip.
        Dim texto As String = "Año, pingüino, €uro" & Environment.NewLine & "línea 2 — ñ 漢字"
        Using grabar As New FileSaveTxtCqs2024()
            grabar.ValorEntradaNombreFicheroFI = fi
            grabar.ValorEntradaTextoQueSeGraba = texto
            grabar.ExecuteTrabajo()
        End Using
        ' The read starts right after ExecuteTrabajo returns, so the test relies on the save
        ' having finished by then.
        Using leer As New FileLoadTxtCqs2024(fi)
            leer.ExecuteTrabajo()
            Assert.Equal(texto, leer.ValorSalidaTextoLeidoDelFichero)
        End Using
    End Sub

    <Fact>
    Public Sub FileCopy_DestinoOcupadoDaCopiaYRechazaMismoFicheroUOrigenQueFalta()
        Dim viejo As FileInfo = Crear("a.txt", "uno")
        Dim nuevo As FileInfo = Crear("b.txt", "ocupado")
        Using copia As FileCopy2024Cqs = FileCopy2024Cqs.CreateNew()
            copia.FicheroViejoFI = viejo
            copia.FicheroNuevoFI = nuevo
            ' An occupied destination does not make the copy invalid. Validate passes and the copy
            ' is written under another name.
            Assert.True(copia.Validate().IsValid)
            copia.ExecuteTrabajo()
            Assert.True(copia.IsValid)
        End Using
        ' Because b.txt exists, the copy lands in "b - copia.txt", and b.txt keeps its own
        ' "ocupado" text.
        Assert.Equal("uno", File.ReadAllText(Path.Combine(dir, "b - copia.txt")))
        Assert.Equal("ocupado", File.ReadAllText(nuevo.FullName))
        ' The destination is a separate FileInfo with the same path. It is still rejected, so the
        ' check compares paths rather than references.
        Using mismo As New FileCopy2024Cqs(viejo, New FileInfo(viejo.FullName))
            mismo.ExecuteTrabajo()
            Assert.False(mismo.IsValid)
        End Using
        ' A source that does not exist fails at Validate, before any execution.
        Using falta As New FileCopy2024Cqs(New FileInfo(Path.Combine(dir, "falta.txt")), nuevo)
            Assert.False(falta.Validate().IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub FileCopy_Cancelada_NoCopiaYNoEsValida()
        Dim nuevo As New FileInfo(Path.Combine(dir, "b.txt"))
        Using cancelar As New Threading.CancellationTokenSource(), copia As New FileCopy2024Cqs(Crear("a.txt", "uno"), nuevo)
            ' The token is already cancelled when ExecuteTrabajo runs. The copy must end invalid
            ' and leave no b.txt behind.
            cancelar.Cancel()
            copia.TokenCancelacion = cancelar.Token
            copia.ExecuteTrabajo()
            Assert.False(copia.IsValid)
        End Using
        Assert.False(File.Exists(nuevo.FullName))
    End Sub

    <Fact>
    Public Sub FileDelete_BorraPeroConTokenCanceladoNo()
        Dim fi As FileInfo = Crear("borrar.txt", "x")
        Using cancelar As New Threading.CancellationTokenSource(), borrar As New FileDelete2026Cqs(fi)
            cancelar.Cancel()
            borrar.TokenCancelacion = cancelar.Token
            ' The cancelled delete must leave the file on disk. A fresh instance without a token
            ' is then expected to remove it.
            borrar.Execute()
            Assert.False(borrar.IsValid)
        End Using
        Assert.True(File.Exists(fi.FullName))
        Using borrar As New FileDelete2026Cqs(fi)
            borrar.Execute()
            Assert.True(borrar.IsValid)
        End Using
        Assert.False(File.Exists(fi.FullName))
    End Sub

    <Fact>
    Public Sub FileRename_CambiaElNombreYRechazaUnOrigenQueFalta()
        Dim viejo As FileInfo = Crear("viejo.txt", "r")
        Using renombrar As FileRename2024Cqs = FileRename2024Cqs.CreateNew()
            renombrar.FicheroViejoFI = New FileInfo(Path.Combine(dir, "falta.txt"))
            renombrar.FicheroNuevoFI = New FileInfo(Path.Combine(dir, "nuevo.txt"))
            renombrar.Validate()
            ' The first run fails because falta.txt does not exist. The same instance is then
            ' reused: after changing the source and calling Validate again, the second run
            ' succeeds.
            renombrar.ExecuteTrabajo()
            Assert.False(renombrar.IsValid)
            renombrar.FicheroViejoFI = viejo
            renombrar.Validate()
            renombrar.ExecuteTrabajo()
            Assert.True(renombrar.IsValid)
        End Using
        Assert.False(File.Exists(viejo.FullName))
        Assert.Equal("r", File.ReadAllText(Path.Combine(dir, "nuevo.txt")))
    End Sub

    <Fact>
    Public Sub FileHacerCopiaDeSeguridad_PasaElFicheroABackYSinFicheroNoSePuede()
        Dim fi As FileInfo = Crear("app.log", "actual")
        ' An earlier app_Back.log holding "antiguo" must be replaced by the current "actual".
        ' app.log itself must no longer exist afterwards.
        Crear("app_Back.log", "antiguo")
        Using copia As New FileHacerCopiaDeSeguridad2025Cqs(fi)
            copia.Execute()
            Assert.True(copia.IsValid)
        End Using
        Assert.False(File.Exists(fi.FullName))
        Assert.Equal("actual", File.ReadAllText(Path.Combine(dir, "app_Back.log")))
        Using sinFichero As FileHacerCopiaDeSeguridad2025Cqs = FileHacerCopiaDeSeguridad2025Cqs.CreateNew()
            ' An instance made by CreateNew has no file, so CanExecute must refuse it.
            Assert.False(sinFichero.CanExecute())
        End Using
    End Sub

    <Fact>
    Public Sub FileGenerarNombreUnico_SecuenciaCopiaYCopiaN()
        ' Each call builds a new generator, so every name reflects the files on disk at that
        ' moment.
        Dim generar = Function(nombre As String) As String
                          Using g As FileGenerarNombreUnicoCqs2025 = FileGenerarNombreUnicoCqs2025.Create(New FileInfo(Path.Combine(dir, nombre)))
                              g.Execute()
                              Return g.SalidaNombreFicheroGeneradoFI.Name
                          End Using
                      End Function
        ' A name that is free is returned unchanged.
        Assert.Equal("libre.jpg", generar("libre.jpg"))
        Crear("foto.jpg", "")
        Assert.Equal("foto - copia.jpg", generar("foto.jpg"))
        Crear("foto - copia.jpg", "")
        ' Once "foto - copia.jpg" is taken, the counter starts at (2) and then rises to (3) as
        ' each candidate is created.
        Assert.Equal("foto - copia (2).jpg", generar("foto.jpg"))
        Crear("foto - copia (2).jpg", "")
        Assert.Equal("foto - copia (3).jpg", generar("foto.jpg"))
        Crear("foto - copia (3).jpg", "")
        Crear("foto - copia (3) - copia.jpg", "")
        ' Both "foto - copia (3).jpg" and its " - copia" are taken here. The expected name raises
        ' the (3) to (4) and keeps the appended " - copia".
        Assert.Equal("foto - copia (4) - copia.jpg", generar("foto - copia (3).jpg"))
        Crear("informe copia (final).txt", "")
        Crear("informe copia (final) - copia.txt", "")
        ' The "copia (final)" inside the original name is not treated as a counter. The (2) goes
        ' after the appended " - copia".
        Assert.Equal("informe copia (final) - copia (2).txt", generar("informe copia (final).txt"))
    End Sub

    <Fact>
    Public Sub GenerarNombreFichero_FueraDeUnaUnidadFijaUsaElNombrePedido()
        Dim ejecutable As New FileInfo(Path.Combine(dir, "no_existe", "App.dll"))
        ' The executable sits in a folder that does not exist. On success the generated path
        ' travels in ErrorContent, which must end in the requested "Informe.log".
        Dim resultado = Dll_Infraestructura2026.Util.NomFic.NombreFicheroGeneradorCqs2026.GenerarNombreFichero(ejecutable, "Informe", ".log", False)
        Assert.True(resultado.IsValid)
        Assert.EndsWith("Informe.log", CStr(resultado.ErrorContent))
    End Sub

End Class
