Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.Command

Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Net


Namespace Util.Lanzar

    ''' <summary>
    ''' GRACIAS 20_04_2026
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class WpfLanzarAydaHerrDiagnosticoDirectX

        ''' <summary>
        ''' Inhabilitar el constructor para clases que contienen solo miembros static 
        ''' https://learn.microsoft.com/es-es/dotnet/fundamentals/code-analysis/quality-rules/ca1053
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New()
            ' No debe utilizarse el constructor de instancias para esta clase
            ' debe usarse el método miembro de clase estática
            ' TryLanzarAyudaHerramienta
        End Sub

        ''' <summary>
        ''' Herramienta lanzar  [Diagnóstico de DirectX] [DxDiag.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026


            ' Cargar el fichero de la herramienta
            Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "DxDiag.exe"))

            ' This check runs outside the Try, so an exception from the path lookup or FileInfo
            ' reaches the caller unwrapped and unlogged. A missing file returns False with the
            ' path searched instead.
            If fichEjecutar.Exists = False Then

                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    ' No está en la carpeta del sistema buscar
                    ' Realizar las opera
                    sw.WriteLine("Proceso mostrar la herramienta de diagnostico de Direct X")
                    sw.WriteLine("No encuentro el programa [DxDiag.exe] en la carpeta del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                    sw.Flush()

                    Return New ValidationResult2026(False, sw.ToString())

                End Using
            End If

            ' Only starting the tool is guarded, and any failure here is logged and rethrown.
            Try

                Using objProceso = New InternetProcessStartUrlCommnad
                    CType(objProceso, DelegateCommand).Execute(fichEjecutar.FullName)
                    ' The flag is the command's own outcome, and its report travels in the text. A
                    ' Nothing ErrorContent throws into the Catch.
                    Return New ValidationResult2026(objProceso.ResultadoOperacion.IsValid, objProceso.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception

                Dim salida As String = Nothing

                Using sw = New StringWriter()

                    sw.WriteLine("----")
                    ' {0,-16} left-aligns the 12-character label in 16 columns, and "F" gives the
                    ' full date and time of the current culture.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar la herramienta de diagnostico de Direct X")
                    sw.WriteLine("Problemas al cargar el programa que muestra la version de Windows [DxDiag.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' The entry is written before the throw, so it exists even if the caller drops the
                ' exception.
                Using log = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(salida, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrDiagnosticoDirectX_DxDiag.vb")
                End Using

                ' The original exception is kept as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
