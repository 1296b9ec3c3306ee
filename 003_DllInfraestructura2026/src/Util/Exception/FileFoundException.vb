Namespace Util.Excepciones

    ''' <summary>
    ''' Raised when a business rule requires a file to be absent but it is present. Every
    ''' constructor routes its inputs through MontarMensaje, so Message is always the full
    ''' multi-line report rather than the text passed in.
    ''' </summary>
    <Serializable()> _
    Public Class FileFoundException
        Inherits System.Exception

        ''' <summary>
        ''' The path given to the constructor, or an empty string when none was supplied. It is also
        ''' written into Message when it is not blank.
        ''' </summary>
        Public Property FullName As String

        Public Sub New()
            MyBase.New(MontarMensaje(String.Empty, String.Empty, Nothing))
            FullName = String.Empty
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(MontarMensaje(message, String.Empty, Nothing))
            FullName = String.Empty
        End Sub

        Public Sub New(ByVal message As String, ByVal fullName As String)
            MyBase.New(MontarMensaje(message, fullName, Nothing))
            Me.FullName = fullName
        End Sub


        ''' <summary>
        ''' The inner exception is both passed to the base for InnerException and summarised into
        ''' the message text.
        ''' </summary>
        Public Sub New(ByVal message As String, innerException As System.Exception)
            MyBase.New(MontarMensaje(message, String.Empty, innerException), innerException)
            FullName = String.Empty
        End Sub

        Public Sub New(ByVal message As String, ByVal fullName As String, innerException As System.Exception)
            MyBase.New(MontarMensaje(message, fullName, innerException), innerException)
            Me.FullName = fullName
        End Sub


        ''' <summary>
        ''' Builds the report line by line: a blank first line, a fixed header and rule sentence,
        ''' then the caller's message and file name only when they are not blank, then the type,
        ''' Source, TargetSite and Message of the inner exception when one exists, ending with
        ''' "/Eof". For example, message "x" with no name and no inner exception gives the blank
        ''' line, the two fixed lines, one message line and "/Eof".
        ''' </summary>
        Private Shared Function MontarMensaje(ByVal message As String, ByVal paramFullname As String, ByVal innerException As System.Exception) As String
            Dim cadena As String

            ' The writer uses the current culture, which governs how the format placeholders
            ' render their values.
            Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                sw.WriteLine("")

                sw.WriteLine(" [Error] [FileEncontradoException] / [FileFoundException]")
                sw.WriteLine(" La regla de negocio exige que el fichero NO exista en disco, y el problema es que SI existe en disco")
                If Not String.IsNullOrWhiteSpace(message) Then
                    sw.WriteLine(" El mensaje de error...[{0} ", message)
                End If
                If Not String.IsNullOrWhiteSpace(paramFullname) Then
                    sw.WriteLine(" el nombre del fichero.[{0} ", paramFullname)
                End If

                If innerException IsNot Nothing Then
                    sw.WriteLine("Hay una excepción interna")

                    If innerException.GetType() IsNot Nothing Then
                        sw.WriteLine("GetType:   [{0}]", innerException.GetType().ToString())
                    End If

                    If innerException.Source IsNot Nothing Then
                        sw.WriteLine("Source:    [{0}]", innerException.Source.ToString())
                    End If

                    If innerException.TargetSite IsNot Nothing Then
                        sw.WriteLine("TargetSite:[{0}]", innerException.TargetSite.ToString())
                    End If

                    If Not String.IsNullOrWhiteSpace(innerException.Message) Then
                        sw.WriteLine("Message:   [{0}]", innerException.Message)
                    End If
                End If
                sw.WriteLine("/Eof")

                sw.Flush()
                cadena = sw.ToString()
            End Using
            Return cadena
        End Function

    End Class

End Namespace
