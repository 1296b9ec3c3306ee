Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Util.NomFic
    ''' <summary>
    ''' Marked obsolete without the error flag, so each use of the class compiles with a warning
    ''' that points to NombreFicheroGeneradorCqs2026.
    ''' </summary>
    <Obsolete("Usar [NombreFicheroGeneradorCqs2026]")>
    Public Class NombreFicheroGeneradorCqs2021
        Implements INombreFicheroGeneradorCqs2021, ICommandSencilla, IDisposable
        ''' <summary>
        ''' Used to test for the leading dot on an extension and to prepend one when it is missing.
        ''' </summary>
        Private Const PUNTO As Char = "."c
        ''' <summary>
        ''' Default extension, applied by Reset and whenever the extension setter receives null,
        ''' empty or whitespace.
        ''' </summary>
        Private Const NUEVA_EXTENSION_VALOR_POR_DEFECTO As String = ".logJms"
        ''' <summary>
        ''' Folder name inserted between the assembly's directory and the optional version folder.
        ''' </summary>
        Private Const DATOS_PROGRAMA As String = "DatosPrograma"
        'https://learn.microsoft.com/en-us/dotnet/standard/design-guidelines/static-properties
        '//////////////////////////////////////////////////////////////
        'ENTRADAS 
        ' EJ Entradas
        ' SoloNuevoNombreFichero  -->  FICHERO_DATOS_AMARRE_CSV
        ' NuevaExtensionOpcional Ó Nada ( Null, Empty, WhiteSpace )  = ".logJms"
        ' Se carga el ensamblado donde vive esta clase si no se carga otro
        ' EntradaEnsambaladoEspecificoFI -> Ó -> EntradaEnsambaladoEspecificoString
        '//////////////////////////////////////////////////////////////
        'SALIDAS 
        ' NuevoNombreFicheroDonde   FI
        Private CampoEntradaSoloNuevoNombreFichero As String
        ''' <summary>
        ''' Stores the name exactly as given, with no check here, so a blank name is reported only
        ''' later by Validate. At generation time a name that contains a dot loses its extension, so
        ''' "SENTENCIAS.logCqrs" becomes "SENTENCIAS".
        ''' </summary>
        Public WriteOnly Property EntradaSoloNuevoNombreFichero As String Implements INombreFicheroGeneradorCqs2021.EntradaSoloNuevoNombreFichero
            Set(ByVal value As String)
                Me.CampoEntradaSoloNuevoNombreFichero = value
            End Set
        End Property
        Private CampoEntradaOpcionalNuevaExtensionConPunto As String
        ''' <summary>
        ''' Normalises before storing. A blank value becomes ".logJms", "mas.log" is stored as
        ''' ".mas.log", and ".csv" is kept as it is, so a value set through here is never blank and
        ''' always starts with a dot.
        ''' </summary>
        Public WriteOnly Property EntradaOpcionalNuevaExtensionConPunto As String Implements INombreFicheroGeneradorCqs2021.EntradaOpcionalNuevaExtensionConPunto
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    value = NUEVA_EXTENSION_VALOR_POR_DEFECTO
                End If
                If value.StartsWith(PUNTO) = False Then
                    value = "." & value
                End If
                Me.CampoEntradaOpcionalNuevaExtensionConPunto = value
            End Set
        End Property
        ''' <summary>
        ''' Reset sets this to True; when it is True, the generated path gains a folder named after
        ''' the assembly's file version.
        ''' </summary>
        Public Property EntradaOpcionalIncluirLaVersionEnLaRuta As Boolean Implements INombreFicheroGeneradorCqs2021.EntradaOpcionalIncluirLaVersionEnLaRuta
        '
        'Campo con las salidas
        Public ReadOnly Property SalidaNuevoNombreFicheroGeneradoFI As FileInfo Implements INombreFicheroGeneradorCqs2021.SalidaNuevoNombreFicheroGeneradoFI
        'Campo privado fi del ensamblado
        Private ReadOnly Property EnsambladoFI As FileInfo
        'Campo publico fi del ensamblado
        Public WriteOnly Property EntradaEnsambaladoEspecificoString As String Implements INombreFicheroGeneradorCqs2021.EntradaEnsambaladoEspecificoString
            Set(ByVal value As String)
                ' Unlike the extension setter, a blank value throws instead of falling back to a
                ' default, and the previously loaded assembly stays in place.
                If String.IsNullOrWhiteSpace(value) Then
                    Throw New ArgumentException("Falta el nombre [String] del ensamblado", "value")
                End If
                ' FileInfo resolves a relative name against the current working directory, so
                ' "Otra.dll" points there rather than to this library's folder. The file is not
                ' checked for existence here; a missing file fails only during Execute, when its
                ' assembly name is read.
                Me._EnsambladoFI = New FileInfo(value)
            End Set
        End Property
        '
        Public WriteOnly Property EntradaEnsambaladoEspecificoFI As FileInfo Implements INombreFicheroGeneradorCqs2021.EntradaEnsambaladoEspecificoFI
            Set(ByVal value As FileInfo)
                ' Nothing is rejected, so in the shown code _EnsambladoFI becomes Nothing only
                ' briefly inside Reset or permanently after Dispose.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value", "Falta el nombre [FI] del ensambaldo")
                End If
                '
                Me._EnsambladoFI = value
            End Set
        End Property
        'Carga del ensamblado por defecto
        Private Sub CargaEnsambaladoPorDefecto()
            '' Se carga el ensamblado donde vive esta clase si no se carga otro
            Dim dllInfraestructura As Assembly = System.Reflection.Assembly.GetExecutingAssembly
            ' GetExecutingAssembly gives the assembly that contains this class, not the
            ' application's entry assembly. Reset calls this method, so every instance starts
            ' pointing at this library's file.
            Me._EnsambladoFI = New FileInfo(dllInfraestructura.Location)
        End Sub
        '
        Public ReadOnly Property InfoAssemblyName As AssemblyName Implements INombreFicheroGeneradorCqs2021.InfoAssemblyName
        '
        Public ReadOnly Property InfoAssemblyNameNombreDelEnsambladoFI As FileInfo Implements INombreFicheroGeneradorCqs2021.InfoAssemblyNameNombreDelEnsambladoFI
        ''' <summary>
        ''' This property and the two Info properties above stay Nothing until a successful
        ''' generation fills them from the chosen assembly file; Reset and Dispose clear them again.
        ''' </summary>
        Public ReadOnly Property InfoAssemblyNameFileVersionInfo As FileVersionInfo Implements INombreFicheroGeneradorCqs2021.InfoAssemblyNameFileVersionInfo
        '
        'CONSTRUCTORES
        'New
        Protected Sub New()
            ' Starts as an invalid "not executed" result, so IsValid is False until Validate runs
            ' for the first time.
            Me.ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")
            ' The previous CanExecute answer is assumed to be True, so a first CanExecute call
            ' that returns False raises CanExecuteChanged.
            Me.campoCanExecuteAnterior = True
            ' Loads every default. All public constructors chain here first and then override the
            ' inputs they receive.
            Me.Reset()
        End Sub
        'Create
        Public Shared Function CreateNew() As NombreFicheroGeneradorCqs2021
            ' Returns an instance in its default state: empty name, ".logJms", version folder on,
            ' and this library's assembly. It fails validation until a name is set.
            Dim nuevoNombreFichero As New NombreFicheroGeneradorCqs2021
            '
            Return nuevoNombreFichero
        End Function
        'Constructores
        '1- Solo el nombre tipo string
        Public Sub New(ByVal paramNuevoNombreFichero As String)
            Me.New()
            ' This constructor rejects a blank name at once, while Create accepts any value and
            ' leaves the problem to Validate.
            If String.IsNullOrWhiteSpace(paramNuevoNombreFichero) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramNuevoNombreFichero")
            End If
            Me.EntradaSoloNuevoNombreFichero = paramNuevoNombreFichero
        End Sub
        'Constructores
        '2- NombreFicheroFileInfo - La BBDD usa salidaNuevoNombreFicheroGeneradoFI.DirectoryName
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
            Me.New()
            ' This constructor fixes the output directly instead of computing it. The name field
            ' stays empty after Reset, so Validate reports it as missing and Execute returns early
            ' without replacing this FileInfo.
            If paramNombreFicheroFileInfo Is Nothing Then
                Throw New ArgumentException("LOG - El nombre de fichero no puede ser Null, Empty o WhiteSpace")
            End If
            '_salidaNuevoNombreFicheroGeneradoFI.Exists  No funciona siempre
            Me._SalidaNuevoNombreFicheroGeneradoFI = paramNombreFicheroFileInfo
            ' A leading "\\" under ordinal comparison marks a UNC path. Because of AndAlso,
            ' DriveInfo is never built from such a path, and only paths on a fixed drive keep
            ' their original location.
            Dim esRutaDeRed As Boolean = paramNombreFicheroFileInfo.FullName.StartsWith("\\", StringComparison.Ordinal)
            'Comprobar que es una unidad de disco del pc
            If esRutaDeRed = False AndAlso New DriveInfo(paramNombreFicheroFileInfo.FullName).DriveType = DriveType.Fixed Then
                'Ok el fichero esta en el disco
            Else
                'NO es una unidad de disco el fichero llega de la RED
                Dim rutaOpcional As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
                '
                rutaOpcional = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaOpcional)
                rutaOpcional = rutaOpcional & "Log_Borrable"
                rutaOpcional = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaOpcional)
                ' Only the file name survives the redirect. For example,
                ' "\\server\share\SENTENCIAS.logCqrs", or a file on a removable or network drive,
                ' becomes <Desktop>\Log_Borrable\SENTENCIAS.logCqrs, and the original folder is
                ' dropped.
                Dim nombreYExtensionSinCarpeta As String = paramNombreFicheroFileInfo.Name
                ' ej SENTENCIAS.logCqrs
                Me._SalidaNuevoNombreFicheroGeneradoFI = New FileInfo(rutaOpcional & nombreYExtensionSinCarpeta)
            End If
        End Sub
        'Constructores
        '3 y 4
        'nuevoNombreFichero : FICHERO_DATOS_AMARRE_CSV
        ' nuevaExtension: mas.log
        'mas.log -> .mas.log
        '3- Un string y una extensión 
        Public Sub New(ByVal paramNombreFicheroSinExtension As String, ByVal paramNuevaExtensionConPunto As String)
            ' The three-argument form always turns on the version folder.
            Me.New(paramNombreFicheroSinExtension, paramNuevaExtensionConPunto, True)
        End Sub
        '4- Un string y una extensión y una opcion si queremos incluir en la carpeta la version del ensamblado
        Public Sub New(ByVal paramNombreFicheroSinExtension As String, ByVal paramNuevaExtensionConPunto As String, ByVal paramIncluirLaVersionEnLaRuta As Boolean)
            Me.New()
            ' Both blank checks throw before any input field is changed, so a rejected call leaves
            ' no partial state visible to the caller.
            If String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramNombreFicheroSinExtension")
            End If
            If String.IsNullOrWhiteSpace(paramNuevaExtensionConPunto) Then
                Throw New ArgumentException("Falta la extension (con su punto)", "paramNuevaExtensionConPunto")
            End If
            '
            'entradaNuevoNombreFichero : FICHERO_DATOS_AMARRE_CSV;
            'paramNuevaExtensionConPunto: mas.log
            '
            Dim nombreYExtensionSinCarpeta As String = System.IO.Path.GetFileName(paramNombreFicheroSinExtension)
            Dim nombreSinExtensionNiCarpeta As String = System.IO.Path.GetFileNameWithoutExtension(nombreYExtensionSinCarpeta)
            '
            'SOLO NOMBRE
            Me.EntradaSoloNuevoNombreFichero = paramNombreFicheroSinExtension
            'EXTENSION
            'OBLIGATORIAMENTE TIENE QUE EMPEZAR CON PUNTO
            If paramNuevaExtensionConPunto.StartsWith(PUNTO) = False Then
                paramNuevaExtensionConPunto = "." & paramNuevaExtensionConPunto
            End If
            ' The blank check above means the setter's ".logJms" fallback cannot apply here, so
            ' the caller's extension is always kept.
            Me.EntradaOpcionalNuevaExtensionConPunto = paramNuevaExtensionConPunto
            '
            Me.EntradaOpcionalIncluirLaVersionEnLaRuta = paramIncluirLaVersionEnLaRuta
        End Sub
        'CONSTRUCTORES TIENEN TRES y cuatro PARAMETROS
        '5 ensamblado FI, nuevo nombre, extension sin punto-- inferiror string con punto
        Public Sub New(ByVal paramEnsambladoFI As FileInfo, ByVal paramNuevoNombreFichero As String, ByVal paramNuevaExtension As String, ByVal paramIncluirLaVersionEnLaRuta As Boolean)
            ' Me.New() loads this library's assembly as the default; the assignment at the end of
            ' this constructor replaces it.
            Me.New() 'carga la version por defecto
            If paramEnsambladoFI Is Nothing Then
                Throw New ArgumentNullException("paramEnsambladoFI", "Falta el nombre [FI] del ensamblado ")
            End If
            If String.IsNullOrWhiteSpace(paramNuevoNombreFichero) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramNuevoNombreFichero")
            End If
            If String.IsNullOrWhiteSpace(paramNuevaExtension) Then
                Throw New ArgumentException("Falta la extension (con su punto)", "paramNuevaExtension")
            End If
            '
            Me.EntradaSoloNuevoNombreFichero = paramNuevoNombreFichero
            ' A dot is prepended when missing, so "log" becomes ".log".
            If paramNuevaExtension.StartsWith(PUNTO) = False Then
                paramNuevaExtension = "." & paramNuevaExtension
            End If
            Me.EntradaOpcionalNuevaExtensionConPunto = paramNuevaExtension
            'incluir la version
            Me.EntradaOpcionalIncluirLaVersionEnLaRuta = paramIncluirLaVersionEnLaRuta
            'Fichero del ensamblado
            Me.EntradaEnsambaladoEspecificoFI = paramEnsambladoFI
        End Sub
        'CONSTRUCTORES TIENEN TRES y cuatro PARAMETROS
        '6 ensamblado string, nuevo nombre, extension sin punto-- inferiror string con punto
        Public Sub New(ByVal paramEnsambladoString As String, ByVal paramNuevoNombreFichero As String, ByVal paramNuevaExtension As String, ByVal paramIncluirEnLaRutaLaVersion As Boolean)
            ' Performs the same checks and assignments as the FileInfo form, but the assembly
            ' arrives as a path string.
            Me.New() 'carga la version por defecto
            If String.IsNullOrWhiteSpace(paramEnsambladoString) Then
                Throw New ArgumentException("Falta el nombre [FI] del ensamblado ", "paramEnsambladoString")
            End If
            If String.IsNullOrWhiteSpace(paramNuevoNombreFichero) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "paramNuevoNombreFichero")
            End If
            If String.IsNullOrWhiteSpace(paramNuevaExtension) Then
                Throw New ArgumentException("Falta la extension (con su punto)", "paramNuevaExtension")
            End If
            'nuevo nombre fichero
            Me.EntradaSoloNuevoNombreFichero = paramNuevoNombreFichero
            'extension
            If paramNuevaExtension.StartsWith(PUNTO) = False Then
                paramNuevaExtension = "." & paramNuevaExtension
            End If
            Me.EntradaOpcionalNuevaExtensionConPunto = paramNuevaExtension
            'incluir la version
            Me.EntradaOpcionalIncluirLaVersionEnLaRuta = paramIncluirEnLaRutaLaVersion
            '
            'Ensamblado String
            Me.EntradaEnsambaladoEspecificoString = paramEnsambladoString
        End Sub

        '
        'Create - Un parámetro nuevoNombreFichero   
        Public Shared Function Create(ByVal paramNuevoNombreFichero As String) As NombreFicheroGeneradorCqs2021
            ' Create performs no check on the name, so a blank name surfaces only as a validation
            ' failure in CanExecute or Execute.
            Dim nuevoNombreFichero As New NombreFicheroGeneradorCqs2021
            '
            ''///////////////////////////////////
            'ENTRADA OBLIGATORIA - nuevoNombreFichero 
            nuevoNombreFichero.EntradaSoloNuevoNombreFichero = paramNuevoNombreFichero
            ''///////////////////////////////////
            'ENTRADA OPCIONAL- NuevaExtensión, ó Nada-> ".logJms"  SE GESTIONA DENTRO
            ''///////////////////////////////////
            'SALIDA
            Return nuevoNombreFichero
        End Function


        'RESET
        Public Sub [Reset]() Implements INombreFicheroGeneradorCqs2021.Reset
            ' Reset writes the extension field directly, bypassing the setter, but uses the same
            ' default the setter would apply.
            Me.CampoEntradaSoloNuevoNombreFichero = String.Empty
            Me.CampoEntradaOpcionalNuevaExtensionConPunto = NUEVA_EXTENSION_VALOR_POR_DEFECTO
            Me.EntradaOpcionalIncluirLaVersionEnLaRuta = True
            ''' ENSAMBLADO
            Me._EnsambladoFI = Nothing
            'CARGAR EL ENSAMBLADO POR DEFECTO
            Me.CargaEnsambaladoPorDefecto()
            'Salida
            Me._SalidaNuevoNombreFicheroGeneradoFI = Nothing
            ' Clears every output so results from an earlier Execute disappear.
            ' ResultadoValidacion is not touched, so IsValid keeps its last value until Validate
            ' runs again.
            Me._InfoAssemblyName = Nothing
            Me._InfoAssemblyNameNombreDelEnsambladoFI = Nothing
            Me._InfoAssemblyNameFileVersionInfo = Nothing
        End Sub
        'Empty
        Public Shared Function Empty() As NombreFicheroGeneradorCqs2021
            '' IMPORTANTE - CreateNew() realiza un [new ()]  que ejecuta el constructor que carga los valores por defecto 
            Dim iEmpty = CreateNew()
            '
            Return iEmpty
        End Function
        'TOSTRING
        '
        'ToInforme
        Public Function ToInforme() As String
            ' Builds a multi-line diagnostic text: a fixed description, the local time, and each
            ' input and output. The assembly and the generated name show their full paths, while
            ' the three Info fields show only whether they are Nothing or "Existe".
            Dim res As String
            Using textWriter As New StringWriter(CultureInfo.CurrentCulture)
                textWriter.WriteLine("----")
                ' 05 Nombre del método
                textWriter.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
                ' Inside ToInforme, GetCurrentMethod yields "ToInforme", and its DeclaringType
                ' yields this class.
                textWriter.WriteLine("Esta FUNCION [{0}]", MethodBase.GetCurrentMethod.Name)
                textWriter.WriteLine("Descripción")
                textWriter.WriteLine("La clase se encarga de generar un nombre de fichero en la carpeta del ensamblado")
                textWriter.WriteLine("Genera un objeto  del tipo [System.IO.FileInfo] con el siguiente formato")
                textWriter.WriteLine(" [carpeta donde corre el ensamblado]/DATOS_PROGRAMA/Version/nombreFichero.Extension")
                textWriter.WriteLine(" [carpeta donde corre el ensamblado]/DATOS_PROGRAMA/1_0_0_0/nombreFichero.Extension")
                textWriter.WriteLine("----")
                ' DETALLES DE ESTA CLASE
                textWriter.WriteLine("----")
                Dim longitudDelTextoMasLargo As Integer
                ' The value 35 serves both as the left-aligned field width in the format string
                ' and as the PadRight width, so a 12-character label such as "La extension" is
                ' padded with 23 dots before " : [value]".
                longitudDelTextoMasLargo = 35
                'sIn mensaje
                Dim sinMensaje = " - {0,-" & longitudDelTextoMasLargo.ToString & "} : [{1}]"
                '
                textWriter.WriteLine("------------------------------------")
                ' The "F" format uses the current culture's full date and long time pattern.
                textWriter.WriteLine(sinMensaje, "Fecha local ", Date.Now.ToString("F"))
                textWriter.WriteLine("------------------------------------")
                textWriter.WriteLine("Datos de esta clase")
                'Campo: NuevoNombreFichero
                If String.IsNullOrWhiteSpace(Me.CampoEntradaSoloNuevoNombreFichero) Then
                    textWriter.WriteLine(sinMensaje, "Solo el nombre del nuevo fichero".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor [Null], [Empty] o [WhiteSpace]")
                Else
                    textWriter.WriteLine(sinMensaje, "Solo el nombre del nuevo fichero ".PadRight(longitudDelTextoMasLargo, "."c), Me.CampoEntradaSoloNuevoNombreFichero)
                End If
                'Campo: NuevaExtensión
                If String.IsNullOrWhiteSpace(Me.CampoEntradaOpcionalNuevaExtensionConPunto) Then
                    textWriter.WriteLine(sinMensaje, "La extension".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor [Null], [Empty] o [WhiteSpace]")
                Else
                    textWriter.WriteLine(sinMensaje, "La extension".PadRight(longitudDelTextoMasLargo, "."c), Me.CampoEntradaOpcionalNuevaExtensionConPunto)
                End If
                ' Composite formatting writes the Boolean as "True" or "False".
                textWriter.WriteLine(sinMensaje, "Se incluye la version".PadRight(longitudDelTextoMasLargo, "."c), Me.EntradaOpcionalIncluirLaVersionEnLaRuta)
                'El ensamblado
                If Me._EnsambladoFI Is Nothing Then
                    textWriter.WriteLine(sinMensaje, "El ensamblado ".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor Null")
                Else
                    textWriter.WriteLine(sinMensaje, "El ensamblado ".PadRight(longitudDelTextoMasLargo, "."c), Me._EnsambladoFI.FullName)
                End If
                'El nombre generado
                If Me._SalidaNuevoNombreFicheroGeneradoFI Is Nothing Then
                    textWriter.WriteLine(sinMensaje, "El nombre generado ".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor Null")
                Else
                    textWriter.WriteLine(sinMensaje, "El nombre generado ".PadRight(longitudDelTextoMasLargo, "."c), Me._SalidaNuevoNombreFicheroGeneradoFI.FullName)
                End If
                'AssemblyName
                If Me._InfoAssemblyName Is Nothing Then
                    textWriter.WriteLine(sinMensaje, "El AssemblyName generado ".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor Null")
                Else
                    textWriter.WriteLine(sinMensaje, "El AssemblyName generado ".PadRight(longitudDelTextoMasLargo, "."c), "Existe")
                End If
                'AssemblyName Nombre
                If Me._InfoAssemblyNameNombreDelEnsambladoFI Is Nothing Then
                    textWriter.WriteLine(sinMensaje, "El AssemblyName Nombre generado ".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor Null")
                Else
                    textWriter.WriteLine(sinMensaje, "El AssemblyName nombre generado ".PadRight(longitudDelTextoMasLargo, "."c), "Existe")
                End If
                'AssemblyName FileVersionInfo
                If Me._InfoAssemblyNameFileVersionInfo Is Nothing Then
                    ' This label is 41 characters long. Neither PadRight nor the format string
                    ' shortens it, so its line is wider than the others.
                    textWriter.WriteLine(sinMensaje, "El AssemblyName FileVersionInfo generado ".PadRight(longitudDelTextoMasLargo, "."c), "Tiene un valor Null")
                Else
                    textWriter.WriteLine(sinMensaje, "El AssemblyName FileVersionInfo generado ".PadRight(longitudDelTextoMasLargo, "."c), "Existe")
                End If
                ' The writer is flushed before its accumulated text is read.
                textWriter.Flush()
                res = textWriter.ToString
            End Using
            Return res
        End Function
        'Asignacion del resultado de la validacion
        Public Property ResultadoValidacion As ValidationResult2026 Implements INombreFicheroGeneradorCqs2021.ResultadoValidacion
        'Validacion de una sola ves
        Public Function Validate() As ValidationResult2026 Implements INombreFicheroGeneradorCqs2021.Validate
            ' The result is stored so that IsValid and CanExecute can read it without validating
            ' again.
            Me.ResultadoValidacion = Me.AuxFuncionValidadora()
            Return Me.ResultadoValidacion
        End Function
        '
        'IsValid
        Public ReadOnly Property IsValid As Boolean Implements INombreFicheroGeneradorCqs2021.IsValid
            Get
                ' The constructor always sets a result, but the property is publicly settable, so
                ' a Nothing value counts as invalid.
                If Me.ResultadoValidacion Is Nothing Then Return False
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property
        'Funcion auxiliar
        Private Function AuxFuncionValidadora() As ValidationResult2026
            ' Collects one message for each missing input. All three checks always run, so the
            ' report lists every problem at once instead of stopping at the first one.
            Dim listaValidationResult As New List(Of String)
            '
            'NOMBRE DEL FICHERO SIN EXTENSION
            If String.IsNullOrWhiteSpace(Me.CampoEntradaSoloNuevoNombreFichero) Then
                listaValidationResult.Add($"{"Parámetro - Texto [NuevoNombreFichero]"} -- {"ERROR - Regla de negocio, El texto [NuevoNombreFichero] No puede tener un valor [NULL]"}")
            End If
            'OBLIGATORIAMENTE TIENE QUE EMPEZAR CON PUNTO
            If String.IsNullOrWhiteSpace(Me.CampoEntradaOpcionalNuevaExtensionConPunto) Then
                listaValidationResult.Add($"{"Parámetro - Texto [NuevaExtension]"} -- {"ERROR - Regla de negocio, El texto [NuevaExtension] No puede tener un valor [NULL]"}")
            End If
            '
            'El Ensamblado
            If Me._EnsambladoFI Is Nothing Then
                ' In the shown code this field is Nothing only after Dispose, so a disposed
                ' instance fails here.
                listaValidationResult.Add($"{"Parámetro EnsambladoFI "} -- {"ERROR - Regla de negocio, Falta el nombre completo del ensamblado. tiene un valor [NULL]"}")
            End If
            'Solo nota
            'entradaOpcionalIncluirEnLaRuta no tiene porque estar informado siempre esta informado
            Dim resultadoValidationResult As ValidationResult2026 = ValidationResult2026.ValidResult
            'Valor por defecto - Correcto
            If listaValidationResult.Count > 0 Then
                ' Create a StringWriter
                Dim resultado As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    ' Labels are left-aligned to 11 characters, which is the length of "Fecha
                    ' local", so the bracketed values line up.
                    sw.WriteLine("{0,-11} [{1}]", "Clase", MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.WriteLine("{0,-11} [{1}]", "Función", MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                    sw.WriteLine("----")
                    sw.WriteLine("PROBLEMAS DE VALIDACION ")
                    ' The count line appears only when there are two or more problems. For
                    ' example, a disposed instance has an empty name and no assembly, so it prints
                    ' "Encontrados  2".
                    If listaValidationResult.Count > 1 Then
                        sw.WriteLine("Encontrados  {0}", listaValidationResult.Count)
                    End If
                    For Each linea In listaValidationResult
                        sw.WriteLine(linea)
                    Next
                    sw.Flush()
                    resultado = sw.ToString
                End Using
                ' The whole report becomes the message of the invalid result. When there are no
                ' problems, the shared ValidResult is returned.
                resultadoValidationResult = New ValidationResult2026(False, resultado)
            End If
            Return resultadoValidationResult
        End Function
        '
        'Inteface Command  Validate -- Execute
        Public Event CanExecuteChanged As EventHandler
        ''' <summary>
        ''' Holds the last answer returned by CanExecute, so the event fires only on a change.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean
        '
        'CanExecute
        Public Function CanExecute() As Boolean Implements INombreFicheroGeneradorCqs2021.CanExecute, ICommandSencilla.CanExecute
            ' Each call validates again and replaces ResultadoValidacion, including any "OK.
            ' Fichero generado" result left by an earlier Execute.
            Me.Validate()
            Dim laCondicion As Boolean = Me.IsValid
            'Es requisito de Command pero es OPCIONAL
            If Object.Equals(Me.campoCanExecuteAnterior, laCondicion) = False Then
                'Si cambia el valor de la condicion se avisa a los demás
                Me.campoCanExecuteAnterior = laCondicion
                'Modificar el boton de ejecucion 
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If
            ' The answer is returned whether or not the event fired.
            Return laCondicion
        End Function
        '
        'Execute
        Public Sub Execute() Implements INombreFicheroGeneradorCqs2021.Execute, ICommandSencilla.Execute
            ' Execute returns nothing; callers read SalidaNuevoNombreFicheroGeneradoFI and
            ' ResultadoValidacion afterwards.
            Call Me.GenerarNombreFichero()
        End Sub
        '
        '
        'Funcion principal
        Private Sub GenerarNombreFichero()
            'EJ Entradas
            ' SoloNuevoNombreFichero  -->  FICHERO_DATOS_AMARRE_CSV
            ' NuevaExtensionOpcional Ó Nada ( Null, Empty, WhiteSpace )  = ".logJms"
            ' Se carga el ensamblado donde vive esta clase si no se carga otro
            Me.Validate()
            ' On failure, Execute exits silently. The output stays as it was, which is Nothing
            ' after Reset or the FileInfo given to the FileInfo constructor, and
            ' ResultadoValidacion holds the report.
            If Me.IsValid = False Then
                'No sigo
                Exit Sub
            End If
            'SALIDAS 
            ' NuevoNombreFicheroDonde   FI
            Try
                '
                Dim ensambladoActual As Assembly = Assembly.GetEntryAssembly
                ' Se carga el ensamblado donde vive esta clase si no se carga otro
                Dim ensamblado As FileInfo = New FileInfo(Me.EnsambladoFI.FullName)
                ' A new FileInfo is built from the full path, so later steps work on a resolved
                ' absolute path.
                Dim ensambladoFI As String = ensamblado.FullName

                If String.IsNullOrWhiteSpace(ensambladoFI) Then
                    Me.ResultadoValidacion = New ValidationResult2026(False, $"{"Parámetro EnsambladoFI "} -- {"ERROR - Regla de negocio, Falta el nombre completo del ensamblado. tiene un valor [NULL]"}")
                    Exit Sub
                End If
                'Datos del ensamblado
                Me._InfoAssemblyName = System.Reflection.AssemblyName.GetAssemblyName(ensambladoFI)
                ' The three Info fields are filled in order. GetAssemblyName, just above, throws
                ' for a missing file or a file that is not an assembly, which jumps to the Catch
                ' block before any of these fields is set.
                Me._InfoAssemblyNameNombreDelEnsambladoFI = New FileInfo(ensambladoFI)
                Me._InfoAssemblyNameFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(ensambladoFI)
                'DLL - INFRAESTRUCTURA
                Dim dllInfraestructura As Assembly = System.Reflection.Assembly.GetExecutingAssembly
                Dim ensambladoApp As FileInfo = New FileInfo(dllInfraestructura.Location)
                Dim ensambladoFVIApp As FileVersionInfo = FileVersionInfo.GetVersionInfo(dllInfraestructura.Location)
                '
                ''CAMPOS DE ENTRADA DE ESTA CLASE
                'SOLO NOMBRE
                ''CAMPOS SALIDA
                ' EJ SENTENCIAS.logCqrs
                If Me.CampoEntradaSoloNuevoNombreFichero.Contains("."c) Then
                    ' Path.GetFileNameWithoutExtension drops the folder part and only the last
                    ' extension, so "a.b.c" becomes "a.b". It writes back through the setter, so a
                    ' later Execute sees the shortened name. A name with a folder but no dot keeps
                    ' its folder.
                    Me.EntradaSoloNuevoNombreFichero = Path.GetFileNameWithoutExtension(Me.CampoEntradaSoloNuevoNombreFichero)
                End If
                'NOMBRE FICHERO + EXTENSION
                Dim nombreMasExtension = Me.CampoEntradaSoloNuevoNombreFichero & Me.CampoEntradaOpcionalNuevaExtensionConPunto
                'carpeta base del ensamblado
                Dim miCarpeta As String = Me.InfoAssemblyNameNombreDelEnsambladoFI.DirectoryName
                'carpeta datosPrograma
                miCarpeta = Path.Combine(miCarpeta, DATOS_PROGRAMA)
                Dim nombreNuevoFicheroConRuta As String
                'carpeta de la version
                If Me.EntradaOpcionalIncluirLaVersionEnLaRuta Then
                    Dim carpetaVersion As String = String.Format(CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}", Me.InfoAssemblyNameFileVersionInfo.FileMajorPart, Me.InfoAssemblyNameFileVersionInfo.FileMinorPart, Me.InfoAssemblyNameFileVersionInfo.FileBuildPart, Me.InfoAssemblyNameFileVersionInfo.FilePrivatePart)
                    ' The version folder nests inside DatosPrograma, so each file version of the
                    ' assembly gets its own subfolder.
                    miCarpeta = Path.Combine(miCarpeta, carpetaVersion)
                End If
                'añadir la barra al final si no la tiene
                miCarpeta = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(miCarpeta)
                'CREAR LA RUTA y NOMBRE COMPLETO
                nombreNuevoFicheroConRuta = Path.Combine(miCarpeta, nombreMasExtension)
                'generar el nuevo fichero
                Me._SalidaNuevoNombreFicheroGeneradoFI = New FileInfo(nombreNuevoFicheroConRuta)
                'OK - ES VALIDO
                Me.ResultadoValidacion = New ValidationResult2026(True, $"{"OK. Fichero generado"} [{Me._SalidaNuevoNombreFicheroGeneradoFI.FullName}] ")
            Catch ex As Exception
                'Informe del error
                Dim informeError As String
                ' The error report starts with a ToInforme snapshot of the inputs and outputs at
                ' the moment of failure, followed by the exception's type and message.
                Using textwriter As New StringWriter(CultureInfo.CurrentCulture)
                    textwriter.WriteLine(Me.ToInforme)
                    textwriter.WriteLine("----")
                    textwriter.WriteLine("----")
                    textwriter.WriteLine("Datos del error")
                    textwriter.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        textwriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        'ex.GetType.Name
                        If ex.GetType Is Nothing Then
                            textwriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            ' Writes the full type name of the exception, including its namespace.
                            textwriter.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If
                        textwriter.WriteLine("Message: [{0}]", ex.Message)
                    End If
                    textwriter.WriteLine()
                    textwriter.WriteLine("/ Eof")
                    textwriter.Flush()
                    informeError = textwriter.ToString
                End Using
                'LOG ERRORES
                LogErrorEnInfraestructura2024.WriteError(informeError)
                '
                ' infoadicional
                Using log As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    ' The same report is also written through LogAplicacion2020, opened under this
                    ' module's name and disposed immediately after the entry is written.
                    log.WriteEntryError(informeError, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_07_NomFic\NombreFicheroGeneradorCqs2021.vb")
                End Using
                ' The caller receives an ArgumentException whose message is the whole report.
                Throw New ArgumentException(informeError)
            End Try
        End Sub

        '
        'DISPOSED
        Private campoDisposedValue As Boolean
        '' Ver para IDisposable 
        ' https://learn.microsoft.com/en-us/dotnet/standard/design-guidelines/dispose-pattern
        '
        'Es disposed
        Public ReadOnly Property IsDisposed As Boolean Implements INombreFicheroGeneradorCqs2021.IsDisposed
            Get
                ' Only Dispose sets this flag to True; no other member checks it, so the instance
                ' can still be used afterwards.
                Return Me.campoDisposedValue
            End Get
        End Property
        '
        'Metodo que tiene toda la logica
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' This guard makes a second Dispose call do nothing.
            If Me.campoDisposedValue = False Then
                ' Only the managed branch does work. The flag is set before the fields are
                ' cleared.
                If paramQuienMeLLama Then
                    ' dispose managed state (managed objects)
                    Me.campoDisposedValue = True
                    'liberar memoria ensamblado
                    If Me._EnsambladoFI IsNot Nothing Then
                        Me._EnsambladoFI = Nothing
                    End If
                    If Me._SalidaNuevoNombreFicheroGeneradoFI IsNot Nothing Then
                        Me._SalidaNuevoNombreFicheroGeneradoFI = Nothing
                    End If
                    If Me._InfoAssemblyName IsNot Nothing Then
                        Me._InfoAssemblyName = Nothing
                    End If
                    If Me._InfoAssemblyNameNombreDelEnsambladoFI IsNot Nothing Then
                        Me._InfoAssemblyNameNombreDelEnsambladoFI = Nothing
                    End If
                    If Me._InfoAssemblyNameFileVersionInfo IsNot Nothing Then
                        Me._InfoAssemblyNameFileVersionInfo = Nothing
                    End If
                    'Por ser WriteOnly
                    Me.EntradaSoloNuevoNombreFichero = String.Empty 'Dejar a String.empty porque se pasa al generador
                    ' The setter replaces String.Empty with ".logJms". After Dispose, the
                    ' extension is therefore the default, the name is empty and the assembly is
                    ' Nothing, and Validate reports the name and the assembly.
                    Me.EntradaOpcionalNuevaExtensionConPunto = String.Empty
                    ' The version option returns to its Reset default.
                    Me.EntradaOpcionalIncluirLaVersionEnLaRuta = True
                Else
                    ' dispose unmanaged state (unmanaged objects)
                End If
            End If
        End Sub
        '
        'Dispose
        Public Sub Dispose() Implements INombreFicheroGeneradorCqs2021.Dispose, IDisposable.Dispose
            ' Runs the managed clean-up path of the pattern.
            Me.Dispose(True)
            ' Tells the runtime not to run a finalizer for this instance, following the standard
            ' dispose pattern that derived classes may extend.
            GC.SuppressFinalize(Me)
        End Sub

    End Class 'NombreFicheroGeneradorCqs2021
End Namespace 'Dll_Infraestructura2026.Util.NomFic
