' Builds a mailto link from a recipient, subject and body and hands it to
' InternetProcessStartUrlCommnad to execute. Every constructor first runs the protected one, which
' sets the default recipient and subject, and then overrides the values it receives. SendMail,
' Execute and SendMensajeCorreoEToGestorCorreos all run the same build-and-launch path. Its
' outcome, success or a caught error, is stored in ResultadoValidacion as a ValidationResult2026,
' and errors are also shown in a WPF MessageBox. Dispose clears the input texts once.
Imports System.Windows

Imports Dll_Infraestructura2026.Util.Command
Imports Dll_Infraestructura2026.Util.Converter

Imports Dll_Infraestructura2026.Util.Io.TemporalFilesWith


Imports Dll_Infraestructura2026.Util.SystemInfo.Error

Namespace Util.Lanzar

  ''' <summary>
  ''' Para enviar un correo electrónico 
  ''' con su texto en el body
  ''' </summary>
  '''
  Public NotInheritable Class WpfSendCorreo
    Implements IDisposable

    Public Property EntradaDestinatario As String
    Public Property EntradaAsunto As String
    Public Property EntradaTextoBody As String = String.Empty

    ''' <summary>
    ''' Defaults set by the protected constructor; the subject default also acts as a marker that
    ''' SendMensajeCorreoEToGestorCorreos replaces with a timestamp.
    ''' </summary>
    Private Const DESTINATARIO_POR_DEFECTO As String = "falta@falta.es"
    Private Const ASUNTO_POR_DEFECTO As String = "Falta el asunto"

    ''' <summary>
    ''' Constructor base que carga los valores por defecto
    ''' </summary>
    Protected Sub New()
      Me.ResultadoValidacion = Nothing
      Me.EntradaDestinatario = DESTINATARIO_POR_DEFECTO
      Me.EntradaAsunto = ASUNTO_POR_DEFECTO
      Me.EntradaTextoBody = String.Empty
    End Sub

    ''' <summary>
    ''' Public route to a default-only instance, since the parameterless constructor is Protected;
    ''' its body is empty, so sending fails validation until EntradaTextoBody is set.
    ''' </summary>
    Public Shared Function CreateNew() As WpfSendCorreo
      Dim NewObjet = New WpfSendCorreo()
      Return NewObjet
    End Function

    ''' <summary>
    '''Si solo viene el primer parametro es el texto a enviar
    '''pero el destinatario y el asunto son los de defecto
    '''al crear, envio el texto del cuerpo del correo
    ''' </summary>
    ''' <param name="paramTextoQueSeEnviaPorCorreo"></param>
    Public Sub New(ByVal paramTextoQueSeEnviaPorCorreo As String)
      ' Chaining to New() first puts the recipient and subject defaults in place before the body
      ' is assigned.
      Me.New()
      Me.EntradaTextoBody = paramTextoQueSeEnviaPorCorreo
    End Sub

    ''' <summary>
    '''Se envia el asunto y el texto del cuerpo del correo
    '''pero el destinatario es el de defecto
    ''' </summary>
    ''' <param name="paramAsunto"></param>
    ''' <param name="paramTextoQueSeEnviaPorCorreo"></param>
    Public Sub New(ByVal paramAsunto As String, ByVal paramTextoQueSeEnviaPorCorreo As String)
      Me.New()
      Me.EntradaAsunto = paramAsunto
      Me.EntradaTextoBody = paramTextoQueSeEnviaPorCorreo
    End Sub

    Public Sub New(ByVal paramDestinatario As String, ByVal paramAsunto As String, ByVal paramTextoQueSeEnviaPorCorreo As String)
      Me.New()
      Me.EntradaDestinatario = paramDestinatario
      Me.EntradaAsunto = paramAsunto
      Me.EntradaTextoBody = paramTextoQueSeEnviaPorCorreo
    End Sub


    Public Property ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' The return value is ignored; callers read the outcome afterwards from ResultadoValidacion.
    ''' </summary>
    Public Sub SendMail()
      SendMensajeCorreoEToGestorCorreos()
    End Sub

    Public Sub Execute()
      SendMensajeCorreoEToGestorCorreos()
    End Sub

    ''' <summary>
    ''' Para que la clase se llame por si sola
    ''' </summary>
    ''' <returns></returns>
    Public Function SendMensajeCorreoEToGestorCorreos() As ValidationResult2026

      Dim result As ValidationResult2026 = Nothing

      Dim destinatario As String
      Dim asunto As String
      Dim textoBody As String
      Dim textoCorreoCodificado As String
      Dim LineaCorreo As String

      destinatario = String.Empty
      asunto = String.Empty
      textoBody = String.Empty
      textoCorreoCodificado = String.Empty
      LineaCorreo = String.Empty

      Try

        ' The recipient and subject checks fail only if a caller set the property to empty or
        ' whitespace after construction; the body check fails for any instance built without text.
        If String.IsNullOrWhiteSpace(Me.EntradaDestinatario) Then
          Throw New ArgumentNullException($"Problema - [{NameOf(Me.EntradaDestinatario)}]" &
              $"- Regla de negocio - Este error no debe darse porque se carga un valor por defecto en NEW")
        End If

        If String.IsNullOrWhiteSpace(Me.EntradaAsunto) Then
          Throw New ArgumentNullException($"Problema - [{NameOf(Me.EntradaAsunto)}] - " &
              $"Regla de negocio - Este error no debe darse porque se carga un valor por defecto en NEW")
        End If

        If String.IsNullOrWhiteSpace(Me.EntradaTextoBody) Then
          Throw New ArgumentNullException($"Problema - [{NameOf(Me.EntradaTextoBody)}] - Regla de negocio - El texto del cuerpo del correo debe existir")
        End If

        ' Destinatario
        destinatario = Me.EntradaDestinatario

        If Not destinatario.StartsWith(Uri.UriSchemeMailto) Then
          destinatario = $"{Uri.UriSchemeMailto}:{destinatario}"
        End If

        ' Asunto
        asunto = Me.EntradaAsunto

        ' An unchanged default subject is replaced by the send time, zero-padded as yyyy/MM/dd T
        ' HH:mm:ss, so minute 5 appears as 05; the whole text is then percent-encoded, turning
        ' each space into %20, each slash into %2F and each colon into %3A.
        If asunto = ASUNTO_POR_DEFECTO Then
          Dim ahora As Date = Date.Now
          asunto = Uri.EscapeDataString($"Texto enviado: { ahora.Year,4:0000}/{ ahora.Month,2:00}/{ ahora.Day,2:00} T { ahora.Hour,2:00}:{ ahora.Minute,2:00}:{ ahora.Second,2:00} ")
        Else
          asunto = Uri.EscapeDataString(asunto)
        End If

        ' Body-Text
        textoBody = Me.EntradaTextoBody

        ' Calls ConvertEntidades.CaracterToEntidad with EConvertir.SoloAngulitos and
        ' EEntidades.Xml; the converted text is kept in textoBody.
        textoBody = ConvertEntidades.CaracterToEntidad(textoBody,
        EConvertir.SoloAngulitos,
        EEntidades.Xml)

        ' EscapeDataString percent-encodes reserved characters, so an & or = inside the body
        ' cannot split the query; for example "a&b" becomes "a%26b".
        textoCorreoCodificado = Uri.EscapeDataString(Me.EntradaTextoBody)


        ' ¿Mailto?
        LineaCorreo = $"{destinatario}?subject={asunto}&body={textoCorreoCodificado}"

        ' Using disposes the command even when Execute throws; the command's ResultadoOperacion
        ' becomes this method's result.
        Using ejecutar As New InternetProcessStartUrlCommnad
          ejecutar.Execute(LineaCorreo)
          result = ejecutar.ResultadoOperacion
        End Using

      Catch ex As Exception
        ' Any failure, including the validation throws above, is shown to the user and turned into
        ' a failed ValidationResult2026 carrying the exception message instead of propagating.
        Dim tituloError As String = "Error al enviar un correo electrónico"
        Dim errorTexto As String = ex.Message

        MessageBox.Show(errorTexto, tituloError, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)

        result = New ValidationResult2026(False, ex.Message)
      End Try

      ' Stored on both paths so that SendMail and Execute, which discard the return value, still
      ' expose the outcome.
      Me.ResultadoValidacion = result

      Return result

    End Function


#Region "IDISPOSE"

    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property

    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    Public Sub Dispose(ByVal paramQuienMeLLama As Boolean)
      ' Setting the flag first makes later calls do nothing; the inputs are cleared whatever
      ' paramQuienMeLLama is.
      If Not Me.campoDisposedValue Then
        Me.campoDisposedValue = True
        If paramQuienMeLLama Then
        End If

        EntradaTextoBody = Nothing
        EntradaAsunto = Nothing
        EntradaDestinatario = Nothing

      End If
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
      Dispose(True)
      ' Tells the garbage collector not to run a finalizer for this instance.
      GC.SuppressFinalize(Me)
    End Sub

#End Region


  End Class

End Namespace
