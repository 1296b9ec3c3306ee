Namespace Util.Interfaces
''' <summary>
''' Menu de edicion
''' </summary>
Public Interface IMisUCMenuEdicion
#Disable Warning IDE1006 ' Estilos de nombres
  'Valores necesarios para el menu de edicion
  ''' <summary>
  '''Marcar Menu Inicio/Editar/Deshacer
  ''' </summary>
  Function ZMenuEdicionUndo() As Boolean
  ''' <summary>
  '''Marcar Menu Inicio/Editar/Rehacer
  ''' </summary>
  Function ZMenuEdicionRedo() As Boolean
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionCut()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionCopy()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionCopyAll()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionSelectAll()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionQuitarSeleccion()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionPaste()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionDelete()
  ''' <summary>
  ''' Acción EN firme
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZMenuEdicionBuscarEnGoogle()

#Enable Warning IDE1006 ' Estilos de nombres
End Interface
End Namespace
