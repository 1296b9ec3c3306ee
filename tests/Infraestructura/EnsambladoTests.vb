' Checks that WrapperEnsambladoGetVersion's two- and four-part version strings match the
' FileVersion read from the library assembly on disk.
Imports Dll_Infraestructura2026.Util.Ensamblado

Public Class EnsambladoTests

    <Fact>
    Public Sub WrapperEnsambladoGetVersion_DosYCuatroCifrasDeLaLibreria()
        Dim v As New Version(FileVersionInfo.GetVersionInfo(GetType(WrapperEnsambladoGetVersion).Assembly.Location).FileVersion)
        Using wrapper As New WrapperEnsambladoGetVersion()
            Assert.Equal($"{v.Major}.{v.Minor}", wrapper.ToStringVersionDosCifras())
            Assert.Equal(v.ToString(4), wrapper.ToStringVersionCuatroCifras())
        End Using
    End Sub

End Class
