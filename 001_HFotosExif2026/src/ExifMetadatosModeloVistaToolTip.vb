Imports System.IO

''' <summary>
''' Clase que contiene cadenas assocciadas al objeto de datos [ExifMetadatosModeloVista] para ser publicadas como
''' cadena de información (tooltip) de los controles de la interfaz
''' </summary>
Public Class ExifMetadatosModeloVistaToolTip : Implements System.IDisposable

#Region "Constructores"

    ''' <summary>
    ''' Every tooltip text is Shared, so an instance carries nothing but its disposed flag.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Each call returns a new instance. No texts are cached.
    ''' </summary>
    Public Shared Function CreateNew() As ExifMetadatosModeloVistaToolTip
        Return New ExifMetadatosModeloVistaToolTip
    End Function

#End Region


#Region "Entrada y Salida"

    ''' <summary>
    ''' The getter rebuilds the text on every read. Because WriteLine is used throughout, every
    ''' line, including the last, ends with Environment.NewLine.
    ''' </summary>
    Public Shared ReadOnly Property RutaEntradaFITooltip As String
        Get
            ' The first line repeats the property name as a heading, and the lines after it
            ' explain the field.
            Using sw As New StringWriter()

                sw.WriteLine($"RutaEntradaFI")
                sw.WriteLine($"Ruta de la imagen de entrada (de donde se leen los metadatos de la imagen)")

                sw.Flush()
                ' Returning inside Using still disposes the writer, once ToString has produced the
                ' text.
                Return sw.ToString
            End Using

        End Get
    End Property

    ''' <summary>
    ''' Describes the output path, which ExifMetadatosModeloVista exposes read-only.
    ''' </summary>
    Public Shared ReadOnly Property RutaSalidaFITooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"RutaSalidaFI")
                sw.WriteLine($"Ruta de la imagen de salida (con los metadatos modificados)")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

#End Region


#Region "Ventana de diálogo1 (Datos Básicos: Title,Subject,Rating y Keywords)"

    ''' <summary>
    ''' Same layout as the other tooltips: heading, explanation, "Un ejemplo" marker, then the
    ''' example line.
    ''' </summary>
    Public Shared ReadOnly Property TitleTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Title]")
                sw.WriteLine($"Un titulo para la imagen, que describe su contenido de forma breve y concisa.")
                sw.WriteLine($"Un ejemplo")
                ' The example line is shown as text only. No code reads it as a value.
                sw.WriteLine($"Estación de ferrocarril de Villar Formoso - Portugal")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The explanation runs over two WriteLine calls, so the tooltip shows it on two lines.
    ''' </summary>
    Public Shared ReadOnly Property SubjectTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Subject]")
                sw.WriteLine($"Una descripción más detallada del contenido de la imagen,")
                sw.WriteLine($"que puede incluir información adicional sobre el contexto, el lugar, las personas, etc")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Viaje a Portugal primera semana de Abril")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The 1 to 5 scale is stated only in this text. The Rating setter in ExifMetadatosModeloVista
    ''' checks no range and turns non-numbers into 0.
    ''' </summary>
    Public Shared ReadOnly Property RatingTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Rating]")
                sw.WriteLine($"Una calificación o puntuación que se le asigna a la imagen, que puede ")
                sw.WriteLine($"utilizarse para indicar la calidad,la importancia, el valor sentimental, etc")
                sw.WriteLine($"Esta calificación puede ser representada por un número de estrellas,")
                sw.WriteLine($"en realidad es un valor numérico una escala de 1 a 5.")
                sw.WriteLine($"Un ejemplo")
                ' The leading space is part of the returned text.
                sw.WriteLine($" 5")


                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property


    ''' <summary>
    ''' The example separates keywords with semicolons. This class does not turn such typed text
    ''' into a collection.
    ''' </summary>
    Public Shared ReadOnly Property KeywordsTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Keywords]")
                sw.WriteLine($"Una colección de palabras clave o etiquetas que describen el contenido de la imagen,")
                sw.WriteLine($"que pueden ser utilizadas para facilitar la búsqueda y organización de las imágenes.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Lucas; Olga; Portugal; Estación")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

#End Region

#Region "Ventana de diálogo2 (Datos Adicionales: Author,DateTaken,CameraManufacturer y CameraModel"

    ''' <summary>
    ''' Comment sits in the region for dialog two, even though that region's name does not list it.
    ''' </summary>
    Public Shared ReadOnly Property CommentTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Comment]")
                sw.WriteLine($"Un comentario o anotación adicional sobre la imagen, que puede incluir , ")
                sw.WriteLine($"información personal, opiniones, recuerdos, etc. ")
                sw.WriteLine($"Este campo es opcional y puede ser utilizado para agregar un toque personal a la imagen.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Lucas posando en una bonita estación de Portugal")

                ' Flush and ToString follow the same steps as every other tooltip here.
                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property


    ''' <summary>
    ''' The example uses the form "name [mail]", with items separated by semicolons, the same form
    ''' as the sample authors in ResetPruebas.
    ''' </summary>
    Public Shared ReadOnly Property AuthorTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Author]")
                sw.WriteLine($"Una colección de autores o creadores de la imagen, que pueden ser utilizados")
                sw.WriteLine($"para reconocer y atribuir el trabajo a las personas responsables de la creación de la imagen. ")
                sw.WriteLine($"Cada autor puede incluir su nombre completo y su dirección de correo electrónico.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Lucas Ferrer Gil [lucas.ferrer@correo.example] ; Olga Ruiz Pardo [olga.ruiz@correo.example]")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The trailing spaces on the first lines are part of the returned text and are shown as they
    ''' are.
    ''' </summary>
    Public Shared ReadOnly Property DateTakenTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [DateTaken]")
                sw.WriteLine($"La fecha de toma de la fotografía, que indica el momento exacto en que se capturó la imagen.     ")
                sw.WriteLine($"Esta fecha se puede utilizar para organizar las imágenes cronológicamente,                       ")
                ' The ISO form described here matches the sample DateTaken in ResetPruebas. The
                ' DateTaken setter does not enforce it.
                sw.WriteLine($"para recordar momentos especiales, etc. El formato de esta fecha es ISO 8601 YYYY-MM-DDTHH:MM:SS.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"2024-01-01T12:00:00")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The text is fixed. It does not read the ApplicationName value actually stored.
    ''' </summary>
    Public Shared ReadOnly Property ApplicationNameTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [ApplicationName]")
                sw.WriteLine($"El nombre de la aplicación o software utilizado para")
                sw.WriteLine($"crear o modificar la imagen, que puede ser utilizado para identificar el ")
                sw.WriteLine($"origen de la imagen y para reconocer el trabajo de los desarrolladores de software.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Lucas Exif Ineitor")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    Public Shared ReadOnly Property CopyrightTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [Copyright]")
                sw.WriteLine($"Los derechos de autor o copyright de la imagen, que pueden ser utilizados")
                sw.WriteLine($"para proteger y respetar los derechos de los creadores de la imagen.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"@ 2010 Lucas Ferrer Gil")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property


    ''' <summary>
    ''' Pairs with CameraModelTooltip, and both use the same explanation pattern.
    ''' </summary>
    Public Shared ReadOnly Property CameraManufacturerTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [CameraManufacturer]")
                sw.WriteLine($"El fabricante de la cámara utilizada para capturar la imagen, ")
                sw.WriteLine($"que puede ser utilizado para identificar el equipo fotográfico ")
                sw.WriteLine($"utilizado y para reconocer el trabajo de los fabricantes de cámaras.")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"Canon")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The trailing spaces on the explanation lines are kept in the returned text.
    ''' </summary>
    Public Shared ReadOnly Property CameraModelTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [CameraModel]")
                sw.WriteLine($"El modelo de la cámara utilizada para capturar la imagen, que puede ")
                sw.WriteLine($"utilizarse para identificar el equipo fotográfico utilizado y ")
                sw.WriteLine($"para reconocer el trabajo de los fabricantes de cámaras.  ")
                sw.WriteLine($"Un ejemplo")
                sw.WriteLine($"EOS 5D Mark IV")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property

#End Region

#Region "Control TextoInformes"
    ''' <summary>
    ''' Describes the report box, which shows the text built by SetTextoInformesString in the view
    ''' models.
    ''' </summary>
    Public Shared ReadOnly Property TextoInformesTooltip As String
        Get
            Using sw As New StringWriter()

                sw.WriteLine($"Metadatos Exif [TextoInformes]")
                sw.WriteLine($"En este TextBox se muestran un informe de lo que va haciendo el programa")
                sw.WriteLine($"Y de los resultados del mismo")

                sw.Flush()
                Return sw.ToString
            End Using
        End Get
    End Property
#End Region

#Region "Implementación de la interface IDisposable"

    ''' <summary>
    ''' Starts False and is set only by Dispose(True). Apart from Dispose, only IsDisposed reads it.
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Devuelve si el objeto ya ha pasado por el estado [Disposing]
    ''' Anteriomente se llamaban IsDisposing()
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            ' The JsonIgnore attribute on the property keeps this flag out of serialized output.
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Override de la rutina [Dispose(Boolean)]
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Repeated calls are harmless, because after the first one the flag is already set and
        ' nothing runs. Dispose(False) leaves the flag False.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                Me.campoDisposedValue = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispose the current object instance
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal quienLLamaAlDispose As Boolean).
        Dispose(True)
        ' This follows the standard pattern: after explicit disposal, the garbage collector is
        ' told to skip finalization for this object.
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
