Namespace Util.Ensamblado
''' <summary>
''' This class works like a command. Inputs are set through the constructor or the properties,
''' CanExecute validates them, and Execute builds the full file name in the folder for the route
''' type, creating that folder if it does not exist. The result is kept in
''' GetNombreCompletoFicheroString.
''' </summary>
Public Class GeneradorNombreCompletoFichero2024
    Implements Interfaces.ICommandSencilla
    Implements IDisposable


#Region "Implementación de la Interface ICommandSencilla con 2 miembros - CanExecute() - Execute() "
    ''' <summary>
    ''' Declaración del miembro  [CanExecuteChanged] de la interface.
    ''' No me funciono el vincular los dos, por lo que lo declaro aquí. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' Almacena el valor del estado del más reciente del meotod [CanExecute()]
    ''' </summary>
    ''' <remarks></remarks>
    Dim campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' Pregunta si esta clase se puede ejecutar, antes de llamar a [Execute]
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanExecute() As Boolean Implements Interfaces.ICommandSencilla.CanExecute

        'Valor retorno por la función 
        Dim localReturn As Boolean = True

        'Regla de negocio (1)
        'No se puede calcular nada si no tenemos la [ValorDeEntradaTipoDeRutaE] y [ValorDeEntradaNombreFicheroSinExtension]
        If ((Me.ValorDeEntradaTipoDeRutaE = 0) OrElse (String.IsNullOrWhiteSpace(Me.ValorDeEntradaNombreFicheroSinExtension))) Then
            localReturn = False
        End If

        'Regla de negocio (2)
        'Si no tengo el valor de la extensión no podemos hacer nada
        If (String.IsNullOrWhiteSpace(Me.ValorDeEntradaExtensionConPunto)) Then
            ' Neither rule returns early; the result can only go from True to False.
            ' CanExecuteChanged is raised only when the result differs from the previous call. The
            ' stored value starts as True, so the first call on a valid instance raises nothing.
            ' The stored value is updated before the event is raised, so a handler that calls
            ' CanExecute again does not raise it a second time.
            localReturn = False
        End If

        'Si ha habido cambio de estado de [CanExecute]
        'llamamos al evento [CanExecuteChanged] para actualizar el estado del botón en la GUI
        If (Not Object.Equals(
                    objA:=Me.campoCanExecuteAnterior,
                    objB:=localReturn)) Then

            'Es el caso de cambio de estado de [CanExecute]

            'Actualizamos el valor del campo del último cambio
            Me.campoCanExecuteAnterior = localReturn

            'Lanzamos el evento que indica que se ha producido un cambio de [CanExecute]
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End If

        'Retornamos el valor de la función 
        Return localReturn
    End Function

    ''' <summary>
    ''' Ejecuta el método que genera el nombre completo del fichero con los valores de entrada de la clase.
    ''' Si [CanExecute] no da el OK se genera un error de programación.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Execute() Implements Interfaces.ICommandSencilla.Execute

        ' Execute checks the rules again through CanExecute, so calling it can itself raise
        ' CanExecuteChanged. The FileInfo returned by GenerarNombreFicheroFI is discarded, and
        ' callers read GetNombreCompletoFicheroString instead.
        If (Not Me.CanExecute()) Then

            'Error de programación. 
            '[Execute] no puede ser utilizada si [CanExecute] no devuelve True.
            Call DisparararErrorExecute()

        Else

            'Caso correcto
            'El método [CanExecute] nos ha dado el OK 
            Call Me.GenerarNombreFicheroFI(
                        paramTipoDeRutaE:=Me.ValorDeEntradaTipoDeRutaE,
                        paramNombreFicheroSinExtension:=Me.ValorDeEntradaNombreFicheroSinExtension,
                        paramExtensionConPunto:=Me.ValorDeEntradaExtensionConPunto)

        End If

    End Sub

    ''' <summary>
    ''' Este método nunca debe de ser llamado, significará que se ha producionde un error de programación. 
    ''' Generaremos la excepcion correspondiente.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisparararErrorExecute()

        'Error de programación. 
        '[Execute] no puede ser utilizada si [CanExecute] no devuelve True.

        Dim localMsj As String

        ' One text is built here and used three times: as the log entry, as the text shown to the
        ' user, and as the exception message.
        Using writer As New System.IO.StringWriter(formatProvider:=System.Globalization.CultureInfo.CurrentCulture)

            writer.WriteLine("----")

            ' "F" is the full date and time pattern of the current culture, so the layout of this
            ' line varies with regional settings.
            writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))


            ' GetCurrentMethod here names DisparararErrorExecute, not Execute. For that reason the
            ' next line writes the interface member name as a literal.
            writer.WriteLine("ERROR {0} > {1} > {2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)

            writer.WriteLine("Esta FUNCION [{0}]", "ICommandSencilla.Execute")
            writer.WriteLine("Se encarga de generar un nombre completo de fichero en MIS carpetas auxiliares de MIS aplicaciones")
            writer.WriteLine("Por ejemplo, para los ficheros LOG que se graban en [Ruta de la Aplicación\DatosPrograma\Version\]")
            writer.WriteLine("----")
            writer.WriteLine("Recibe por parámetro:")
            writer.WriteLine("Un objeto [GeneradorRutaTipoDeRutaE] ")
            writer.WriteLine("Una cadena con (solo) el nombre de fichero")
            writer.WriteLine("Una extension")
            writer.WriteLine("----")
            writer.WriteLine("PROBLEMAS")
            writer.WriteLine("----")

            writer.WriteLine("Valores de las propiedades de la clase usadas por la función [ICommandSencilla.Execute]")

            ' Each input that breaks a rule is marked as an error. The label says [NULL] even when
            ' the value is empty or whitespace.
            If (Me.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.None) Then
                writer.WriteLine("{0,-30} [{1}]", "Parámetro RutaTipoDeRutaE ", "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                writer.WriteLine("{0,-30} [{1}]", "Parámetro RutaTipoDeRutaE ", Me.ValorDeEntradaTipoDeRutaE.ToString())
            End If

            If (String.IsNullOrWhiteSpace(Me.ValorDeEntradaNombreFicheroSinExtension)) Then
                writer.WriteLine("{0,-30} [{1}]", "Parámetro NombreFicheroSinExtension", "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                writer.WriteLine("{0,-30} [{1}]", "Parámetro NombreFicheroSinExtension", Me.ValorDeEntradaNombreFicheroSinExtension)
            End If

            If (String.IsNullOrWhiteSpace(Me.ValorDeEntradaExtensionConPunto)) Then
                writer.WriteLine("{0,-30} [{1}]", "Parámetro ParámetroExtensionConPunto", "ERROR - Regla de negocio, No puede tener un valor [NULL]")
            Else
                writer.WriteLine("{0,-30} [{1}]", "Parámetro ParámetroExtensionConPunto", Me.ValorDeEntradaExtensionConPunto)
            End If

            writer.WriteLine("/ Eof")

            writer.Flush()

            localMsj = writer.ToString()
        End Using

        Using miLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            miLog.WriteEntryError(localMsj, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_48_Ensamblado\GeneradorNombreCompletoFichero2024.vb")
        End Using


        ' The report is shown through MostarTextoToNotePad before the exception is thrown.
        Call Dll_Infraestructura2026.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(localMsj)

        ' This method always throws; it never returns normally. The report is written to the log
        ' and shown before the throw, so it stays visible even if a caller catches the exception.
        Throw New ArgumentException(localMsj)

    End Sub

#End Region

#Region "Constructores de la clase "

    ''' <summary>
    ''' Constructor [new()] de fábricas de clases no abstractas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateNew() As GeneradorNombreCompletoFichero2024
        ' The instance starts with None and empty strings, so CanExecute returns False until the
        ' name, the extension and the route type are set.
        Dim rpta As New GeneradorNombreCompletoFichero2024
        Return rpta
    End Function

    ''' <summary>
    ''' Constructor de fabricas con parámetros.
    ''' Está disponible para los usos de los test 
    ''' Al llamar al mismo, la clase  será generada con ese valor en esas propiedades.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(
                                paramTipoDeRutaE As GeneradorRutaTipoDeRutaE,
                                paramNombreFicheroSinExtension As String,
                                paramExtensionConPunto As String
                                ) As GeneradorNombreCompletoFichero2024

        ' The properties are assigned after the Protected constructor runs, so Nothing values pass
        ' here without the checks the public constructor makes. CanExecute treats Nothing the same
        ' as empty.
        Return New GeneradorNombreCompletoFichero2024 With {
            .ValorDeEntradaTipoDeRutaE = paramTipoDeRutaE,
            .ValorDeEntradaNombreFicheroSinExtension = paramNombreFicheroSinExtension,
            .ValorDeEntradaExtensionConPunto = paramExtensionConPunto
            }

    End Function

    ''' <summary>
    ''' Constructor principal de clases base.
    ''' Su mision es inicializar los valores de los campos.
    ''' No recibe parámetros.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()

        'Valores iniciales de las propiedades
        Me.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.None
        ' Both strings start as empty rather than Nothing. GenerarNombreFicheroFI calls ToUpper on
        ' the stored values, so this is what makes a fresh instance usable there.
        Me.ValorDeEntradaNombreFicheroSinExtension = String.Empty
        Me.ValorDeEntradaExtensionConPunto = String.Empty

    End Sub

    ''' <summary>
    ''' Constructor (heredado) de clases con dependencia 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(
                   paramTipoDeRutaE As GeneradorRutaTipoDeRutaE,
                   paramNombreFicheroSinExtension As String,
                   paramExtensionConPunto As String
                   )

        'Llamada al constructor principal 
        MyClass.New()


        'Validar campos obligatorios 

        If (paramNombreFicheroSinExtension Is Nothing) Then
            ' Only Nothing is rejected here. Empty or whitespace values and the route type are
            ' accepted, and CanExecute rejects them later.
            Throw New ArgumentNullException(paramName:=NameOf(paramNombreFicheroSinExtension))
        End If

        If (paramExtensionConPunto Is Nothing) Then
            Throw New ArgumentNullException(paramName:=NameOf(paramExtensionConPunto))
        End If


        'Valores que se pasan a la clase 
        Me.ValorDeEntradaTipoDeRutaE = paramTipoDeRutaE
        Me.ValorDeEntradaNombreFicheroSinExtension = paramNombreFicheroSinExtension
        Me.ValorDeEntradaExtensionConPunto = paramExtensionConPunto

    End Sub

#End Region

#Region "Propiedades de la clase "

    ''' <summary>
    ''' Nombre completo (ruta + nombre de fichero + extension) del nombre de fichero
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property GetNombreCompletoFicheroString As String = String.Empty

    ''' <summary>
    ''' Retornamos, si es posible un objeto FileInfo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetNombreFicheroFileInfo As System.IO.FileInfo
        Get

            ' Returns Nothing before the first successful generation and after Dispose. Every read
            ' builds a new FileInfo from the stored string.
            If (String.IsNullOrWhiteSpace(Me.GetNombreCompletoFicheroString)) Then
                Return Nothing
            Else
                Return New System.IO.FileInfo(Me.GetNombreCompletoFicheroString)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Valores de entrada que se usaron para generar el valor de [GetNombreCompletoFicheroString]
    ''' Tipo de ruta que queremos obtener 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ValorDeEntradaTipoDeRutaE As GeneradorRutaTipoDeRutaE

    ''' <summary>
    ''' Valores de entrada que se usaron para generar el valor de [GetNombreCompletoFicheroString]
    ''' Nombre fichero SIN la extension 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ValorDeEntradaNombreFicheroSinExtension As String

    ''' <summary>
    ''' Valores de entrada que se usaron para generar el valor de [GetNombreCompletoFicheroString]
    ''' extensión del fichero.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ValorDeEntradaExtensionConPunto As String

#End Region

#Region "Métodos de la clase "

    ''' <summary>
    ''' Genera el nombre completo del fichero y lo devuelve como [FileInfo]
    ''' </summary>
    ''' <param name="paramTipoDeRutaE"></param>
    ''' <param name="paramNombreFicheroSinExtension"></param>
    ''' <param name="paramExtensionConPunto"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerarNombreFicheroFI(paramTipoDeRutaE As GeneradorRutaTipoDeRutaE, paramNombreFicheroSinExtension As String, paramExtensionConPunto As String) As System.IO.FileInfo

        'Valores de trabajo de la función
        Dim localRuta As String = String.Empty
        ' The working values start empty so the error report can show how far the steps got. Each
        ' value still empty is printed as [NULL].
        Dim localSoloNombreMasExtensionUno As String = String.Empty
        Dim localSoloNombreSinExtension As String = String.Empty
        Dim localExtension As String = String.Empty
        Dim localSoloNombreMasExtensionDos As String = String.Empty
        Dim localNuevoNombreCompletoString As String = String.Empty

        Try

            'Validar campos obligatorios 
            If (String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension)) Then
                ' This check is made inside the Try, so it also goes through the Catch below. That
                ' means a blank argument is logged, shown and rethrown as an ArgumentException
                ' carrying the full report.
                Throw New ArgumentException(message:="El nombre de fichero no puede ser Null, Empty o WhiteSpace", paramName:=NameOf(paramNombreFicheroSinExtension))
            End If
            If (String.IsNullOrWhiteSpace(paramExtensionConPunto)) Then
                Throw New ArgumentException(message:="La extension de fichero no puede ser Null, Empty o WhiteSpace", paramName:=NameOf(paramExtensionConPunto))
            End If


            'Obteiene la ruta de añadir 
            'Busca la ruta 
            Using misRutas As IGeneradorRutaFichero2024 = New GeneradorRutaFichero2024()
                ' The folder comes from FabricaRutas for the given route type. The generator is
                ' disposed as soon as the path is obtained.
                localRuta = misRutas.FabricaRutas(paramTipoDeRutaE)
            End Using


            'Debe ser siempre un valor válido
            If (String.IsNullOrWhiteSpace(localRuta)) Then

                Dim mensaje As String
                Using writer As New System.IO.StringWriter(formatProvider:=System.Globalization.CultureInfo.CurrentCulture)

                    'Hay un error al calcular la ruta 
                    writer.WriteLine()
                    writer.WriteLine("Problemas con el valor de la variable local [localRuta] ")
                    writer.WriteLine("La función para el calculo de la ruta no funciona")
                    writer.WriteLine("Por regla de negocio, la ruta calculada no puede ser Null, Empty o WhiteSpace")
                    writer.WriteLine()

                    writer.Flush()
                    mensaje = writer.ToString()
                End Using

                ' The text explains that the route lookup returned nothing. The exception is
                ' caught by the Catch below, which adds the full report.
                Throw New ArgumentNullException(mensaje)
            End If


            '{ruta generada por el programador}\{SoloNombreMasExtensionUno}
            'Normalmente será Nombre + extension 
            'Pero pudiera ser una ruta a esta carpeta + nombre + extension 
            localSoloNombreMasExtensionUno = System.IO.Path.GetFileName(path:=paramNombreFicheroSinExtension)

            'SoloNombreSinExtension
            localSoloNombreSinExtension = System.IO.Path.GetFileNameWithoutExtension(path:=localSoloNombreMasExtensionUno)

            'Debe ser siempre un valor válido
            If (String.IsNullOrWhiteSpace(localSoloNombreSinExtension)) Then

                ' Reached when removing folders and the extension leaves nothing. For example,
                ' "logs\" gives "" from GetFileName, and ".log" gives "" from
                ' GetFileNameWithoutExtension. A name such as "pololo.old" passes and becomes
                ' "pololo", so its own extension is dropped and replaced.
                Dim mensaje As String

                Using writer As New System.IO.StringWriter(formatProvider:=System.Globalization.CultureInfo.CurrentCulture)

                    'Hay un error al calcular el nombre 
                    writer.WriteLine()
                    writer.WriteLine("Problemas con el valor de la variable local [localSoloNombreSinExtension] ")
                    writer.WriteLine("El nombre de fichero recibido por parámetro  no es valido.")

                    If (String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension)) Then
                        writer.WriteLine("{0,-25} [{1}]", "Parámetro NombreFicheroSinExtension", "tiene un valor [NULL]")
                    Else
                        writer.WriteLine("{0,-25} [{1}]", "Parámetro NombreFicheroSinExtension", paramNombreFicheroSinExtension)
                    End If

                    writer.WriteLine("No se puede calcular el valor SOLO del nombre de fichero, SIN la ruta y SIN la extensión.")
                    writer.WriteLine()

                    writer.Flush()
                    mensaje = writer.ToString()
                End Using

                Throw New ArgumentNullException(mensaje)

            End If


            'Preparamos la extensión.
            localExtension = paramExtensionConPunto
            ' A missing dot is added, so "LandavelLog" becomes ".LandavelLog" and ".kkk" stays
            ' ".kkk". The value is not trimmed, so " log" becomes ". log".
            If (Not localExtension.StartsWith("."c)) Then
                'Si la extension no comienza por punto, se lo añadimos 
                localExtension = "." & localExtension
            End If


            'Obtengo el nombre sin la ruta PERO con la extensión 
            localSoloNombreMasExtensionDos = localSoloNombreSinExtension + localExtension

            '
            'Construyo un nombre de fichero 
            'Que salga en la carpeta que me ha pasado cómo parámetro (ruta)
            '
            '{ruta generada por el programador}\{nombre fichero}.LOG
            localNuevoNombreCompletoString = System.IO.Path.Combine(path1:=localRuta, path2:=localSoloNombreMasExtensionDos)


            'Comprobar que la carpeta exista.
            If (Not System.IO.Directory.Exists(path:=localRuta)) Then

                'No existe la carpeta de destino, la creamos
                Call System.IO.Directory.CreateDirectory(path:=localRuta)

            End If


            'Valor de la propiedad INFORMATIVA
            MyClass._GetNombreCompletoFicheroString = localNuevoNombreCompletoString


            'Si no hay información previa la grabamos
            If (Not String.Equals(_ValorDeEntradaTipoDeRutaE.ToString().ToUpper(), paramTipoDeRutaE.ToString().ToUpper())) Then
                ' These assignments rewrite the input properties with the normalized values, so
                ' after a run they hold the bare name and the dotted extension rather than what
                ' the caller passed. The comparison ignores case, so a value that differs only in
                ' case keeps the old casing: with ".LOG" already stored and ".log" passed, the
                ' property stays ".LOG" while the full name ends in ".log".
                MyClass._ValorDeEntradaTipoDeRutaE = paramTipoDeRutaE
            End If
            If (Not String.Equals(_ValorDeEntradaNombreFicheroSinExtension.ToUpper(), localSoloNombreSinExtension.ToUpper())) Then
                MyClass._ValorDeEntradaNombreFicheroSinExtension = localSoloNombreSinExtension
            End If
            If (Not String.Equals(_ValorDeEntradaExtensionConPunto.ToUpper(), localExtension.ToUpper())) Then
                MyClass._ValorDeEntradaExtensionConPunto = localExtension
            End If


            'Todo ha ido perfecto, retornamos 
            Return GetNombreFicheroFileInfo


        Catch ex As Exception

            ' The report lists the parameters and every working value. The first value shown as
            ' [NULL] points to the step that failed.
            Dim miDebug As String
            Using writer As New System.IO.StringWriter(formatProvider:=System.Globalization.CultureInfo.CurrentCulture)


                'Informamos de datos básicos del error en el LOG del sistema 
                '_____________________________________________________________

                writer.WriteLine("----")
                writer.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                writer.WriteLine("ERROR {0} > {1} > {2}",
                                 System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Esta FUNCION [{0}]", System.Reflection.MethodBase.GetCurrentMethod().Name)
                writer.WriteLine("Se encarga de generar un nombre completo de fichero MIS carpetas auxiliares de MIS aplicaciones")
                writer.WriteLine("Por ejemplo, para los ficheros LOG que se graban en [Ruta de la Aplicación\DatosPrograma\Version\]")
                writer.WriteLine("----")
                writer.WriteLine("Recibe por parámetro:")
                writer.WriteLine("Un objeto [GeneradorRutaTipoDeRutaE] ")
                writer.WriteLine("Una cadena con (solo) el nombre de fichero")
                writer.WriteLine("Una extension")
                writer.WriteLine("----")
                writer.WriteLine("PROBLEMAS")
                writer.WriteLine("----")

                writer.WriteLine("Parámetros de la función")

                writer.WriteLine("{0,-30} [{1}]", "Parámetro RutaTipoDeRutaE ", paramTipoDeRutaE.ToString())

                If (String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Parámetro NombreFicheroSinExtension", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Parámetro NombreFicheroSinExtension", paramNombreFicheroSinExtension)
                End If

                If (String.IsNullOrWhiteSpace(paramExtensionConPunto)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Parámetro ParámetroExtensionConPunto", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Parámetro ParámetroExtensionConPunto", paramExtensionConPunto)
                End If

                writer.WriteLine("----")
                writer.WriteLine("Valores de trabajo de la función")


                If (String.IsNullOrWhiteSpace(localRuta)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localRuta:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localRuta:", localRuta)
                End If

                If (String.IsNullOrWhiteSpace(localSoloNombreMasExtensionUno)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreMasExtensionUno:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreMasExtensionUno:", localSoloNombreMasExtensionUno)
                End If

                If (String.IsNullOrWhiteSpace(localSoloNombreSinExtension)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreSinExtension:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreSinExtension:", localSoloNombreSinExtension)
                End If

                If (String.IsNullOrWhiteSpace(localExtension)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localExtension:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localExtension:", localExtension)
                End If

                If (String.IsNullOrWhiteSpace(localSoloNombreMasExtensionDos)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreMasExtensionDos:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena SoloNombreMasExtensionDos:", localSoloNombreMasExtensionDos)
                End If

                If (String.IsNullOrWhiteSpace(localNuevoNombreCompletoString)) Then
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localNuevoNombreCompletoString:", "tiene un valor [NULL]")
                Else
                    writer.WriteLine("{0,-30} [{1}]", "Cadena localNuevoNombreCompletoString:", localNuevoNombreCompletoString)
                End If

                writer.WriteLine("----")


                writer.WriteLine("Datos del error")
                writer.WriteLine("Mensaje de error del sistema:")

                If (ex Is Nothing) Then

                    writer.WriteLine("Problema, el valor de la excepción recibida es Null")

                Else

                    If (ex.GetType() Is Nothing) Then
                        writer.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        writer.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If

                    writer.WriteLine("Message: [{0}]", ex.Message)

                End If

                writer.WriteLine("/ Eof")

                writer.Flush()
                miDebug = writer.ToString()
            End Using

            '
            'Almacemos el informe de error en el LOG del ensamblado
            '
            Using miLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020("ErroresEnInfraestructura")
                ' The same report is written twice: once under the source
                ' "ErroresEnInfraestructura", and once under the module name used by the
                ' application log.
                miLog.WriteEntryError(miDebug, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_48_Ensamblado\GeneradorNombreCompletoFichero2024.vb")
            End Using

            'Almacenamos el informe de error en el LOG del programador
            Using miLog As New Dll_Infraestructura2026.Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miLog.WriteEntryError(miDebug, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_48_Ensamblado\GeneradorNombreCompletoFichero2024.vb")
            End Using

            'Mostramos el informe de error
            Call Dll_Infraestructura2026.Util.Lanzar.WpfLanzarNotepad.MostarTextoToNotePad(miDebug)


            ' Every failure inside the Try leaves as an ArgumentException whose message is the
            ' whole report. The original exception is not attached, so its type and message
            ' survive only as text in the report, and its stack trace is lost.
            Throw New ArgumentException(message:=miDebug)

        End Try

    End Function

    ''' <summary>
    ''' Llamada a procedimiento de test.
    ''' Recuerda que el constructo principal solo inicializa los valores, no hace nada con ellos
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function ToInforme() As String

        ' Any exception ends the test report, and only its message is returned, so lines already
        ' written are lost. A failing GenerarNombreFicheroFI call has already logged and shown its
        ' own report before the exception reaches this point.
        Dim rpta As String
        Try

            Using writer As New System.IO.StringWriter()

                Dim miCaja As GeneradorNombreCompletoFichero2024 = CreateNew()

                writer.WriteLine("Prueba generar rutas en carpeta del ensamblado ")

                'Parte del parámetro nombre de fichero sin extensión
                Dim paramNombreFicheroSinExtension As String = "pololo"
                ' The extension has no dot so that the dot-adding step is exercised; the generated
                ' names end in ".LandavelLog".
                Dim miExtension As String = "LandavelLog"

                writer.WriteLine("Llamando directamente a la función ")
                ' The same instance is used for all five calls, so each call overwrites its input
                ' properties. Each call can also create its folder on disk.
                writer.WriteLine("{0,-15}: [{1}]", "(1) None           ", miCaja.GenerarNombreFicheroFI(paramTipoDeRutaE:=GeneradorRutaTipoDeRutaE.None, paramNombreFicheroSinExtension:=paramNombreFicheroSinExtension, paramExtensionConPunto:=miExtension))
                writer.WriteLine("{0,-15}: [{1}]", "(1) Aplicación     ", miCaja.GenerarNombreFicheroFI(paramTipoDeRutaE:=GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable, paramNombreFicheroSinExtension:=paramNombreFicheroSinExtension, paramExtensionConPunto:=miExtension))
                writer.WriteLine("{0,-15}: [{1}]", "(1) DatosPrograma  ", miCaja.GenerarNombreFicheroFI(paramTipoDeRutaE:=GeneradorRutaTipoDeRutaE.EnCarpetaDatosPrograma, paramNombreFicheroSinExtension:=paramNombreFicheroSinExtension, paramExtensionConPunto:=miExtension))
                writer.WriteLine("{0,-15}: [{1}]", "(1) Version        ", miCaja.GenerarNombreFicheroFI(paramTipoDeRutaE:=GeneradorRutaTipoDeRutaE.EnCarpetaVersion, paramNombreFicheroSinExtension:=paramNombreFicheroSinExtension, paramExtensionConPunto:=miExtension))
                writer.WriteLine("{0,-15}: [{1}]", "(1) Temporal       ", miCaja.GenerarNombreFicheroFI(paramTipoDeRutaE:=GeneradorRutaTipoDeRutaE.EnCarpetaTemporal, paramNombreFicheroSinExtension:=paramNombreFicheroSinExtension, paramExtensionConPunto:=miExtension))


                'Prueba de generar un nombre de fichero con ejecute.
                writer.WriteLine("Llamando a execute ")
                ' The route type stays None here, so the "(2) None" line only prints text and
                ' Execute is never called with it.
                Dim miCajaExecute As GeneradorNombreCompletoFichero2024 = CreateNew()
                miCajaExecute.ValorDeEntradaNombreFicheroSinExtension = "Tarugos"
                miCajaExecute.ValorDeEntradaExtensionConPunto = ".kkk"

                '
                ' Genera el nombre de fichero 
                '
                'None
                writer.WriteLine("{0,-15}: [{1}]", "(2) None           ", "Este valor en [execute]genera un error ")

                'Aplicación
                miCajaExecute.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.EnCarpetaEjecutable
                ' Each Execute creates the target folder if it is missing, so running this test
                ' can leave folders on disk.
                miCajaExecute.Execute()
                writer.WriteLine("{0,-15}: [{1}]", "(2) Aplicación     ", miCajaExecute.GetNombreCompletoFicheroString)
                'DatosPrograma
                miCajaExecute.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.EnCarpetaDatosPrograma
                miCajaExecute.Execute()
                writer.WriteLine("{0,-15}: [{1}]", "(2) DatosPrograma  ", miCajaExecute.GetNombreCompletoFicheroString)
                'Version
                miCajaExecute.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.EnCarpetaVersion
                miCajaExecute.Execute()
                writer.WriteLine("{0,-15}: [{1}]", "(2) Version        ", miCajaExecute.GetNombreCompletoFicheroString)
                'Temporal
                miCajaExecute.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.EnCarpetaTemporal
                miCajaExecute.Execute()
                writer.WriteLine("{0,-15}: [{1}]", "(2) Temporal       ", miCajaExecute.GetNombreCompletoFicheroString)



                writer.Flush()
                rpta = writer.ToString()
            End Using

        Catch ex As Exception
            rpta = ex.Message

        End Try

        'Valor devuelto
        Return rpta
    End Function


#End Region

#Region "Implementación de la interliza IDIsposabñe "

    ''' <summary>
    ''' Contador para detectar llamadas redundantes 
    ''' </summary>
    ''' <remarks></remarks>
    Dim campoDisposedValue As Boolean  ' Detectar llamadas redundantes

    ''' <summary>
    ''' Set by Dispose(True) and never reset.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Libera la instancia de la clase de objetos no administrados usados
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean) ' Este código lo agrega Visual Basic para implementar correctamente el modelo Disposable.

        ' Only Dispose(True) clears anything; there is no finalizer, so the False path does
        ' nothing. Clearing the name and extension makes CanExecute return False afterwards, so
        ' Execute then throws.
        If (Not Me.campoDisposedValue) Then
            If (paramQuienMeLLama) Then

                'Liberamos el estado 
                Me.campoDisposedValue = True

                'Liberamos campos
                Me._GetNombreCompletoFicheroString = String.Empty

                Me.ValorDeEntradaTipoDeRutaE = GeneradorRutaTipoDeRutaE.None
                Me.ValorDeEntradaNombreFicheroSinExtension = String.Empty
                Me.ValorDeEntradaExtensionConPunto = String.Empty

            Else

            End If
        End If

    End Sub

    ' Visual Basic agrega este código para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean) arriba.
        Me.Dispose(True)
        If (True) Then
            GC.SuppressFinalize(Me)
        End If
    End Sub

#End Region

End Class
End Namespace
