Namespace Util.NomFic

  ''' <summary>
  ''' Nombre con el que 001 y UnFicheroFI_Test llaman a <see cref="UtilFichero"/>. Su
  ''' Equals(FileInfo, FileInfo) compartido compara las rutas completas sin distinguir mayúsculas.
  ''' </summary>
  Public Class UtilFicheroFI
    Inherits UtilFichero

    Protected Sub New()
      MyBase.New()
    End Sub

  End Class

End Namespace
