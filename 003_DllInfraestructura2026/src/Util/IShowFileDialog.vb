Imports System.IO

Namespace Util
    Namespace IO

        ''' <summary>
        ''' Clase que implementa :
        ''' - Carga un fichero
        ''' - Lo guarda con un determinado nombre
        ''' </summary>
        Public Interface IShowFileDialog

            ''' <summary>
            ''' Each dialog answers with the chosen file as a FileInfo; the overloads taking
            ''' WpfFiltros limit which file types the dialog offers.
            ''' </summary>
            Function ShowOpenFileDialog() As FileInfo
            Function ShowOpenFileDialog(filtros As WpfFiltros) As FileInfo

            Function ShowSaveFileDialog() As FileInfo
            Function ShowSaveFileDialog(filtros As WpfFiltros) As FileInfo

        End Interface

    End Namespace
End Namespace
