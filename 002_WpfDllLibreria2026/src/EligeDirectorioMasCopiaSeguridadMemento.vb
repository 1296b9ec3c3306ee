''' <summary>
''' Estado que UC_OpenFolder2024MasCopiaSeguridad guarda en el fichero ini y recupera de él: las
''' cuatro elecciones del usuario, la clave (sección) y la fecha en que se creó.
''' </summary>
Public Class EligeDirectorioMasCopiaSeguridadMemento

    Public Property ClaveMemento As String = String.Empty
    ''' <summary>Fecha y hora (ISO 8601) en que se creó el memento.</summary>
    Public Property FechaMemento As String = Date.Now.ToString("s", Globalization.CultureInfo.InvariantCulture)
    Public Property CheckBoxHacerCopiasDeSeguridad As Boolean
    Public Property CheckBoxHacerBusquedasRecursivas As Boolean
    Public Property DirectorioDondeSeHaceLaCopia As String = String.Empty
    Public Property DirectorioSeleccionado As String = String.Empty

End Class
