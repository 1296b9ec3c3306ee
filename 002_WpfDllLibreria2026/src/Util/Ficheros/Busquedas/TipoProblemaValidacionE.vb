Namespace Util.Ficheros.Busquedas

    ''' <summary>
    ''' Tipo de problema que los validadores de directorios y ficheros encuentran en una ruta.
    ''' None: la ruta es válida.
    ''' </summary>
    Public Enum TipoProblemaValidacionE
        None
        ArgumentException
        ArgumentNullException
        DirectoryEmpty
        DirectoryHidden
        DirectoryNotFoundException
        DirectoryReadOnly
        DirectorySystem
        Exception
        FileEmpty
        FileHidden
        FileNotFoundException
        FileReadOnly
        FileSystem
        IOException
        NotSupportedException
        PathTooLongException
        SecurityException
        UnauthorizedAccessException
    End Enum

End Namespace
