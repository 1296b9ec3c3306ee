Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
'''     Clase base Para los distintos modelos de vista que se implementa en el proyecto.
''' </summary>
Public MustInherit Class ModeloVistaBase
    Inherits ImplementacionINotifyDataErrorInfo

    Private _disposedValue As Boolean

    ''' <summary>
    '''     Constructor.
    ''' </summary>
    Protected Sub New()

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Same one-time guard as in ModeloBase: repeated calls release nothing further.
        If Not _disposedValue Then
            _disposedValue = True
            ' Cambiar el estado de IDisposable a True y descartar los recursos de las clases derivadas
            MyBase.Dispose(True)
        End If
    End Sub
End Class

<Serializable>
Public Class ModeloVistaException
    Inherits Exception

    ''' <summary>
    ''' All constructors are protected, so only derived exception types can be created.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(message As String)
        MyBase.New(message)
        If String.IsNullOrWhiteSpace(message) Then
            ' A blank but non-null message is also rejected, yet reported as
            ' ArgumentNullException.
            Throw New ArgumentNullException(NameOf(message))
        End If
    End Sub

    Protected Sub New(innerException As Exception)
        ' With no message given, Message falls back to the default text Exception builds from
        ' the type name.
        MyBase.New(Nothing, innerException)
        If innerException Is Nothing Then
            Throw New ArgumentNullException(NameOf(innerException))
        End If
    End Sub

    Protected Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentNullException(NameOf(message))
        End If
        If innerException Is Nothing Then
            Throw New ArgumentNullException(NameOf(innerException))
        End If
    End Sub
End Class
