Imports System.IO
Imports Dll_Infraestructura2026.Util.Log
Imports System.Reflection
Imports System.Globalization
Imports System.Text.Json.Serialization
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Media.Imaging
Imports Dll_Infraestructura2026.Util.Interfaces


Namespace Util.Exif


''' <summary>
''' Clase que representa los metadatos EXIF de una imagen.
''' </summary>
''' <remarks>
''' Esta clase permite cargar, modificar y guardar los metadatos EXIF de una imagen en formato JPEG.
''' </remarks>
Public Class ExifMetadatosModelo
    Inherits ImplementacionINotifyDataErrorInfo
    Implements IDisposable


#Region "Propiedades que necesitan control y notificación"

    ''' <summary>
    ''' Campo que almacena el nombre del archivo de entrada.
    ''' </summary>
    Public Property RutaEntradaFI() As FileInfo

    ''' <summary>
    ''' Campo que almacena el nombre del archivo de salida.
    ''' </summary>
    Public Property RutaSalidaFI() As FileInfo

#Region "Propiedades que necesitan control de modificaciones"

    ''' <summary>
    ''' Campo que almacena el título de la imagen.
    ''' </summary>
    Private campoTitle As String

    ''' <summary>
    ''' Raised only by the Title setter when the stored value really changes, and cleared again by
    ''' Reset and by LoadMetadatosExif. SaveMetadatosExif copies Title into the metadata clone only
    ''' while this flag is true, so a value that was loaded and never edited is never written back.
    ''' </summary>
    Private semaforoModificacionTitle As Boolean

    Public Property Title As String
        Get
            Return campoTitle
        End Get
        Set(value As String)

            ' Nothing, empty and whitespace-only input all become String.Empty. After the first
            ' assignment campoTitle is therefore never Nothing, and setting "   " on a title that
            ' is already "" changes nothing and raises no notification.
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(Me.campoTitle, value, StringComparison.Ordinal) Then

                ' This line is reached only when the new text differs under an ordinal
                ' comparison, so changing "sunset" to "Sunset" raises the flag and
                ' SaveMetadatosExif writes that edit.
                Me.campoTitle = value

                ' The flag is raised before PropertyChanged fires, so a handler that calls
                ' IsHayModificacionesDeLosMetaDatos from the notification already sees the edit.
                Me.semaforoModificacionTitle = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.Title))

            End If

        End Set

    End Property

    ''' <summary>
    ''' Campo que almacena el subject de la imagen.
    ''' </summary>
    Private campoSubject As String

    ''' <summary>
    ''' Subject follows the same rules as Title: blank input maps to "", changes that differ only in
    ''' letter case count, and the flag is cleared by Reset and after a load.
    ''' </summary>
    Private semaforoModificacionSubject As Boolean

    Public Property Subject As String
        Get
            Return campoSubject
        End Get
        Set(value As String)

            ' Normalizing before comparing means Nothing and "" are treated as the same subject,
            ' so clearing an already empty subject does not mark it as modified.
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(Me.campoSubject, value, StringComparison.Ordinal) Then

                Me.campoSubject = value

                Me.semaforoModificacionSubject = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.Subject))

            End If

        End Set

    End Property

    ''' <summary>
    ''' Campo que almacena el rating de la imagen.
    ''' </summary>
    Private campoRating As Integer = 0

    ''' <summary>
    ''' Marks an edited rating. It is cleared by Reset and LoadMetadatosExif, and SaveMetadatosExif
    ''' checks it before writing the rating into the metadata clone.
    ''' </summary>
    Private semaforoModificacionRating As Boolean

    Public Property Rating As Integer
        Get
            Return Me.campoRating
        End Get
        Set(value As Integer)
            ' The value is clamped to the range 0 to 5 before comparing. Setting 7 stores 5 and
            ' setting -3 stores 0. If the clamped value equals the current one, for example 9
            ' while the rating is already 5, no flag is raised and no notification is sent.
            If value < 0 Then value = 0
            If value > 5 Then value = 5
            ' The comparison is between two Integer values, so only a different number counts as a
            ' change.
            If Not Equals(Me.campoRating, value) Then

                Me.campoRating = value

                Me.semaforoModificacionRating = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                OnPropertyChanged(NameOf(Rating))

            End If

        End Set

    End Property


    ''' <summary>
    ''' Campo que almacena las palabras clave (keywords) de la imagen.
    ''' </summary>
    Private campoKeywords As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New List(Of String)())

    ''' <summary>
    ''' Marks that a collection different from the current one was assigned. Only the setter raises
    ''' it; ToInforme prints it and SaveMetadatosExif uses it to decide whether to replace the
    ''' keywords in the clone.
    ''' </summary>
    Private semaforoModificacionKeywords As Boolean

    Public Property Keywords() As ReadOnlyCollection(Of String)
        Get
            Return Me.campoKeywords
        End Get
        Set(value As ReadOnlyCollection(Of String))
            ' A Nothing assignment becomes a new empty collection, so the getter returns a
            ' non-null collection until Dispose clears the field.
            If value Is Nothing Then value = New ReadOnlyCollection(Of String)(New List(Of String))
            ' Equality is decided by ReadOnlyCollection_Util.Equals. When they differ, the
            ' assigned instance itself is stored by the next line.
            If Not ReadOnlyCollection_Util.Equals(Me.campoKeywords, value) Then

                Me.campoKeywords = value

                Me.semaforoModificacionKeywords = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Keywords))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Campo que almacena el comentario de la imagen.
    ''' </summary>
    Private campoComment As String

    ''' <summary>
    ''' Comment uses the same blank-to-empty and case-sensitive change rules as Title, with its
    ''' own flag read by SaveMetadatosExif.
    ''' </summary>
    Private semaforoModificacionComment As Boolean

    Public Property Comment() As String
        Get
            Return campoComment
        End Get
        Set(value As String)

            ' Whitespace-only comments are stored as "" and compare equal to an empty comment.
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(campoComment, value, StringComparison.Ordinal) Then

                Me.campoComment = value

                Me.semaforoModificacionComment = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.Comment))

            End If

        End Set
    End Property

    ''' <summary>
    ''' Campo que almacena el autor de la imagen.
    ''' </summary>
    Private campoAuthor As ReadOnlyCollection(Of String) = New ReadOnlyCollection(Of String)(New List(Of String)())

    ''' <summary>
    ''' Set only when a non-null collection that differs from the current one is assigned.
    ''' </summary>
    Private semaforoModificacionAuthor As Boolean

    Public Property Author() As ReadOnlyCollection(Of String)
        Get
            Return Me.campoAuthor
        End Get
        Set(value As ReadOnlyCollection(Of String))
            ' Unlike Keywords, a Nothing assignment is ignored here. The current collection and
            ' its flag stay as they are, and no notification is raised.
            If value IsNot Nothing Then
                If Not ReadOnlyCollection_Util.Equals(Me.campoAuthor, value) Then

                    Me.campoAuthor = value

                    Me.semaforoModificacionAuthor = True

                    'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                    Me.OnPropertyChanged(NameOf(Me.Author))

                End If

            End If

        End Set
    End Property

    ''' <summary>
    ''' Campo que almacena la fecha en que se tomó la imagen.
    ''' </summary>
    Public ReadOnly DATE_NULL As DateTime = DateTime.MinValue

    ''' <summary>
    ''' The date is held as text in the same string form that BitmapMetadata.DateTaken uses. No
    ''' parsing or date validation happens in this class.
    ''' </summary>
    Private campoDateTaken As String

    Private semaforoModificacionDateTaken As Boolean

    Public Property DateTaken As String
        Get
            Return campoDateTaken
        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then
                ' Blank input is replaced by the sentinel text "0001-01-01T00:00:00", not by "".
                ' ToInforme will therefore show that value as a real date rather than reporting a
                ' Null.
                value = DATE_NULL.ToString("s")
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(Me.campoDateTaken, value, StringComparison.CurrentCultureIgnoreCase) Then

                ' The compared text is stored as given, with no normalization of date format.
                Me.campoDateTaken = value

                Me.semaforoModificacionDateTaken = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.DateTaken))

            End If

        End Set

    End Property

    ''' <summary>
    ''' Campo que almacena el nombre de la aplicación utilizada para tomar la imagen.
    ''' </summary>
    Private campoApplicationName As String

    ''' <summary>
    ''' ApplicationName follows the same rules as Title: blank maps to "", and an edit that only
    ''' changes letter case is recorded.
    ''' </summary>
    Private semaforoModificacionApplicationName As Boolean

    Public Property ApplicationName As String
        Get
            Return campoApplicationName
        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(campoApplicationName, value, StringComparison.Ordinal) Then

                Me.campoApplicationName = value

                Me.semaforoModificacionApplicationName = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.ApplicationName))

            End If

        End Set

    End Property

    ''' <summary>
    ''' Campo que almacena la información de derechos de autor de la imagen.
    ''' </summary>
    Private campoCopyright As String

    Private semaforoModificacionCopyright As Boolean

    Public Property Copyright As String
        Get
            Return campoCopyright
        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(campoCopyright, value, StringComparison.Ordinal) Then

                Me.campoCopyright = value

                Me.semaforoModificacionCopyright = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.Copyright))

            End If

        End Set

    End Property

    ''' <summary>
    ''' Campo que almacena el nombre del fabricante de la cámara utilizada para tomar la imagen.
    ''' </summary>
    Private campoCameraManufacturer As String

    ''' <summary>
    ''' CameraManufacturer uses the same setter rules. Only an edited value, with its flag raised,
    ''' is copied into the metadata clone on save.
    ''' </summary>
    Private semaforoModificacionCameraManufacturer As Boolean

    Public Property CameraManufacturer As String
        Get
            Return campoCameraManufacturer
        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(campoCameraManufacturer, value, StringComparison.Ordinal) Then

                Me.campoCameraManufacturer = value

                Me.semaforoModificacionCameraManufacturer = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.CameraManufacturer))

            End If

        End Set

    End Property


    ''' <summary>
    ''' Campo que almacena el modelo de la cámara utilizada para tomar la imagen.
    ''' </summary>
    Private campoCameraModel As String

    ''' <summary>
    ''' CameraModel uses the same setter rules and has its own independent modification flag.
    ''' </summary>
    Private semaforoModificacionCameraModel As Boolean

    Public Property CameraModel As String
        Get
            Return campoCameraModel
        End Get
        Set(value As String)

            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            'Asigmaciones simples, se modifica el campo que respalda la propiedad
            If Not String.Equals(campoCameraModel, value, StringComparison.Ordinal) Then

                Me.campoCameraModel = value

                Me.semaforoModificacionCameraModel = True

                'Notifica al cliente del modelo que se está cambiando el valor de la propiedad
                Me.OnPropertyChanged(NameOf(Me.CameraModel))

            End If

        End Set

    End Property

#End Region

#End Region

#Region "Constructor y [Reset]"

    ''' <summary>
    ''' Constructor que inicializa una nueva instancia de la clase <see cref="ExifMetadatosModelo"/>.
    ''' </summary>
    Public Sub New()

        'Establece los valores predeterminados
        Me.Reset()

    End Sub


    ''' <summary>
    ''' The parameterless constructor runs Reset, so the new instance starts with empty values,
    ''' every flag off, no decoder state, and a result marked as not yet validated.
    ''' </summary>
    Public Shared Function CreateNew() As ExifMetadatosModelo
        Dim paramNew As New ExifMetadatosModelo

        Return paramNew

    End Function

    ''' <summary>
    ''' Reset returns the object to its freshly constructed state. Each assignment goes through its
    ''' setter, which may raise the flag and PropertyChanged, so each flag is explicitly cleared
    ''' right after the assignment. The order matters: clearing first would let the setter raise the
    ''' flag again.
    ''' </summary>
    Public Sub Reset()

        ' Both paths are cleared. LoadMetadatosExif and SaveMetadatosExif need them set again
        ' before they are used.
        Me.RutaEntradaFI = Nothing
        Me.RutaSalidaFI = Nothing

        Me.Title = String.Empty
        Me.semaforoModificacionTitle = False

        Me.Subject = String.Empty
        Me.semaforoModificacionSubject = False

        ' When the rating is already 0 this assignment changes nothing, but the flag is still
        ' cleared on the next line in case an earlier edit left it raised.
        Me.Rating = 0
        Me.semaforoModificacionRating = False

        ' A fresh empty collection is assigned. Whether this counts as a change depends on
        ' ReadOnlyCollection_Util.Equals, and the flag is cleared either way.
        Me.Keywords = New ReadOnlyCollection(Of String)(New List(Of String))
        Me.semaforoModificacionKeywords = False

        Me.Comment = String.Empty
        Me.semaforoModificacionComment = False

        Me.Author = New ReadOnlyCollection(Of String)(New List(Of String))
        Me.semaforoModificacionAuthor = False

        ' Uses the same sentinel text that the DateTaken setter produces for blank input.
        Me.DateTaken = DATE_NULL.ToString("s")
        Me.semaforoModificacionDateTaken = False

        Me.ApplicationName = String.Empty
        Me.semaforoModificacionApplicationName = False

        Me.Copyright = String.Empty
        Me.semaforoModificacionCopyright = False

        Me.CameraManufacturer = String.Empty
        Me.semaforoModificacionCameraManufacturer = False

        Me.CameraModel = String.Empty
        Me.semaforoModificacionCameraModel = False

        ' Dropping the decoder, frame and metadata clone means SaveMetadatosExif has no image to
        ' encode until LoadMetadatosExif runs again.
        Me.decoderLectura = Nothing
        Me.frameLectura = Nothing
        Me.metadataLectura = Nothing

        Dim paramValorProposito As ValidationResult2026
        Dim paramMensaje As String

        paramMensaje = $"Identificación [{MethodBase.GetCurrentMethod().DeclaringType.Name}]. Proceso [Validate] no ejecutado"
        paramValorProposito = New ValidationResult2026(False, paramMensaje)

        ' SetResultadoValidacion always marks validation as executed. The following assignment
        ' therefore turns that mark off again, so the next IsValid query runs the rules instead of
        ' returning this placeholder "not executed" result.
        Me.SetResultadoValidacion = paramValorProposito

        'Bandera de ejecución, ha sido ejecuatdo el proceso de validación de datos
        Me.SemaforoResultadoValidacionEjecutado = False

    End Sub

    ''' <summary>
    ''' Returns a new default instance, the same as CreateNew and the constructor.
    ''' </summary>
    Public Shared Function Empty() As ExifMetadatosModelo

        Return ExifMetadatosModelo.CreateNew()

    End Function

#End Region

#Region "[Informe]"

    ''' <summary>
    ''' Builds a multi-line text report of paths, values, flags and decoder state. It reads the
    ''' backing fields directly, so no setter, flag or notification is triggered. On any exception
    ''' it returns an error text instead of throwing, so callers always receive a string.
    ''' </summary>
    Public Function ToInforme() As String
        Dim paramRet As String = String.Empty

        Try


            Using paramWrite As New StringWriter(CultureInfo.CurrentCulture)

                Dim paramSpace As Integer

                ' Width shared by the dot padding and the alignment in the format string, so the
                ' labels line up in one column.
                paramSpace = 45

                Dim paramFormato As String

                ' With a width of 45 the format becomes " - {0,-45} : [{1}]". For example, "Exif
                ' [Titulo] " is filled with dots up to 45 characters, and the value follows as " :
                ' [Atardecer]".
                paramFormato = " - {0,-" & paramSpace.ToString & "} : [{1}]"

                paramWrite.WriteLine($"----")
                paramWrite.WriteLine($"Clase [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                paramWrite.WriteLine($"Fecha local de este informe   [{DateTime.Now.ToString("F")}]")

                paramWrite.WriteLine($"Esta FUNCION [{MethodBase.GetCurrentMethod().Name}]")
                paramWrite.WriteLine($"Descripción")
                paramWrite.WriteLine($"La clase lee los datos EXIF de una imagen")
                paramWrite.WriteLine($"y los guarda en las propiedades miembro")
                paramWrite.WriteLine($"Se permite su modificación y la grabación de la imagen con los datos EXIF modificados")
                paramWrite.WriteLine($"----")

                paramWrite.WriteLine($"----")

                paramWrite.WriteLine("Datos de esta clase")
                paramWrite.WriteLine("------------------------------------")

                '-----------
                If Me.RutaEntradaFI Is Nothing Then
                    ' A missing input path is reported as text instead of dereferencing FullName
                    ' on Nothing.
                    paramWrite.WriteLine(paramFormato, "Ruta de la [Foto Original] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Ruta de la [Foto Original] ".PadRight(paramSpace, "."c), Me.RutaEntradaFI.FullName)
                End If

                '-----------
                If Me.RutaSalidaFI Is Nothing Then
                    paramWrite.WriteLine(paramFormato, "Ruta de la [Foto Modificada] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Ruta de la [Foto Modificada] ".PadRight(paramSpace, "."c), Me.RutaSalidaFI.FullName)
                End If

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoTitle) Then
                    paramWrite.WriteLine(paramFormato, "Exif [Titulo] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [Titulo] ".PadRight(paramSpace, "."c), Me.campoTitle)
                End If
                ' The Boolean flag is formatted by WriteLine as True or False.
                paramWrite.WriteLine(paramFormato, "Exif [Titulo] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionTitle)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoSubject) Then
                    paramWrite.WriteLine(paramFormato, "Exif [Subject] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [Subject] ".PadRight(paramSpace, "."c), Me.campoSubject)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [Subject] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionSubject)

                '-----------
                If Me.campoRating = 0 Then
                    ' A rating of 0 is reported as Null because 0 is both the default value and
                    ' the clamp floor, so the report cannot tell "unrated" apart from "not
                    ' loaded".
                    paramWrite.WriteLine(paramFormato, "Exif [Rating] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [Rating] ".PadRight(paramSpace, "."c), Me.campoRating)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [Rating] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionRating)

                '-----------
                If Me.campoKeywords Is Nothing Then
                    ' The field is Nothing only after Dispose, since both the field initializer
                    ' and the setter replace Nothing with an empty collection.
                    paramWrite.WriteLine(paramFormato, "Exif [Keywords] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    If campoKeywords.Count = 0 Then
                        paramWrite.WriteLine(paramFormato, "Exif [Keywords] ".PadRight(paramSpace, "."c), "La colección esta vacía")
                    Else
                        paramWrite.WriteLine(paramFormato, "Exif [Keywords] ".PadRight(paramSpace, "."c), "Lista de palabras de la colección")
                        ' Each keyword goes on its own line under the header, outside the aligned
                        ' two-column format.
                        For Each ss As String In Me.campoKeywords
                            paramWrite.WriteLine($" -- {ss}")
                        Next

                    End If

                End If
                paramWrite.WriteLine(paramFormato, "Exif [Keywords] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionKeywords)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoComment) Then
                    paramWrite.WriteLine(paramFormato, "Exif [Comment] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [Comment] ".PadRight(paramSpace, "."c), Me.campoComment)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [Comment] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionComment)

                '-----------
                If Me.campoAuthor Is Nothing Then
                    paramWrite.WriteLine(paramFormato, "Exif [Author] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    If Me.campoAuthor.Count = 0 Then
                        paramWrite.WriteLine(paramFormato, "Exif [Author] ".PadRight(paramSpace, "."c), "La colección esta vacía")
                    Else
                        paramWrite.WriteLine(paramFormato, "Exif [Author] ".PadRight(paramSpace, "."c), "Lista de palabras de la colección")
                        ' Authors are listed the same way as keywords, one per line below the
                        ' header.
                        For Each ss As String In Me.campoAuthor
                            paramWrite.WriteLine($" -- {ss}")
                        Next

                    End If

                End If
                paramWrite.WriteLine(paramFormato, "Exif [Author] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionAuthor)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoDateTaken) Then
                    ' DateTaken is normally the sentinel text rather than blank, so this branch
                    ' only shows after Dispose or before the first assignment.
                    paramWrite.WriteLine(paramFormato, "Exif [DateTaken] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [DateTaken] ".PadRight(paramSpace, "."c), Me.campoDateTaken)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [DateTaken] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionDateTaken)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoApplicationName) Then
                    paramWrite.WriteLine(paramFormato, "Exif [ApplicationName] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [ApplicationName] ".PadRight(paramSpace, "."c), Me.campoApplicationName)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [ApplicationName] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionApplicationName)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoCopyright) Then
                    paramWrite.WriteLine(paramFormato, "Exif [Copyright] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [Copyright] ".PadRight(paramSpace, "."c), Me.campoCopyright)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [Copyright] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionCopyright)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoCameraManufacturer) Then
                    paramWrite.WriteLine(paramFormato, "Exif [CameraManufacturer] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [CameraManufacturer] ".PadRight(paramSpace, "."c), Me.campoCameraManufacturer)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [CameraManufacturer] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionCameraManufacturer)

                '-----------
                If String.IsNullOrWhiteSpace(Me.campoCameraModel) Then
                    paramWrite.WriteLine(paramFormato, "Exif [CameraModel] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Exif [CameraModel] ".PadRight(paramSpace, "."c), Me.campoCameraModel)
                End If
                paramWrite.WriteLine(paramFormato, "Exif [CameraModel] ¿Modificado? ".PadRight(paramSpace, "."c), Me.semaforoModificacionCameraModel)

                ' Only whether the decoder exists is reported, not its contents. A value here
                ' means LoadMetadatosExif succeeded and no Reset or Dispose has happened since.
                If Me.decoderLectura Is Nothing Then
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapDecoder] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapDecoder] ".PadRight(paramSpace, "."c), "Esta instanciado y con un valor OK")
                End If

                '-----------
                If Me.frameLectura Is Nothing Then
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapFrame] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapFrame] ".PadRight(paramSpace, "."c), "Esta instanciado y con un valor OK")
                End If

                '-----------
                If Me.metadataLectura Is Nothing Then
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapMetadata] ".PadRight(paramSpace, "."c), "Tiene un valor Null")
                Else
                    paramWrite.WriteLine(paramFormato, "Campo privado [BitmapMetadata] ".PadRight(paramSpace, "."c), "Esta instanciado y con un valor OK")
                End If

                ' The writer is flushed before its text is taken so that the returned string holds
                ' every line.
                paramWrite.Flush()
                paramRet = paramWrite.ToString

            End Using

        Catch ex As Exception

            ' A fresh writer is used, so the partial report is discarded and only the error
            ' description is returned.
            Using paramWrite As New StringWriter(CultureInfo.CurrentCulture)

                paramWrite.WriteLine($"----")
                paramWrite.WriteLine($"Clase [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")

                paramWrite.WriteLine($"Se ha producido un error al hacer el informe con los valores de la clase")

                If ex Is Nothing Then
                    paramWrite.WriteLine($"Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        paramWrite.WriteLine($"Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        paramWrite.WriteLine($"GetType: [{ex.GetType.ToString}]")
                    End If

                    paramWrite.WriteLine($"Message: [{ex.Message}]")

                End If

                paramWrite.WriteLine($"/ Eof")

                paramWrite.Flush()

                paramRet = paramWrite.ToString()

            End Using

            ' The same text is written both to the infrastructure error log and to the application
            ' log below.
            Dll_Infraestructura2026.Util.Log.LogErrorEnInfraestructura2024.WriteError(paramRet)

            Dim paramObjetoDatosLlamante As MethodBase

            paramObjetoDatosLlamante = MethodBase.GetCurrentMethod()

            If (Not paramObjetoDatosLlamante Is Nothing) Then

                ' The application log is created for the module name and disposed immediately
                ' after one entry is written.
                Using paramLogEntradaSalida As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    paramLogEntradaSalida.WriteEntryError(paramRet)
                End Using

            End If

        End Try

        ' The caller receives either the full report or the error text, never an exception.
        Return paramRet

    End Function

#End Region

#Region "[Cargar] los datos a la clase desde el fichero JPEG de entrada"

    ''' <summary>
    ''' These three fields are shared by load and save. LoadMetadatosExif fills them;
    ''' SaveMetadatosExif encodes frameLectura with metadataLectura, which is the editable clone
    ''' that receives the changed values. Reset and Dispose set all three to Nothing.
    ''' </summary>
    Protected Friend decoderLectura As BitmapDecoder
    Protected Friend frameLectura As BitmapFrame
    Protected Friend metadataLectura As BitmapMetadata

    ''' <summary>
    ''' Carga los metadatos EXIF de la imagen de entrada.
    ''' </summary>
    ''' <remarks>
    ''' Este método lee los metadatos EXIF de la imagen JPEG especificada en <see cref="RutaEntradaFI"/>.
    ''' </remarks>
    Public Sub LoadMetadatosExif()

        ' The image of an earlier load is dropped first, so a failed load leaves nothing that
        ' SaveMetadatosExif could write under the new file's name.
        Me.decoderLectura = Nothing
        Me.frameLectura = Nothing
        Me.metadataLectura = Nothing

        ' Precondition failures store a failed result before throwing, so a caller that catches
        ' the exception can still read ResultadoValidacion.
        If Me.RutaEntradaFI Is Nothing Then
            Me.SetResultadoValidacion = New ValidationResult2026(False, "La ruta de entrada no puede estar vacía.")
            'Paso [Cargar] Crítico - Detener el Proceso
            Throw New ArgumentException("La ruta de entrada no puede estar vacía.")
        End If

        ' FileInfo.Exists is checked, so a path that points to a missing file is rejected before
        ' any stream is opened.
        If Not Me.RutaEntradaFI.Exists Then
            Me.SetResultadoValidacion = New ValidationResult2026(False, "La ruta de entrada debe existir en disco.")
            'Paso [Cargar] Crítico - Detener el Proceso
            Throw New ArgumentException("La ruta de entrada debe existir en disco.")
        End If

        '----------------------------------------------
        'Paso crítico de [Carga]
        '----------------------------------------------
        Try

            ' The file is opened read-only. BitmapCacheOption.OnLoad makes the decoder read the
            ' whole image while the stream is open, so frameLectura stays usable after Using
            ' closes the stream, which SaveMetadatosExif relies on.
            Using paramFS As New FileStream(Me.RutaEntradaFI.FullName, FileMode.Open, FileAccess.Read)

                'La creación del [decoder] es un paso crítico del proceso. Si no se crea el [decoder] no se puede continuar, nada más leer la imagen.

                'Crear el [BitmapDecoder]
                'No crear el [decoder] es un error crítico dispara un [SystemException]. Se provoca con formatos de archivos no deseados.
                'Por ejemplo al cargar un vídeo fotografiado o grabado en formato [.MOV] o [.mp4] o [Jpg]
                'No soportado ni dejar cargarlo
                'Este era un error que no me atrevía a capturar.  No existe una excepción predeterminada
                'que gestione este problema. Como solución provisional...Capturo esta [SystemException]
                Me.decoderLectura = BitmapDecoder.Create(paramFS, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad)

                'Una imagen JPEG suele tener 1 solo fotograma (Frame[0]).
                'Algunos formatos como GIF o TIFF multipágina tienen más de uno.
                Me.frameLectura = Me.decoderLectura.Frames(0)

                'Es obligatorio clonar la metadata ([BitmapMetadata]) para que sea modificable. La metadata original del frame suele ser de solo lectura.
                Me.metadataLectura = DirectCast(Me.frameLectura.Metadata.Clone(), BitmapMetadata)

            End Using

        Catch ex As SystemException

            ' Decoder failures, such as a file that is not a supported image, are caught as
            ' SystemException. A descriptive message is built, logged, stored as a failed result,
            ' and rethrown as NotSupportedException that keeps the original exception as its inner
            ' exception.
            Dim paramMensaje As String = String.Empty

            Using paramSW As New StringWriter(CultureInfo.CurrentCulture)

                paramSW.WriteLine($"----")
                paramSW.WriteLine($"Clase [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                paramSW.WriteLine($"Se ha producido un error al cargar los datos EXIF de la imagen")

                ' The existence check is repeated for the message because this catch may run after
                ' the file was checked at the top of the method.
                If Me.RutaEntradaFI.Exists = False Then
                    paramSW.WriteLine($"La ruta de entrada debe existir en disco.")
                Else
                    paramSW.WriteLine($"La ruta de entrada [{Me.RutaEntradaFI.FullName}] ")
                End If

                paramSW.WriteLine("Normalmente este error se dispara cuando se intenta leer un video o una imagen que NO sea [Jpg] o [Jpeg]")

                paramSW.WriteLine($"Message: [{ex.Message}]")

                paramSW.Flush()

                paramMensaje = paramSW.ToString

            End Using

            Dim paramObjetoDatosLlamante As MethodBase

            paramObjetoDatosLlamante = MethodBase.GetCurrentMethod()

            If (Not paramObjetoDatosLlamante Is Nothing) Then

                Using paramLogEntradaSalida As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    paramLogEntradaSalida.WriteEntryError(paramMensaje)
                End Using

            End If

            ' The failed result is stored before throwing, mirroring the precondition checks
            ' above.
            Me.SetResultadoValidacion = New ValidationResult2026(False, paramMensaje)
            'Paso [Cargar] Crítico - Detener el Proceso
            Throw New NotSupportedException(paramMensaje, ex)

        End Try


        Try

            ' The second stage copies each value from the cloned metadata into the properties and
            ' builds a per-field load log, which becomes the success result's content.
            Dim paramMessage As String = String.Empty

            'Normalizamos los datos a vacios si pueda que vengan vacios, de esta forma se evitan problemas en el resto de la ejecución
            'Los datos que no existan dentro de los datos EXIF, se leerán como vacios y se rellenarán con cadenas vacías o listas vacías.
            '----------------------------------------------------------------------------------------------
            'Ahora se resetea la bandera [Hay modificaciones]. Se parte de situación OFF. Neutros

            Using paramSW As New StringWriter

                'Uso directo de las propiedades
                Me.Title = metadataLectura.Title
                ' The assignment goes through the setter, which normalizes blanks and may raise
                ' the flag. Clearing the flag right afterwards makes loaded values count as
                ' originals rather than edits. If this line moved above the assignment, every
                ' non-empty loaded title would be written back on save.
                Me.semaforoModificacionTitle = False
                If String.IsNullOrWhiteSpace(Me.Title) Then
                    paramSW.WriteLine("Exif [Titulo] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [Titulo] Carga OK - [{Me.Title}]")
                End If

                Me.Subject = metadataLectura.Subject
                Me.semaforoModificacionSubject = False
                If String.IsNullOrWhiteSpace(Me.Subject) Then
                    paramSW.WriteLine("Exif [Subject] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [Subject] Carga OK - [{Me.Subject}]")
                End If

                ' Values outside 0 to 5 are clamped by the setter; for example, a stored 7 becomes
                ' 5. A rating of 0 is logged as missing.
                Me.Rating = metadataLectura.Rating
                Me.semaforoModificacionRating = False
                If Me.Rating = 0 Then
                    paramSW.WriteLine("Exif [Rating] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [Rating] Carga OK - [{Me.Rating}]")
                End If

                'Cargar la propiedad
                Me.Keywords = metadataLectura.Keywords
                'Reset de la bandera
                Me.semaforoModificacionKeywords = False
                'Algun mensaje
                If Me.campoKeywords Is Nothing Then
                    ' Normally unreachable, since the Keywords setter turns Nothing into an empty
                    ' collection. The counts below cover the usual outcomes.
                    paramSW.WriteLine("Exif [Keywords] Tiene un valor Null")
                Else
                    If Me.campoKeywords.Count = 0 Then
                        paramSW.WriteLine("Exif [Keywords] - La colección esta vacía")
                    Else
                        paramSW.WriteLine($"Exif [Keywords] - La colección tiene [{Me.campoKeywords.Count}] elementos ")
                    End If

                End If

                Me.Comment = metadataLectura.Comment
                Me.semaforoModificacionComment = False
                If String.IsNullOrWhiteSpace(Me.Comment) Then
                    paramSW.WriteLine("Exif [Comment] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [Comment] Carga OK - [{Me.Comment}]")
                End If

                ' If the metadata holds no authors, an empty collection is assigned, since the
                ' setter ignores Nothing and would keep the previous image's authors. The flag is
                ' cleared in either case.
                Me.Author = If(metadataLectura.Author, New ReadOnlyCollection(Of String)(New List(Of String)))
                'Reset de la bandera
                Me.semaforoModificacionAuthor = False
                'Algun mensaje
                If Me.campoAuthor Is Nothing Then
                    paramSW.WriteLine("Exif [Author] Tiene un valor Null")
                Else
                    If Me.campoAuthor.Count = 0 Then
                        paramSW.WriteLine("Exif [Author] - La colección esta vacía")
                    Else
                        paramSW.WriteLine($"Exif [Author] - La colección tiene [{Me.campoAuthor.Count}] elementos ")
                    End If

                End If

                'Asignación con valor predeterminado al marcar [Empty]
                If String.IsNullOrWhiteSpace(metadataLectura.DateTaken) Then
                    ' Missing dates are stored as the "s" text of DateTime.MinValue, the same
                    ' sentinel the setter would produce, so a later blank assignment is not seen
                    ' as a change.
                    Me.DateTaken = DateTime.MinValue.ToString("s")
                    paramSW.WriteLine($"Exif [DateTaken] Tiene un valor Null, Empty o WhiteSpace se adopta el valor [{Me.DateTaken}]")
                Else
                    Me.DateTaken = metadataLectura.DateTaken
                    paramSW.WriteLine($"Exif [DateTaken] Carga OK - [{Me.DateTaken}]")
                End If
                '----------------------------------------------
                'Reset --> Lleva a esta variable privada a OFF
                Me.semaforoModificacionDateTaken = False

                Me.ApplicationName = metadataLectura.ApplicationName
                Me.semaforoModificacionApplicationName = False
                If String.IsNullOrWhiteSpace(Me.ApplicationName) Then
                    paramSW.WriteLine("Exif [ApplicationName] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [ApplicationName] Carga OK - [{Me.ApplicationName}]")
                End If

                Me.Copyright = metadataLectura.Copyright
                Me.semaforoModificacionCopyright = False
                If String.IsNullOrWhiteSpace(Me.Copyright) Then
                    paramSW.WriteLine("Exif [Copyright] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [Copyright] Carga OK - [{Me.Copyright}]")
                End If

                Me.CameraManufacturer = metadataLectura.CameraManufacturer
                Me.semaforoModificacionCameraManufacturer = False
                If String.IsNullOrWhiteSpace(Me.CameraManufacturer) Then
                    paramSW.WriteLine("Exif [CameraManufacturer] Tiene un valor  Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [CameraManufacturer] Carga OK - [{Me.CameraManufacturer}]")
                End If

                Me.CameraModel = metadataLectura.CameraModel
                Me.semaforoModificacionCameraModel = False
                If String.IsNullOrWhiteSpace(Me.CameraModel) Then
                    paramSW.WriteLine("Exif [CameraModel] Tiene un valor Null, Empty o WhiteSpace")
                Else
                    paramSW.WriteLine($"Exif [CameraModel] Carga OK - [{Me.CameraModel}]")
                End If

                ' The end marker closes the load log. That log becomes the content of the success
                ' result.
                paramSW.WriteLine($"/ Eof")

                paramSW.Flush()

                paramMessage = paramSW.ToString

            End Using

            ' A successful load is stored as a valid result, and this also marks validation as
            ' executed. IsValid would then report True without running the rules, which is why
            ' SaveMetadatosExif calls Validate explicitly.
            Me.SetResultadoValidacion = New ValidationResult2026(True, paramMessage)

            '----------------------------------------------
            'Ahora ya está cargada en la clase la metadata EXF de interés (FecTaken, Rating, Keywords...)
            '----------------------------------------------
            'Se puede dar la opción de que, al cargar los datos EXIF, el usuario edite la información y la modifique antes de guardarla.
            '----------------------------------------------

        Catch ex As Exception


            ' Any failure while copying values into the properties is reported with a full
            ' ToInforme snapshot, so the log shows which fields had been loaded before the error.
            Dim paramMensaje As String = String.Empty

            Using paramSW As New StringWriter(CultureInfo.CurrentCulture)

                paramSW.WriteLine($"----")
                paramSW.WriteLine($"Clase [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                paramSW.WriteLine($"Se ha producido un error al cargar los datos EXIF de la imagen")

                If Me.RutaEntradaFI.Exists = False Then
                    paramSW.WriteLine($"La ruta de entrada debe existir en disco.")
                Else
                    paramSW.WriteLine($"La ruta de entrada [{Me.RutaEntradaFI.FullName}] ")
                End If

                ' The report is produced by ToInforme, which never throws, so building this
                ' message cannot fail again inside the catch.
                paramSW.WriteLine(Me.ToInforme())

                If ex Is Nothing Then
                    paramSW.WriteLine($"Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        paramSW.WriteLine($"Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        paramSW.WriteLine($"GetType: [{ex.GetType.ToString}]")
                    End If

                    paramSW.WriteLine($"Message: [{ex.Message}]")

                End If

                paramSW.WriteLine($"/ Eof")

                paramSW.Flush()

                paramMensaje = paramSW.ToString

            End Using

            Dim paramObjetoDatosLlamante As MethodBase

            paramObjetoDatosLlamante = MethodBase.GetCurrentMethod()

            If (Not paramObjetoDatosLlamante Is Nothing) Then

                Using paramLogEntradaSalida As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                    paramLogEntradaSalida.WriteEntryError(paramMensaje)
                End Using

            End If

            ' The failed result is stored before the rethrow, so ResultadoValidacion describes the
            ' error.
            Me.SetResultadoValidacion = New ValidationResult2026(False, paramMensaje)

            ' The exception is rethrown as a plain Exception that carries the message and keeps
            ' the original as its inner exception.
            Throw New Exception(paramMensaje, ex)

        End Try

    End Sub

#End Region

#Region "[Guardar] los datos EXIF con los datos de la clase"
    ''' <summary>
    ''' Determina si hay modificaciones en los metadatos EXIF que requieren ser guardados.
    ''' </summary>
    ''' <returns><c>True</c> si hay modificaciones; de lo contrario, <c>False</c>.</returns>
    Public Function IsHayModificacionesDeLosMetaDatos() As Boolean

        'A nivel del metadato debo ver si hay cambios qué salvar
        '----------------------------------------------

        If Me.semaforoModificacionTitle = True Then
            ' Returns True at the first raised flag. Any single edited field is enough, and the
            ' order of the checks does not change the answer.
            Return True
        ElseIf Me.semaforoModificacionSubject = True Then
            Return True
        ElseIf Me.semaforoModificacionRating = True Then
            Return True
        ElseIf Me.semaforoModificacionKeywords = True Then
            Return True
        ElseIf Me.semaforoModificacionComment = True Then
            Return True
        ElseIf Me.semaforoModificacionAuthor = True Then
            Return True
        ElseIf Me.semaforoModificacionDateTaken = True Then
            Return True
        ElseIf Me.semaforoModificacionApplicationName = True Then
            Return True
        ElseIf Me.semaforoModificacionCopyright = True Then
            Return True
        ElseIf Me.semaforoModificacionCameraManufacturer = True Then
            Return True
        ElseIf Me.semaforoModificacionCameraModel = True Then
            Return True
        Else
            'Los valores siguen siendo los originales, no hay modificaciones,
            Return False
        End If

    End Function

    ''' <summary>
    ''' Guarda los metadatos EXIF en la imagen de salida.
    ''' </summary>
    ''' <remarks>
    ''' Si no hay modificaciones en los metadatos, la imagen de salida será idéntica a la de entrada.
    ''' </remarks>
    Public Sub SaveMetadatosExif()

        '----------------------------------------------
        'Determinando si hay modificaciones a grabar
        '----------------------------------------------

        Dim paramModificaciones As Boolean

        ' Flags are raised only by setters and cleared by Reset and loading, so this reflects
        ' edits made after the last load.
        paramModificaciones = Me.IsHayModificacionesDeLosMetaDatos()

        If paramModificaciones = False Then

            ' With no edits, the method records success and returns before validating or touching
            ' the disk, so no output file is created.
            Me.SetResultadoValidacion = New ValidationResult2026(True, "No ha habido modificaciones, no hay nada que grabar")
            Return

        End If

        '----------------------------------------------
        'Hay modificaciones, iniciar el proceso de escritura
        '----------------------------------------------

        'Es la parte final del proceso de Validación
        'Validar una última vez (preguntar por el estado de [IsValid]
        'Si es correcto, se actualizan las propiedades EXIF del fichero de salida
        'Aunque hay una validación previo antes de entrar en estre método, al ser un DLL.
        'y dado que el cliente puede usar el nombre del método, y las propiedades expuestas para modificar, no he considerado usar ninguna

        Me.Validate()

        ' Validate was just called, so IsValid reads a fresh result instead of the one stored by
        ' the load. When the data is invalid, the method records the failure and returns without
        ' throwing, so callers must check ResultadoValidacion.
        If Me.IsValid = False Then

            Dim paramMensaje As String

            Using paramWrite As New StringWriter

                ' ErrorContent comes from ExifMetadatosModeloValidationRule and is placed before
                ' the fixed explanation line.
                paramWrite.WriteLine(Me.ResultadoValidacion.ErrorContent.ToString)
                paramWrite.WriteLine($"Los datos no son válidos. No se puede modificar los metadatos EXIF.")

                paramWrite.Flush()

                paramMensaje = paramWrite.ToString

            End Using

            Me.SetResultadoValidacion = New ValidationResult2026(False, paramMensaje)

            'Una vez determiado que hay modificaciones a grabar. Abortamos el proceso porqué los datos no son correctos. NO tiene sentido continuar
            Return

        Else

            'Continuar con la delicada tarea de reescribir el fichero de salida.

            Dim paramJpgEncoder As JpegBitmapEncoder = Nothing
            Dim paramEncoder As BitmapEncoder = Nothing

            ' Tracks whether at least one flagged field was copied into the clone. Encoding and
            ' file creation happen only when it is True.
            Dim paramHayCambios As Boolean = False
            ' Starts True and is set to False only in the catch blocks. After the writer closes it
            ' decides both the stored result and whether an exception is thrown.
            Dim paramOK As Boolean

            Dim paramMensaje As String

            'Salvarlo con StringWriter
            paramOK = True
            paramMensaje = String.Empty

            Using paramWrite As New StringWriter(CultureInfo.CurrentCulture)

                paramWrite.WriteLine("")

                paramWrite.WriteLine($"Clase.. [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                paramWrite.WriteLine($"Función [{MethodBase.GetCurrentMethod().Name}]")
                paramWrite.WriteLine($"Inicio del proceso de grabación de datos EXIF de la imagen")

                ' Both paths are dereferenced here, outside the Try, so they must be set
                ' beforehand. A Nothing path raises a NullReferenceException that no catch below
                ' handles.
                paramWrite.WriteLine($"Imagen de entrada [{Me.RutaEntradaFI.FullName}]")
                paramWrite.WriteLine($"Imagen de salida  [{Me.RutaSalidaFI.FullName}]")

                Try

                    'Reemplazar los valores que han sido modificados
                    If Me.semaforoModificacionTitle = True Then
                        ' Only flagged fields overwrite the clone. Every other field keeps the
                        ' value read from the input file. metadataLectura must exist, so
                        ' LoadMetadatosExif has to run first; if it has not, the
                        ' NullReferenceException is handled by the general catch.
                        Me.metadataLectura.Title = Me.Title
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Title] - Modificado ")
                    End If

                    If Me.semaforoModificacionSubject = True Then
                        Me.metadataLectura.Subject = Me.Subject
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Subject] - Modificado ")
                    End If

                    If Me.semaforoModificacionRating = True Then
                        Me.metadataLectura.Rating = Me.Rating
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Rating] - Modificado ")
                    End If

                    If Me.semaforoModificacionKeywords = True Then
                        Me.metadataLectura.Keywords = Me.Keywords
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Keywords] - Modificado ")
                    End If

                    If Me.semaforoModificacionComment = True Then
                        Me.metadataLectura.Comment = Me.Comment
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Comment] - Modificado ")
                    End If

                    If Me.semaforoModificacionAuthor = True Then
                        Me.metadataLectura.Author = Me.Author
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Author] - Modificado ")
                    End If

                    If Me.semaforoModificacionDateTaken = True AndAlso Me.DateTaken <> DATE_NULL.ToString("s") Then
                        Me.metadataLectura.DateTaken = Me.DateTaken
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [DateTaken] - Modificado ")
                    End If

                    If Me.semaforoModificacionApplicationName = True Then
                        Me.metadataLectura.ApplicationName = Me.ApplicationName
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [ApplicationName] - Modificado ")
                    End If

                    If Me.semaforoModificacionCopyright = True Then
                        Me.metadataLectura.Copyright = Me.Copyright
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [Copyright] - Modificado ")
                    End If

                    If Me.semaforoModificacionCameraManufacturer = True Then
                        Me.metadataLectura.CameraManufacturer = Me.CameraManufacturer
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [CameraManufacturer] - Modificado ")
                    End If

                    If Me.semaforoModificacionCameraModel = True Then
                        Me.metadataLectura.CameraModel = Me.CameraModel
                        paramHayCambios = True
                        paramWrite.WriteLine($"Exif [CameraModel] - Modificado ")
                    End If

                    ' Reachable only if no flag matched here. The earlier check already required
                    ' at least one raised flag.
                    If paramHayCambios = False Then
                        paramWrite.WriteLine("Exif - No ha habido ninguna modificación en los datos EXIF ")
                        paramWrite.WriteLine("Exif - No se graba nada ")
                    End If

                    If paramHayCambios = True Then

                        paramWrite.WriteLine("Exif Ha habido modificaciones en los datos EXIF ")
                        paramWrite.WriteLine("Exif Proceso de grabación iniciado ")

                        'Usar [JpegBitmapEncoder] para control de calidad
                        'Preparando el Encoder

                        paramJpgEncoder = New JpegBitmapEncoder With {
                        .QualityLevel = 100
                        }

                        ' The encoder builds a new JPEG from the decoded pixels at the highest
                        ' quality level rather than copying the original compressed data.
                        paramWrite.WriteLine("- Calidad total 100% de la imagen ")

                        ' The encoder is also held through its base type. The general catch
                        ' reports which of the two variables was never assigned, showing how far
                        ' the process got.
                        paramEncoder = paramJpgEncoder

                        paramWrite.WriteLine("- Encoder OK ")

                        'Uso de la propiedad Frames del [Encoder]
                        paramEncoder.Frames.Add(BitmapFrame.Create(frameLectura, frameLectura.Thumbnail, metadataLectura, frameLectura.ColorContexts))

                        ' The new frame combines the decoded pixels, the original thumbnail and
                        ' color contexts, and the edited metadata clone.
                        paramWrite.WriteLine("- Encoder.Frames OK ")

                        ' FileMode.CreateNew refuses an existing file. Saving to the input path,
                        ' or saving twice to the same output path, raises an IOException and
                        ' leaves the existing file untouched.
                        Using paramStream As FileStream = New FileStream(Me.RutaSalidaFI.FullName, FileMode.CreateNew, FileAccess.Write)
                            paramEncoder.Save(paramStream)
                            paramWrite.WriteLine("- Grabación OK ")
                        End Using

                        paramWrite.WriteLine("Exif Proceso de grabación finalizado OK ")

                    End If

                Catch excEs As System.IO.IOException

                    ' I/O failures, including an existing output file, are written only to the
                    ' report text. They are not sent to either log here, but they still make the
                    ' method throw below.
                    paramWrite.WriteLine("----")
                    paramWrite.WriteLine($"Clase.. [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                    paramWrite.WriteLine($"Función [{MethodBase.GetCurrentMethod().Name}]")
                    paramWrite.WriteLine("System.IO.IOException")

                    paramWrite.WriteLine($"Se ha producido un error al grabar la imagen con los datos EXIF modificados")

                    'La ruta de salida no debe existir en disco
                    'El fichero de salidas sólo se debe de escribir la primera vez.
                    If Me.RutaSalidaFI.Exists Then
                        ' This hint appears when the output already exists, which is the usual
                        ' cause of the IOException raised by CreateNew.
                        paramWrite.WriteLine("PROBLEMA: La ruta de salida NO DEBE existir en disco.")
                        paramWrite.WriteLine($"La ruta de salida [{Me.RutaSalidaFI.FullName}] ")
                    End If

                    If excEs Is Nothing Then
                        paramWrite.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If excEs.GetType Is Nothing Then
                            paramWrite.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            paramWrite.WriteLine($"GetType: [{excEs.GetType.ToString}]")
                        End If

                        paramWrite.WriteLine($"Message: [{excEs.Message}]")

                    End If

                    paramWrite.WriteLine($"/ Eof")

                    paramWrite.Flush()

                    paramMensaje = paramWrite.ToString()

                    ' Marks the save as failed. The stored result and the exception are produced
                    ' after the Finally block.
                    paramOK = False

                Catch ex As Exception

                    ' Any other failure, such as a missing decoder or an encoder error, gets a
                    ' full diagnostic, including which encoder variables were never assigned and a
                    ' ToInforme snapshot.
                    paramWrite.WriteLine("----")
                    paramWrite.WriteLine($"Clase.. [{MethodBase.GetCurrentMethod().DeclaringType.Name}]")
                    paramWrite.WriteLine($"Función [{MethodBase.GetCurrentMethod().Name}]")

                    paramWrite.WriteLine($"Se ha producido un error al grabar la imagen con los datos EXIF modificados")

                    'La ruta de salida no debe existir en disco
                    If RutaSalidaFI.Exists Then

                        'El fichero de salidas sólo se debe de escribir la primera vez.
                        paramWrite.WriteLine("PROBLEMA: La ruta de salida NO DEBE existir en disco.")
                        paramWrite.WriteLine($"La ruta de salida [{Me.RutaSalidaFI.FullName}] ")

                    Else

                        'El fichero de salidas sólo se debe de escribir la primera vez.
                        paramWrite.WriteLine("OK - La ruta de salida NO existe en disco OK.")
                        paramWrite.WriteLine($"OK - La ruta de salida [{Me.RutaSalidaFI.FullName}] ")

                    End If

                    If paramJpgEncoder Is Nothing Then paramWrite.WriteLine("Problema, el valor de [JpegBitmapEncoder] es NULL.")
                    If paramEncoder Is Nothing Then paramWrite.WriteLine("Problema, el valor de [BitmapEncoder] es NULL.")

                    ' ToInforme never throws, so adding the snapshot cannot replace the original
                    ' error.
                    paramWrite.WriteLine(Me.ToInforme())

                    If ex Is Nothing Then
                        paramWrite.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType Is Nothing Then
                            paramWrite.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            paramWrite.WriteLine($"GetType: [{ex.GetType.ToString}]")
                        End If

                        paramWrite.WriteLine($"Message: [{ex.Message}]")

                    End If

                    paramWrite.WriteLine($"/ Eof")

                    paramWrite.Flush()

                    paramMensaje = paramWrite.ToString()

                    paramOK = False

                    ' Only this branch writes to the infrastructure error log and the application
                    ' log.
                    Dll_Infraestructura2026.Util.Log.LogErrorEnInfraestructura2024.WriteError(paramMensaje)

                    Dim paramObjetoDatosLlamante As MethodBase

                    paramObjetoDatosLlamante = MethodBase.GetCurrentMethod()

                    If (Not paramObjetoDatosLlamante Is Nothing) Then

                        Using paramLogEntradaSalida As New LogAplicacion2020(MethodBase.GetCurrentMethod.Module.Name)
                            paramLogEntradaSalida.WriteEntryError(paramMensaje)
                        End Using

                    End If

                Finally

                    ' The message is always rebuilt from the whole writer, so the success path
                    ' also returns the full save log. In the error paths this overwrites the copy
                    ' taken in the catch with the same complete text.
                    paramWrite.Flush()
                    paramMensaje = paramWrite.ToString()

                End Try

            End Using

            ' The save log becomes the result content whether the save succeeded or failed.
            Me.SetResultadoValidacion = New ValidationResult2026(paramOK, paramMensaje)

            If paramOK = False Then
                ' Failures are thrown as a plain Exception carrying the log text. Unlike the load
                ' path, no inner exception is kept.
                Throw New Exception(paramMensaje)
            End If

        End If

    End Sub

#End Region

#Region "Validaciones"

    ''' <summary>
    ''' The current validation or process result. Load, save, Reset and Validate all replace it, and
    ''' it is excluded from JSON serialization.
    ''' </summary>
    <JsonIgnore()>
    Public Property ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' True once any result has been stored through SetResultadoValidacion. IsValid uses it to
    ''' decide whether it must run the rules first, and only Reset turns it off.
    ''' </summary>
    <JsonIgnore()>
    Friend Property SemaforoResultadoValidacionEjecutado As Boolean

    ''' <summary>
    ''' Every outcome in the class is stored through this setter, so every stored result also marks
    ''' validation as done.
    ''' </summary>
    <JsonIgnore()>
    Public WriteOnly Property SetResultadoValidacion As ValidationResult2026
        Set(value As ValidationResult2026)
            ' A new result object is built from the given values, so later changes to the argument
            ' object do not alter the stored result.
            Me.ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
            Me.SemaforoResultadoValidacionEjecutado = True
        End Set
    End Property

    ''' <summary>
    ''' Runs ExifMetadatosModeloValidationRule against this instance, stores its result and returns
    ''' it. The rule object is disposed after one use.
    ''' </summary>
    Public Function Validate() As ValidationResult2026

        ' Set before the rules run. SetResultadoValidacion sets it again once the result is
        ' stored.
        Me.SemaforoResultadoValidacionEjecutado = True

        Using paramValidators As New ExifMetadatosModeloValidationRule

            Me.SetResultadoValidacion = paramValidators.Validate(Me)

        End Using

        Return Me.ResultadoValidacion

    End Function

    ''' <summary>
    ''' IsValid returns the last stored outcome, which may come from a load or a save rather than
    ''' from the validation rules.
    ''' </summary>
    <JsonIgnore()>
    Public ReadOnly Property IsValid As Boolean
        Get

            'Dobla check que se haya ejecutado una validación, pero seguro que se ha validado. Se asegura 1 vez
            'Esta comprobación acelera el proceso de validar, Se ha validado 1 vez, ya no se repide, se está pendiente de que no hayan modificado la clase
            'si ahy modificaciones se invalida la clase. PEro la clase es simple. Sólo pocos miembros
            '(No uso aquì el concepto - Si el cliente entra en modo desarrollador y modifica miembros de este tipo, es cosa del cliente, No vigilo ningún valor invariante que haya modificado el cliente)

            If Me.SemaforoResultadoValidacionEjecutado = False Then
                ' The rules run here only when no result has been stored since construction or
                ' Reset. For example, after a successful load this line is skipped and True is
                ' returned.
                Me.Validate()
            End If

            Return Me.ResultadoValidacion.IsValid

        End Get

    End Property

#End Region

#Region "Patrón [IDisposable]"

    ''' <summary>
    ''' Flag para detectar llamadas redundantes
    ''' </summary>
    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    ''' <summary>
    ''' Reports whether Dispose has already run. After that the instance's fields are cleared and it
    ''' should not be used again.
    ''' </summary>
    <JsonIgnore()>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Libera los recursos não gerenciados e, opcionalmente, os recursos gerenciados.
    ''' </summary>
    ''' <remarks>
    '''
    ''' La primera vez el valor de paramQuienMeLLama es TRUE
    ''' La primera vez [Dispose(True)] desde el método Dispose()
    ''' La primera vez se liberan recursos gestionados y no gestionados
    ''' La primera vez se establece la bandera [campoDisposedValue] a TRUE
    '''         Pone en formato de rechazo, futuras llamadas al método Dispose
    ''' </remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        ' Only the first call does any work. Later calls find the flag set and return immediately.
        If Not Me.campoDisposedValue Then

            If (paramQuienMeLLama) Then

                ' The flag is set before clearing, so a repeated Dispose call cannot clear the
                ' fields a second time.
                Me.campoDisposedValue = True

                'Liberar recursos gestionados (otros objetos que implementan IDisposable)
                If Not Me.ResultadoValidacion Is Nothing Then Me.ResultadoValidacion = Nothing

                ' The decoder objects are only released as references. Nothing else is called on
                ' them.
                If Not Me.decoderLectura Is Nothing Then Me.decoderLectura = Nothing
                If Not Me.frameLectura Is Nothing Then Me.frameLectura = Nothing
                If Not Me.metadataLectura Is Nothing Then Me.metadataLectura = Nothing

                'Privados administrados
                If Not Me.RutaEntradaFI Is Nothing Then Me.RutaEntradaFI = Nothing
                If Not Me.RutaSalidaFI Is Nothing Then Me.RutaSalidaFI = Nothing

                ' After this, Keywords and Author return Nothing, unlike their normal non-null
                ' state.
                If Not Me.campoAuthor Is Nothing Then Me.campoAuthor = Nothing
                If Not Me.campoKeywords Is Nothing Then Me.campoKeywords = Nothing

                ' The text fields are cleared directly, bypassing the setters, so no notification
                ' is raised and no flag is set while disposing.
                Me.campoTitle = Nothing
                Me.semaforoModificacionTitle = False

                Me.campoSubject = Nothing
                Me.semaforoModificacionSubject = False

                Me.campoRating = 0
                Me.semaforoModificacionRating = False

                Me.semaforoModificacionKeywords = False

                Me.campoComment = Nothing
                Me.semaforoModificacionComment = False

                Me.semaforoModificacionAuthor = False

                Me.campoDateTaken = Nothing
                Me.semaforoModificacionDateTaken = False

                Me.campoApplicationName = Nothing
                Me.semaforoModificacionApplicationName = False

                Me.campoCopyright = Nothing
                Me.semaforoModificacionCopyright = False

                Me.campoCameraManufacturer = Nothing
                Me.semaforoModificacionCameraManufacturer = False

                Me.campoCameraModel = Nothing
                Me.semaforoModificacionCameraModel = False
            Else

            End If

        End If

    End Sub

    ' Este código é adicionado pelo Visual Basic para implementar corretamente o padrão descartável.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Não altere este código. Coloque o código de limpeza no método Dispose(Boolean disposing).
        Me.Dispose(True)
        ' Tells the garbage collector that no finalizer call is needed for this instance, because
        ' cleanup has already been done.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
