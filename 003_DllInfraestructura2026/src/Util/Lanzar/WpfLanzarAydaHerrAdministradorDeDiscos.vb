' Launches the Windows disk management console from the system folder, but only when the process
' runs as a local administrator. The single shared method checks three things in order. A
' non-admin user gets an error message box and a failed result. A missing console file gets a
' failed result naming the searched path. Otherwise the launch goes to the process-start command,
' and that command's outcome becomes the result. Any exception in the Try, including one from the
' message box or the command, is logged and rethrown wrapped, so callers get either a result or an
' InvalidOperationException.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Net


Namespace Util.Lanzar

    ''' <summary>
    ''' GRACIAS 20_04_2026
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class WpfLanzarAydaHerrAdministradorDeDiscos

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
        ''' Herramienta lanzar  [Administrador de discos] [diskmgmt.msc]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult2026

            Try
                ' Necesito permisos de Administrador
                Dim esAdmin As Boolean = IsAdministrador.IsRunningAsLocalAdmin()

                ' The admin check runs before the file lookup, so a non-admin caller sees the
                ' admin message even when the file is absent.
                If esAdmin = False Then

                    Dim salida As String = Nothing
                    Using sw = New StringWriter(CultureInfo.CurrentCulture)

                        ' Realizar las opera
                        sw.WriteLine()
                        sw.WriteLine("Proceso mostrar la herramienta de  [Administrador de discos] [diskmgmt.msc]")
                        sw.WriteLine("Este proceso necesita permisos de ADMINISTRADOR para ejecutarse")
                        sw.WriteLine("Como eres un USUARIO LOCAL, el proceso no se ejecuta ")
                        sw.WriteLine("/Eof")
                        sw.Flush()
                        salida = sw.ToString()
                    End Using
                    ' The box is modal with only an OK button. The same text is returned in the
                    ' result, so a caller without a UI still gets the reason.
                    System.Windows.MessageBox.Show(messageBoxText:=salida, caption:="Error", button:=MessageBoxButton.OK, icon:=MessageBoxImage.Error,
                                                   defaultResult:=MessageBoxResult.OK, options:=MessageBoxOptions.None)
                    Return New ValidationResult2026(False, salida)

                End If

                ' Cargar el fichero de la herramienta
                Dim fichEjecutar As New System.IO.FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "diskmgmt.msc"))

                ' For example, if the System folder resolves to C:\Windows\system32, the checked
                ' path is C:\Windows\system32\diskmgmt.msc. No message box appears on this branch;
                ' only the result carries the text.
                If fichEjecutar.Exists = False Then

                    Using sw = New StringWriter(CultureInfo.CurrentCulture)
                        ' No está en la carpeta del sistema buscar
                        ' Realizar las opera
                        sw.WriteLine("Proceso mostrar la herramienta de  [Administrador de discos] [diskmgmt.msc]")
                        sw.WriteLine("No encuentro el programa [diskmgmt.msc] en la carpeta del sistema")
                        sw.WriteLine("La he buscado en el directorio del sistema ")
                        sw.WriteLine("Buscando el fichero [{0}]", fichEjecutar.FullName)
                        sw.Flush()

                        Return New ValidationResult2026(False, sw.ToString())

                    End Using

                End If

                Using objProceso = New InternetProcessStartUrlCommnad
                    ' The command is called through its DelegateCommand type with the full path as
                    ' the parameter. Using disposes it after the result has been read.
                    CType(objProceso, DelegateCommand).Execute(fichEjecutar.FullName)
                    ' The flag is the command's own outcome, and its report travels in the text. A
                    ' Nothing ErrorContent makes ToString throw, which lands in the Catch.
                    Return New ValidationResult2026(objProceso.ResultadoOperacion.IsValid, objProceso.ResultadoOperacion.ErrorContent.ToString())
                End Using

            Catch ex As Exception

                Dim salida As String = Nothing

                Using sw = New StringWriter()

                    sw.WriteLine("----")
                    ' Alignment -16 left-aligns "Fecha local " (12 characters) and adds 4 spaces,
                    ' so the bracketed local date, in the current culture's full pattern, starts
                    ' at column 17.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    ' GetCurrentMethod is called inside the Catch, so the module, type and method
                    ' it reports are those of this method.
                    sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                            Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                            Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Proceso mostrar la herramienta de [Administrador de discos] [diskmgmt.msc] ")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    salida = sw.ToString()

                End Using

                ' The log is named after this module and is disposed right after the entry is
                ' written, before the rethrow.
                Using log = New LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(salida, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrAdministradorDeDiscos_diskmgmt.vb")
                End Using

                ' The caught exception becomes the InnerException, so its type and stack trace are
                ' kept for the caller.
                Throw New InvalidOperationException(salida, ex)

            End Try
        End Function


    End Class


End Namespace
