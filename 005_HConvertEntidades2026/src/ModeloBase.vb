Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
'''     Clase para el resto de modelos de persistencia
''' </summary>
Public Class ModeloBase
    Inherits ImplementacionINotifyDataErrorInfo

    Private _disposedValue As Boolean

    ''' <summary>
    '''     Constructor por defecto
    ''' </summary>
    Protected Sub New()

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Setting the flag before releasing makes any later call do nothing, so base resources
        ' are released only once.
        If Not _disposedValue Then
            _disposedValue = True
            ' Cambiar el estado de IDisposable a True y descartar los recursos de las clases derivadas
            MyBase.Dispose(True)
        End If
    End Sub

End Class
