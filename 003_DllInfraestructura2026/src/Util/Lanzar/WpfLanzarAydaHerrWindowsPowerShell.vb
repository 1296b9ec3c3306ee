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
    Public NotInheritable Class WpfLanzarAydaHerrWindowsPowerShell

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
        ''' Herramienta lanzar  [Windows PowerShell] [powershell.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026

            ' The path is built inside the Try, so any failure there is also logged and rethrown.
            Try

                Dim pathWindows As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                pathWindows = Path.Combine(pathWindows, "WindowsPowerShell")
                ' The path is built step by step. With the system folder at C:\Windows\System32,
                ' the file is C:\Windows\System32\WindowsPowerShell\v1.0\powershell.exe. The
                ' folder names are fixed, so only this one location is tried.
                pathWindows = Path.Combine(pathWindows, "v1.0")

                ' Cargar el fichero de la herramienta
                Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(pathWindows, "powershell.exe"))

                ' A missing file returns False with the full path searched, and it is not logged.
                If fichEjecutar.Exists = False Then

                    Using sw = New StringWriter(CultureInfo.CurrentCulture)
                        ' No está en la carpeta del sistema buscar
                        ' Realizar las opera
                        sw.WriteLine("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe].")
                        sw.WriteLine("No encuentro el programa [powershell.exe]  en la carpeta del sistema")
                        sw.WriteLine("La he buscado en el directorio del sistema ")
                        sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                        sw.Flush()

                        Return New ValidationResult2026(False, sw.ToString())

                    End Using
                End If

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
                    ' The 12-character label is padded to 16 columns with four spaces.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe]. ")
                    sw.WriteLine("Problemas al cargar  la herramienta [Windows PowerShell] [powershell.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' The entry is logged before throwing, so it stays even if the caller drops the
                ' exception. An error while logging replaces that exception.
                Using log = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(salida, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrWindowsPowerShell.vb")
                End Using

                ' The cause is kept as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
