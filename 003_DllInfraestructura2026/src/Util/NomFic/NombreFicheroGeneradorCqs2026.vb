Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Directorios

Namespace Util.NomFic

    ''' <summary>
    '''     ---------------------------------------------------------------------------------------------------
    '''     [NombreFicheroGeneradorCqs2026]
    ''' </summary>
    ''' <remarks>
    '''     Clase que genera un nombre de fichero en la carpeta del EJECUTABLE de la aplicación<para></para>
    '''     
    '''     Controla el evento CanExecute Changed para que se puede actualizar el estado de los controles<para></para>
    '''     
    ''' </remarks>
    Public Class NombreFicheroGeneradorCqs2026
        Implements ICommandSencilla, IDisposable, INombreFicheroGeneradorCqs2026

        ''' <summary>
        ''' El punto que separa el nombre de fichero de su extensión
        ''' </summary>
        Const PUNTO As Char = "."c

        Protected Const NUEVA_EXTENSION_VALOR_POR_DEFECTO As String = ".logLandavel"

        Const DATOS_PROGRAMA As String = "DatosPrograma"

        ''' <summary>
        '''     Debe ser el nombre completo del ensamblado, 
        '''     Use para ello:<para />
        '''     Dim nombre As String = 
        '''                     System.Reflection.Assembly.GetExecutingAssembly().Location
        '''                     <para />
        '''     O bien:<para />
        '''                     System.Reflection.MethodBase.GetCurrentMethod.Module.FullyQualifiedName
        ''' </summary>
        Private campoEntradaNombreEnsambladoEjecutableFI As FileInfo

        ''' <summary>
        '''     Nombre del nuevo fichero. <para></para>
        '''     Si tiene extensión dicha extensión se elimonará del nuevo nombre
        ''' </summary>
        ''' <remarks>
        '''     La propiedad [NombreFicheroSinExtensionString] eliminará la extensión
        '''                                                    del texto facilitado (si lo hubiere)<para />
        ''' El valor por defecto será vacio<para />
        ''' </remarks>
        Private campoEntradaSoloNuevoNombreFicheroSinExtensionString As String

        ''' <summary>
        '''     El valor por defecto será vacio<para />
        '''     Debe llevar obligatoriamente el PUNTO.<para />
        '''     Si no llevara PUNTO se agrerá de forma automática<para />
        ''' </summary>
        Private campoEntradaNuevaExtensionConPuntoString As String

        Public Property EntradaNombreEnsambladoEjecutableFI As FileInfo
            Get
                Return campoEntradaNombreEnsambladoEjecutableFI
            End Get
            Set(value As FileInfo)
                If value Is Nothing Then
                    campoEntradaNombreEnsambladoEjecutableFI = New FileInfo(System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName)
                Else
                    If campoEntradaNombreEnsambladoEjecutableFI Is Nothing Then
                        campoEntradaNombreEnsambladoEjecutableFI = New FileInfo(value.FullName)
                    Else
                        If Not String.Equals(campoEntradaNombreEnsambladoEjecutableFI.FullName, value.FullName,
                                             StringComparison.InvariantCultureIgnoreCase) Then
                            campoEntradaNombreEnsambladoEjecutableFI = New FileInfo(value.FullName)
                        End If
                    End If
                End If
            End Set
        End Property

        Public Property EntradaNombreEnsambladoEjecutableString As String Implements INombreFicheroGeneradorCqs2026.EntradaNombreEnsambladoEjecutableString
            Get
                Return campoEntradaNombreEnsambladoEjecutableFI.FullName
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    value = System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName
                End If
                EntradaNombreEnsambladoEjecutableFI = New FileInfo(value)
            End Set
        End Property

        <System.Diagnostics.CodeAnalysis.DisallowNull>
        Public Property EntradaNombreFicheroSinExtensionString As String Implements INombreFicheroGeneradorCqs2026.EntradaNombreFicheroSinExtensionString
            Get
                Return campoEntradaSoloNuevoNombreFicheroSinExtensionString
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    Dim mensa As String =
                            $"Propiedad - Texto - [{NameOf(EntradaNombreFicheroSinExtensionString)}] -- " &
                            "ERROR - Regla de negocio, El texto [NuevoNombreFichero] " &
                            "No puede tener un valor [Null, Empty,o, WhiteSpace]"
                    ResultadoValidacion = New ValidationResult2026(False, mensa)
                    Throw New ArgumentException(mensa, NameOf(EntradaNombreFicheroSinExtensionString))
                End If

                If Not String.Equals(campoEntradaSoloNuevoNombreFicheroSinExtensionString, value,
                                     StringComparison.InvariantCultureIgnoreCase) Then
                    value = Path.GetFileName(value)
                    value = Path.GetFileNameWithoutExtension(value)
                    campoEntradaSoloNuevoNombreFicheroSinExtensionString = value
                End If
            End Set
        End Property

        Public Property EntradaExtensionConPuntoString As String Implements INombreFicheroGeneradorCqs2026.EntradaExtensionConPuntoString
            Get
                If String.IsNullOrWhiteSpace(campoEntradaNuevaExtensionConPuntoString) Then
                    Return NUEVA_EXTENSION_VALOR_POR_DEFECTO
                Else
                    Return campoEntradaNuevaExtensionConPuntoString
                End If
            End Get
            Set(value As String)
                If String.IsNullOrWhiteSpace(value) Then
                    campoEntradaNuevaExtensionConPuntoString = value
                Else
                    If Not String.Equals(campoEntradaNuevaExtensionConPuntoString, value,
                                         StringComparison.InvariantCultureIgnoreCase) Then
                        campoEntradaNuevaExtensionConPuntoString = value
                        If Not campoEntradaNuevaExtensionConPuntoString.StartsWith(PUNTO) Then
                            campoEntradaNuevaExtensionConPuntoString = PUNTO & campoEntradaNuevaExtensionConPuntoString
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        '''     Por defecto es TRUE
        ''' </summary>
        Public Property EntradaIncluirLaVersion As Boolean Implements INombreFicheroGeneradorCqs2026.EntradaIncluirLaVersion

        ''' <summary>
        '''     Se generará un  nombre de fichero 
        ''' </summary>
        Public Property SalidaNombreFicheroGeneradoFI As FileInfo Implements INombreFicheroGeneradorCqs2026.SalidaNombreFicheroGeneradoFI

        ''' <summary>
        '''     Al ser un constructor NEW NADA que no se NOTHING
        ''' </summary>
        Protected Sub New()
            ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")
            Me.Reset()
        End Sub

        ''' <summary>
        '''     Facilidad:
        '''     Con VB si se ejecuta la sentencia 'NEW'
        '''     el resultado NO PUEDE ser NOTHING.
        ''' 
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As NombreFicheroGeneradorCqs2026
            Return New NombreFicheroGeneradorCqs2026()
        End Function

        ''' <summary>
        '''     PREFERENTE. Constructor preferente
        ''' </summary>
        ''' <param name="paramNombreFicheroEjecutableFI">Nombre con el que se va a generar el Fichero de Log<para></para>
        '''                                              Tratar de que exista físicamente el fichero
        '''                                              <para></para>
        '''                                              Si la Ruta no existe se procederá a CREARLA<para></para>
        ''' </param>
        ''' <param name="paramSoloNuevoNombreFicheroSinExtensionString">
        '''                                     Sólo el nombre del fichero sin la EXTENSIÓN.
        ''' </param>
        Public Sub New(paramNombreFicheroEjecutableFI As FileInfo,
                       paramSoloNuevoNombreFicheroSinExtensionString As String)
            Me.New()

            If paramNombreFicheroEjecutableFI Is Nothing Then
                Dim mensa1 As String = $"Parámetro - FileInfo - {NameOf(paramNombreFicheroEjecutableFI)}  -- " &
                                       $"ERROR - Regla de negocio, " &
                                       $"Falta el nombre completo del fichero ejecutable. " &
                                       $"Tiene un valor [NULL]"
                ResultadoValidacion = New ValidationResult2026(False, mensa1)
                Throw New ArgumentException(mensa1, NameOf(paramNombreFicheroEjecutableFI))
            End If

            If String.IsNullOrWhiteSpace(paramSoloNuevoNombreFicheroSinExtensionString) Then
                Dim mensa3 As String =
                        $"Parámetro - Texto - [{NameOf(paramSoloNuevoNombreFicheroSinExtensionString)}] -- " &
                        "ERROR - Regla de negocio, El texto [NuevoNombreFichero] " &
                        "No puede tener un valor [Null, EDmpty,o WhiteSpace]"
                ResultadoValidacion = New ValidationResult2026(False, mensa3)
                Throw New ArgumentException(mensa3,
                                            NameOf(paramSoloNuevoNombreFicheroSinExtensionString))
            End If

            Me.EntradaNombreEnsambladoEjecutableFI = paramNombreFicheroEjecutableFI
            Me.EntradaNombreFicheroSinExtensionString = paramSoloNuevoNombreFicheroSinExtensionString
        End Sub

        <Obsolete("Se necesita el nombre (completo) del ensamblado. _
                   Usar el constructor NEW(NombreDelEnsambladoFI, NombreFicheroString). _
                   Apunte Táctico:_
                   Dim nombreEnsambado As String = System.Reflection.Assembly.GetExecutingAssembly().Location _
                   O bien:_
                   Dim nombreEnsambado As String = System.Reflection.MethodBase.GetCurrentMethod.Module.FullyQualifiedName ",
                  False)>
        Public Sub New(paramSoloNuevoNombreFicheroSinExtensionString As String)
            Me.New()

            If String.IsNullOrWhiteSpace(paramSoloNuevoNombreFicheroSinExtensionString) Then
                Dim mensa As String =
                        $"Parámetro - Texto - [{NameOf(paramSoloNuevoNombreFicheroSinExtensionString)}] -- " &
                        "ERROR - Regla de negocio, El texto [NuevoNombreFichero] " &
                        "No puede tener un valor [Null, EDmpty,o WhiteSpace]"
                ResultadoValidacion = New ValidationResult2026(False, mensa)
                Throw New ArgumentException(mensa,
                                            NameOf(paramSoloNuevoNombreFicheroSinExtensionString))
            End If

            Me.EntradaNombreFicheroSinExtensionString = paramSoloNuevoNombreFicheroSinExtensionString

        End Sub


        Public Sub Reset()
            Me.SalidaNombreFicheroGeneradoFI = Nothing

            Me.campoEntradaNombreEnsambladoEjecutableFI = Nothing
            Me.campoEntradaSoloNuevoNombreFicheroSinExtensionString = String.Empty
            Me.campoEntradaNuevaExtensionConPuntoString = String.Empty

            Me.EntradaIncluirLaVersion = True
        End Sub

        Public Shared Function Empty() As NombreFicheroGeneradorCqs2026
            Return CreateNew()
        End Function

        Public Function ToInforme() As String

            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)

                ' Clase
                strWriter.WriteLine("----")
                strWriter.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                strWriter.WriteLine("Esta FUNCION [{0}]", System.Reflection.MethodBase.GetCurrentMethod().Name)
                strWriter.WriteLine("Descripción")
                strWriter.WriteLine("La clase se encarga de generar un nombre de fichero en la carpeta del ensamblado")
                strWriter.WriteLine("Genera un objeto  del tipo [System.IO.FileInfo] con el siguiente formato")
                strWriter.WriteLine(" [carpeta donde corre el ensamblado]/DATOS_PROGRAMA/Version/nombreFichero.Extension")
                strWriter.WriteLine(" [carpeta donde corre el ensamblado]/DATOS_PROGRAMA/1_0_0_0/nombreFichero.Extension")
                strWriter.WriteLine("----")
                strWriter.WriteLine("----")

                Dim anchoo As Integer = 35
                Dim mascaraa As String = " - {0,-" & anchoo.ToString() & "} : [{1}]"

                strWriter.WriteLine("------------------------------------")
                strWriter.WriteLine(mascaraa, "Fecha local ", Date.Now.ToString("F"))
                strWriter.WriteLine("------------------------------------")
                strWriter.WriteLine("Datos de esta clase")


                If EntradaNombreEnsambladoEjecutableFI Is Nothing Then
                    strWriter.WriteLine(mascaraa, "El ejecutable ".PadRight(anchoo, "."c),
                                        "Tiene un valor Null")
                Else
                    strWriter.WriteLine(mascaraa, "El ejecutable - Ruta ".PadRight(anchoo, "."c),
                                        EntradaNombreEnsambladoEjecutableFI.DirectoryName)
                    strWriter.WriteLine(mascaraa, "El ejecutable - Name ".PadRight(anchoo, "."c),
                                        EntradaNombreEnsambladoEjecutableFI.Name)
                End If

                If SalidaNombreFicheroGeneradoFI Is Nothing Then
                    strWriter.WriteLine(mascaraa, "El Nombre generado ".PadRight(anchoo, "."c),
                                        "Tiene un valor Null")
                Else
                    strWriter.WriteLine(mascaraa, "El Nombre generado - Ruta ".PadRight(anchoo, "."c),
                                        SalidaNombreFicheroGeneradoFI.DirectoryName)
                    strWriter.WriteLine(mascaraa, "El Nombre generado - Name ".PadRight(anchoo, "."c),
                                        SalidaNombreFicheroGeneradoFI.Name)
                End If


                If String.IsNullOrWhiteSpace(EntradaNombreFicheroSinExtensionString) Then
                    strWriter.WriteLine(mascaraa,
                                        "Solo el nombre del nuevo fichero".
                                            PadRight(anchoo, "."c),
                                        "Tiene un valor [Null], [Empty] o [WhiteSpace]")
                Else

                    strWriter.WriteLine(mascaraa,
                                        "Solo el nombre del nuevo fichero ".
                                            PadRight(anchoo, "."c),
                                        EntradaNombreFicheroSinExtensionString)
                End If

                If String.IsNullOrWhiteSpace(EntradaExtensionConPuntoString) Then
                    strWriter.WriteLine(mascaraa, "La extension".PadRight(anchoo, "."c),
                                        "Tiene un valor [Null], [Empty] o [WhiteSpace]")
                Else

                    strWriter.WriteLine(mascaraa, "La extension".PadRight(anchoo, "."c),
                                        EntradaExtensionConPuntoString)
                End If


                strWriter.WriteLine(mascaraa, "Se incluye la localVersionString".PadRight(anchoo, "."c),
                                    EntradaIncluirLaVersion)

                strWriter.WriteLine("---")

                If SalidaNombreFicheroGeneradoFI Is Nothing Then
                    strWriter.WriteLine(mascaraa, "El Nombre generado ".PadRight(anchoo, "."c),
                                        "Tiene un valor Null")
                Else
                    strWriter.WriteLine(mascaraa, "El Nombre generado - Ruta ".PadRight(anchoo, "."c),
                                        SalidaNombreFicheroGeneradoFI.DirectoryName)
                    strWriter.WriteLine(mascaraa, "El Nombre generado - Name ".PadRight(anchoo, "."c),
                                        SalidaNombreFicheroGeneradoFI.Name)
                End If


                strWriter.WriteLine($"/Eof informe")

                strWriter.Flush()

                'Return the text from the stream.
                Return strWriter.ToString()
            End Using
        End Function


#Region "IValidable"

        Public Property ResultadoValidacion As ValidationResult2026 Implements INombreFicheroGeneradorCqs2026.ResultadoValidacion

        Public Function Validate() As ValidationResult2026


            ResultadoValidacion = AuxFuncionValidadora()
            Return ResultadoValidacion

        End Function

        Public ReadOnly Property IsValid As Boolean
            Get
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return Me.ResultadoValidacion.IsValid
                End If
            End Get
        End Property

        ''' <summary>
        ''' Proceso de validación contra reglas de negocio de esta clase
        ''' </summary>
        ''' <returns>Devuelve un objeto ValidationResult2026</returns>
        Private Function AuxFuncionValidadora() As ValidationResult2026

            Dim buffer As New List(Of String)

            ''Comprobación obligatoria. El proceso de valida
            If String.IsNullOrWhiteSpace(EntradaNombreFicheroSinExtensionString) Then
                buffer.Add($"Parámetro - Texto [{NameOf(EntradaNombreFicheroSinExtensionString)}] -- " &
                           "ERROR - Regla de negocio, " &
                           $"El texto [{NameOf(EntradaNombreFicheroSinExtensionString)}] " &
                           "No puede tener un valor [NULL]")
            End If

            Dim resul As ValidationResult2026 = ValidationResult2026.ValidResult

            If buffer.Count > 0 Then
                Dim mensaje As String
                Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    strWriter.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    strWriter.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("PROBLEMAS DE VALIDACION ")
                    If buffer.Count > 1 Then
                        strWriter.WriteLine("Encontrados  {0}", buffer.Count)
                    End If
                    For Each mens As String In buffer
                        strWriter.WriteLine(mens)
                    Next
                    'Move information from the stream to all its backing store,
                    'clear all buffers of the current writer
                    strWriter.Flush()
                    mensaje = strWriter.ToString()
                End Using

                resul = New ValidationResult2026(False, mensaje)
            End If

            Me.ResultadoValidacion = resul
            Return resul

        End Function

#End Region


#Region "ICommand implementation"

        Public Event CanExecuteChanged As EventHandler

        Dim campoCanExecuteAnterior As Boolean = True

        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Me.Validate()
            Dim resultado As Boolean = IsValid
            If Not Equals(campoCanExecuteAnterior, resultado) Then
                campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return resultado
        End Function

        ''' <summary>
        '''     Invokes the Handler.
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute

            If Not Me.CanExecute Then
                Const mensaje1 As String = "No puedo generar un nuevo nombre de fichero porque " &
                                           "falta el nombre del fichero nuevo"
                Dim resMessageBox1 As MessageBoxResult = MessageBox.Show(mensaje1, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error,
                                                                         MessageBoxResult.OK, MessageBoxOptions.None)
                Exit Sub
            End If

            ''Cuando la propiedad esta como NOTHING como fallback coge el nombre del ensamblado
            If Me.EntradaNombreEnsambladoEjecutableFI Is Nothing Then
                Dim ffi_auxiliar = New FileInfo(System.Reflection.MethodBase.GetCurrentMethod().Module.FullyQualifiedName)
                If String.IsNullOrWhiteSpace(EntradaExtensionConPuntoString) Then
                    Me.ResultadoValidacion = GenerarNombreFichero(ffi_auxiliar,
                                                                  EntradaNombreFicheroSinExtensionString,
                                                                  NUEVA_EXTENSION_VALOR_POR_DEFECTO,
                                                                  EntradaIncluirLaVersion)
                Else
                    Me.ResultadoValidacion = GenerarNombreFichero(ffi_auxiliar,
                                                                  EntradaNombreFicheroSinExtensionString,
                                                                  EntradaExtensionConPuntoString,
                                                                  EntradaIncluirLaVersion)
                End If


            End If

            If Me.EntradaNombreEnsambladoEjecutableFI IsNot Nothing Then
                If String.IsNullOrWhiteSpace(EntradaExtensionConPuntoString) Then
                    Me.ResultadoValidacion = GenerarNombreFichero(EntradaNombreEnsambladoEjecutableFI,
                                                                  EntradaNombreFicheroSinExtensionString,
                                                                  NUEVA_EXTENSION_VALOR_POR_DEFECTO,
                                                                  EntradaIncluirLaVersion)
                Else
                    Me.ResultadoValidacion = GenerarNombreFichero(EntradaNombreEnsambladoEjecutableFI,
                                                                  EntradaNombreFicheroSinExtensionString,
                                                                  Me.EntradaExtensionConPuntoString,
                                                                  EntradaIncluirLaVersion)
                End If
            End If

            If Me.ResultadoValidacion.IsValid Then
                Me.SalidaNombreFicheroGeneradoFI = New FileInfo(Me.ResultadoValidacion.ErrorContent.ToString())
            End If


        End Sub

#End Region

#Region "Motor de generación de nombres"

        ''' <summary>
        '''     Genera un nuevo nombre de fichero apoyado en el nombre del fichero ejecutable
        ''' </summary>
        ''' <param name="paramNombreFicheroEjecutableFI">
        '''     Ruta y nombre del FICHERO EJECUTABLE
        ''' </param>
        ''' <param name="paramSoloNuevoNombreFicheroSinExtensionString">
        '''     Sólo el nuevo nombre del fichero a generar.<para />
        '''     Si tuviera extension será ELIMINADA.<para />
        ''' </param>
        ''' <param name="paramNuevaExtensionConPuntoString">
        '''     Nueva EXTENCION <para />
        '''     Punto indispensable.
        '''                                           <para />
        ''' </param>
        ''' <param name="paramIncluirLaVersion">
        '''     Se añadira la VERSION INTERNA del sistema. <para />
        ''' </param>
        ''' <returns>
        '''     Un objeto de resultado validacion <para />
        '''     Si es VALIDO<para />
        '''       contendre el nombre del fichero<para />
        '''     Si NO es VALIDO<para />
        '''         contendre el error<para />
        ''' </returns>
        Public Overloads Shared Function GenerarNombreFichero(paramNombreFicheroEjecutableFI As FileInfo,
                                                              paramSoloNuevoNombreFicheroSinExtensionString _
                                                                  As String,
                                                              paramNuevaExtensionConPuntoString As String,
                                                              paramIncluirLaVersion As Boolean) _
            As ValidationResult2026
            Dim resultadoMetodo As ValidationResult2026 = ValidationResult2026.ValidResult

            If paramNombreFicheroEjecutableFI Is Nothing Then
                Return New ValidationResult2026(False, $"Parámetro - FileInfo - {NameOf(paramNombreFicheroEjecutableFI)}  -- " &
                                                       $"ERROR - Regla de negocio, " &
                                                       $"Falta el nombre completo del fichero ejecutable. " &
                                                       $"Tiene un valor [NULL]")
            End If
            If String.IsNullOrWhiteSpace(paramSoloNuevoNombreFicheroSinExtensionString) Then
                Return New ValidationResult2026(False, $"Parámetro - Texto - [{NameOf(paramSoloNuevoNombreFicheroSinExtensionString)}] -- " &
                                                       "ERROR - Regla de negocio, " &
                                                       "El texto [NuevoNombreFichero] " &
                                                       "No puede tener un valor [NULL]")
            End If
            If String.IsNullOrWhiteSpace(paramNuevaExtensionConPuntoString) Then
                Return New ValidationResult2026(False, $"Parámetro - Texto - [{NameOf(paramNuevaExtensionConPuntoString)}] -- " &
                                                       "ERROR - Regla de negocio, " &
                                                       $"El texto [{NameOf(paramNuevaExtensionConPuntoString)}] " &
                                                       "No puede tener un valor [NULL]")
            End If

            ''' Vamos procesando ....
            Dim rutaEjecutable As String = String.Empty
            Dim datosEjecutableFvi As FileVersionInfo = Nothing
            Dim versionInternaString As String = String.Empty
            Dim rutaGenerada As String = String.Empty

            Dim nombreProvisional2 As String = String.Empty

            Dim nombreProvisional3 As String = String.Empty
            Dim nombreGenerado As String = String.Empty
            Try

                'Veamos si estoy en un DISCO EXTRAIBLE
                Dim esRutaDeRed As Boolean = paramNombreFicheroEjecutableFI.FullName.StartsWith("\\", StringComparison.Ordinal)

                If esRutaDeRed OrElse New DriveInfo(paramNombreFicheroEjecutableFI.FullName).DriveType <> DriveType.Fixed Then
                    rutaGenerada = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    rutaGenerada = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaGenerada)

                    rutaGenerada = Path.Combine(rutaGenerada, "Log_Borrable")
                    rutaGenerada = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaGenerada)

                    nombreProvisional3 = Path.GetFileNameWithoutExtension(paramSoloNuevoNombreFicheroSinExtensionString) & paramNuevaExtensionConPuntoString
                    nombreGenerado = Path.Combine(rutaGenerada, nombreProvisional3)
                    resultadoMetodo = New ValidationResult2026(True, nombreGenerado)

                    Return resultadoMetodo
                End If

                rutaEjecutable = paramNombreFicheroEjecutableFI.DirectoryName
                rutaEjecutable = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaEjecutable)

                ''' version interna
                datosEjecutableFvi = FileVersionInfo.GetVersionInfo(paramNombreFicheroEjecutableFI.FullName)

                rutaGenerada = rutaEjecutable
                rutaGenerada = Path.Combine(rutaGenerada, DATOS_PROGRAMA)

                If paramIncluirLaVersion Then
                    If datosEjecutableFvi IsNot Nothing Then
                        versionInternaString = String.Format(CultureInfo.CurrentCulture, "{0}_{1}_{2}_{3}",
                                                             datosEjecutableFvi.FileMajorPart,
                                                             datosEjecutableFvi.FileMinorPart,
                                                             datosEjecutableFvi.FileBuildPart,
                                                             datosEjecutableFvi.FilePrivatePart)
                        rutaGenerada = Path.Combine(rutaGenerada, versionInternaString)
                    End If
                End If

                rutaGenerada = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(rutaGenerada)

                ''---
                nombreProvisional2 = paramSoloNuevoNombreFicheroSinExtensionString

                'NO PUEDE LLEVAR EXTENSION
                If nombreProvisional2.Contains("."c) Then
                    nombreProvisional2 = Path.GetFileNameWithoutExtension(nombreProvisional2)
                End If

                nombreProvisional3 = nombreProvisional2 & paramNuevaExtensionConPuntoString
                nombreGenerado = Path.Combine(rutaGenerada, nombreProvisional3)
                resultadoMetodo = New ValidationResult2026(True, nombreGenerado)

            Catch ex As Exception
                Dim MENSAJE_ESTATICO_ERROR_PANTALLA As String
                Using strWriter As New StringWriter(CultureInfo.CurrentCulture)

                    Dim mascara As String = "{0,-42}: [{1}]"

                    strWriter.WriteLine()
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ",
                                        Date.Now.ToString("F", CultureInfo.CurrentCulture))

                    strWriter.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    strWriter.WriteLine("Esta función se encarga de generar un nuevo nombre de fichero")
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("*** Parámetros de esta función")

                    If paramNombreFicheroEjecutableFI Is Nothing Then
                        strWriter.WriteLine(mascara, "Parámetro - Nombre del fichero ejecutable", "PROBLEMA Valor [NULL]")
                    Else
                        strWriter.WriteLine(mascara, "Parámetro - Ruta   del fichero ejecutable", paramNombreFicheroEjecutableFI.DirectoryName)
                        strWriter.WriteLine(mascara, "Parámetro - Nombre del fichero ejecutable", paramNombreFicheroEjecutableFI.Name)
                    End If

                    If String.IsNullOrWhiteSpace(paramSoloNuevoNombreFicheroSinExtensionString) Then
                        strWriter.WriteLine(mascara, "Parámetro - Nuevo nombre del fichero", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Parámetro - Nuevo nombre del fichero", paramSoloNuevoNombreFicheroSinExtensionString)
                    End If

                    If String.IsNullOrWhiteSpace(paramNuevaExtensionConPuntoString) Then
                        strWriter.WriteLine(mascara, "Parámetro - Nueva extension con punto", " PROBLEMA Valor [NULL]")
                    Else
                        strWriter.WriteLine(mascara, "Parámetro - Nueva extension con punto", paramNuevaExtensionConPuntoString)
                    End If

                    strWriter.WriteLine(mascara, "Parámetro - Incluir La Versión", paramIncluirLaVersion)

                    strWriter.WriteLine("----")
                    strWriter.WriteLine("*** Valores de trabajo de la función")

                    If String.IsNullOrWhiteSpace(rutaEjecutable) Then
                        strWriter.WriteLine(mascara, "Calculado - Ruta del ensamblado", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Ruta del ensamblado", rutaEjecutable)
                    End If

                    If datosEjecutableFvi Is Nothing Then
                        strWriter.WriteLine(mascara, "Calculado - Objeto FileVersionInfo del ensamblado", "PROBLEMA Valor [NULL]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Objeto FileVersionInfo del ensamblado", "OK")
                    End If

                    If String.IsNullOrWhiteSpace(versionInternaString) Then
                        strWriter.WriteLine(mascara, "Calculado - Version", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Version ", versionInternaString)
                    End If

                    If String.IsNullOrWhiteSpace(rutaGenerada) Then
                        strWriter.WriteLine(mascara, "Calculado - Ruta del fichero generado", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Ruta del fichero generado", rutaGenerada)
                    End If

                    If String.IsNullOrWhiteSpace(nombreProvisional3) Then
                        strWriter.WriteLine(mascara, "Calculado - Nombre fichero mas extensión", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Nombre fichero mas extensión", nombreProvisional3)
                    End If

                    If String.IsNullOrWhiteSpace(nombreGenerado) Then
                        strWriter.WriteLine(mascara, "Calculado - Nombre completo generado", "PROBLEMA Valor [NULL, Empty, o WhiteSpace]")
                    Else
                        strWriter.WriteLine(mascara, "Calculado - Nombre completo generado", nombreGenerado)
                    End If

                    strWriter.WriteLine("----")

                    strWriter.WriteLine("*** Datos del error")

                    strWriter.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        strWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            strWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            strWriter.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        strWriter.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    strWriter.WriteLine()
                    strWriter.WriteLine("/ Eof")

                    'Move information from the stream to all its backing store,
                    ' clear all buffers of the current writer
                    strWriter.Flush()

                    'Return the text from the stream.
                    MENSAJE_ESTATICO_ERROR_PANTALLA = strWriter.ToString()
                End Using

                resultadoMetodo = New ValidationResult2026(False, MENSAJE_ESTATICO_ERROR_PANTALLA)

                LogErrorEnInfraestructura2024.WriteError(MENSAJE_ESTATICO_ERROR_PANTALLA)
                Using log As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    log.WriteEntryError(MENSAJE_ESTATICO_ERROR_PANTALLA, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_07_NomFic\NombreFicheroGeneradorCqs2026.vb")
                End Using

            Finally
                rutaEjecutable = Nothing
                datosEjecutableFvi = Nothing
                versionInternaString = Nothing
                rutaGenerada = Nothing
                nombreProvisional2 = Nothing
                nombreProvisional3 = Nothing
                nombreGenerado = Nothing

            End Try
            Return resultadoMetodo
        End Function


#End Region


#Region "Dispose"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue Then Exit Sub

            If paramQuienMeLLama Then
                ''-1 Libero los campos gestionados
                Me.campoDisposedValue = True
                If ResultadoValidacion IsNot Nothing Then
                    ResultadoValidacion.Dispose()
                    ResultadoValidacion = Nothing
                End If

                If (Not Me.SalidaNombreFicheroGeneradoFI Is Nothing) Then
                    Me.SalidaNombreFicheroGeneradoFI = Nothing
                End If

                Me.campoEntradaSoloNuevoNombreFicheroSinExtensionString = Nothing

                Me.campoEntradaNuevaExtensionConPuntoString = Nothing

                Me.EntradaIncluirLaVersion = False
            Else
                ' sin acceso a campos gestionados , ya que podrían haber sido finalizados.
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

    End Class
End Namespace
