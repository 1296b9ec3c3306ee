Imports System.Net.NetworkInformation

Namespace Util.Net
    ''' <summary>
    ''' Comprueba si el equipo tiene una conexión de red disponible: alguna interfaz de red activa
    ''' que no sea loopback ni túnel (NetworkInterface.GetIsNetworkAvailable). No contacta con
    ''' ninguna dirección.
    ''' </summary>
    Public Class ConexionInternetCqs2023
        Implements IDisposable

        Protected Sub New()
            ResultadoOperacion = New ValidationResult2026(False, "Proceso [Execute] no ejecutado")
        End Sub

        Public Shared Function CreateNew() As ConexionInternetCqs2023
            Return New ConexionInternetCqs2023()
        End Function

        ''' <summary>
        ''' Resultado del último Execute; False hasta que se ejecute.
        ''' </summary>
        Public Property IsAvailable As Boolean

        Public Property ResultadoOperacion As ValidationResult2026

        Public Sub Execute()
            Try
                IsAvailable = NetworkInterface.GetIsNetworkAvailable()
                ResultadoOperacion = New ValidationResult2026(IsAvailable, If(IsAvailable, "Hay conexión de red", "Problema - No hay conexión de red"))
            Catch ex As NetworkInformationException
                IsAvailable = False
                ResultadoOperacion = New ValidationResult2026(False, ex.Message)
            End Try
        End Sub

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    ResultadoOperacion = Nothing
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
