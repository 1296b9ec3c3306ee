''' <summary>
''' Estado que UC_CopiaDeSeguridad guarda en el fichero ini y recupera de él.
''' </summary>
Public Class CopiaDeSeguridadMemento

    ''' <summary>Sección del ini (el nombre de la clase del control).</summary>
    Public Property ClaveMemento As String = String.Empty
    Public Property CheckBoxHacerCopiasDeSeguridad As Boolean
    Public Property DirectorioDondeSeHaceLaCopia As String = String.Empty

End Class
