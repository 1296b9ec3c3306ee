Imports System.Diagnostics

Namespace Util.Lanzar
    ''' <summary>
    ''' Abre una URL o un fichero con el programa que el sistema tenga asociado (el navegador por
    ''' defecto para una página web), mediante Process.Start con UseShellExecute.
    ''' </summary>
    Public Class LanzarLinkProcessStartCqs
        Implements Util.Interfaces.ICommandSencilla
        Implements IDisposable

        Private campoUrl As String

        Public Sub New(paramUrl As String)
            campoUrl = paramUrl
        End Sub

        ''' <summary>
        ''' Hay algo que lanzar: la URL o el fichero no es NULL, Empty ni WhiteSpace.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements Util.Interfaces.ICommandSencilla.CanExecute
            Return Not String.IsNullOrWhiteSpace(campoUrl)
        End Function

        ''' <summary>
        ''' Lanza la URL o el fichero. Sin valor dispara InvalidOperationException; los errores del
        ''' sistema (ningún programa asociado, fichero que no existe) llegan al llamador.
        ''' </summary>
        Public Sub Execute() Implements Util.Interfaces.ICommandSencilla.Execute
            If Not CanExecute() Then
                Throw New InvalidOperationException("La URL o el fichero que se quiere lanzar tiene un valor NULL, Empty o WhiteSpace")
            End If
            ' Process.Start devuelve Nothing cuando el sistema reutiliza un proceso ya abierto.
            Using proceso As Process = Process.Start(New ProcessStartInfo(campoUrl) With {.UseShellExecute = True})
            End Using
        End Sub

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    campoUrl = Nothing
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
