Imports Dll_Infraestructura2026.Util.Interfaces
''' <summary>
''' <para>Clase base para todos los modelos de vista.</para>
''' <para>
''' DEBE implementar <see cref="INotifyDataErrorInfo"/> para habilitar
''' el Error Reporting de WPF sobre los controles enlazados en la vista.
''' Los controles deben declarar <c>ValidatesOnNotifyDataErrors=True</c>
''' en su binding para que la notificación de error llegue a la interfaz de usuario.
''' </para>
''' <para>Uso entre librerías:</para>
''' <code>
''' Public Class MiModeloVista
'''     Inherits ModeloVistaBase
''' End Class
''' </code>
''' </summary>
Public MustInherit Class ModeloVistaBase
    Inherits ImplementacionINotifyDataErrorInfo

#Region "Constructores y destructores"

    ''' <summary>
    ''' Protected and empty, so only derived view models construct it. All setup comes from the
    ''' ImplementacionINotifyDataErrorInfo constructor.
    ''' </summary>
    Protected Sub New()
    End Sub

#End Region

#Region "Dispose Pattern"

    ''' <summary>
    ''' Set on the first Dispose call, so the base cleanup runs once and later calls do nothing.
    ''' </summary>
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Always passes True to the base, whatever value of disposing was received. The flag is set
    ''' before that call, so a re-entrant Dispose returns at once.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            Me._disposedValue = True
            ' Llamar a la base para que limpie sus recursos
            MyBase.Dispose(True)
        End If
        ' NOTA: no se llama a GC.SuppressFinalize aquí porque ModeloVistaBase
        ' no define un Destructor (Finalizador) propio.
    End Sub


#End Region

End Class
