#Region " Option Strict - On  -  Option Explicit - On  -  Option Infer - Off "
Option Explicit On
Option Strict On
Option Infer Off
#End Region

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Controls

Namespace LayerAccesoDatos


    ''' <summary>
    ''' Clase para manipular un Music player
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UtilMediaPlayer
        Implements IDisposable

        ''' <summary>
        ''' WithEvents lets the Handles clauses below receive this player's MediaEnded, Changed,
        ''' MediaFailed and MediaOpened events. Setting the field to Nothing in Dispose unhooks
        ''' them.
        ''' </summary>
        Private WithEvents CampoMediaPlayer As MediaPlayer
        Public Property NombreCompletoFicheroFI As FileInfo

        'Semáforos
        Private campoSemaforoEstaReproduciendoSonido As Boolean
        Private campoSemaforoPausa As Boolean


        ''' <summary>
        ''' CONSTRUCTOR
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            'se ejecuta antes que el constructor parametrizado
            MyBase.New()

            ' Until Validate runs, the stored result reports invalid, so Pause does nothing on a
            ' new instance.
            Me.ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

            Me.CampoMediaPlayer = New MediaPlayer()
            Me.NombreCompletoFicheroFI = Nothing

            Me.campoSemaforoEstaReproduciendoSonido = False
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' The file stays Nothing here, so Open fails validation and opens nothing until
        ''' NombreCompletoFicheroFI is assigned.
        ''' </summary>
        Public Shared Function CreateNew() As UtilMediaPlayer
            Return New UtilMediaPlayer()
        End Function

        ''' <summary>
        ''' No null check here, unlike the public constructor. A Nothing file is only caught when
        ''' Open calls Validate.
        ''' </summary>
        Public Shared Function Create(ByVal paramNombreFicheroFI As FileInfo) As UtilMediaPlayer
            Dim c1 As New UtilMediaPlayer
            c1.NombreCompletoFicheroFI = paramNombreFicheroFI
            Return c1
        End Function

        ''' <summary>
        ''' CONSTRUCTOR
        ''' </summary>
        ''' <param name="paramNombreFicheroFI">Nombre del fichero de música que se va a leer y reproducir</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramNombreFicheroFI As FileInfo)
            ' MyClass.New runs the parameterless constructor first, so the player, flags and
            ' validation default exist before the argument check. A Nothing file throws
            ' ArgumentNullException.
            MyClass.New()

            ArgumentNullException.ThrowIfNull(paramNombreFicheroFI, NameOf(paramNombreFicheroFI))

            Me.NombreCompletoFicheroFI = paramNombreFicheroFI
        End Sub

        ''' <summary>
        ''' Pregunta si se ha finalizado con la reproducción
        ''' </summary>
        Public ReadOnly Property HaTerminado As Boolean
            Get
                Return Not Me.campoSemaforoEstaReproduciendoSonido
            End Get
        End Property

        ''' <summary>
        ''' Pregunta si se está reproduciendo
        ''' </summary>
        Public ReadOnly Property EstaReproduciendo As Boolean
            Get
                Return Me.campoSemaforoEstaReproduciendoSonido
            End Get
        End Property

        ''' <summary>
        ''' Abre el fichero
        ''' </summary>
        Public Sub Open()
            ' Open revalidates on every call, so a file assigned after construction is used. When
            ' validation fails, the player and both flags are left as they were.
            Me.Validate()
            If Me.ResultadoValidacion.IsValid Then
                Dim uriObject As New Uri(Me.NombreCompletoFicheroFI.FullName)
                Me.CampoMediaPlayer.Open(uriObject)

                ' Opening resets both flags. MediaOpened later sets the playing flag once the
                ' media loads.
                Me.campoSemaforoEstaReproduciendoSonido = False
                Me.campoSemaforoPausa = False
            End If
        End Sub

        ''' <summary>
        ''' Pone en pausa la reproducción
        ''' </summary>
        Public Sub Pause()
            If Me.ResultadoValidacion.IsValid Then

                Me.CampoMediaPlayer.Pause()

                Me.campoSemaforoEstaReproduciendoSonido = False
                Me.campoSemaforoPausa = True
            End If
        End Sub

        ''' <summary>
        ''' Reproduce el fichero
        ''' </summary>
        Public Sub Play()
            ' A paused player is not reopened, so playback resumes from the paused position
            ' instead of restarting the file.
            If Not Me.campoSemaforoPausa Then
                Me.Open()
            End If

            Me.CampoMediaPlayer.Play()
            ' The playing flag becomes True here only when the stored validation is valid. Only
            ' MediaEnded, MediaFailed, Pause, Stop or Close set it back.
            Me.campoSemaforoEstaReproduciendoSonido = Me.IsValid
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' Para la reproducción
        ''' </summary>
        Public Sub [Stop]()
            ' Clearing the pause flag makes the next Play reopen the file instead of resuming.
            Me.CampoMediaPlayer.Stop()

            Me.campoSemaforoEstaReproduciendoSonido = False
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' Cierra todos los recursos
        ''' </summary>
        Public Sub Close()
            ' Both flags are cleared, so a later Play goes through Open again.
            Me.CampoMediaPlayer.Stop()
            Me.CampoMediaPlayer.Close()

            Me.campoSemaforoEstaReproduciendoSonido = False
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' Hilo secundario, el que ha acabado con la reproducción
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CampoMediaPlayer_MediaEnded(ByVal sender As Object, ByVal e As EventArgs) Handles CampoMediaPlayer.MediaEnded
            ' Together with MediaFailed, this clears the playing flag without a caller action.
            ' HaTerminado depends on it.
            Me.campoSemaforoEstaReproduciendoSonido = False
        End Sub

        ''' <summary>
        ''' Se produce un cambio en el fichero MP3
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CampoMediaPlayer_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles CampoMediaPlayer.Changed
            ' A media change drops the pause state, so the next Play reopens the file.
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' No se encuentra el fichero MP3 o no se ha encontrado algún codec
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CampoMediaPlayer_MediaFailed(ByVal sender As Object, ByVal e As ExceptionEventArgs) Handles CampoMediaPlayer.MediaFailed
            ' Both flags are cleared on failure, so playback is reported as ended.
            Me.campoSemaforoEstaReproduciendoSonido = False
            Me.campoSemaforoPausa = False
        End Sub

        ''' <summary>
        ''' Cuando se ha abierto el fichero MP3
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CampoMediaPlayer_MediaOpened(ByVal sender As Object, ByVal e As EventArgs) Handles CampoMediaPlayer.MediaOpened
            ' The playing flag turns True as soon as media loads, even if Play has not been
            ' called.
            Me.campoSemaforoEstaReproduciendoSonido = True
            Me.campoSemaforoPausa = False

        End Sub


#Region " Validate "

#Region " Propiedades "

        Public Property ResultadoValidacion As ValidationResult2026

#End Region

#Region " Methods "

        ''' <summary>
        ''' The result is stored, and IsValid, Open and Pause read this stored value without
        ''' validating again.
        ''' </summary>
        Public Function Validate() As ValidationResult2026
            Me.ResultadoValidacion = Me.AuxFuncionValidadora()
            Return Me.ResultadoValidacion
        End Function

        Public ReadOnly Property IsValid As Boolean
            Get
                ' ResultadoValidacion has a public setter and may be Nothing, which counts as
                ' invalid.
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return Me.ResultadoValidacion.IsValid
                End If
            End Get
        End Property

#End Region

#Region " Métodos privados "

        ''' <summary>
        ''' Every failed rule is collected first, then one multi-line message is built. With no
        ''' failures the result is ValidationResult2026.ValidResult.
        ''' </summary>
        Private Function AuxFuncionValidadora() As ValidationResult2026
            Dim sensor As New Generic.List(Of String)

            If Me.NombreCompletoFicheroFI Is Nothing Then
                sensor.Add(String.Format("{0} -- {1}", "Parámetro - Texto a [Buscar]", "ERROR - Regla de negocio, El [Nombre del fichero de música] No puede tener un valor [NULL]"))
            Else
                If String.IsNullOrWhiteSpace(Me.NombreCompletoFicheroFI.FullName) Then
                    sensor.Add(String.Format("{0} -- {1}", "Parámetro - Texto a [Buscar]", "ERROR - Regla de negocio, El [Nombre del fichero de música] No puede tener un valor [NULL], [Empty], o [WhiteSpace]"))
                End If
            End If

            If Me.CampoMediaPlayer Is Nothing Then
                sensor.Add(String.Format("{0} -- {1}", "Parámetro - Texto a [Buscar]", "ERROR - Regla de negocio, El [Objeto interno MediaPlayer] No puede tener un valor [NULL]"))
            Else

            End If

            Dim resultado As ValidationResult2026 = ValidationResult2026.ValidResult
            If sensor.Count > 0 Then
                Dim stringErrores As String
                Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("{0} / {1} ", MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("{0,-11} [{1}]", "Fecha local", DateTime.Now.ToString("F"))
                    sw.WriteLine("----")
                    sw.WriteLine("PROBLEMAS DE VALIDACION ")
                    ' The count line appears only with more than one problem. For example, two
                    ' problems write "Encontrados  2".
                    If sensor.Count > 1 Then
                        sw.WriteLine("Encontrados  {0}", sensor.Count)
                    End If
                    For Each s As String In sensor
                        sw.WriteLine(s)
                    Next
                    sw.Flush()
                    stringErrores = sw.ToString()
                End Using
                resultado = New ValidationResult2026(False, stringErrores)
            End If

            Return resultado

        End Function

#End Region

#End Region


#Region " IDisposable Support "

#Region "DATOS - Interfaz IsDisposable"

        ''' <summary>
        ''' Para detectar las llamadas redundantes
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean

#End Region

#Region "PROPIEDADES - Interfaz IsDisposable"

        ''' <summary>
        ''' Indica si el objeto ha sido liberado
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

#End Region

#Region "MÉTODOS - Interfaz IsDisposable"

        ''' <summary>
        ''' Se implementa este código para liberar los recursos correctamente.
        ''' No cambies este código. Coloca el código para liberar los objetivos
        '''   ... en el método => Dispose(disposing As Boolean)
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Setting the flag first makes repeated Dispose calls do nothing.
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True
                ' Managed objects are released only when called from Dispose(). The flags are
                ' reset on both paths.
                If paramQuienMeLLama Then

                    If Me.CampoMediaPlayer IsNot Nothing Then
                        ' After this, methods that use CampoMediaPlayer must not be called,
                        ' because the field is Nothing.
                        Me.CampoMediaPlayer.Close()
                        Me.CampoMediaPlayer = Nothing
                    End If

                    If Me.NombreCompletoFicheroFI Is Nothing Then
                        '... ok, nada que hacer 
                    Else
                        Me.NombreCompletoFicheroFI = Nothing
                    End If

                End If

                Me.campoSemaforoEstaReproduciendoSonido = False
                Me.campoSemaforoPausa = False

            End If
        End Sub

        ''' <summary>
        ''' Libera los recursos
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambies este código. Coloca el código de limpieza en True en el método => Dispose(disposing As Boolean)
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region

    End Class

End Namespace
