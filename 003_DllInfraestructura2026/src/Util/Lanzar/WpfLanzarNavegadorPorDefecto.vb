' Opens a fixed address through the process-start command so that the default browser appears. On
' failure it writes a report with module, type, method, UTC time and the system message, logs that
' text and rethrows it as InvalidOperationException with the original exception inside. It returns
' nothing, so success is only the browser window.
Imports System.IO
Imports System.Globalization

Namespace Util.Lanzar
    Public NotInheritable Class WpfLanzarNavegadorPorDefecto
#Region "Constructor"
        Private Sub New()
        End Sub
#End Region
        Public Shared Sub TryLanzarNavegadorPorDefecto()
            Const UnaPaginaNF = "http://www.about.blank"
            Try
                Using TareaCQS = New Util.Command.InternetProcessStartUrlCommnad()
                    TareaCQS.Execute(UnaPaginaNF)
                End Using
            Catch ex As Exception

                Dim elMensajeDelError = String.Empty
                Using sw = New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine($"ERROR EN: >{Reflection.MethodBase.GetCurrentMethod().Module.Name}>{Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}>{Reflection.MethodBase.GetCurrentMethod().Name}")
                    sw.WriteLine("FECHA (UTC)  : " & DateTime.Now.ToUniversalTime().ToString(CultureInfo.CurrentCulture))
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine($"Problemas al cargar la página {UnaPaginaNF}")
                    sw.WriteLine("MENSAJE DEL SISTEMA : ")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    elMensajeDelError = sw.ToString
                End Using
                ' The log receives the same report text that goes into the exception message.
                Using log = New Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    log.WriteEntryError(elMensajeDelError, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_08_Opciones\WpfLanzarNavegadorPorDefecto.vb")
                End Using
                ' Callers must catch this;
                ' WpfLanzarUnTextoToNavegador.TryLanzarNavegadorPorDefecto rethrows it unchanged.
                Throw New InvalidOperationException(elMensajeDelError, ex)
            End Try
        End Sub

    End Class
End Namespace
