Namespace Util.Ensamblado
    ''' <summary>
    ''' Da formato de texto a una versión: 1.2 (dos cifras), 1.2.3.4 (cuatro cifras) y 1_2_3_4 (para
    ''' nombres de ficheros y carpetas). Una parte que la versión no tiene se escribe como 0.
    ''' </summary>
    Public Class WrapperClaseVersionInfo
        Implements IDisposable

        Private campoVersion As Version

        Public Sub New(paramVersion As Version)
            ArgumentNullException.ThrowIfNull(paramVersion, NameOf(paramVersion))
            campoVersion = paramVersion
        End Sub

        Public Function ToStringVersionDosCifras() As String
            Return $"{campoVersion.Major}.{campoVersion.Minor}"
        End Function

        Public Function ToStringVersionCuatroCifras() As String
            Return $"{campoVersion.Major}.{campoVersion.Minor}.{Math.Max(campoVersion.Build, 0)}.{Math.Max(campoVersion.Revision, 0)}"
        End Function

        ''' <summary>
        ''' Las cuatro cifras separadas por [_], sin puntos que se confundan con la extensión.
        ''' </summary>
        Public Function ToStringVersionParaRutaFicherosCuatroCifras() As String
            Return ToStringVersionCuatroCifras().Replace("."c, "_"c)
        End Function

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    campoVersion = Nothing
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
