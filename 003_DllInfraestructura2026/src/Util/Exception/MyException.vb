Namespace Util.Excepciones

    ''' <summary>
    ''' Tratar como base <see cref="System.Exception"/>
    ''' </summary>
    <Serializable>
    Public Class MyException
        Inherits System.Exception

        ''' <summary>
        ''' Written into every generated report as the handler description.
        ''' </summary>
        Private Const DESCRIPCION_TRABAJO_CLASE As String = "Clase Base que debe heredarse"

        Public Overrides Property HelpLink As String = "https://docs.microsoft.com/es-es/dotnet/api/system.exception"

        ''' <summary>
        ''' Set only by the constructors that take a message or the four-part details; the others
        ''' leave it empty.
        ''' </summary>
        Public ReadOnly Property TextoDelError As String = String.Empty


        ''' <summary>
        ''' Protected, so only derived classes can create one without details; the message is a
        ''' fixed text.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Error no previsto")
        End Sub

        ''' <summary>
        ''' Arguments are checked after the base constructor has run and TextoDelError has been set.
        ''' A blank message or a missing inner exception therefore ends in ArgumentException rather
        ''' than a constructed instance.
        ''' </summary>
        Protected Friend Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)
            Me._TextoDelError = message
            If String.IsNullOrWhiteSpace(message) Then
                Throw New ArgumentException("Falta un [Mensaje] describiendo el error", NameOf(message))
            End If
            If innerException Is Nothing Then
                Throw New ArgumentException("Falta el objeto [System.Exception] que contiene el error", innerException)
            End If

        End Sub

        ''' <summary>
        ''' The inner exception's Message becomes this one's message, so innerException must not be
        ''' Nothing or the call fails before the base constructor runs.
        ''' </summary>
        Protected Sub New(ByVal innerException As System.Exception)
            MyBase.New(innerException.Message, innerException)
        End Sub

        ''' <summary>
        ''' The only public constructor. Message and TextoDelError both receive the report from
        ''' GenerarMensaje, and HelpLink is set again to the same value as its initializer.
        ''' </summary>
        Public Sub New(ByVal paramSource As String, ByVal paramTargetSite As String, ByVal paramTextoDelError As String, ByVal paramExcepcion As System.Exception)
            MyBase.New(GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion), paramExcepcion)
            Me.HelpLink = "https://docs.microsoft.com/es-es/dotnet/api/system.exception"
            Me._TextoDelError = GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion)
        End Sub

        ''' <summary>
        ''' Produces a sectioned report: a header with local time, handler and location; then the
        ''' caller's Source, TargetSite and text, with a placeholder when any is blank; then the
        ''' type, Source, StackTrace, TargetSite and Message of the system exception when one is
        ''' given.
        ''' </summary>
        Private Shared Function GenerarMensaje(ByVal paramSource As String, ByVal paramTargetSite As String, ByVal paramTextoDelError As String, ByVal paramExcepcion As System.Exception) As String
            Dim res As String
            ' Left-aligns each label in a 20-character column; for example "Source" with value "X"
            ' renders as "Source" padded with fourteen spaces, then " : [X]".
            Dim FormatoMiTemplate As String = "{0,-20} : [{1}]"

            Using Miwriter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
                Miwriter.WriteLine("----")
                Miwriter.WriteLine("PROBLEMA - ERROR")
                Miwriter.WriteLine("----")
                Miwriter.WriteLine(FormatoMiTemplate, "Fecha local ", DateTime.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
                Miwriter.WriteLine(FormatoMiTemplate, "Manejador del error", DESCRIPCION_TRABAJO_CLASE)
                ' GetCurrentMethod is evaluated here, so this line always names the module holding
                ' MyException and the type MyException, not the code where the error happened.
                Miwriter.WriteLine(FormatoMiTemplate, "Situación", $"{Reflection.MethodBase.GetCurrentMethod().Module.Name} > {Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name} ")
                Miwriter.WriteLine("----")
                Miwriter.WriteLine(FormatoMiTemplate, "Error local", "Lugar donde se produce el error")
                If String.IsNullOrWhiteSpace(paramSource) Then
                    Miwriter.WriteLine(FormatoMiTemplate, "Source", "No esta declarado")
                Else
                    Miwriter.WriteLine(FormatoMiTemplate, "Source", paramSource)
                End If
                If String.IsNullOrWhiteSpace(paramTargetSite) Then
                    Miwriter.WriteLine(FormatoMiTemplate, "TargetSite", "No esta declarada")
                Else
                    Miwriter.WriteLine(FormatoMiTemplate, "TargetSite", paramTargetSite)
                End If
                ' The label depends on the branch: a blank text prints under "TextoDelError", a
                ' supplied one under "Message".
                If String.IsNullOrWhiteSpace(paramTextoDelError) Then
                    Miwriter.WriteLine(FormatoMiTemplate, "TextoDelError", "No esta declarado")
                Else
                    Miwriter.WriteLine(FormatoMiTemplate, "Message", paramTextoDelError)
                End If
                If paramExcepcion IsNot Nothing Then
                    Miwriter.WriteLine("---")
                    Miwriter.WriteLine(FormatoMiTemplate, "Error del sistema", "Descripción")
                    If paramExcepcion.GetType() Is Nothing Then
                        Miwriter.WriteLine(FormatoMiTemplate, "GetType", "No esta declarado")
                    Else
                        Miwriter.WriteLine(FormatoMiTemplate, "GetType", paramExcepcion.GetType().ToString())
                    End If
                    If paramExcepcion.Source IsNot Nothing Then
                        Miwriter.WriteLine(FormatoMiTemplate, "Source", paramExcepcion.Source.ToString())
                    End If
                    ' StackTrace is Nothing for an exception that was never thrown, so the line is
                    ' then omitted.
                    If paramExcepcion.StackTrace IsNot Nothing Then
                        Miwriter.WriteLine(FormatoMiTemplate, "StackTrace", paramExcepcion.StackTrace.ToString())
                    End If
                    If paramExcepcion.TargetSite IsNot Nothing Then
                        Miwriter.WriteLine(FormatoMiTemplate, "TargetSite", paramExcepcion.TargetSite.ToString())
                    End If
                    If String.IsNullOrWhiteSpace(paramExcepcion.Message) Then
                        Miwriter.WriteLine(FormatoMiTemplate, "Message", "No esta declarado")
                    Else
                        Miwriter.WriteLine(FormatoMiTemplate, "Message", paramExcepcion.Message)
                    End If
                End If
                Miwriter.WriteLine("---")
                Miwriter.WriteLine("/ Eof")
                Miwriter.Flush()
                res = Miwriter.ToString()
            End Using

            Return res
        End Function

    End Class

End Namespace
