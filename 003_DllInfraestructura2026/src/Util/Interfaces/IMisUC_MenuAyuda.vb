Namespace Util.Interfaces
''' <summary>
''' menu de ayuda
''' </summary>
Public Interface IMisUC_MenuAyuda
  ''' <summary>
  ''' Single entry point for the Help menu action.
  ''' </summary>
  Sub ZAccionMenuAyudaHelp()
End Interface
End Namespace
