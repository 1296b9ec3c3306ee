Imports System.IO
Imports System.IO.Path
Imports System.Text.Json.Serialization
Imports Dll_Infraestructura2026
Imports Dll_Infraestructura2026.Util.Excepciones
Imports Dll_Infraestructura2026.Util.Fechas
Imports Dll_Infraestructura2026.Util.Exif
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.NomFic

''' <summary>
''' Clase de Negocio para la gestión de Fechas en el sistema
''' </summary>
''' <remarks>
''' La clase notifica los cambios de sus propiedades a través de la clase base
''' con [OnPropertyChanging()] y [OnPropertyChanged()]
''' 
''' - La función validadora es [Validate], y [IsValid] es la propiedad de Solo Lectura para
''' OBTENER el resultado de la validación
''' </remarks>
Public Class FechasModelo : Inherits ModeloBase

#Region "--------------------------------------------------- [Constantes]"


    ''' <summary>
    ''' Valor [Sufijo] que se añade al fichero en el proceso de modificación
    ''' de un fichero
    ''' </summary>
    ''' <remarks>
    ''' Esta constante se utiliza en el [GenerarNuevoNombreSalida]
    ''' </remarks>
    Private Const SUFICO_MODIFICADO As String = "_Modificado"


#End Region

#Region "--------------------------------------------------- [Campos]"

    ''' <summary>
    ''' Campo privado FileInfo del fichero actual de entrada
    ''' </summary>
    Private campoRutaEntradaFI As FileInfo

    ''' <summary>
    ''' Campo privado FileInfo del fichero de salida
    ''' </summary>
    Private campoRutaSalidaFI As FileInfo


    ''' <summary>
    ''' Fecha EXIF de toma (en un fichero JPG)
    ''' </summary>
    ''' <remarks>
    ''' La fecha EXIF de toma de una [imagen] (no todas todas las imágenes la tienen)
    ''' puede estar disponible en un objeto ExifMetadatosModelo
    ''' </remarks>
    Private campoFechaExifDeTomaDT As DateTime

    ''' <summary>
    ''' Campo privado para guardar la fecha de creación de un fichero
    ''' </summary>
    ''' <remarks>
    ''' La [fecha de creación] es una fecha interna del sistema de archivos de Windows
    ''' Guarda la FechaHora de cuando un archivo ha sido "creado" en este sistema de archivos.
    ''' </remarks>
    Private campoFechaCreacionDT As DateTime

    ''' <summary>
    ''' Campo privado para guardar la fecha de modificación de un archivo 
    ''' </summary>
    ''' <remarks>
    ''' La [fecha de modificación] es una fecha almacenada en el sistema de archivos de Windows
    ''' Guarda la FechaHora en la que se cambió el contenido de datos del archivo
    ''' </remarks>
    Private campoFechaModificacionDT As DateTime
    

    ''' <summary>
    ''' Campo privado para guardar la fecha del último acceso de un archivo,
    ''' </summary>
    ''' <remarks>
    ''' Propiedad del sistema de archivos que registra la última vez que se accedió
    ''' (se leyó o se escribió) a un archivo o carpeta. 
    ''' </remarks>
    Private campoFechaUltimoAccesoDT As DateTime

    ''' <summary>
    ''' Campo privado para guardar el texto adicional del modelo de fechas
    ''' </summary>
    Private campoTextoInformes As String

#End Region

#Region "--------------------------------------------------- [Objetos]"

    ''' <summary>
    ''' La clase ExifMetadatosModelo CARGA LOS METADATOS EXIF DE UNA FOTO 
    ''' </summary>
    ''' <remarks>
    ''' La clase ExifMetadatosModelo se encarga de cargar los datos EXIF de cualquier imagen
    ''' </remarks>
    Protected Friend objExifCargaDatosDeMetadatos As ExifMetadatosModelo

    ''' <summary>
    ''' Valor que se utiliza cuando no existe fecha
    ''' </summary>
    Public ReadOnly DATE_NULL As DateTime

#End Region

#Region "--------------------------------------------------- [Propiedades]"

    ''' <summary>
    ''' Almacena la [Ruta] del fichero de imagen
    ''' </summary>
    ''' <returns>FileInfo, Objeto de sistemas de archivos de la ruta del fichero de imagen</returns>    
    ''' <remarks>Con [set],
    ''' 1.- Diferencia entre el valor almacenado en el campo vs el nuevo valor. 
    ''' 2.- Actualiza el valor en el campo, si hay cambios.
    ''' (Un valor null no se admite y se ignora)</remarks>
    Public Property RutaEntradaFI As FileInfo
        Get
            ' Returns the stored FileInfo as it is, so its cached attributes stay as they were
            ' until some caller runs Refresh on it.
            Return campoRutaEntradaFI
        End Get
        Set(value As FileInfo)
            ' A Nothing value is dropped without error, so this setter can never clear the input
            ' path; only Reset and Dispose put the field back to Nothing. When
            ' UtilFicheroFI.Equals reports the stored and new values equal, no notification is
            ' raised.
            If value Is Nothing OrElse UtilFicheroFI.Equals(campoRutaEntradaFI, value) Then
                Return
            End If
            ' The changing notification goes out before the field is written and the changed one
            ' after it. Both carry the property name, which is the string listeners receive.
            OnPropertyChanging(NameOf(RutaEntradaFI))

            campoRutaEntradaFI = value
            OnPropertyChanged(NameOf(RutaEntradaFI))
        End Set
    End Property

    ''' <summary>
    ''' Almacena el nombre y ruta del fichero de salida
    ''' </summary>
    ''' <returns>FileInfo, Objeto de sistemas de archivos con la ruta del fichero de imagen</returns>
    ''' <remarks>
    ''' <p>Las reglas de negocio se incluyen en la función [SaveDatosToDisco()] 
    ''' Que en el proceso de grabación revisa si no hay asignado un valor, o si existe en el disco</p>
    ''' <p>Diferencia entre el valor almacenado en el campo vs el nuevo valor. 
    ''' Actualiza el valor en el campo, si hay cambios.</p>
    ''' </remarks>
    Public Property RutaSalidaFI As FileInfo
        Get
            Return campoRutaSalidaFI
        End Get
        Set(value As FileInfo)
            ' Same Nothing filter as the input path. SaveDatosToDisco generates the name again
            ' from the current input on every save.
            If value Is Nothing OrElse UtilFicheroFI.Equals(campoRutaSalidaFI, value) Then
                Return
            End If
            OnPropertyChanging(NameOf(RutaSalidaFI))

            campoRutaSalidaFI = value
            OnPropertyChanged(NameOf(RutaSalidaFI))
        End Set
    End Property

    ''' <summary>
    ''' Guarda la [Fecha de toma] del fichero de imagen que se recibe como dato en DateTime
    ''' Los valores iniciales se leen del EXIF como [Cadena], Y se convierten al formato
    ''' de fechas Interna DateTime
    ''' </summary>
    ''' <returns>DateTime con la fecha y hora</returns>
    Public Property FechaExifDeTomaDT As DateTime

        ''' <summary>
        ''' Funcion de lectura de el valor de la propiedad Pública [FechaExifDeToma] )
        ''' </summary>
        Get
            ' The getter parses DateTaken from the EXIF object on every read and overwrites the
            ' field with the result, so the EXIF object's text is the real source of this value.
            ' Missing or unparseable text gives DATE_NULL. TryParse reads the text with the
            ' current culture.
            If Not DateTime.TryParse(objExifCargaDatosDeMetadatos.DateTaken, campoFechaExifDeTomaDT) Then
                campoFechaExifDeTomaDT = DATE_NULL
                Return campoFechaExifDeTomaDT
            End If
            Return campoFechaExifDeTomaDT
        End Get

        ''' <summary>
        ''' Funcion de modificación, de la propiedad Pública
        ''' </summary>
        ''' <param name="value"></param>
        Set(value As DateTime)
            ' The comparison uses the field, which holds whatever the last read or write left in
            ' it.
            If DateTime.Equals(campoFechaExifDeTomaDT, value) Then
                Return
            End If

            'Sobre El Objeto de Metadatos EXIF, se guarda la fecha en una cadena que contiene la fecha EXIF original
            Dim fechaStr = $"{value.Year,4:0000}-{value.Month,2:00}-{value.Day,2:00}T{value.Hour,2:00}:{value.Minute,2:00}:{value.Second,2:00}"
            ' The string built above pads each part with zeros: year 7, month 3, day 9, hour 8,
            ' minute 5, second 0 gives "0007-03-09T08:05:00". That layout can be read back by
            ' TryParse in the getter. Fractions of a second are not written, so a later read
            ' returns the value truncated to whole seconds.
            OnPropertyChanging(NameOf(FechaExifDeTomaDT))

            campoFechaExifDeTomaDT = value
            ' The field and the EXIF text are updated together, because the getter re-parses
            ' DateTaken and would otherwise return the old date.
            objExifCargaDatosDeMetadatos.DateTaken = fechaStr
            OnPropertyChanged(NameOf(FechaExifDeTomaDT))
        End Set

    End Property

    ''' <summary>
    ''' Guarda la [Fecha de creación] del fichero de imagen que se recibe como dato en DateTime
    ''' </summary>
    ''' <returns>DateTime con la fecha y hora</returns>
    ''' <remarks>
    ''' Las reglas de negocio se incluyen en la función [SaveDatosToDisco]
    ''' </remarks>
    Public Property FechaCreacionDT As DateTime
        Get
            Return campoFechaCreacionDT
        End Get
        Set(value As DateTime)
            ' No range check is made here. DATE_NULL is the marker for "no date", and
            ' SaveDatosToDisco skips dates holding it.
            If Not DateTime.Equals(campoFechaCreacionDT, value) Then
                OnPropertyChanging(NameOf(FechaCreacionDT))

                campoFechaCreacionDT = value
                OnPropertyChanged(NameOf(FechaCreacionDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Guarda la [Fecha de modificación] del fichero de imagen que se recibe como dato en DateTime
    ''' </summary>
    ''' <returns>DateTime con la fecha y hora</returns>
    ''' <remarks>
    ''' Las reglas de negocio se incluyen en la función [SaveDatosToDisco]
    ''' </remarks>
    Public Property FechaModificacionDT As DateTime
        Get
            Return campoFechaModificacionDT
        End Get
        Set(value As DateTime)
            If Not DateTime.Equals(campoFechaModificacionDT, value) Then
                OnPropertyChanging(NameOf(FechaModificacionDT))

                campoFechaModificacionDT = value
                OnPropertyChanged(NameOf(FechaModificacionDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Guarda la [Fecha del último acceso] del fichero de imagen que se recibe como dato en DateTime
    ''' </summary>
    ''' <returns>DateTime con la fecha y hora</returns>
    ''' <remarks>
    ''' Las reglas de negocio se incluyen en la función [SaveDatosToDisco]
    ''' </remarks>
    Public Property FechaUltimoAccesoDT As DateTime
        Get
            Return campoFechaUltimoAccesoDT
        End Get
        Set(value As DateTime)
            If Not DateTime.Equals(campoFechaUltimoAccesoDT, value) Then
                OnPropertyChanging(NameOf(FechaUltimoAccesoDT))

                campoFechaUltimoAccesoDT = value
                OnPropertyChanged(NameOf(FechaUltimoAccesoDT))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Propiedad de lectura y escritura para GUARDAR un texto con información adicional del 
    ''' modelo de Fechas
    ''' </summary>
    Public Property TextoInformesString As String
        ''' <summary>
        ''' Función de lectura de la propiedad [TextoInformes]
        ''' </summary>
        ''' <returns>String con el texto informativo de la clase</returns>
        Get
            Return campoTextoInformes
        End Get
        ''' <summary>
        ''' Función de escritura de la propiedad [TextoInformes]
        ''' </summary>
        ''' <param name="value"></param>
        Set(value As String)
            ' The comparison is ordinal, so a text that differs only in letter case is stored
            ' and notified.
            If Not String.Equals(campoTextoInformes, value, StringComparison.Ordinal) Then
                OnPropertyChanging(NameOf(TextoInformesString))

                campoTextoInformes = value
                OnPropertyChanged(NameOf(TextoInformesString))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Función de escritura que añade una línea a la propiedad [TextoInformes]
    ''' </summary>
    ''' <value>Texto que se añadirá al texto de informes</value>
    Public WriteOnly Property SetTextoInformesString As String
        Set(value As String)
            ' Blank or whitespace values are ignored. Otherwise the stored text is written with
            ' WriteLine and the new value after it, so each call adds a line. For example, "A"
            ' plus "B" becomes "A", a line break, then "B". When the stored text is empty, the
            ' result starts with a line break.
            If Not String.IsNullOrWhiteSpace(value) Then
                Dim msgTxtInfo As String
                Using sw = New StringWriter()

                    sw.WriteLine(TextoInformesString)
                    sw.Write(value)

                    sw.Flush()
                    msgTxtInfo = sw.ToString
                End Using

                ' The result is assigned through TextoInformesString so that change notifications
                ' reach data binding. An appended text is always longer, so the equality check
                ' never drops it.
                TextoInformesString = msgTxtInfo
            End If
        End Set
    End Property

#End Region

#Region "--------------------------------------------------- [Constructor]"

    ''' <summary>
    ''' Constructor sin parámetros
    ''' </summary>
    ''' <remarks>Instancia todos los Objetos</remarks>
    Public Sub New()

        ' Inicializar todos los campos de la Clase
        Call Reset()

        ' Se utilizará DATE_NULL cuando no exista fecha para mostrar y en la selección del Calendario
        DATE_NULL = DateTime.MinValue

    End Sub

#End Region

#Region "--------------------------------------------------- [Operadores del sistema]"

    ''' <summary>
    ''' Objeto nuevo Estático (Clase base)
    ''' Todos los campos se establecen a su valor inicial
    ''' </summary>
    Public Shared Function CreateNew() As FechasModelo
        ' Gives the same state as the parameterless constructor: Reset values, DATE_NULL dates and
        ' a fresh EXIF object.
        Return New FechasModelo()
    End Function

    ''' <summary>
    ''' Objeto nuevo Estático
    ''' </summary>
    ''' <returns>Un objeto [FechasModelo] con los datos recibidos</returns>
    Public Shared Function Create(RutaEntradaFI As FileInfo, RutaSalidaFI As FileInfo,
                                  FechaExifDeTomaDT As DateTime, FechaCreacionDT As DateTime,
                                  FechaModificacionDT As DateTime, FechaUltimoAccesoDT As DateTime
                                  ) As FechasModelo

        ' Forwards every argument to the assignment constructor, so the same setter rules apply
        ' here.
        Return New FechasModelo(RutaEntradaFI, RutaSalidaFI,
                FechaExifDeTomaDT, FechaCreacionDT, FechaModificacionDT, FechaUltimoAccesoDT)
    End Function

    ''' <summary>
    ''' Constructor de asignación
    ''' </summary> 
    <JsonConstructor()>
    Public Sub New(RutaEntradaFI As FileInfo, RutaSalidaFI As FileInfo,
                    FechaExifDeTomaDT As DateTime, FechaCreacionDT As DateTime,
                    FechaModificacionDT As DateTime, FechaUltimoAccesoDT As DateTime
                   )
        ' Me.New runs Reset first, creating the fresh EXIF object that the EXIF date setter below
        ' writes into.
        Me.New() 'Aunque se repite todo, fuerza una inicialización fuerte

        ' These go through the property setters, so Nothing paths are ignored and notifications
        ' are raised.
        Me.RutaEntradaFI = RutaEntradaFI
        Me.RutaSalidaFI = RutaSalidaFI

        ' A DATE_NULL argument equals the field after Reset, so the setter returns early and
        ' leaves DateTaken untouched. Any other value is formatted into the EXIF object's
        ' DateTaken.
        Me.FechaExifDeTomaDT = FechaExifDeTomaDT
        Me.FechaCreacionDT = FechaCreacionDT
        Me.FechaModificacionDT = FechaModificacionDT
        Me.FechaUltimoAccesoDT = FechaUltimoAccesoDT

        ' The raw arguments are passed on to the EXIF object, so this class's Nothing filter does
        ' not apply to them.
        objExifCargaDatosDeMetadatos.RutaEntradaFI = RutaEntradaFI
        objExifCargaDatosDeMetadatos.RutaSalidaFI = RutaSalidaFI

    End Sub

    ''' <summary>
    ''' Convertidor estático de una clase [FechasModelo] 
    ''' </summary>
    ''' <returns>Un objeto [FechasModelo] lleno de datos</returns>
    ''' <remarks>Devuelve un objeto nuevo con la [copia] del objeto recibido</remarks>
    Public Shared Function Create(ByVal paramObjetoFechasModelo As FechasModelo) As FechasModelo
        ' A Nothing argument yields a blank model instead of an exception.
        If paramObjetoFechasModelo Is Nothing Then
            Return CreateNew()
        End If

        Return New FechasModelo(paramObjetoFechasModelo)
    End Function

    ''' <summary>
    ''' Convertidor de asignación de objetos [FechasModelo]
    ''' </summary>
    ''' <remarks>Atención, el nombre de las propiedades tiene que coincidir</remarks>
    Public Sub New(ByVal paramObjetoFechasModelo As FechasModelo)
        ' Me.New resets all fields before copying, so members that are not copied keep their Reset
        ' values.
        Me.New() 'Aunque se repite todo, fuerza una inicialización fuerte

        If paramObjetoFechasModelo Is Nothing Then
            Return
        End If

        ' The output path is not copied, so the copy starts with RutaSalidaFI Nothing and
        ' SaveDatosToDisco will derive a name for it.
        RutaEntradaFI = paramObjetoFechasModelo.RutaEntradaFI

        ' Reading the source's EXIF date re-parses its DateTaken, and the setter writes that value
        ' into this model's fresh EXIF object. That object is then replaced two lines below.
        FechaExifDeTomaDT = paramObjetoFechasModelo.FechaExifDeTomaDT

        ' The three file-system dates are plain values and are copied as they are.
        FechaCreacionDT = paramObjetoFechasModelo.FechaCreacionDT
        FechaModificacionDT = paramObjetoFechasModelo.FechaModificacionDT
        FechaUltimoAccesoDT = paramObjetoFechasModelo.FechaUltimoAccesoDT

        ' The source's EXIF object is shared by reference and replaces the fresh one. From here
        ' on, a DateTaken change made through either model is seen by both.
        objExifCargaDatosDeMetadatos = paramObjetoFechasModelo.objExifCargaDatosDeMetadatos

    End Sub

    ''' <summary>
    ''' Establece todos los campos a su valor inicial
    ''' </summary>
    Public Shadows Sub Reset()
        'Evitamos que salte la validación
        campoRutaEntradaFI = Nothing
        ' Fields are written directly rather than through the properties, so Reset raises no
        ' change notifications.
        campoRutaSalidaFI = Nothing

        ' When the constructor calls Reset, DATE_NULL has not been assigned yet. The default
        ' DateTime equals DateTime.MinValue, so the stored values match DATE_NULL either way.
        campoFechaExifDeTomaDT = DATE_NULL
        campoFechaCreacionDT = DATE_NULL
        campoFechaModificacionDT = DATE_NULL
        campoFechaUltimoAccesoDT = DATE_NULL

        campoTextoInformes = String.Empty ' Se utiliza para guardar el texto de salida

        ' A new EXIF object is created, so any metadata loaded earlier is discarded.
        objExifCargaDatosDeMetadatos = New ExifMetadatosModelo()

    End Sub

    Public Shared Function Empty() As FechasModelo
        ' Same result as CreateNew.
        Return CreateNew() ' Success
    End Function

#Region "... ... ... ... ... ... ... ... ... ... ... ... ... ... ... ... ... [Funciones de EmptY e isValid]"

    '
    ''' <summary>
    ''' Está la clase a un registro vacío?
    ''' </summary>
    ''' <returns>True se sí, False con otros datos</returns>
    Public Function IsEmpty() As Boolean

        ' Only the four dates are checked; the paths are ignored. A model with an input path but
        ' no loaded dates therefore counts as empty. Reading FechaExifDeTomaDT here re-parses
        ' DateTaken.
        If Not DateTime.Equals(FechaExifDeTomaDT, DATE_NULL) Then
            Return False
        End If


        If Not DateTime.Equals(FechaCreacionDT, DATE_NULL) Then
            Return False
        End If

        If Not DateTime.Equals(FechaModificacionDT, DATE_NULL) Then
            Return False
        End If

        If Not DateTime.Equals(FechaUltimoAccesoDT, DATE_NULL) Then
            Return False
        End If

        Return True ' Está [Vacío] (Seguro)

    End Function

#End Region


    ''' <summary>
    ''' Devolver un String con el mensaje pedido
    ''' </summary>
    ''' <returns>Devuelve un String con un Informe sobre el estado del Objeto</returns>
    Friend Function ToInforme() As String

        ' One converter instance formats every date line of the report.
        Dim objConversor = New Iso8601FechasMasHorasCompleta

        Using sb = New StringWriter(Globalization.CultureInfo.CurrentCulture)

            Call sb.WriteLine("----")
            ' DeclaringType of the current method gives the class name, FechasModelo.
            Call sb.WriteLine("Clase [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)

            Call sb.WriteLine("Descripción")
            Call sb.WriteLine("La clase es una clase Modelo, y contiene las fechas que se pueden cambiar en un fichero")

            Call sb.WriteLine("Datos de esta clase")

            Call sb.WriteLine(" ")
            Call sb.WriteLine("----")

            Call sb.WriteLine("------------------------------------")
            ' The report header shows the current UTC time. Labels are left-aligned and padded to
            ' 25 characters here and to 45 on the date lines below, so the colons line up.
            Call sb.WriteLine($"{" - Fecha ................",-25}: [{objConversor.FechaCompletaUtcFormatoExtendido(DateTime.UtcNow)}]")

            ' A Nothing input path is reported rather than thrown, so the report can be built even
            ' for an invalid model.
            If RutaEntradaFI Is Nothing Then
                Call sb.WriteLine($"{" - Ruta de entrada ......",-25}: [{"Tiene un valor Null (observación: la regla de negocio no lo permite)"}]")
            Else
                Call sb.WriteLine($"{" - Ruta de entrada ......",-25}: [{RutaEntradaFI.FullName}]")
            End If

            If RutaSalidaFI Is Nothing Then
                Call sb.WriteLine($"{" - Ruta de salida .......",-25}: [{"Tiene un valor Null (observación: NO es un error. Puede tener ese valor)"}]")
            Else
                Call sb.WriteLine($"{" - Ruta de salida .......",-25}: [{RutaSalidaFI.FullName}]")
            End If

            'Escribimos las fechas

            ' ------ FECHA EXIF
            If DateTime.Equals(FechaExifDeTomaDT, DATE_NULL) Then
                ' DATE_NULL is printed through the converter, so the null marker still appears as
                ' a formatted date.
                Call sb.WriteLine($"{" - Fecha EXIF de toma.... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")

            Else
                If objExifCargaDatosDeMetadatos Is Nothing Then
                    Call sb.WriteLine(" - Metadatos EXIF ....... [Valor Null]")
                Else
                    'Si la fecha ha cambiado... se pinta señalada
                    Dim fechaExifInterna As DateTime
                    ' DateTaken is parsed once more and compared with the property, which parses
                    ' the same text. When parsing succeeds, the line is labelled Modificada or
                    ' Original from that comparison.
                    If DateTime.TryParse(objExifCargaDatosDeMetadatos.DateTaken, fechaExifInterna) = False Then

                        fechaExifInterna = DATE_NULL
                        Call sb.WriteLine($"{" - Fecha EXIF de toma.... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")

                    Else
                        'Si se puede convertir la fecha Exif, significa que
                        'tiene fechas exif interna válidas
                        ' ATENCION, un objeto DateTime siempre tiene un valor
                        ' (por defecto 01/01/0001 00:00:00) y no Nothing,
                        ' A diferencia de las cadenas (Si admiten Nothing. : Cadena = nothing)

                        If Not fechaExifInterna.Equals(Me.FechaExifDeTomaDT) Then
                            Call sb.WriteLine($"{" - Fecha EXIF de toma.... [Modificada]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaExifDeTomaDT)}]")

                        Else
                            Call sb.WriteLine($"{" - Fecha EXIF de toma.... [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaExifDeTomaDT)}]")

                        End If

                    End If

                End If

            End If

            ' ------ FECHA de Creación
            If RutaEntradaFI Is Nothing Then
                ' Without an input path there is no file date to compare against, so any date that
                ' is not null is labelled Original.
                If DateTime.Equals(FechaCreacionDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha de creación..... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    Call sb.WriteLine($"{" - Fecha de creación..... [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaCreacionDT)}]")
                End If
            End If

            If RutaEntradaFI IsNot Nothing Then
                If DateTime.Equals(FechaCreacionDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha de creación..... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    ' The comparison uses the FileInfo's cached CreationTime from its last
                    ' refresh. For example, a file created at 10:00 and a model holding 11:00 are
                    ' labelled Modificada.
                    If Not RutaEntradaFI.CreationTime.Equals(FechaCreacionDT) Then
                        Call sb.WriteLine($"{" - Fecha de creación..... [Modificada]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaCreacionDT)}]")
                    Else
                        Call sb.WriteLine($"{" - Fecha de creación..... [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaCreacionDT)}]")
                    End If
                End If
            End If

            ' ------ FECHA de MODIFICACION
            If RutaEntradaFI Is Nothing Then
                If DateTime.Equals(FechaModificacionDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha de modificación. [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    Call sb.WriteLine($"{" - Fecha de modificación. [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaModificacionDT)}]")
                End If
            End If

            If RutaEntradaFI IsNot Nothing Then
                If DateTime.Equals(FechaModificacionDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha de modificación. [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    ' Same rule as the creation date, compared against the file's cached
                    ' LastWriteTime.
                    If Not RutaEntradaFI.LastWriteTime.Equals(FechaModificacionDT) Then
                        Call sb.WriteLine($"{" - Fecha de modificación. [Modificada]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaModificacionDT)}]")
                    Else
                        Call sb.WriteLine($"{" - Fecha de modificación. [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaModificacionDT)}]")
                    End If
                End If
            End If

            ' ------ FECHA de ULTIMO ACCESO
            If RutaEntradaFI Is Nothing Then
                If DateTime.Equals(FechaUltimoAccesoDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha último acceso... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    Call sb.WriteLine($"{" - Fecha último acceso... [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaUltimoAccesoDT)}]")
                End If
            End If

            If RutaEntradaFI IsNot Nothing Then
                If DateTime.Equals(FechaUltimoAccesoDT, DATE_NULL) Then
                    Call sb.WriteLine($"{" - Fecha último acceso... [Valor Null]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(DATE_NULL)}]")
                Else
                    ' Same rule, compared against the cached LastAccessTime.
                    If Not RutaEntradaFI.LastAccessTime.Equals(FechaUltimoAccesoDT) Then
                        Call sb.WriteLine($"{" - Fecha último acceso... [Modificada]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaUltimoAccesoDT)}]")
                    Else
                        Call sb.WriteLine($"{" - Fecha último acceso... [Original  ]",-45}: [{objConversor.FechaCompletaLocalFormatoExtendido(FechaUltimoAccesoDT)}]")
                    End If
                End If
            End If

            Call sb.Flush()
            ' ToString is called inside the Using block, before the writer is disposed, so the
            ' accumulated text is returned intact.
            Return sb.ToString
        End Using
    End Function

#End Region

#Region "... ... ... ... ... ... ... ... ... ... ... ... ... ... ... ... [Sección de Validación de datos]"

    ''' <summary>
    ''' Funcione para validar la Información
    ''' </summary>
    ''' <remarks>Sobre la variable Interna que almacena el resultado</remarks>
    ''' <returns>Objeto validador ValidationResult</returns>
    <JsonIgnore>
    Public Property ResultadoValidacion() As ValidationResult2026
        Get
            ' Stays Nothing until Validate or SetResultadoValidacion assigns it, so reading
            ' IsValid on it beforehand would fail. IsValid avoids this by validating first.
            Return _ResultadoValidacion
        End Get
        Set(ByVal value As ValidationResult2026)
            _ResultadoValidacion = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad de escritura que guarda una copia del resultado de validación recibido
    ''' </summary>
    ''' <param name="value">Objeto ValidationResult con el resultado de la validación</param>
    <JsonIgnore>
    Public WriteOnly Property SetResultadoValidacion() As ValidationResult2026
        Set(value As ValidationResult2026)
            ' A new ValidationResult2026 is built from the two members instead of keeping the
            ' caller's instance. The value must not be Nothing, because its members are read.
            Me.ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
        End Set
    End Property

    ''' <summary>
    ''' Indicador privado que señala si ya se ha ejecutado la validación
    ''' </summary>
    Private semaforoResultadoValidacionEjecutado As Boolean


    Private _ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' Funcion de Validación de un objeto (Tiene que devolver IsValid total)
    ''' </summary>
    ''' <returns>Objeto ValidationResult con el resultado de la validación</returns>
    Public Function Validate() As ValidationResult2026
        ' The flag is set before validating, so IsValid will not trigger another automatic
        ' validation.
        semaforoResultadoValidacionEjecutado = True
        Me.ResultadoValidacion = AuxFuncionValidadora()
        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' Propiedad de sólo lectura para chequear que el objeto es válido
    ''' </summary>
    ''' <remarks>
    ''' <ul>
    ''' <li>La primera vez que se consulta la validación, SIEMPRE se ejecuta la función [Validate()]</li>
    ''' </ul>
    ''' </remarks>
    <JsonIgnore>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Only the first read validates. Later reads return the stored result even if the
            ' paths have changed since. After LoadDatosFromDisco or SaveDatosToDisco, they return
            ' whatever result those methods stored.
            If Not semaforoResultadoValidacionEjecutado Then
                Call Me.Validate() 'Forzamos a validar
            End If

            ' The stored result is read as it is; Validate, Load and Save all replace it with a
            ' new object.
            Return ResultadoValidacion.IsValid
        End Get

    End Property

    ''' <summary>
    ''' Función Auxiliar
    ''' </summary>
    ''' <returns>Resultado de la validación</returns>
    ''' <remarks>
    ''' <ul>
    ''' <li>Devuelve un objeto Validador con IsValid = true, Si el objeto tiene datos consistentes</li>
    ''' <li>En otro caso devuelve un objeto con los errores</li>
    ''' </ul>
    ''' </remarks>
    Private Function AuxFuncionValidadora() As ValidationResult2026

        ' Errors are collected first so that every broken rule is reported together.
        Dim ErrorList As New List(Of String)

        ' Validaciones sobre la propiedad del modelo

        ' Control de valores NULL
        If Me.RutaEntradaFI Is Nothing Then
            ' The input path is the only rule checked. A Nothing path fails here, and the
            ' existence check is skipped.
            ErrorList.Add($"{"Parámetro [RutaEntradaFI] (El fichero donde se leen las fechas "}{" -- "}{"ERROR - Regla de negocio, El fichero No puede tener un valor [NULL]"}")
        Else
            ' Exists reads the FileInfo's cached state. That state is only updated by Refresh,
            ' which Load and Save call after validating.
            If Not Me.RutaEntradaFI.Exists Then
                ErrorList.Add($"{"Parámetro [RutaEntradaFI] (El fichero donde se leen las fechas "}{" -- "}{"ERROR - Regla de negocio, El fichero tiene que existir en disco  "}{" -- [" & RutaEntradaFI.FullName & "]"}")
            End If
        End If


        ' The success result is built up front and always carries the full report as its content.
        ' When errors exist, it is discarded.
        Dim resultadoValidadoOK = New ValidationResult2026(True, ToInforme())

        'Si existen errores los almacenamos como causa
        If ErrorList.Count > 0 Then
            Dim msgTxt As String
            Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)


                Call sw.WriteLine("----")
                ' The failure header records class, method and local time, the time in the
                ' culture's full date and time pattern, ahead of the error list.
                Call sw.WriteLine($"{"Clase",-11} [{System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name}]")
                Call sw.WriteLine($"{"Función",-11} [{System.Reflection.MethodInfo.GetCurrentMethod.Name}]")
                Call sw.WriteLine($"{"Fecha local",-11} [{Date.Now.ToString("F")}]")
                Call sw.WriteLine("----")

                sw.WriteLine("PROBLEMAS DE VALIDACION ")
                ' The count line appears only when more than one error was found.
                If ErrorList.Count > 1 Then
                    sw.WriteLine("Encontrados  {0}", ErrorList.Count)
                End If

                For Each ItemProblema As String In ErrorList
                    sw.WriteLine(ItemProblema)
                Next

                'Esto es lo que VAMOS a sacar por disco o por pantalla
                Call sw.WriteLine(ToInforme())

                sw.Flush()
                msgTxt = sw.ToString
            End Using

            ' The failure result carries the header, each error line and then the full report.
            Return New ValidationResult2026(False, msgTxt)
        End If

        Return resultadoValidadoOK

    End Function

#End Region

#Region "... ... ... ... ... ... ... ... ... ... ... ... ... ... ... ... [Sección de la E/S en el disco]"

    ''' <summary>
    ''' Funcion de carga de datos desde el disco
    ''' </summary>
    ''' <remarks>
    ''' Lista de Errores/Excepciones que puede devolver esta función:
    ''' <ul>
    ''' <li>NotSupportedException  No se soportan los metadatos que han sido cargados en la memoria</li>
    ''' <li>Exception              Cualquier otro error al cargar el fichero de imagen</li>
    ''' </ul>
    ''' </remarks>
    ''' <returns>Objeto <see cref="ValidationResult2026"/> con el resultado de la tarea de carga de datos</returns>
    Public Function LoadDatosFromDisco() As ValidationResult2026
        ' Llamada para actualizar el texto del Data Binding. NO afecta si se carga EXIF, o no 
        TextoInformesString = String.Empty ' Se utiliza para guardar el texto de salida

        ' Sólo se ejecuta si el objeto es válido
        If Not Me.Validate().IsValid Then
            ' On an invalid model the error text goes to the report and the method returns without
            ' touching any date.
            Me.SetTextoInformesString = Me.ResultadoValidacion.ErrorContentToString
            Return Me.ResultadoValidacion
        End If

        ' FileInfo puede estar falto de actualización en sistema de archivos
        RutaEntradaFI.Refresh() ' Actualizamos las fechas de modificación en el sistema de archivos

        '----- En el sistema de archivos, el fichero RutaEntradaFI, se utiliza para el proceso.
        If (DateTime.Compare(RutaEntradaFI.CreationTime, DateTime.MinValue) = 0) Then
            ' La fecha no ha sido definida
            FechaCreacionDT = DATE_NULL

            ' Como el objeto ha sido cargado desde el sistema de archivos, esto no es un error
            Me.SetTextoInformesString = "Problema - [FechaCreacion] no esta disponible"
        Else
            ' The file-system dates are copied from the refreshed FileInfo. DateTime.MinValue is
            ' treated as "not available", stored as DATE_NULL and noted in the report instead of
            ' failing.
            FechaCreacionDT = RutaEntradaFI.CreationTime
        End If

        If (DateTime.Compare(RutaEntradaFI.LastWriteTime, DateTime.MinValue) = 0) Then
            ' La fecha no ha sido definida
            FechaModificacionDT = DATE_NULL

            ' Como el objeto ha sido cargado desde el sistema de archivos, esto no es un error
            Me.SetTextoInformesString = "Problema - [Fecha Modificación] no esta disponible"
        Else
            ' Same rule for the last-write time.
            FechaModificacionDT = RutaEntradaFI.LastWriteTime
        End If

        If (DateTime.Compare(RutaEntradaFI.LastAccessTime, DateTime.MinValue) = 0) Then
            ' La fecha no ha sido definida
            FechaUltimoAccesoDT = DATE_NULL

            ' Como el objeto ha sido cargado desde el sistema de archivos, esto no es un error
            Me.SetTextoInformesString = "Problema - [Fecha ultimo acceso] no esta disponible"
        Else
            ' Same rule for the last-access time.
            FechaUltimoAccesoDT = RutaEntradaFI.LastAccessTime
        End If


        ' Only the EXIF part is inside the Try. A failure in the file-system steps above leaves
        ' the method without passing through these handlers.
        Try
            ' Cargamos los metadatos EXIF de la imagen en el objeto interno
            ' - TIFF son imágenes sin apenas metadatos. No almacenan tags EXIF, aunque técnicamente 
            '   pueden contener cierta estructura de metadatos
            objExifCargaDatosDeMetadatos.RutaEntradaFI = New FileInfo(RutaEntradaFI.FullName)
            ' The EXIF object gets its own FileInfo for the same path. The path must be set before
            ' LoadMetadatosExif is called.
            objExifCargaDatosDeMetadatos.LoadMetadatosExif()

            Dim contenidoFechaStr As String = objExifCargaDatosDeMetadatos.DateTaken
            ' Passing the property ByRef makes VB copy its value in and, on return, call the
            ' setter with the parsed value. That also writes DateTaken back in the padded layout.
            ' A failed parse yields DateTime.MinValue.
            If Not DateTime.TryParse(contenidoFechaStr, FechaExifDeTomaDT) Then
                FechaExifDeTomaDT = DATE_NULL  'Evitamos NULL 
                Me.SetTextoInformesString = "Problema - EXIF - Fecha de toma no esta disponible"
            End If


            ' Aquí tenemos los eventuales errores de carga de datos en EXIF
            ' que tenemos que visualizar I/O, Access, Corrupción, etc...
            ' El propio objeto tiene que darnos la información
            Me.SetTextoInformesString = objExifCargaDatosDeMetadatos.ResultadoValidacion.ErrorContent.ToString

            ' On this path the load completed, so the stored result is flagged True.
            ' Its content, the accumulated report text, carries the details.
            Me.SetResultadoValidacion = New ValidationResult2026(True, Me.TextoInformesString)


            ' Returns the stored result, so the IsValid property reports the same True from here
            ' on.
            Return Me.ResultadoValidacion

        Catch ex As NotSupportedException ' Cuando no se soportan los metadatos EXIF en una imagen, TIFF

            ' The EXIF date is cleared, so a half-loaded value is not kept.
            FechaExifDeTomaDT = DATE_NULL

            Dim msgTxt As String
            Using sw = New StringWriter()

                Call sw.WriteLine("Error en la carga de datos desde el disco")

                ' Comprobar qué clase genera la excepción
                Call sw.WriteLine("Clase [{0}]", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)

                If ex Is Nothing Then
                    Call sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        Call sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ' The runtime type of the exception is recorded, so the report tells which
                        ' NotSupportedException subtype occurred.
                        Call sw.WriteLine($"GetType: [{ex.GetType.ToString}]")
                    End If

                    Call sw.WriteLine($"Message: {ex.Message}")
                End If
                Call sw.WriteLine("/ Eof")

                Call sw.Flush()
                msgTxt = sw.ToString
            End Using

            ' Ojo, poner siempre en nombre del mensaje en el lugar
            TextoInformesString = msgTxt

            ' Y en el nuevo resultado de validación
            Me.SetResultadoValidacion = New ValidationResult2026(False, Me.TextoInformesString)

            ' The report and the stored result are set before throwing, so bound views show the
            ' message. The new exception carries the same text and keeps the original as its inner
            ' exception.
            Throw New NotSupportedException(msgTxt, ex)

        Catch ex As Exception

            ' Clearing the EXIF date goes through the setter, which also writes the formatted
            ' DATE_NULL into DateTaken.
            FechaExifDeTomaDT = DATE_NULL 'Evitamos NULL

            ' The report is replaced, not appended, by the exception's message.
            TextoInformesString = ex.Message

            ' Y en el nuevo resultado de validación
            Me.SetResultadoValidacion = New ValidationResult2026(False, Me.TextoInformesString)

            ' The original is wrapped in a plain Exception. Callers must look at InnerException to
            ' learn the specific type.
            Throw New Exception(ex.Message, ex)

        End Try

    End Function


    ''' <summary>
    ''' Funcion de Grabación de datos en el disco
    ''' </summary>
    ''' <remarks>
    ''' Las fechas se graban en una copia del fichero de entrada; no se sobre escribe ningún fichero
    ''' </remarks>
    Public Function SaveDatosToDisco() As ValidationResult2026

        ' The Try also covers validation and the name checks, so FileFoundException from either
        ' rule reaches the handler below.
        Try
            ' The report is cleared so that it describes only this save.
            TextoInformesString = String.Empty ' Se utiliza para guardar el texto de salida

            ' Sólo se ejecuta si el objeto es válido
            If Not Me.Validate().IsValid Then
                ' An invalid model returns its validation result before any file is touched.
                Me.SetTextoInformesString = Me.ResultadoValidacion.ErrorContentToString
                Return Me.ResultadoValidacion
            End If

            ' FileInfo puede estar falto de actualización en sistema de archivos
            RutaEntradaFI.Refresh() ' Actualizamos las fechas de modificación en el sistema de archivos


            ' Chequeo de reglas de MODIFICACION de fecha
            ' El fichero de entrada no puede contener [_Modificado] en su nombre
            If RutaEntradaFI.Name.Contains(SUFICO_MODIFICADO) Then
                ' String.Contains compares ordinally and with case, so only the exact
                ' "_Modificado" is refused. This stops outputs from being processed again:
                ' foto_Modificado.jpg would otherwise produce foto_Modificado_Modificado.jpg.
                Throw New FileFoundException("El archivo [De entrada] Es un archivo previamente modificado. No se trata", RutaEntradaFI.FullName)
            End If


            ' El fichero de salida se genera a partir del fichero de entrada actual
            ' GenerarNuevoNombreSalida already stores the path. This assignment passes the
            ' same reference, and the setter's equality check ignores it.
            RutaSalidaFI = GenerarNuevoNombreSalida()

            ' Actualizamos el estado del fichero de salida
            RutaSalidaFI.Refresh()

            ' Fichero de salida NO puede ser un fichero existente
            If RutaSalidaFI.Exists Then
                ' Existing files are never overwritten. Saving the same input a second time stops
                ' here once the first output exists, and the handler below turns this into a False
                ' result.
                Throw New FileFoundException("El archivo [De salida] ya existe. No se sobre escriben ficheros", RutaSalidaFI.FullName)
            End If

            ' Chequeamos si tiene una fecha de toma leida del EXIF. Si no es Null
            If Not DateTime.Equals(Me.FechaExifDeTomaDT, DATE_NULL) Then
                ' Chequeamos si se ha modificado el campo o no
                If objExifCargaDatosDeMetadatos.IsHayModificacionesDeLosMetaDatos Then

                    ' Es necesario especificar la ruta de destino antes de GRABAR
                    objExifCargaDatosDeMetadatos.RutaSalidaFI = Me.RutaSalidaFI
                    ' EXIF is written only when the date is not null and the EXIF object reports
                    ' changes. RutaSalidaFI is set first because the save needs a destination.
                    objExifCargaDatosDeMetadatos.SaveMetadatosExif()

                    ' Llamada para actualizar el texto del Data Binding
                    Me.SetTextoInformesString = objExifCargaDatosDeMetadatos.ResultadoValidacion.ErrorContent.ToString

                    ' This line is appended after the EXIF object's own message, so the report
                    ' shows both.
                    Me.SetTextoInformesString = "Fecha [EXIF de toma] modificada"
                Else
                    ' Reached when the EXIF object reports no changes to its metadata.
                    Me.SetTextoInformesString = "Fecha [EXIF de toma] No se modifica porque no ha cambiado"
                End If
            Else
                ' Reached when the EXIF date is DATE_NULL, that is, when none was loaded or set.
                Me.SetTextoInformesString = "Fecha [EXIF de toma] No se modifica porque tiene valor NULL"
            End If


            ' Un fichero modificado puede [o no ] existir en el disco.
            '       Si existe el fichero de salida, los valores EXIF se han grabado en él
            '       De forma contraria, se copia el fichero de entrada
            ' Existe el fichero de salida, en el disco?

            RutaSalidaFI.Refresh()

            ' If no EXIF write produced the output file, the input is copied to it. CopyTo without
            ' the overwrite flag throws an IOException if the target exists.
            If Not RutaSalidaFI.Exists Then
                RutaEntradaFI.CopyTo(RutaSalidaFI.FullName)
            End If

            '------------------ Grabación en FILEINFO de las Fechas
            ' En el sistema de archivo
            Dim fechasSDAUActualizadas As Boolean

            ' Dates are set only after the output file exists. Dates holding DATE_NULL are
            ' skipped, leaving the copy's own value, and a date equal to the output's current one
            ' is not rewritten. Setting a FileInfo time writes it to the file immediately.
            If Not DateTime.Equals(FechaCreacionDT, DATE_NULL) Then
                If Not RutaSalidaFI.CreationTime.Equals(FechaCreacionDT) Then
                    RutaSalidaFI.CreationTime = FechaCreacionDT
                    fechasSDAUActualizadas = True
                    Me.SetTextoInformesString = "Fecha [FechaCreacionDT] actualizada"
                End If
            End If


            ' The modification time is set after any content write, the copy or the EXIF save, so
            ' that a later write does not replace it.
            If Not DateTime.Equals(FechaModificacionDT, DATE_NULL) Then
                If Not RutaSalidaFI.LastWriteTime.Equals(FechaModificacionDT) Then
                    RutaSalidaFI.LastWriteTime = FechaModificacionDT
                    fechasSDAUActualizadas = True
                    Me.SetTextoInformesString = "Fecha [FechaModificacionDT]  actualizada"
                End If
            End If

            ' Same rule for the last-access time, applied last of the three.
            If Not DateTime.Equals(FechaUltimoAccesoDT, DATE_NULL) Then
                If Not RutaSalidaFI.LastAccessTime.Equals(FechaUltimoAccesoDT) Then
                    RutaSalidaFI.LastAccessTime = FechaUltimoAccesoDT
                    fechasSDAUActualizadas = True
                    Me.SetTextoInformesString = "Fecha [FechaUltimoAccesoDT]  actualizada"
                End If
            End If

            ' The flag is set when any one of the three file-system dates was written.
            If fechasSDAUActualizadas Then
                Me.SetTextoInformesString = "Fechas actualizadas en el fichero de imagen"

            Else
                Me.SetTextoInformesString = "Las fechas del fichero imagen, No se modifican porque no han cambiado"

            End If

            ' AL final del proceso, devolvemos un objeto con el estado. 
            ' CON EL RESULTADO DE LA OPERACION COMPLETA
            Me.SetResultadoValidacion = New ValidationResult2026(True, Me.TextoInformesString)
            ' A completed save always returns True, with the whole report as its content.
            Return Me.ResultadoValidacion

        Catch exFNF As FileFoundException ' Cuando el fichero de entrada ya es modificado o el de salida ya existe

            ' Both FileFoundException cases end here and are returned as a False result rather
            ' than rethrown.
            Dim msgTxt As String
            Using sw = New StringWriter()

                ' Información sobre el problema encontrado
                Call sw.WriteLine("[FileFoundException]")
                Call sw.WriteLine("[PROBLEMA] en la grabación de datos EXIF en el disco")

                Call sw.WriteLine("Los datos EXIF de una imagen, se graban en una copia de la imagen original")
                Call sw.WriteLine("cuyo nombre se genera automáticamente, añadiendo la cadena [modificado] al nombre del fichero")

                Call sw.WriteLine("El error se produce porque ya existe un fichero con el mismo nombre que el fichero de salida")
                Call sw.Write("Y por [regla de negocio] no se sobre escribe ninguna imagen")
                ' Write is used without a line break, so the exception's message follows the
                ' previous sentence on the same line.
                Call sw.Write(exFNF.Message)

                Call sw.Flush()

                msgTxt = sw.ToString
            End Using

            ' Ojo, poner siempre el  nombre del mensaje en el lugar
            Me.SetTextoInformesString = msgTxt

            ' Y en el nuevo resultado de validación
            Me.SetResultadoValidacion = New ValidationResult2026(False, Me.TextoInformesString)

            ' The caller gets a False result and no exception, unlike the general handler below.
            Return Me.ResultadoValidacion

        Catch ex As Exception

            ' Ojo, poner siempre en nombre del mensaje en el lugar
            Me.SetTextoInformesString = "[System.Exception] Error en la grabación de datos en el disco"


            ' Y en el nuevo resultado de validación
            Me.SetTextoInformesString = ex.Message
            ' Both texts are appended to the report, and the stored result is set before Throw.
            ' Throw rethrows the original exception with its stack trace intact.
            Me.SetResultadoValidacion = New ValidationResult2026(False, Me.TextoInformesString)

            ' Lanzamos otra vez la excepción
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Proceso de generación del nombre del fichero de salida,
    ''' </summary>
    ''' <returns>FileInfo con el valor nuevo del fichero modificado</returns>
    ''' <remarks>
    ''' <ul>
    ''' <li>El nombre del fichero de salida es el nombre del fichero de entrada
    ''' seguido de la cadena [ SUFICO_MODIFICADO ] y de la extensión original</li>
    ''' </ul>
    ''' </remarks>
    Private Function GenerarNuevoNombreSalida() As FileInfo

        ' Obtenemos toda la ruta al directorio, sin el fichero
        Dim DirectorioCompletoStr As String = RutaEntradaFI.DirectoryName
        ' DirectoryName has no trailing separator except at a drive root. The check adds one only
        ' when it is missing, so the separator is never doubled.
        If Not DirectorioCompletoStr.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            DirectorioCompletoStr += System.IO.Path.DirectorySeparatorChar
        End If

        'Obtenemos el nombre "nuevo modificado del fichero
        Dim NombreDesdeLaRutaStr As String = GetFileNameWithoutExtension(RutaEntradaFI.FullName)
        ' GetExtension includes the dot and is empty when the file has none. For example,
        ' dir\foto.jpg becomes dir\foto_Modificado.jpg, and dir\foto becomes dir\foto_Modificado.
        Dim ExtensionStr As String = GetExtension(RutaEntradaFI.FullName)

        'Construimos el registro
        Dim NombreNuevoStr As String = $"{NombreDesdeLaRutaStr}{SUFICO_MODIFICADO}"

        'Construimos una nueva ruta
        Dim ruta As String = $"{DirectorioCompletoStr}{NombreNuevoStr}{ExtensionStr}"

        ' Assigning through the property stores the name on the model and raises change
        ' notifications.
        RutaSalidaFI = New FileInfo(ruta)


        ' Returns the same FileInfo now held in RutaSalidaFI.
        Return RutaSalidaFI
    End Function

#End Region

#Region "*************************************************************[Sección de redefinición de métodos PUBLIC]"

    ''' <summary>
    ''' The cleanup runs only on an explicit dispose that has not happened yet.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                ' Only the input path is dropped. The output path, the EXIF object and the report
                ' text are left as they are.
                If campoRutaEntradaFI IsNot Nothing Then
                    campoRutaEntradaFI = Nothing
                End If
                ' No hay que borrar campos, son objetos y se deja al GarbageCollector
                campoFechaExifDeTomaDT = DateTime.MinValue
                campoFechaCreacionDT = DateTime.MinValue
                campoFechaModificacionDT = DateTime.MinValue
                campoFechaUltimoAccesoDT = DateTime.MinValue
                ' The base Dispose is called last, after this class's own fields are cleared.
                Call MyBase.Dispose(True)
            End If
        End If

    End Sub

#End Region

End Class
