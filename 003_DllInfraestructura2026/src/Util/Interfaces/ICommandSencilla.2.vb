Namespace Util.Interfaces
''' <summary>
''' Comando sencillo
''' </summary>
Public Interface ICommandSencilla
  ''' <summary>
  ''' Parameterless counterpart of ICommand. INombreFicheroGeneradorCqs2026 inherits it.
  ''' </summary>
  Function CanExecute() As Boolean
  Sub Execute()
End Interface
End Namespace
