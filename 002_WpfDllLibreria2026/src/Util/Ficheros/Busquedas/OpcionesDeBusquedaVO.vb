Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Opciones de búsqueda que el usuario elige en la interfaz y que comparten el buscador de
    ''' directorios, el buscador de ficheros y sus validadores. Todas empiezan en False: por
    ''' defecto solo se aceptan directorios y ficheros que existen, no están vacíos, ni son ocultos,
    ''' ni ReadOnly, ni raíz de una unidad, y la búsqueda no entra en los subdirectorios.
    ''' </summary>
    Public Class OpcionesDeBusquedaVO
        Implements IDisposable

        ''' <summary>¿Se exploran también los subdirectorios del directorio inicial?</summary>
        Public Property PermitirBusquedasRecursivasEnSubdirectorios As Boolean

        Public Property PermitirDirectoriosOcultos As Boolean
        Public Property PermitirDirectoriosQueNoExistenEnDisco As Boolean
        Public Property PermitirDirectoriosRaizDeUnidades As Boolean
        Public Property PermitirDirectoriosReadOnly As Boolean
        Public Property PermitirDirectoriosVacios As Boolean

        Public Property PermitirFicherosOcultos As Boolean
        Public Property PermitirFicherosQueNoExistenEnDisco As Boolean
        Public Property PermitirFicherosReadOnly As Boolean
        Public Property PermitirFicherosVacios As Boolean

        ''' <summary>Solo guarda valores: no hay recursos que liberar.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
