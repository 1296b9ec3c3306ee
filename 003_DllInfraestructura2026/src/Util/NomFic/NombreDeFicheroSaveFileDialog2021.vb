Namespace Util.NomFic

  ''' <summary>
  ''' Pide al usuario, con el diálogo de Windows para grabar ficheros, el nombre de un fichero. Los
  ''' miembros son los de <see cref="NombreDeFicheroOpenFileDialog2021"/>; sólo cambia el diálogo.
  ''' </summary>
  Public Class NombreDeFicheroSaveFileDialog2021
    Inherits NombreDeFicheroOpenFileDialog2021

    Protected Overrides Function CrearDialogo() As Microsoft.Win32.FileDialog
      Return New Microsoft.Win32.SaveFileDialog()
    End Function

  End Class

End Namespace
