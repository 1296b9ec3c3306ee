Namespace Util.Interfaces
''' <summary>
''' Menu de ficheros
''' </summary>
Public Interface IMisUCMenuFichero
  ''' <summary>
  ''' Implemented by user controls that answer the File menu New, Print and Close actions.
  ''' </summary>
  Sub ZAccionMenuFicheroNew()
  Sub ZAccionMenuFicheroPrint()
  Sub ZAccionMenuFicheroClose()
End Interface
End Namespace
