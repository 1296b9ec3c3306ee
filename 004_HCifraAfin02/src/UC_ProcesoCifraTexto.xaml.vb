' Encrypts the plain text with the entered key and lets the result be mailed. The encrypt command
' builds a key adapter from the key string, a Clave service from that adapter, and a CifraTextoCQS
' command from the service and the text. It runs the command and shows the output in the cipher
' box. The mail command passes the cipher box to MensajeCorreoElectronico, which the decryption
' control also calls, and puts the outcome in that box.
Imports System.Windows.Input
Imports System.IO
Imports System.Media
Imports Dll_Infraestructura2026.Util.Lanzar
Imports Dll_Infraestructura2026

''' <summary>
''' Interaction logic for UC_ProcesoCifraTexto.xaml
''' </summary>
Public Class UC_ProcesoCifraTexto

#Region "CONSTRUCTORES"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub

#End Region

#Region "MANEJADORES DE EVENTOS: COMMAND, CONTROLES INTERNOS, BOTONES"

    ''' <summary>
    ''' A new key service and command are built on every run, so a changed key takes effect at once;
    ''' the output is read only after Execute.
    ''' </summary>
    Private Sub BotonCifraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Dim InfraestruturaClave As String = ControlClaveCifrado.ZPassword

        ' Se crea datos libreria infraestructura
        Dim ParamAdaptador As New ClaveCalculoEntradaDatos(InfraestruturaClave)

        ' Se crea servicio libreria dominio
        Dim ServiCalculoClave As New Clave(ParamAdaptador)


        ' se cifra texto cqs
        Dim CQSCifraTexto As CifraTextoCQS

        ' Setear valores
        CQSCifraTexto = New CifraTextoCQS(ServiCalculoClave, TextBoxClaro.ZText)

        ' Ejecutar metodo principal
        CQSCifraTexto.Execute()

        TextBoxCifrado.Text = CQSCifraTexto.SalidaTextoCifrado

        ' Sonido al finalizar
        SystemSounds.Beep.Play()
    End Sub


    Private Sub BotonCifraCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Key and text must each contain at least one non-whitespace character, the rule the
        ' constructors enforce.
        If String.IsNullOrWhiteSpace(ControlClaveCifrado.ZPassword) OrElse
               String.IsNullOrWhiteSpace(TextBoxClaro.ZText) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        ' Marking the query handled stops it routing further up the element tree.
        e.Handled = True

    End Sub

    Private Sub RCBotonEnviarEmilioCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Sonido al finalizar
        SystemSounds.Beep.Play()

        Dim ResultadoDocValidUltima As ValidationResult2026 = MensajeCorreoElectronico(TextBoxCifrado.Text)

        ' On failure the error text takes the cipher text's place, so the text must be encrypted
        ' again before another send.
        If Not ResultadoDocValidUltima.IsValid Then
            ' Recuperar el mensaje de error como Object y convertirlo a String
            TextBoxCifrado.Text = ResultadoDocValidUltima.ErrorContent.ToString()
            Exit Sub
        End If

        ' On success the cipher text is also overwritten, here by a notice; the box stays
        ' non-empty, so the mail command stays enabled and would send this notice next.
        Using mensaje As New StringWriter()
            mensaje.WriteLine("Mensaje enviado OK.")
            mensaje.WriteLine("El correo esta en el gestor de correos.")
            mensaje.WriteLine("Úsalo para enviar el mensaje")
            mensaje.Flush()
            TextBoxCifrado.Text = mensaje.ToString()
        End Using
    End Sub

    Private Sub RCBotonEnviarEmilioCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        ' Only an empty box disables sending; a box of spaces enables it, and
        ' MensajeCorreoElectronico then refuses it as blank.
        If TextBoxCifrado.Text.Length = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True

    End Sub

#End Region

#Region "LIMPIAR DATOS USUARIO CONTROL"
    ''' <summary>
    ''' Clears the key and both text boxes.
    ''' </summary>
    Public Sub ZClear()
        ControlClaveCifrado.ZClear()
        TextBoxCifrado.Clear()
        TextBoxClaro.ZClear()
    End Sub

#End Region

#Region "ENVIO CORREO ELECTRONICO"

    Friend Shared Function MensajeCorreoElectronico(paramTextoCifrado As String) As ValidationResult2026
        Dim ResultadoDocValid As New ValidationResult2026(True, String.Empty)

        ' Blank input is rejected before any mail service is created.
        If String.IsNullOrWhiteSpace(paramTextoCifrado) Then
            Return New ValidationResult2026(False, "Error - Regla de negocio - El texto cifrado no debe estar vacío. No se puede enviar el correo electrónico")
        End If

        Try
            Using ServicioCorreoElectronico As WpfSendCorreo = WpfSendCorreo.CreateNew()
                ServicioCorreoElectronico.EntradaAsunto = "SOLO PARA TUS OJOS"
                ServicioCorreoElectronico.EntradaTextoBody = paramTextoCifrado

                ' enviar email
                ServicioCorreoElectronico.SendMail()

                ' Crear ValidationResult2026 a partir del resultado del servicio
                ResultadoDocValid = New ValidationResult2026(ServicioCorreoElectronico.ResultadoValidacion.IsValid,
                                                             ServicioCorreoElectronico.ResultadoValidacion.ErrorContent.ToString())
            End Using

        Catch ex As Exception
            ' Any exception, whether from creating, filling or sending, becomes a failed result
            ' carrying its message, so callers only check IsValid.
            ResultadoDocValid = New ValidationResult2026(False, ex.Message)
        End Try
        Return ResultadoDocValid
    End Function
#End Region

End Class
