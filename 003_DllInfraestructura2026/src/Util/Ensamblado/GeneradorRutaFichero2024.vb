Namespace Util.Ensamblado

    ''' <summary>
    ''' Rutas de las carpetas de trabajo, todas acabadas en separador: la del ensamblado en
    ''' ejecución, su DatosPrograma, la carpeta de su versión dentro de DatosPrograma
    ''' (p. ej. DatosPrograma\1_0_0_0\, como en IniFileXml) y la carpeta temporal.
    ''' </summary>
    Public Class GeneradorRutaFichero2024
        Implements IGeneradorRutaFichero2024

        ''' <summary>
        ''' Subfolder name placed under the assembly folder; the DatosPrograma and version paths are
        ''' both built from it, so changing it moves both.
        ''' </summary>
        Private Const DATOS_PROGRAMA As String = "DatosPrograma"

        Public ReadOnly Property GetRutaEnCarpetaAplicacion As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacion
            Get
                ' GetExecutingAssembly is the assembly that contains this class, so the folder is
                ' where this library's file sits, which need not be the host program's folder.
                Dim ensamblado As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                Return PonerSeparadorFinalRuta(System.IO.Path.GetDirectoryName(ensamblado))
            End Get
        End Property

        Public ReadOnly Property GetRutaEnCarpetaAplicacionDatosPrograma As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacionDatosPrograma
            Get
                ' Path.Combine adds a separator only when the base lacks one, so the trailing
                ' separator of the base path does no harm here; the result then gets its own
                ' trailing separator again.
                Return PonerSeparadorFinalRuta(System.IO.Path.Combine(GetRutaEnCarpetaAplicacion, DATOS_PROGRAMA))
            End Get
        End Property

        Public ReadOnly Property GetRutaEnCarpetaAplicacionDatosProgramaVersion As String Implements IGeneradorRutaFichero2024.GetRutaEnCarpetaAplicacionDatosProgramaVersion
            Get
                ' Uses the file version resource of the assembly file, not the assembly version
                ' attribute.
                Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
                Dim carpetaVersion As String = String.Format(Globalization.CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}",
                                                             version.FileMajorPart, version.FileMinorPart, version.FileBuildPart, version.FilePrivatePart)
                Return PonerSeparadorFinalRuta(System.IO.Path.Combine(GetRutaEnCarpetaAplicacionDatosPrograma, carpetaVersion))
            End Get
        End Property

        Public ReadOnly Property GetRutaEnCaretaTemporal As String Implements IGeneradorRutaFichero2024.GetRutaEnCaretaTemporal
            Get
                ' GetTempPath normally already ends in a separator; in that case the helper
                ' returns it unchanged.
                Return PonerSeparadorFinalRuta(System.IO.Path.GetTempPath())
            End Get
        End Property

        ''' <summary>
        ''' None (o un valor desconocido) da String.Empty, que los llamadores tratan como error.
        ''' </summary>
        Public Function FabricaRutas(paramTipoDeRutaE As GeneradorRutaTipoDeRutaE) As String Implements IGeneradorRutaFichero2024.FabricaRutas
            ' Each call reads the matching property again, so the path is recomputed and not
            ' cached.
            Select Case paramTipoDeRutaE
                Case GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable : Return GetRutaEnCarpetaAplicacion
                Case GeneradorRutaTipoDeRutaE.EnCarpetaDatosPrograma : Return GetRutaEnCarpetaAplicacionDatosPrograma
                Case GeneradorRutaTipoDeRutaE.EnCarpetaVersion : Return GetRutaEnCarpetaAplicacionDatosProgramaVersion
                Case GeneradorRutaTipoDeRutaE.EnCarpetaTemporal : Return GetRutaEnCaretaTemporal
                Case Else : Return String.Empty
            End Select
        End Function

        Public Function PonerSeparadorFinalRuta(paramRuta As String) As String Implements IGeneradorRutaFichero2024.PonerSeparadorFinalRuta
            ' Same rule as UtilDirectorios: an empty path stays empty instead of becoming a
            ' separator, and a path already ending in either separator is not doubled.
            Return Directorios.UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramRuta)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The class holds no resources to release, so Dispose only suppresses finalization.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
