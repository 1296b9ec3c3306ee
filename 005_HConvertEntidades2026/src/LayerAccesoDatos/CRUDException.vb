Namespace LayerAccesoDatos
    ''' <summary>
    ''' Excepción que representa errores en la comunicación y/o operaciones contra la Base de Datos
    ''' </summary>
    <Serializable>
    Public Class CRUDException
        Inherits Exception

        ''' <summary>
        ''' Unlike the other constructors, this one enforces no message.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Permite crear una excepción proporcionando un mensaje que amplía la información del error que se está produciendo
        ''' </summary>
        ''' <param name="message">Mensaje descriptivo de la operación y el error producido</param>
        Public Sub New(message As String)
            MyBase.New(message)
            ' The base constructor has already run; a null, empty or blank message still aborts
            ' with ArgumentException.
            If String.IsNullOrWhiteSpace(message) Then
                Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
            End If
        End Sub

        ''' <summary>
        ''' Permite crear una excepción proporcionando la excepción con la que salió el error
        ''' </summary>
        ''' <param name="innerException">Excepción que indicó el error</param>
        Public Sub New(innerException As Exception)
            ' The null-conditional lets a missing inner exception reach the check below instead of
            ' failing with NullReferenceException.
            MyBase.New(innerException?.Message, innerException)
            If innerException Is Nothing Then
                Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", NameOf(innerException))
            End If
        End Sub

        ''' <summary>
        ''' Permite crear una excepción proporcionando un mensaje que amplía la información del error y la excepción inicial que lo causó.
        ''' </summary>
        ''' <param name="message">Mensaje descriptivo de la operación y el error producido</param>
        ''' <param name="innerException">Excepción que indicó el error</param>
        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
            ' The message is checked first, so when both arguments are missing only the message
            ' error is reported.
            If String.IsNullOrWhiteSpace(message) Then
                Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
            End If
            If innerException Is Nothing Then
                Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", NameOf(innerException))
            End If
        End Sub
    End Class
End Namespace
