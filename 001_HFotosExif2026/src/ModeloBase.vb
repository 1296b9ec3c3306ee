Imports Dll_Infraestructura2026.Util.Interfaces

''' <summary>
''' Clase Modelo para todas las clases del modelo. Todas van a derivar de esta
''' </summary>
''' <remarks>
''' La clase hereda de <see cref="ImplementacionINotifyDataErrorInfo"/> que implementa el mecanismo 
''' de validación y validación asíncrona
''' </remarks>
Public Class ModeloBase : Inherits ImplementacionINotifyDataErrorInfo

#Region "--------------------------------------------------- [Constructores]"

    ''' <summary>
    ''' Constructor principal de la clase
    ''' </summary>
    Protected Sub New()
        ' Llamada al constructor de la clase base
        MyBase.New()

    End Sub


#End Region

#Region "--------------------------------------------------- [METODOS PUBLICOS]"


#Region "··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· ··· [Disposable]"

    ''' <summary>
    ''' Records that Dispose has already run at this level of the hierarchy.
    ''' </summary>
    Private _disposedValue As Boolean


    ''' <summary>
    ''' Libera los recursos del objeto una sola vez
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The guard makes the body run only once, however many times Dispose is called.
        If Not _disposedValue Then
            _disposedValue = True
            ' True is always passed upward, whatever the disposing argument was.
            MyBase.Dispose(True)
        End If
    End Sub
#End Region

#End Region


End Class
