''' <summary>
''' Both CanExecute and Execute throw NotImplementedException, and the Obsolete attribute points
''' callers to WpfLanzarLinkCqs.
''' </summary>
<Obsolete("Usar en su lugar la clase [WpfLanzarLinkCqs]]")>
Public Class WpfLanzarLink

  Public Function CanExecute() As Boolean
    Throw New NotImplementedException("La clase esta obsoleta y hay que cambiarla")
  End Function

  Public Sub Execute()
    Throw New NotImplementedException("La clase esta obsoleta y hay que cambiarla")
  End Sub

End Class
