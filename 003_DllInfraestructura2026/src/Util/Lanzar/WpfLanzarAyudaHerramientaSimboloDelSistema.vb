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
    Public NotInheritable Class WpfLanzarAyudaHerramientaSimboloDelSistema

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
        ''' Herramienta lanzar  [Símbolo del sistema] [cmd.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026


            ' Cargar el fichero de la herramienta
            Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "cmd.exe"))

            ' This runs outside the Try, so a failure building the path propagates unwrapped. A
            ' missing cmd.exe returns False with the path searched, without throwing.
            If fichEjecutar.Exists = False Then

                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    ' No está en la carpeta del sistema buscar
                    ' Realizar las opera
                    sw.WriteLine("Proceso Abre una ventana del [Símbolo del sistema] [cmd.exe]")
                    sw.WriteLine("No encuentro el programa [cmd.exe] en la carpeta del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                    sw.Flush()

                    Return New ValidationResult2026(False, sw.ToString())

                End Using
            End If

            Try

                ' Execute gets the full path as its parameter, and objProceso is disposed once the
                ' return value exists.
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
                    ' {0,-16} left-aligns "Fecha local " (12 characters) in 16 by adding four
                    ' spaces, and "F" is the current culture's full pattern.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso Abre una ventana del [Símbolo del sistema] [cmd.exe]")
                    sw.WriteLine("Problemas al cargar el programa [cmd.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' This class writes no log entry. The text reaches callers as the message and the
                ' cause as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
