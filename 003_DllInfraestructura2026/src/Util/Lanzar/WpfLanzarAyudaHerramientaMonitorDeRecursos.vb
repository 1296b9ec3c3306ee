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
    Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRecursos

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
        ''' Herramienta lanzar  [Monitor de recursos] [resmon.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026


            ' Cargar el fichero de la herramienta
            Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "resmon.exe"))

            ' This is checked before the Try, so a failure while resolving the path is not
            ' wrapped. A missing file gives False plus the full path it looked for.
            If fichEjecutar.Exists = False Then

                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    ' No está en la carpeta del sistema buscar
                    ' Realizar las opera
                    sw.WriteLine("Proceso mostrar [monitor de recursos] [resmon.exe]")
                    sw.WriteLine("No encuentro el programa [resmon.exe] en la carpeta del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                    sw.Flush()

                    Return New ValidationResult2026(False, sw.ToString())

                End Using
            End If

            Try

                ' objProceso is disposed when the Using ends, after the return value is built.
                Using objProceso = New InternetProcessStartUrlCommnad
                    CType(objProceso, DelegateCommand).Execute(fichEjecutar.FullName)
                    ' The flag is the command's own outcome, and its report travels in the text. A
                    ' Nothing ErrorContent makes ToString throw into the Catch.
                    Return New ValidationResult2026(objProceso.ResultadoOperacion.IsValid, objProceso.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception

                Dim salida As String = Nothing

                Using sw = New StringWriter()

                    sw.WriteLine("----")
                    ' This pads the 12-character label to 16 columns with four trailing spaces, so
                    ' the bracketed date lines up.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar [monitor de recursos] [resmon.exe]")
                    sw.WriteLine("Problemas al cargar el programa [resmon.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' Nothing is logged here. The text travels as the message and the original
                ' exception as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
