''' <summary>
''' Excepción específica del dominio de ModeloVista.
''' Encapsula errores que se producen en la capa de presentación/aplicación
''' de la librería H_ModeloVista.
''' </summary>
<Serializable>
Public Class ModeloVistaException
    Inherits Exception

    ''' <summary>
    ''' Every constructor is Protected, so only derived classes can create this exception.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' An empty or whitespace message is rejected with ArgumentNullException, thrown after the base
    ''' constructor has already run.
    ''' </summary>
    Protected Sub New(message As String)
        MyBase.New(message)
        If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentNullException("message")
    End Sub

    Protected Sub New(innerException As Exception)
        ' The message is passed as Nothing, so Exception.Message falls back to the framework's
        ' default text. A Nothing innerException is rejected.
        MyBase.New(Nothing, innerException)
        ArgumentNullException.ThrowIfNull(innerException, "innerException")
    End Sub

    Protected Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentNullException("message")
        ArgumentNullException.ThrowIfNull(innerException, "innerException")
    End Sub

End Class
