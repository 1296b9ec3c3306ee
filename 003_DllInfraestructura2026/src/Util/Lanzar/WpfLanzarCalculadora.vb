Imports System.IO

Namespace Util.Lanzar
    ''' <summary>
    ''' Invoca a la calculadora del sistema
    ''' </summary>
    Public NotInheritable Class WpfLanzarCalculadora
#Region "Constructor"
        ''' <summary>
        ''' Private constructor: the class only exposes shared members and is never instantiated.
        ''' </summary>
        Private Sub New()
        End Sub
#End Region
        ''' <summary>
        ''' Presenta la calculadora del sistema
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function TryLanzarCalculadora() As ValidationResult2026
            '---- Evalúo si el directorio del sistema contiene la calculadora. 

            '-- Evaluo si existe el fichero.
            Dim miFIcalculadora = New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "calc.exe"))
            ' A missing calc.exe is not an exception: the caller gets an invalid result whose text
            ' shows the full path that was searched.
            If miFIcalculadora.Exists = False Then
                Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("No encuentro la calculadora del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", miFIcalculadora.FullName)
                    sw.Flush()
                    ' Returning inside the Using still disposes the writer.
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If
            ' An exception thrown while launching is not returned as a result. It is rethrown below as
            ' InvalidOperationException, so callers must catch it.
            Try
                Using TareaCQS = New Util.Command.InternetProcessStartUrlCommnad()
                    '----- Intento ejecutar la calculadora 
                    TareaCQS.Execute(miFIcalculadora.FullName)
                    '---- Leo el resultado de la operación 
                    Return New ValidationResult2026(TareaCQS.ResultadoOperacion.IsValid, TareaCQS.ResultadoOperacion.ErrorContent.ToString)
                End Using
            Catch ex As Exception
                Dim elMensajeDelError = String.Empty

                Using sw = New StringWriter()
                    sw.WriteLine("----")
                    '----
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                    '----
                    sw.WriteLine("ERROR {0} > {1} > {2}",
                         Reflection.MethodBase.GetCurrentMethod().Module.Name,
                         Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                         Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Problemas al cargar la calculadora del sistema ")
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    '---
                    elMensajeDelError = sw.ToString
                End Using
                ' The formatted text becomes the exception message, and the original exception is
                ' kept as InnerException.
                Throw New InvalidOperationException(elMensajeDelError, ex)
            End Try
        End Function
    End Class

End Namespace
