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
    Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRendimiento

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
        ''' Herramienta lanzar  [Monitor de Rendimiento]  [perfmon.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026


            ' Cargar el fichero de la herramienta
            Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "perfmon.exe"))

            ' This runs outside the Try, so path errors reach the caller unchanged. A missing file
            ' is an expected result that returns False and the path searched.
            If fichEjecutar.Exists = False Then

                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    ' No está en la carpeta del sistema buscar
                    ' Realizar las opera
                    sw.WriteLine("Proceso mostrar [Monitor de Rendimiento]  [perfmon.exe]")
                    sw.WriteLine("No encuentro el programa [perfmon.exe] en la carpeta del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                    sw.Flush()

                    Return New ValidationResult2026(False, sw.ToString())

                End Using
            End If

            Try

                ' The full path is the command parameter, and objProceso is disposed after the
                ' return value is built.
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
                    ' "F" uses the current culture's full date and time, and {0,-16} pads the
                    ' 12-character label with four spaces.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar [Monitor de Rendimiento]  [perfmon.exe]")
                    sw.WriteLine("Problemas al cargar el programa [perfmon.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' No log entry is written. Callers get the report as the message and the cause as
                ' InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
