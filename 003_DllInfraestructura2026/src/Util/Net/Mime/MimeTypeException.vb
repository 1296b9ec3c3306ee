Namespace Util.Net.Mime

    ''' <summary>
    ''' Error en la búsqueda de tipos Mime. TipoProblema indica qué comprobación ha fallado.
    ''' </summary>
    Public Class MimeTypeException
        Inherits Exception

        ''' <summary>
        ''' Clase de problema que ha disparado la excepción
        ''' </summary>
        Public Enum TipoProblemaE
            None
            ExtensionConValorNull
            ExtensionBuscadaNoExisteEnLaListaMime
            CadenaMimeBuscadaNull
            CadenaMimeBuscadaNoExisteEnLaListaMime
            ExcepcionNoControlada
        End Enum

        Public Sub New(paramMessage As String, paramInnerException As Exception, paramTipoProblema As TipoProblemaE)
            MyBase.New(paramMessage, paramInnerException)
            Me.TipoProblema = paramTipoProblema
        End Sub

        Public ReadOnly Property TipoProblema As TipoProblemaE

    End Class
End Namespace
