Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Resultado de una validación (IsValid, ErrorContent) que además guarda el tipo de problema
    ''' encontrado, para que los buscadores puedan contar los rechazos por tipo.
    ''' </summary>
    Public Class ResultadoValidacionPersonalizada
        Inherits Dll_Infraestructura2026.ValidationResult2026

        ''' <summary>Tipo del problema; None cuando no se ha encontrado ninguno.</summary>
        Public ReadOnly Property TipoProblema As TipoProblemaValidacionE

        ''' <summary>Resultado inicial: no válido, sin contenido y sin tipo de problema.</summary>
        Public Sub New()
            MyBase.New()
            _TipoProblema = TipoProblemaValidacionE.None
        End Sub

        Public Sub New(ByVal paramIsValid As Boolean,
                       ByVal paramTipoProblema As TipoProblemaValidacionE,
                       ByVal paramErrorContent As String)
            MyBase.New(paramIsValid, paramErrorContent)
            _TipoProblema = paramTipoProblema
        End Sub

        Public Shared Shadows Function CreateNew() As ResultadoValidacionPersonalizada
            Return New ResultadoValidacionPersonalizada()
        End Function

    End Class

End Namespace
