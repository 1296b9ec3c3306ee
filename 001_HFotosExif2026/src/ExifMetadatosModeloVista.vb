Imports System.Collections.ObjectModel
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Exif

''' <summary>
''' Clase envoltorio que reenvia las propiedades y métodos a la instancia interna de Modelo de datos de los Campos de Metadatos Exif
''' de la imagen.
''' Lleva las propiedades y métodos para leer y escribir los metadatos exif en la imagen.
''' Propiedades de la imagen que se muestran en los controles de la interfaz y que se van a manejar
''' con el Idioma ( L10NP y R10NP )
''' System.Windows.Media.Imaging.BitmapMetadata
''' </summary>
Public Class ExifMetadatosModeloVista
    Inherits ModeloVistaBase

#Region "Definición del Evento: ZValueChanged"

    ''' <summary>
    ''' Maneja una lista de 'EventHandlers' para cuando se modifican los valores de los metadatos
    ''' </summary>
    Private ReadOnly EventHandlerList As ArrayList = New ArrayList()

    ''' <summary>
    ''' Definición de la variable [ZValueChanged] para registrar el evento
    ''' </summary>
    Public Shared ReadOnly ValueChangedEvent As System.Windows.RoutedEvent = System.Windows.EventManager.RegisterRoutedEvent("ZValueChanged", System.Windows.RoutingStrategy.Bubble, GetType(System.Windows.RoutedEventHandler), GetType(ExifMetadatosModeloVista))


    ''' <summary>
    ''' Definición del evento
    ''' </summary>
    Public Custom Event ZValueChanged As System.Windows.RoutedEventHandler

        AddHandler(value As System.Windows.RoutedEventHandler)
            ' Handlers are kept in this instance's list and are called only by the RaiseEvent
            ' block below. Adding the same handler twice makes it run twice. ArrayList.Remove
            ' drops only its first occurrence.
            EventHandlerList.Add(value)
        End AddHandler

        RemoveHandler(value As System.Windows.RoutedEventHandler)
            EventHandlerList.Remove(value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As System.Windows.RoutedEventArgs)
            ' Handlers run in the order they were added, and Nothing entries are skipped.
            For Each handler As System.Windows.RoutedEventHandler In EventHandlerList
                If handler IsNot Nothing Then

                    Try
                        ' The first handler that throws ends the loop, so later handlers are not
                        ' called. The error is rethrown as a new Exception whose message is the
                        ' text built below, with the original exception as InnerException.
                        handler(sender, e)
                    Catch ex As Exception

                        Using sw As New IO.StringWriter()

                            sw.WriteLine($"Error al invocar el handler del evento [ZValueChanged]")
                            sw.WriteLine("Error Posición [1]: invoking event handler:")
                            ' Inside the event's RaiseEvent block, DeclaringType is this class, so
                            ' the message names ExifMetadatosModeloVista.
                            sw.WriteLine("Objeto donde se produce el error [{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                            sw.WriteLine($"Mensaje de error: " & ex.Message)
                            sw.WriteLine($"Pila de llamadas: " & ex.StackTrace)

                            sw.Flush()

                            ' Throwing inside Using still disposes the writer after ToString has
                            ' already produced the message.
                            Throw New Exception(sw.ToString(), ex)

                        End Using

                    End Try

                End If
            Next
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Lanza el evento [ZValueChanged] con los argumentos por defecto
    ''' </summary>
    Protected Sub OnValueChanged()
        ' Define los argumentos para el evento
        Dim args As New System.Windows.RoutedEventArgs(ValueChangedEvent)
        ' Every event raised this way carries ValueChangedEvent and this object as sender.
        RaiseEvent ZValueChanged(Me, args)
    End Sub

    ''' <summary>
    ''' Invoca al handler del evento ValueChanged pasándole los argumentos especificados.
    ''' </summary>
    ''' <param name="sender">Objeto que provoca el evento</param>
    ''' <param name="e">Los argumentos del evento que queremos pasar</param>
    ''' <remarks></remarks>
    Protected Sub OnValueChanged(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Lets the caller pass its own sender. ObjExifMetadatosModelo_PropertyChanged passes the
        ' model here.
        RaiseEvent ZValueChanged(sender, e)
    End Sub

#End Region


#Region "Propiedades del objeto Modelo de datos de los Campos de Metadatos Exif de la imagen"

    ''' <summary>
    ''' WithEvents routes the model's PropertyChanged events to
    ''' ObjExifMetadatosModelo_PropertyChanged. The data properties below only forward to the model
    ''' and raise nothing themselves.
    ''' </summary>
    Private WithEvents ObjExifMetadatosModelo As ExifMetadatosModelo


    ''' <summary>
    ''' Nombre del fichero de entrada (con su ruta)
    ''' </summary>
    ''' <returns></returns>
    Public Property RutaEntradaFI As IO.FileInfo
        Get
            Return ObjExifMetadatosModelo.RutaEntradaFI
        End Get
        Set(ByVal value As IO.FileInfo)
            ' Forwarded unchanged. The view learns of the new value only if the model raises
            ' PropertyChanged, which the handler at the end of the class relays.
            ObjExifMetadatosModelo.RutaEntradaFI = value
            ' The output name is derived again from the new input when the photo is saved.
            ObjExifMetadatosModelo.RutaSalidaFI = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Nombre del fichero de salida (con su ruta)
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RutaSalidaFI As IO.FileInfo
        Get
            ' The wrapper can only read this path. The model decides its value.
            Return ObjExifMetadatosModelo.RutaSalidaFI
        End Get
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Title As String
        Get
            Return ObjExifMetadatosModelo.Title
        End Get
        Set(ByVal value As String)
            ' Stored as given, with no trimming or length check in this class.
            ObjExifMetadatosModelo.Title = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Subject As String
        Get
            Return ObjExifMetadatosModelo.Subject
        End Get
        Set(ByVal value As String)
            ObjExifMetadatosModelo.Subject = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_UI2 (16 bit unsigned integer).
    ''' </summary>
    Public Property Rating As String
        Get
            ' CStr formats the model's numeric rating as text using the current culture.
            Return CStr(ObjExifMetadatosModelo.Rating)
        End Get
        Set(ByVal value As String)
            Dim ratingtext As Int32
            ' Any text that is not a whole number becomes 0, including empty text, Nothing and
            ' decimals. For example, "4" stores 4, while "4.5" or "cuatro" store 0. No range is
            ' checked here, so "9" or "-1" reach the model as they are.
            If Int32.TryParse(value, ratingtext) = False Then
                ratingtext = 0
            End If
            ObjExifMetadatosModelo.Rating = ratingtext
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Keywords As ReadOnlyCollection(Of String)
        Get
            Return ObjExifMetadatosModelo.Keywords
        End Get
        Set(ByVal value As ReadOnlyCollection(Of String))
            ' A Nothing list is ignored and the previous keywords stay. To clear them, pass an
            ' empty collection instead.
            If value Is Nothing = True Then
                Return
            End If
            ObjExifMetadatosModelo.Keywords = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Comment As String
        Get
            Return ObjExifMetadatosModelo.Comment
        End Get
        Set(ByVal value As String)
            ' Stored as given. This class does not check its length or content.
            ObjExifMetadatosModelo.Comment = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Author As ReadOnlyCollection(Of String)
        Get
            Return ObjExifMetadatosModelo.Author
        End Get
        Set(ByVal value As ReadOnlyCollection(Of String))
            ' As with Keywords, Nothing leaves the current authors in place.
            If value Is Nothing = True Then
                Return
            End If

            ObjExifMetadatosModelo.Author = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded as a VT_LPSTR (System.String) containing an ISO 8601 extended format date string (DateTime.ToString(“O”)), pending https://github.com/dotnet/corefx/issues/2530.
    ''' </summary>
    Public Property DateTaken As String
        Get
            ' Passed through as plain text. This class neither parses nor checks the date.
            Return ObjExifMetadatosModelo.DateTaken
        End Get
        Set(ByVal value As String)
            ObjExifMetadatosModelo.DateTaken = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property ApplicationName As String
        Get
            Return ObjExifMetadatosModelo.ApplicationName
        End Get
        Set(ByVal value As String)
            ' Forwarded unchanged. Whether the model writes it to the file is decided only by
            ' SaveMetadatosExif.
            ObjExifMetadatosModelo.ApplicationName = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property Copyright As String
        Get
            Return ObjExifMetadatosModelo.Copyright
        End Get
        Set(ByVal value As String)
            ObjExifMetadatosModelo.Copyright = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property CameraManufacturer As String
        Get
            Return ObjExifMetadatosModelo.CameraManufacturer
        End Get
        Set(ByVal value As String)
            ' Forwarded unchanged, like the other camera and text fields.
            ObjExifMetadatosModelo.CameraManufacturer = value
        End Set
    End Property

    ''' <summary>
    '''     Encoded in Windows Property System, as VT_LPWSTR (UTF16-LE).
    ''' </summary>
    Public Property CameraModel As String
        Get
            Return ObjExifMetadatosModelo.CameraModel
        End Get
        Set(ByVal value As String)
            ObjExifMetadatosModelo.CameraModel = value
        End Set
    End Property

    ''' <summary>
    ''' Campo que se usa para presentar Información sobre lo que va haciendo el programa
    ''' </summary>
    Private campoTextoInformesString As String = String.Empty

    ''' <summary>
    ''' Información sobre lo que va haciendo el programa.
    ''' </summary>
    ''' <returns></returns>
    Public Property TextoInformesString As String
        Get
            ' Unlike the data fields, the report lives in this wrapper, not in the model.
            Return campoTextoInformesString
        End Get
        Set(ByVal value As String)
            ' The comparison is ordinal, so text that differs only in letter case is stored and
            ' notified. Nothing and an empty string do count as different.
            If String.Equals(campoTextoInformesString, value, StringComparison.Ordinal) = False Then
                OnPropertyChanging(NameOf(TextoInformesString))

                ' The field changes between the two notifications, so PropertyChanging is raised
                ' while the old text is still in place.
                campoTextoInformesString = value

                OnPropertyChanged(NameOf(TextoInformesString))

            End If

        End Set
    End Property

    ''' <summary>
    ''' Este campo se usa como 'setter' para ir añadiendo texto al informe.
    ''' Hace un append al contenido existente de (campoTextoInformesString)
    ''' </summary>
    ''' <param name="value"></param>
    Public WriteOnly Property SetTextoInformesString As String
        Set(value As String)

            ' Nothing, empty or whitespace-only text is ignored, so no blank entries are added.
            If String.IsNullOrWhiteSpace(value) = False Then

                Dim textoCompleto As String

                Using sw As New IO.StringWriter()
                    ' The current report goes first, followed by a line break, and then the new
                    ' text with no trailing break. For example, report "A" plus "B" gives "A",
                    ' NewLine, "B". An empty report therefore leaves a leading line break.
                    sw.WriteLine(Me.TextoInformesString)
                    sw.Write(value)

                    sw.Flush()
                    textoCompleto = sw.ToString
                End Using
                ' Goes through TextoInformesString, so each append raises the change notifications
                ' once.
                Me.TextoInformesString = textoCompleto

            End If

        End Set
    End Property


#End Region

#Region "Métodos"

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' The model must exist before Reset runs, because Reset forwards to it.
        ObjExifMetadatosModelo = ExifMetadatosModelo.CreateNew()

        ' Clears the model's data. The report field already starts as an empty string.
        Me.Reset()

    End Sub

    Public Shared Function CreateNew() As ExifMetadatosModeloVista
        Return New ExifMetadatosModeloVista()
    End Function

    Public Sub Reset()
        ' Only the model is reset. The report text in campoTextoInformesString is kept.
        ObjExifMetadatosModelo.Reset()
    End Sub

    ''' <summary>
    '''  Este método Static lo utilicé para pasarle como argumento en el constructor del 'SerializerRegistry'
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Empty() As ExifMetadatosModeloVista
        ' Returns a fresh instance each time, with its own new model.
        Return CreateNew()
    End Function


    ''' <summary>
    ''' Fills every field with fixed sample values through the forwarding setters. Rating "4"
    ''' therefore becomes 4 in the model, and the lists reach the model wrapped as read-only
    ''' collections.
    ''' </summary>
    Public Sub ResetPruebas()
        Title() = "Metadatos Exif [Title]"
        Subject() = "Metadatos Exif [Subject]"
        Rating() = "4"
        Dim keywordsArray() As String = {"Lucas", "Ferrer", "Olga", "Ruiz", "Estación", "Portugal"}
        ' The List copy means the collection does not depend on keywordsArray after this line.
        Keywords() = New ReadOnlyCollection(Of String)(New List(Of String)(keywordsArray))

        Comment() = "Metadatos Exif [Comment]"
        Dim authorsArray() As String = {"Lucas Ferrer Gil [lucas.ferrer@correo.example]", "Olga Ruiz Pardo [olga.ruiz@correo.example]"}
        Author() = New ReadOnlyCollection(Of String)(New List(Of String)(authorsArray))

        DateTaken() = "2024-01-02T03:04:05"
        ApplicationName() = "Metadatos Exif [ApplicationName]"
        Copyright() = "Metadatos Exif [Copyright]"
        CameraManufacturer() = "Metadatos Exif [CameraManufacturer]"
        CameraModel() = "Metadatos Exif [CameraModel]"

        ' A direct assignment, so the sample text replaces the whole report instead of being
        ' appended.
        TextoInformesString() = "Metadatos Exif [TextoInformesString]"
    End Sub

    ''' <summary>
    ''' Resultado de la ejecución del método 'Validate()'
    ''' </summary>
    ''' <returns></returns>
    <System.Text.Json.Serialization.JsonIgnore>
    Public Property ResultadoValidacion As Dll_Infraestructura2026.ValidationResult2026
        Get
            ' Left out of JSON. LoadMetadatosExif reads this after loading, so it must not be
            ' Nothing by then.
            Return ObjExifMetadatosModelo.ResultadoValidacion
        End Get
        Set(ByVal value As Dll_Infraestructura2026.ValidationResult2026)
            ObjExifMetadatosModelo.ResultadoValidacion = value
        End Set
    End Property

    ''' <summary>
    ''' Esta método ejecuta todos los métodos de validación en cascada y devuelve su resultado
    ''' que será diferente de Nothing si se produce algún error de validación
    ''' Obligatoriamente es necesario ejecutarlo antes de las operaciones [DataModel] JAMÁS en la [ViewModel]
    ''' </summary>
    ''' <returns></returns>
    Public Function Validate() As Dll_Infraestructura2026.ValidationResult2026
        ' Returns the model's result directly. This class neither stores it nor adds it to the
        ' report.
        Return ObjExifMetadatosModelo.Validate()
    End Function

    ''' <summary>
    ''' Devuelve False si el resultado de la validación 
    ''' contiene algún tipo de errores
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Left out of JSON. The value is worked out by the model on every read.
            Return ObjExifMetadatosModelo.IsValid()
        End Get
    End Property

    ''' <summary>
    ''' Carga los metadatos Exif del fichero
    ''' </summary>
    Public Sub LoadMetadatosExif()
        ' The report is cleared first, so after a load it holds only the start line, any
        ' validation errors from the load, and the end line.
        Try

            ' Se borra el contenido del campo [TextoInformesString]
            TextoInformesString() = String.Empty

            SetTextoInformesString() = $"Iniciado   el proceso de carga de datos del fichero"

            ObjExifMetadatosModelo.LoadMetadatosExif()

            ' If the error text is empty or whitespace, the appending setter skips it, so a clean
            ' load adds no line. If ResultadoValidacion were Nothing, the NullReferenceException
            ' would be rethrown to the caller.
            SetTextoInformesString() = ObjExifMetadatosModelo.ResultadoValidacion.ErrorContentToString

            SetTextoInformesString() = $"Finalizado el proceso de carga de datos del fichero"

        Catch ex As Exception
            ' The rethrow keeps the original stack, and the end line is not written.
            Throw
        End Try
    End Sub

    Public Sub SaveMetadatosExif()
        Try
            ' The save does not clear the report, so its lines follow whatever the load left
            ' there.
            SetTextoInformesString() = $"Iniciado   el proceso de Grabación (save) de datos del fichero"

            ' This method does not call Validate before handing over to the model.
            ObjExifMetadatosModelo.SaveMetadatosExif()

            SetTextoInformesString() = $"Finalizado el proceso de Grabación (save) de datos del fichero"

        Catch ex As Exception
            ' On failure the end line is skipped, and the exception reaches the caller unchanged.
            Throw
        End Try
    End Sub

#Region "Propiedades propias de la clase [ModeloVistaBase]"

    ''' <summary>
    ''' Cuando se produce un cambio en alguna propiedad de la clase [ExifMetadatosModelo] se notifica
    ''' al entorno gráfico a través de los eventos que implementado los objetos el interface INotifyPropertyChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ObjExifMetadatosModelo_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles ObjExifMetadatosModelo.PropertyChanged
        ' Relays the model's property name unchanged. This is the only path by which the forwarded
        ' setters refresh the view.
        OnPropertyChanged(e.PropertyName)   ' De esta manera el manejo de eventos funciona con normalidad

        ' Raises ZValueChanged once per model property change, with the model as sender. An
        ' exception from a handler is not caught here, so it goes back to whoever raised the
        ' model's PropertyChanged.
        OnValueChanged(sender, New System.Windows.RoutedEventArgs(ValueChangedEvent))
    End Sub

    Public Function IsHayModificacionesDeLosMetaDatos() As Boolean
        ' Handed straight to the model. This class tracks no changes of its own.
        Return ObjExifMetadatosModelo.IsHayModificacionesDeLosMetaDatos()
    End Function


    ''' <summary>
    ''' Esta función hace un 'Dispose' de los objetos que lo implementan
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Solo ejecutaremos esto si el parámetro 'paramQuienMeLLama' es TRUE
        ' Si es FAlse no ejecutaremos el 'dispose' este podría ser el caso
        ' cuando se ejecuta tras registrar un error irrecuperable
        If Not IsDisposed() Then
            ' Only Dispose(True) clears the report and calls the base class's Dispose.
            If paramQuienMeLLama Then

                ' After this the report is Nothing. A later append would start with an empty line
                ' before its text.
                Me.campoTextoInformesString = Nothing


                ' Si este objeto heredara de otro que también implementara este método 'Dispose'
                ' habría que ejecutarlo así:
                MyBase.Dispose(paramQuienMeLLama)   ' Llamamos a la clase [ModeloVistaBase] que es de donde hereda este objeto
            End If

        End If

    End Sub

#End Region

#End Region

End Class
