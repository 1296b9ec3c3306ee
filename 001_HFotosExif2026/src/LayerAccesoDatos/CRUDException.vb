Namespace LayerAccesoDatos
''' <summary>
''' Excepción de propósito general para la clase CRUDDataBase
''' </summary>
''' <remarks>
''' <ul>
''' <li>Tiene varios constructores</li>
''' <li>El constructor [Elemental] valida cuando se construye la "excepción"</li>
''' <li>Para construir la clase se necesita incluir el objeto [Error original] que ha provocado la excepción</li>
''' <li>El constructor se asegura de que el objeto, tiene un objeto de error</li>
''' </ul>
''' </remarks>
<Serializable>
    Public Class CRUDException : Inherits Exception

    ''' <summary>
    ''' Constructor visible sin un mensaje de Error
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor elemental, con validación de objeto
    ''' </summary>
    ''' <param name="message">Debe de existir un mensaje de error para evitar en Test</param>
    Public Sub New(ByVal message As String)
        ' The message is passed to the base first, then checked. A Nothing, empty or whitespace
        ' message makes the constructor throw ArgumentException instead of producing a
        ' CRUDException.
        MyBase.New(message)
        If String.IsNullOrWhiteSpace(message) Then
            ' Evitamos el no control de objetos y valores
            Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
        End If
    End Sub

    ''' <summary>
    ''' Constructor sin mensaje de Error para asegurar el valor de Exception
    ''' </summary>
    ''' <param name="innerException">Objeto de error que ha producido el fallo inicial</param>
    Public Sub New(ByVal innerException As Exception)
        ' The null-conditional operator yields Nothing instead of failing, so the base call
        ' completes and the check below can raise the ArgumentException.
        MyBase.New(innerException?.Message, innerException)
        ' A missing inner exception is refused, so every instance built this way carries its
        ' cause.
        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", NameOf(innerException))
        End If
    End Sub

    ''' <summary>
    ''' Constructor de todos los valores, con validación
    ''' </summary>
    ''' <param name="message">Debe de existir un mensaje de error para evitar en Test</param>
    ''' <param name="innerException">Objeto de error que ha producido el fallo inicial</param>
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        ' Both arguments go to the base first and are then checked in order. The message is
        ' checked first, so when both are missing, the message error is the one thrown.
        MyBase.New(message, innerException)
        If String.IsNullOrWhiteSpace(message) Then
            ' Evitamos el no control de objetos y valores
            Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
        End If
        ' Reached only with a valid message. A Nothing inner exception is then refused the same
        ' way as in the single-argument constructor.
        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", NameOf(innerException))
        End If
    End Sub
End Class
End Namespace
