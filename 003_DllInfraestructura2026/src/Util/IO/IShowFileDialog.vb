' Contract for open and save file dialogs, optionally filtered by WpfFiltros, each returning the
' chosen FileInfo.
Imports System.IO

Namespace Util.IO
Public Interface IShowFileDialog

  Function ShowOpenFileDialog() As FileInfo
  Function ShowOpenFileDialog(filtros As WpfFiltros) As FileInfo

  Function ShowSaveFileDialog() As FileInfo

  Function ShowSaveFileDialog(filtros As WpfFiltros) As FileInfo

End Interface
End Namespace
