Imports System.Media
Imports System.Windows.Input


''' <summary>
''' Interaction logic for UC_ProcesoDesCifraTexto.xaml
''' </summary>

Public Class UC_ProcesoDesCifraTexto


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
    ''' This decrypts whatever the cipher box holds. A switch to this tab overwrites that box with
    ''' the encrypt tab's output.
    ''' </summary>
    Private Sub BotondesCifraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Dim InfraestruturaClave As String = ControlClaveCifrado.ZPassword

        ' Se crea datos libreria infraestructura
        Dim ParamAdaptador As New ClaveCalculoEntradaDatos(InfraestruturaClave)

        ' Se crea servicio libreria dominio
        Dim ServiCalculoClave As New Clave(ParamAdaptador)

        ' se descifra texto cqs
        Dim CQSDesCifraTexto As DescifraTextoCQS

        ' Setear valores
        CQSDesCifraTexto = New DescifraTextoCQS(ServiCalculoClave, TextBoxCifrado.Text)

        ' Ejecutar metodo principal
        CQSDesCifraTexto.Execute()

        TextBoxClaro.ZText = CQSDesCifraTexto.SalidaTextoClaro

        ' Sonido al finalizar
        SystemSounds.Beep.Play()
    End Sub


    Private Sub BotondesCifraCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Key and cipher text must each contain at least one non-whitespace character, the rule
        ' the constructors enforce.
        If String.IsNullOrWhiteSpace(ControlClaveCifrado.ZPassword) OrElse String.IsNullOrWhiteSpace(TextBoxCifrado.Text) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub


    Private Sub RCBotonEnviarEmilioCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ' Sonido al finalizar
        SystemSounds.Beep.Play()

        ' The cipher text is the user's input here, so it stays in its box; a refused mail shows
        ' its message where this tab shows its result.
        Dim ResultadoDocValidUltima As Dll_Infraestructura2026.ValidationResult2026 = UC_ProcesoCifraTexto.MensajeCorreoElectronico(TextBoxCifrado.Text)
        If Not ResultadoDocValidUltima.IsValid Then
            TextBoxClaro.ZText = ResultadoDocValidUltima.ErrorContent.ToString()
        End If
    End Sub

    Private Sub RCBotonEnviarEmilioCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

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
    ''' Clears key, cipher text and plain text in the same order as the encrypt tab.
    ''' </summary>
    Public Sub ZClear()
        ControlClaveCifrado.ZClear()
        TextBoxCifrado.Clear()
        TextBoxClaro.ZClear()
    End Sub

#End Region

End Class
