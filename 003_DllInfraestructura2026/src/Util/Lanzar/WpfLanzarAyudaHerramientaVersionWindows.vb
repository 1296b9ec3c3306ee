Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Net


Namespace Util.Lanzar

    ''' <summary>
    ''' GRACIAS 20_04_2026
    '''  Obtener la información de la versión  de Windows
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class WpfLanzarAyudaHerramientaVersionWindows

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
        ''' Herramienta lanzar  [Versión de Windows] [winver.exe]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026


            ' Cargar el fichero que nos muestra la versión de WINDOWS
            Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "winver.exe"))

            ' This runs before the Try, so path errors propagate as they are. A missing winver.exe
            ' is reported as False with the path searched, and nothing is thrown.
            If fichEjecutar.Exists = False Then

                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    ' No está en la carpeta del sistema buscar
                    ' Realizar las opera
                    sw.WriteLine(" proceso mostrar la [Versión de Windows] [winver.exe]")
                    sw.WriteLine("No encuentro el programa [winver.exe] en la carpeta del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                    sw.Flush()

                    Return New ValidationResult2026(False, sw.ToString())

                End Using
            End If

            Try

                ' objProceso is disposed after the return value is built.
                Using objProceso = New InternetProcessStartUrlCommnad
                    CType(objProceso, DelegateCommand).Execute(fichEjecutar.FullName)
                    ' The flag is the command's own outcome, and its report travels in the text. A
                    ' Nothing ErrorContent throws and is wrapped below.
                    Return New ValidationResult2026(objProceso.ResultadoOperacion.IsValid, objProceso.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception

                Dim salida As String = Nothing

                Using sw = New StringWriter()

                    sw.WriteLine("----")
                    ' The 12-character label is padded to 16, so four spaces precede the bracketed
                    ' full date and time.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    ' The names come from reflection on the running method, so they follow
                    ' renames.
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine(" proceso mostrar la [Versión de Windows] [winver.exe]")
                    sw.WriteLine("Problemas al cargar el programa que muestra la [Versión de Windows] [winver.exe]")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' Nothing is logged in this class. The caller gets the report as the message and
                ' the original exception as InnerException.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function
    End Class

End Namespace
