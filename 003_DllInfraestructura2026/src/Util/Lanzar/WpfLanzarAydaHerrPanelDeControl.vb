Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Net


Namespace Util.Lanzar

    ''' <summary>
    ''' GRACIAS 20_04_206
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class WpfLanzarAydaHerrPanelDeControl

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
        ''' Herramienta lanzar  [Panel de control] [control.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026

            ' The lookup is inside the Try, so even a failure resolving the system folder is
            ' logged and rethrown.
            Try

                ' Cargar el fichero de la herramienta
                Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "control.exe"))

                ' A missing file returns False with the full path searched, and this is not
                ' logged.
                If fichEjecutar.Exists = False Then

                    Using sw = New StringWriter(CultureInfo.CurrentCulture)
                        ' No está en la carpeta del sistema buscar
                        ' Realizar las opera
                        sw.WriteLine("Proceso mostrar la herramienta [Panel de control.] [control.exe].")
                        sw.WriteLine("No encuentro el programa [control.exe] en la carpeta del sistema")
                        sw.WriteLine("La he buscado en el directorio del sistema ")
                        sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                        sw.Flush()

                        Return New ValidationResult2026(False, sw.ToString())

                    End Using
                End If

                Using objProceso = New InternetProcessStartUrlCommnad
                    CType(objProceso, DelegateCommand).Execute(fichEjecutar.FullName)
                    ' The flag is the command's own outcome, and its report travels in the text. A
                    ' Nothing ErrorContent throws and lands in the Catch.
                    Return New ValidationResult2026(objProceso.ResultadoOperacion.IsValid, objProceso.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception

                Dim salida As String = Nothing

                Using sw = New StringWriter()

                    sw.WriteLine("----")
                    ' The 12-character label is padded to 16 columns with four spaces before the
                    ' bracketed date.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    ' Module, class and method names are taken at run time.
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar la herramienta [Panel de control.] [control.exe]. ")
                    sw.WriteLine("Problemas al cargar el programa que muestra la version de Windows [control.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' The entry is logged before the throw, so it stays even if the caller swallows
                ' the exception. An error while logging replaces the one below.
                Using log = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(salida, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrPanelDeControl.vb")
                End Using

                ' InvalidOperationException carries the report as its message and keeps the cause
                ' as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try

        End Function

    End Class

End Namespace
