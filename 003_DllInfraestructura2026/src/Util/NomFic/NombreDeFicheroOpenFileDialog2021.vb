Namespace Util.NomFic

  ''' <summary>
  ''' Pide al usuario, con el diálogo de Windows para abrir ficheros, el nombre de un fichero.
  ''' DefaultExtension (por ejemplo ".json") filtra la lista y se añade al nombre que no la lleva;
  ''' DefaultTituloVentanaFileDialog es el título del diálogo. Tras un ShowDialog que devuelve True,
  ''' NombreFicheroFileInfo es el fichero elegido.
  ''' </summary>
  Public Class NombreDeFicheroOpenFileDialog2021
    Implements IDisposable

    Public Property DefaultExtension As String = String.Empty
    Public Property DefaultTituloVentanaFileDialog As String = String.Empty
    Public Property NombreFicheroFileInfo As System.IO.FileInfo

    Public Function ShowDialog() As Boolean?
      Dim dialogo As Microsoft.Win32.FileDialog = CrearDialogo()
      dialogo.Title = DefaultTituloVentanaFileDialog
      dialogo.DefaultExt = DefaultExtension
      dialogo.AddExtension = True
      If Not String.IsNullOrWhiteSpace(DefaultExtension) Then
        Dim extension As String = DefaultExtension.TrimStart("."c)
        dialogo.Filter = String.Format("{0} (*.{0})|*.{0}|Todos los ficheros (*.*)|*.*", extension)
      End If
      Dim resultado As Boolean? = dialogo.ShowDialog()
      If resultado = True Then
        NombreFicheroFileInfo = New System.IO.FileInfo(dialogo.FileName)
      End If
      Return resultado
    End Function

    ''' <summary>
    ''' El diálogo de Windows que se muestra: el de abrir; <see cref="NombreDeFicheroSaveFileDialog2021"/> da el de grabar.
    ''' </summary>
    Protected Overridable Function CrearDialogo() As Microsoft.Win32.FileDialog
      Return New Microsoft.Win32.OpenFileDialog()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
      NombreFicheroFileInfo = Nothing
      GC.SuppressFinalize(Me)
    End Sub

  End Class

End Namespace
