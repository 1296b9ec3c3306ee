''' <summary>
''' Ayuda de la lista de autores EXIF: la misma ventana que la ayuda de las palabras clave, con su
''' propio título y texto.
''' </summary>
Public Class WindowExifAutoresHelp
    Inherits WindowExifKeyWordsHelp

    Public Sub New()
        MyBase.New()
        Me.Title = "Ayuda - Autores EXIF"
        Me.TextBlockAyuda.Text = "Lista de los nombres de los autores (Author) que se guardan en los datos EXIF de las fotos. Añade, modifica o elimina autores de la lista y pulsa [Aceptar] para guardarlos o [Cancelar] para descartar los cambios."
    End Sub

End Class
