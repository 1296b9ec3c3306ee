' Lets the user report a bug or a suggestion by email: builds a mailto link whose subject carries
' the assembly title and two-digit version, checks the Internet connection, and only then hands
' the link to the process-start command that opens the default mail client.
' MensajeCorreoElectronico turns each outcome into a ValidationResult2026, and InformarDeUnBug
' shows an error box only when that result is invalid, so success is silent.
Imports System.Windows

Namespace Util.Lanzar
    Public NotInheritable Class WpfLanzarCorreoInformarDeUnBug

#Region "Constructor"
        Private Sub New()
        End Sub
#End Region

        Public Shared Sub InformarDeUnBug()

            '----------------------------------------------
            '--- CHAP 09 - Diseño y manejo de las DLL
            '----------------------------------------------
            Dim ResultadoOperacion = MensajeCorreoElectronico()
            ' A valid result shows nothing; the mail client window is the only feedback.
            If ResultadoOperacion.IsValid = False Then
                Dim Texto As String = ResultadoOperacion.ErrorContent
                Dim Titulo = "Problemas en el proceso de informar de un error o sugerencia"
                MessageBox.Show(Texto, Titulo, MessageBoxButton.OK, MessageBoxImage.Error)
            End If

        End Sub
        Private Shared Function MensajeCorreoElectronico() As ValidationResult2026
            Dim rdo As ValidationResult2026 = New ValidationResult2026(True, String.Empty)

            ' The title and version are read before the Try, so an exception here propagates to
            ' the caller instead of becoming an invalid result.
            Dim assemblyInfoQuery = New Util.Ensamblado.WrapperClaseAssemblyInfo()
            Dim AssemblyTitulo = assemblyInfoQuery.AssemblyTitle
            Dim myEnsambladoQueryInfo = New Util.Ensamblado.WrapperEnsambladoGetVersion
            Dim laVersion = myEnsambladoQueryInfo.ToStringVersionDosCifras
            Try

                '--- Creo el correo Electrónico
                Dim paraDonde As String = "mailto:soporte@correo.example"
                ' EscapeDataString percent-encodes the subject, so "[BUG/Mejora]" becomes
                ' "%5BBUG%2FMejora%5D" and cannot break the query string.
                Dim elasunto As String = Uri.EscapeDataString($"[BUG/Mejora] - {AssemblyTitulo}  {laVersion}")
                ' The trailing newlines are escaped too, so the body reaches the mail client as
                ' encoded line breaks.
                Dim elCuerpo As String = Uri.EscapeDataString("Escribe aquí cual es el problema o la sugerencia" & Environment.NewLine & Environment.NewLine)

                Dim urlDataE = String.Empty
                urlDataE = $"{paraDonde}?subject={elasunto}&body={elCuerpo}"

                Using TareaCqs = Util.Net.ConexionInternetCqs2023.CreateNew
                    '---- Comprobamos la conexión con Internet 
                    TareaCqs.Execute()
                    rdo = TareaCqs.ResultadoOperacion
                    ' The launch is attempted only when the connectivity check reports
                    ' availability; otherwise a fixed invalid message is returned.
                    If TareaCqs.IsAvailable Then
                        '----- Si hay conexión - envio el correo electronico
                        Using u2 = New Util.Command.InternetProcessStartUrlCommnad()
                            '----- Itento a mandar un email con las sugerencias
                            u2.Execute(urlDataE)
                            '---- Leo el resultado de la operación 
                            rdo = New ValidationResult2026(u2.ResultadoOperacion.IsValid, u2.ResultadoOperacion.ErrorContent.ToString)
                        End Using
                    Else
                        rdo = New ValidationResult2026(False, "Problema - No hay conexión con Internet. No se puede mandar un mensaje")
                    End If
                End Using

            Catch ex As Exception
                ' Any exception, from the connectivity check or the launch, becomes an invalid
                ' result carrying only its message.
                rdo = New ValidationResult2026(False, ex.Message)
            End Try

            Return rdo
        End Function
    End Class
End Namespace
