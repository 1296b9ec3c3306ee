''' <summary>
''' Clase envoltorio que reenvia las propiedades y métodos a la instancia interna de Modelo de datos de las Fechas
''' de la imagen.
''' Propiedades de la imagen que se muestran en los controles de la interfaz y que se van a manejar
''' con el Idioma ( L10NP y R10NP )
''' </summary>
Public Class FechasModeloVista
    Inherits ModeloVistaBase

#Region "Propiedades del objeto Modelo de datos de las Fechas de la imagen"

    ''' <summary>
    ''' WithEvents routes the model's PropertyChanging and PropertyChanged events to the handlers below.
    ''' Every property below reads and writes through this instance, so it must exist before any of
    ''' them is used. The constructor creates it.
    ''' </summary>
    Dim WithEvents ObjFechasModelo As FechasModelo

    ''' <summary>
    ''' Propiedad de solo lectura que devuelve una Fecha nula
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property DATE_NULL As DateTime
        Get
            Return ObjFechasModelo.DATE_NULL
        End Get
    End Property

    ''' <summary>
    ''' Nombre del fichero original (Full Path)
    ''' </summary>
    ''' <returns></returns>
    Public Property NombreFicheroOriginalFI As IO.FileInfo
        Get
            ' Returns the model's RutaEntradaFI directly. The wrapper keeps no copy of the path.
            Return ObjFechasModelo.RutaEntradaFI
        End Get
        Set(ByVal value As IO.FileInfo)
            ' A Nothing value is ignored, and so is a file that UtilFicheroFI.Equals finds equal
            ' to the current one. Neither case raises a notification or writes a report line.
            If value IsNot Nothing AndAlso Not Dll_Infraestructura2026.Util.NomFic.UtilFicheroFI.Equals(ObjFechasModelo.RutaEntradaFI, value) Then
                OnPropertyChanging(NameOf(NombreFicheroOriginalFI))

                ObjFechasModelo.RutaEntradaFI = value

                ' Every accepted change adds a line to the report through the write-only
                ' SetTextoInformesString, which forwards it to the model.
                SetTextoInformesString = $"Nombre de [Fichero Original] : {value}"

                OnPropertyChanged(NameOf(NombreFicheroOriginalFI))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fecha de EXIF DateTimeOriginal (TAG:36867) Cuál es la diferencia con la fecha de creación?
    ''' </summary>
    ''' <returns></returns>
    Public Property FechaExifDeTomaDT As DateTime
        Get
            Return ObjFechasModelo.FechaExifDeTomaDT
        End Get
        Set(ByVal value As DateTime)
            ' DateTime.Equals compares ticks only. A value that differs just in Kind counts as
            ' equal, so it is neither stored nor reported.
            If Not DateTime.Equals(ObjFechasModelo.FechaExifDeTomaDT, value) Then
                OnPropertyChanging(NameOf(FechaExifDeTomaDT))

                ObjFechasModelo.FechaExifDeTomaDT = value

                ' The custom format drops fractions of a second. For example, 10:15:30.250 and
                ' 10:15:30.900 both appear as 10:15:30, even though each one is stored.
                SetTextoInformesString = $"Fecha EXIF de toma : {value.ToString("yyyy-MM-dd HH:mm:ss")}"

                OnPropertyChanged(NameOf(FechaExifDeTomaDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fecha de creación del fichero (Viene del Filesystem de windows
    ''' </summary>
    ''' <returns></returns>
    Public Property FechaCreacionDT As DateTime
        Get
            Return ObjFechasModelo.FechaCreacionDT
        End Get
        Set(ByVal value As DateTime)
            ' Same guard as the other dates: an unchanged value raises no notifications and adds
            ' no line to the report.
            If Not DateTime.Equals(ObjFechasModelo.FechaCreacionDT, value) Then
                OnPropertyChanging(NameOf(FechaCreacionDT))

                ObjFechasModelo.FechaCreacionDT = value

                SetTextoInformesString = $"Fecha de creación : {value.ToString("yyyy-MM-dd HH:mm:ss")}"

                OnPropertyChanged(NameOf(FechaCreacionDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fecha de última modificación del fichero (Viene del Filesystem de windows
    ''' </summary>
    ''' <returns></returns>
    Public Property FechaModificacionDT As DateTime
        Get
            Return ObjFechasModelo.FechaModificacionDT
        End Get
        Set(ByVal value As DateTime)
            ' Setting this property only changes the model's value. Writing the date to the file
            ' happens only when SaveDatosToDisco runs.
            If Not DateTime.Equals(ObjFechasModelo.FechaModificacionDT, value) Then
                OnPropertyChanging(NameOf(FechaModificacionDT))

                ObjFechasModelo.FechaModificacionDT = value

                SetTextoInformesString = $"Fecha de modificación : {value.ToString("yyyy-MM-dd HH:mm:ss")}"

                OnPropertyChanged(NameOf(FechaModificacionDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fecha de último acceso al fichero (Viene del Filesystem de windows
    ''' </summary>
    ''' <returns></returns>
    Public Property FechaUltimoAccesoDT As DateTime
        Get
            Return ObjFechasModelo.FechaUltimoAccesoDT
        End Get
        Set(ByVal value As DateTime)
            ' The guard, the notifications and the report line follow the same pattern as the
            ' other three dates.
            If Not DateTime.Equals(ObjFechasModelo.FechaUltimoAccesoDT, value) Then
                OnPropertyChanging(NameOf(FechaUltimoAccesoDT))

                ObjFechasModelo.FechaUltimoAccesoDT = value

                SetTextoInformesString = $"Fecha de último acceso : {value.ToString("yyyy-MM-dd HH:mm:ss")}"

                OnPropertyChanged(NameOf(FechaUltimoAccesoDT))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Información sobre lo que va haciendo el programa. Es el espejo de la propiedad del 
    ''' 'Modelo' ObjFechasModelo.SetTextoInformesString
    ''' Para establecerla hay que hacerlo con el campo SetTextoInformesString, cuyo 'property' hace un append 
    ''' al valor ya existente
    ''' </summary>
    ''' <returns></returns>
    Public WriteOnly Property SetTextoInformesString As String
        Set(ByVal value As String)
            ' Only forwards the text to the model, which holds the report. Clearing is done
            ' separately, by ResetTextoInformes or by LoadDatosFromDisco assigning
            ' TextoInformesString directly.
            ObjFechasModelo.SetTextoInformesString = value
        End Set
    End Property

    Public Sub ResetTextoInformes()
        ' Assigns the model's TextoInformesString directly instead of going through the appending
        ' setter, so the report starts empty.
        ObjFechasModelo.TextoInformesString = String.Empty
    End Sub

    ''' <summary>
    ''' Devuelve el campo TextoInformesString (Lo que luego debería visualizarse en el
    ''' TextBox1 del interface
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GetTextoInformesString As String
        Get
            ' Reads the model's report text. This is what the screen shows, and the wrapper keeps
            ' no copy of its own.
            Return ObjFechasModelo.TextoInformesString
        End Get
    End Property

#End Region

#Region "Resto de métodos"

    Public Sub New()
        MyBase.New()
        ' The model must be created here, before any forwarding member is touched.
        ObjFechasModelo = FechasModelo.CreateNew()

    End Sub

    ''' <summary>
    ''' Each call builds a separate wrapper with its own new model.
    ''' </summary>
    Public Shared Function CreateNew() As FechasModeloVista
        Return New FechasModeloVista()
    End Function

    Public Sub Reset()
        ' Delegates to the model. This class clears nothing else itself.
        ObjFechasModelo.Reset()
    End Sub

    ''' <summary>
    '''  Este método Static lo utilicé para pasarle como argumento en el constructor del 'SerializerRegistry'
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Empty() As FechasModeloVista
        ' Returns a fresh instance, not a shared one, so callers never share a model.
        Return CreateNew()
    End Function

#Region "Método de lectura del fichero exif"

    Public Sub LoadDatosFromDisco()
        ' The report is cleared first, so after a load it holds only this run's start line, any
        ' lines the model adds, and the end line.
        Try
            ' Se borra el contenido del campo [TextoInformesString]
            ObjFechasModelo.TextoInformesString = String.Empty

            SetTextoInformesString = $"Iniciado   el proceso de carga de datos del fichero"

            ObjFechasModelo.LoadDatosFromDisco()

            SetTextoInformesString = $"Finalizado el proceso de carga de datos del fichero"

        Catch ex As Exception
            ' The rethrow keeps the original stack. On failure the end line is never written, so
            ' the report stops after the start line and whatever the model added.
            Throw
        End Try
    End Sub

    Public Sub SaveDatosToDisco()
        ' Unlike the load, the save does not clear the report, so its lines are appended after
        ' whatever is already there.
        Try
            SetTextoInformesString = $"Iniciado   el proceso de Grabación (save) de datos del fichero"


            ObjFechasModelo.SaveDatosToDisco()


            SetTextoInformesString = $"Finalizado el proceso de Grabación (save) de datos del fichero"

        Catch ex As Exception
            ' On failure the end line is skipped and the exception reaches the caller unchanged.
            Throw
        End Try
    End Sub

#End Region

#Region "Propiedades propias de la clase [ModeloVistaBase]"

    ''' <summary>
    ''' Each PropertyChanging raised by the model is relayed as this object's PropertyChanging, under
    ''' the same property name.
    ''' </summary>
    Private Sub ObjFechasModelo_PropertyChanging(sender As Object, e As System.ComponentModel.PropertyChangingEventArgs) Handles ObjFechasModelo.PropertyChanging
        OnPropertyChanging(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Each PropertyChanged raised by the model is relayed as this object's PropertyChanged, under
    ''' the same property name.
    ''' </summary>
    Private Sub ObjFechasModelo_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles ObjFechasModelo.PropertyChanged
        OnPropertyChanged(e.PropertyName)
    End Sub

#End Region


    ''' <summary>
    ''' Esta función hace un 'Dispose' de los objetos que lo implementan
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Solo ejecutaremos esto si el parámetro 'paramQuienMeLLama' es TRUE
        ' Si es FAlse no ejecutaremos el 'dispose' este podría ser el caso
        ' cuando se ejecuta tras registrar un error irrecuperable
        If Not IsDisposed() Then
            ' Only Dispose(True) releases the model and calls the base class's Dispose. With
            ' False, nothing is done here.
            If paramQuienMeLLama Then
                ' Nos aseguramos que el objeto se pueda eliminar
                If ObjFechasModelo IsNot Nothing Then
                    ' Eliminamos el objeto 'ObjFechasModelo' que implementa el interface
                    ' por eso no necesita un 'CType' para poder acceder al método '.Dispose()
                    ObjFechasModelo.Dispose()
                    ' After this, any property access raises NullReferenceException instead of
                    ' reaching a disposed model.
                    ObjFechasModelo = Nothing   ' No se que objetivo tiene esto, pero por la claridad codificadora es mejor dejarlo
                End If

                ' Si este objeto heredara de otro que también implementara este método 'Dispose'
                ' habría que ejecutarlo así:
                MyBase.Dispose(paramQuienMeLLama)   ' Llamamos a la clase [ModeloVistaBase] que es de donde hereda este objeto
            End If

        End If

    End Sub

#End Region

End Class
