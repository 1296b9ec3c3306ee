Imports Dll_Infraestructura2026.Util.Enumeraciones

Imports Dll_Infraestructura2026.Util.IO
Imports Dll_Infraestructura2026.Util.IO.Varios
Imports Dll_Infraestructura2026.Util.NomFic
Imports Dll_Infraestructura2026.Util.Numeros
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Threading.Thread

''' <summary>
''' Encapsula los elementos de WRITER y los contadores
''' Maneja un writer y conjunto de contadores que se reinicializan facilmente
''' </summary>
Namespace Util.Log

    Partial Public MustInherit Class LogParaInformesBase2025
        Implements ILogParaInformes2025


#Region "Datos Miembro"

        ''' <summary>
        ''' Writer para almacenar el LOG
        ''' </summary>
        Protected Friend WriterSW As StringWriter

        ''' <summary>
        ''' Synchronized wrapper around WriterSW. Every entry method writes through it, while the
        ''' report and the header check read WriterSW directly. Reset and Open replace both
        ''' together, and Close sets both to Nothing. Every write method does nothing while this is
        ''' Nothing.
        ''' </summary>
        Protected Friend SafeWriter As TextWriter


        ''' <summary>
        ''' Default extension, dot included. The two-argument constructor passes it to the name
        ''' generator.
        ''' </summary>
        Public Const EXTENSION_POR_DEFECTO_CON_PUNTO As String = ".LandavelLog"

        ''' <summary>
        ''' PROPIEDAD <c>Extension</c>
        ''' Devuelve la extensión por defecto ".LandavelLog"
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ExtensionPorDefectoConPunto As String Implements ILogParaInformes2025.ExtensionPorDefectoConPunto
            Get
                Return EXTENSION_POR_DEFECTO_CON_PUNTO
            End Get
        End Property

        ''' <summary>
        ''' Cada LOG necesita estos elementos para su generación en el TEXTWRITER / STRINGWRITER
        ''' por defecto los inicializa a STRING.EMPTY
        ''' Puede ser temporal o permanente según el cliente
        ''' ya que puede almacenar un contador de un problema en concreto
        ''' </summary>
        Public ReadOnly Property Contadores As IDiccionarioContadores Implements ILogParaInformes2025.Contadores

        ''' <summary>
        ''' Measures the time printed as "Tiempo invertido". It starts in the constructor, starts
        ''' again from zero on Reset and Open, and is paused only while ToString builds the report.
        ''' </summary>
        Private campoObjStopWatch As New Stopwatch()


        ''' <summary>
        ''' SEMAFORO para avisar de que hay datos nuevos para añadir al WRITER
        ''' y por tanto si se pueden o no grabar
        ''' </summary>
        Private semaforoHayDatosSinGrabar As Boolean = False

        ''' <summary>
        ''' Envuelve a los valores necesario para el correcto funcionamiento
        ''' del fichero inteligente
        ''' </summary>
        Protected objetoContenidoGeneradorNombres As INombreFicheroGeneradorCqs2026 = Nothing


        ''' <summary>
        ''' Fichero que se usa de copia de seguridad antes de grabar un LOG
        ''' </summary>
        Private campoNombreCompletoFicheroBackString As String

        ''' <summary>
        ''' Objeto de bloqueo para las secciones críticas
        ''' </summary>
        Private ReadOnly objBloqueador As New Object()


#Disable Warning IDE1006 ' Estilos de nombres
        ''' <summary>
        ''' Nuevo último nombre de fichero generado 
        ''' A partir de un nombre de ensamblado existente
        ''' </summary>
        Protected MustOverride ReadOnly Property SoloNombreDeFicheroSinRutaSinExtension As String
        Protected Friend MustOverride ReadOnly Property ClienteQueEjecutaEsteLog As String
        Protected Friend MustOverride ReadOnly Property TextoEncabezadoDelInfome As String
#Enable Warning IDE1006 ' Estilos de nombres

        ''' <summary>
        ''' EntradaEnsambaladoEspecificoFI
        ''' ( ENTRADA ) Variable de ENTRADA con el NOMBRE del ENSAMBLADO
        ''' </summary>
        Public WriteOnly Property EntradaEnsambaladoEspecificoFI As FileInfo
            Set(ByVal value As FileInfo)
                ' A missing file info is refused with ArgumentNullException before the generator
                ' is touched.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value", "Falta el nombre [FI] del ensambaldo")
                Else
                    ' The generator is created on demand, so this setter also works before any
                    ' other name input.
                    If (objetoContenidoGeneradorNombres Is Nothing) Then
                        objetoContenidoGeneradorNombres = NombreFicheroGeneradorCqs2026.CreateNew()
                    End If
                    ' Only the input is stored here. The generated name changes only when Execute
                    ' runs, which EntradaSoloNuevoNombreFichero does. Set this property first and
                    ' the file name second.
                    objetoContenidoGeneradorNombres.EntradaNombreEnsambladoEjecutableString = value.FullName
                End If
            End Set
        End Property


        ''' <summary>
        ''' EntradaSoloNuevoNombreFichero
        ''' ( ENTRADA ) Cambiar el nombre del fichero sin cambiar el nombre del directorio
        ''' 1º) Establecerlo mediante la propiedad SET
        ''' 2º) Obtenerlo mediante la propiedad GET "..." 
        ''' 
        ''' "ColaEspera_Global" esta es la entrada (1º) Una vez establecida se obtiene (GET(2º))
        '''  --->  "ColaEspera_Global_L20250712T153259" (2º)
        ''' </summary>
        Public WriteOnly Property EntradaSoloNuevoNombreFichero As String
            Set(ByVal value As String)
                ' Null, empty or whitespace-only names are refused with ArgumentNullException,
                ' which names this property as the parameter.
                If (String.IsNullOrWhiteSpace(value)) Then
                    Throw New ArgumentNullException("EntradaSoloNuevoNombreFichero", "El valor no puede ser NULL o EMPTY")
                Else
                    If (objetoContenidoGeneradorNombres Is Nothing) Then
                        objetoContenidoGeneradorNombres = NombreFicheroGeneradorCqs2026.CreateNew()
                    End If
                    objetoContenidoGeneradorNombres.EntradaNombreFicheroSinExtensionString = value
                    ' Execute regenerates the output name at once, so NombreDeFicheroLogUsadoFI
                    ' reflects the new name as soon as this setter returns.
                    objetoContenidoGeneradorNombres.Execute()
                End If
            End Set
        End Property


        ''' <summary>
        ''' Salida  
        ''' SalidaNuevoNombreFicheroGeneradoFI
        ''' Nuevo último nombre de fichero generado
        ''' A partir de un nombre de ensamblado existente
        ''' </summary>    
        ''' <returns></returns>
        Public ReadOnly Property SalidaNuevoNombreFicheroGeneradoFI As FileInfo
            Get
                ' Returns the same generator value as NombreDeFicheroLogUsadoFI.
                Return Me.objetoContenidoGeneradorNombres.SalidaNombreFicheroGeneradoFI
            End Get
        End Property


        ''' <summary>
        ''' ( SALIDA ) Devuelve el nombre definitivo del FICHERO DE LOG en uso para esta instancia de la clase
        ''' 
        ''' * El nombre coincide con el último nombre de fichero definitivo que se ha usado
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo Implements ILogParaInformes2025.NombreDeFicheroLogUsadoFI
            Get
                Return Me.objetoContenidoGeneradorNombres.SalidaNombreFicheroGeneradoFI
            End Get
        End Property


        ''' <summary>
        ''' ( SALIDA ) Fichero que se usa de copia de seguridad antes de grabar el fichero LOG
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property NombreCompletoFicheroBackString As String Implements ILogParaInformes2025.NombreCompletoFicheroBackString
            Get
                ' The backup name is derived once and cached until Reset clears it or a Save
                ' replaces it. Example: a log file "Informe.LandavelLog" gives
                ' "Informe_Back.LandavelLog" in the same directory.
                If (String.IsNullOrWhiteSpace(campoNombreCompletoFicheroBackString)) Then
                    Dim directoryLog As String = NombreDeFicheroLogUsadoFI.Directory.FullName
                    Dim FicheroLog As String = Path.GetFileNameWithoutExtension(NombreDeFicheroLogUsadoFI.FullName) & "_Back"
                    Dim Extension As String = NombreDeFicheroLogUsadoFI.Extension
                    campoNombreCompletoFicheroBackString = Path.Combine(directoryLog, $"{FicheroLog}{Extension}")
                End If

                Return campoNombreCompletoFicheroBackString
            End Get
        End Property

#End Region ' -------------------------Datos-Miembro-------------------------------------------------


#Region "Constructor"

        ''' <summary>
        ''' Constructor sin argumentos
        ''' No inicializa NADA
        ''' </summary>
        Protected Sub New()
            ' Reset below replaces this writer and its wrapper, so entries go to the writers Reset
            ' creates.
            WriterSW = New StringWriter(CultureInfo.CurrentCulture)
            SafeWriter = TextWriter.Synchronized(WriterSW)

            objetoContenidoGeneradorNombres = Nothing

            Reset()

            ' Reset does not touch the name generator, so it is created here. The four-argument
            ' constructor then replaces it with a configured one.
            If (objetoContenidoGeneradorNombres Is Nothing) Then
                objetoContenidoGeneradorNombres = NombreFicheroGeneradorCqs2026.CreateNew
            End If

            ' The stopwatch is already running from Reset, and Start on a running Stopwatch leaves
            ' the measured time unchanged.
            campoObjStopWatch.Start()
        End Sub


        ''' <summary>
        ''' <paramref name="paramEnsambladoFI"/>
        ''' <paramref name="paramNuevoNombreFichero"/>   
        ''' </summary>
        ''' <remarks>
        ''' Constructor que inicializa los elementos del Log
        ''' 
        ''' No inicializa ningún fichero, hasta que no se llama a través de una propiedad
        ''' </remarks>
        Public Sub New(ByVal paramEnsambladoFI As FileInfo, paramNuevoNombreFichero As String)
            ' Uses the default extension and includes the version in the path. No file is written
            ' here; only Save, SaveAsync or Close write one.
            Me.New(paramEnsambladoFI, paramNuevoNombreFichero, EXTENSION_POR_DEFECTO_CON_PUNTO, True)
        End Sub


        ''' <summary>
        ''' <paramref name="paramEnsambladoFI"/>
        ''' <paramref name="paramNuevoNombreFichero"/>   
        ''' <paramref name="paramNuevaExtension"/>   
        ''' </summary>
        ''' <remarks>
        ''' Constructor que inicializa los elementos del Log
        ''' </remarks>
        Public Sub New(ByVal paramEnsambladoFI As FileInfo,
                       paramNuevoNombreFichero As String,
                       paramNuevaExtension As String, paramIncluirLaVersionEnLaRuta As Boolean)
            ' The parameterless constructor runs first, so writers, counters and stopwatch exist
            ' before the generator is configured.
            Me.New()

            Me.objetoContenidoGeneradorNombres = New NombreFicheroGeneradorCqs2026(paramEnsambladoFI, paramNuevoNombreFichero) With {
                .EntradaExtensionConPuntoString = paramNuevaExtension,
                .EntradaIncluirLaVersion = paramIncluirLaVersionEnLaRuta
            }
            ' Execute has to run before any Save so that NombreDeFicheroLogUsadoFI holds the
            ' generated file name.
            Me.objetoContenidoGeneradorNombres.Execute()

            ' Open replaces the writers and stopwatch that Me.New created and leaves the counter
            ' name empty.
            Open()
        End Sub

#End Region ' -------------------------Constructor-------------------------------------------------

        ''' <summary>
        ''' Muestra la FECHA Y HORA en el FORMATO UNIVERSAL para los informes 
        ''' "0000/00/00 00:00:00Z"
        ''' </summary>
        ''' <returns>String</returns>
        Private Function AuxMontarLinea(ByVal paramTexto As String, ByVal paramEvenType As MyEventLogEntryType) As String

            ' Builds the text of one entry through LineaLog2020. The result never ends in a
            ' newline, and it is empty once WriterSW is Nothing.
            Dim resultado As String = String.Empty

            If (WriterSW Is Nothing) Then
                Return resultado
            End If


            ' SyncLock in Visual Basic is reentrant on the same thread. The untyped and typed
            ' WriteEntry overloads already hold objBloqueador when they call this, and they do not
            ' block here.
            SyncLock objBloqueador
                ' LineaLog2020 is disposed after each line; only its output text is kept.
                Using objLineaLog As LineaLog2020 = New LineaLog2020()
                    objLineaLog.EntryType = paramEvenType
                    objLineaLog.TextoDelEvento = paramTexto

                    resultado = String.Empty
                    If (Not WriterSW Is Nothing) Then
                        Using sw = New StringWriter
                            ' The header block is written only while the shared buffer is still
                            ' empty. It goes straight into the buffer while the lock is held, so
                            ' the first entry after construction, Reset or Open is preceded by the
                            ' WriteCabeceras output and a blank line. Every later entry gets only
                            ' its own line.
                            If (WriterSW.ToString.Length = 0) Then
                                SafeWriter.WriteLine(objLineaLog.WriteCabeceras())
                                SafeWriter.WriteLine("")
                                sw.WriteLine(objLineaLog.WriteLineaLog())
                            Else
                                sw.WriteLine(objLineaLog.WriteLineaLog())
                            End If

                            sw.Flush()
                            resultado = sw.ToString()
                        End Using
                    End If
                End Using

                ' Every part was written with WriteLine, so the text ends in a newline. That final
                ' newline is removed because the caller writes the result with WriteLine again.
                ' Without this step a blank line would appear after every entry. Example: the
                ' entry is built as one line plus a trailing newline; that newline is cut here and
                ' the caller's WriteLine puts it back.
                If (resultado.EndsWith(System.Environment.NewLine) = True) Then
                    Dim longitud As Integer = resultado.Length - System.Environment.NewLine.Length
                    resultado = resultado.Substring(0, longitud)
                End If
            End SyncLock

            Return resultado

        End Function


#Region "Escribir Líneas en el LOG "


#Region "Métodos <WriteError>"

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Error" específico EVENTO DE ERROR
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador especííco <c>Error</c>
        ''' </remarks>
        Public Sub WriteEntryError(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntryError

            ' Null, empty or whitespace-only text is ignored: no line is written, no counter
            ' changes and the pending flag keeps its value.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            ' After Close or Dispose the entry is dropped without error.
            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Error)
                    SafeWriter.WriteLine(semanticaAuto)


                    ' The flag and the counters change only after the line is written. A failed
                    ' write leaves both as they were.
                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalEventoError()
                    Contadores.SumarUnoTotalTratados()


                Catch ex As Exception
                    ' Any failure is rethrown wrapped with the method name and the line text built
                    ' so far. This covers building the line, writing it or counting it. The text
                    ' is empty if building the line failed.
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryError), semanticaAuto, ex)
                End Try
            End If

        End Sub

        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Error" específico EVENTO DE ERROR
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs) 
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador especííco <c>Error</c>
        ''' </remarks>
        Public Sub WriteEntryError(ByVal paramFormato As String,
                              ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryError

            ' The format is not checked. A null format, or a placeholder such as "{1}" with only
            ' one argument, makes String.Format throw. That exception is rethrown wrapped, with an
            ' empty line text. Arguments are formatted with the current culture.
            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)

                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Error)
                    SafeWriter.WriteLine(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoError()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryError), InformeFinal, ex)
                End Try
            End If

        End Sub
#End Region


#Region " Métodos <WriteEntryWarning> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Warning") ADVERTENCIA
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Warning</c>
        ''' </remarks>
        Public Sub WriteEntryWarning(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntryWarning

            ' Same rules as WriteEntryError(String): blank text is ignored, and the flag and
            ' counters change only after the line is written.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Warning)
                    SafeWriter.WriteLine(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoWarning()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryWarning), semanticaAuto, ex)
                End Try
            End If

        End Sub


        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Warning" ADVERTENCIA
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Warning</c>
        ''' </remarks>
        Public Sub WriteEntryWarning(ByVal paramFormato As String,
                               ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryWarning

            ' Same format rules as WriteEntryError(String, Object()). Warning adds to Total
            ' tratados and to the warning counter.
            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Warning)
                    SafeWriter.WriteLine(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoWarning()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryWarning), InformeFinal, ex)
                End Try
            End If

        End Sub

#End Region


#Region " Método <WriteEntryFailureAudit> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.FailureAudit" específico EVENTO DE FALLO DE SEGURIDAD
        ''' 
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Sub WriteEntryFailureAudit(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntryFailureAudit

            ' Blank text is ignored. Audit entries raise only their own counter.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.FailureAudit)
                    SafeWriter.WriteLine(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoFailureAudit()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryFailureAudit), semanticaAuto, ex)
                End Try
            End If

        End Sub


        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.FailureAudit" específico EVENTO DE FALLO DE SEGURIDAD
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Sub WriteEntryFailureAudit(ByVal paramFormato As String,
                                    ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryFailureAudit

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.FailureAudit)
                    SafeWriter.WriteLine(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoFailureAudit()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryFailureAudit), InformeFinal, ex)
                End Try
            End If

        End Sub

#End Region


#Region "Métodos <WriteEntryInfo> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Information" específico EVENTO DE INFORMACIÓN
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Information</c>
        ''' </remarks>
        Public Sub WriteEntryInfo(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntryInfo

            ' Blank text is ignored. Information adds to Total tratados and to the information
            ' counter.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Information)
                    SafeWriter.WriteLine(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoInformation()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryInfo), semanticaAuto, ex)
                End Try
            End If

        End Sub

        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Information" específico EVENTO DE INFORMACIÓN
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Information</c>
        ''' </remarks>
        Public Sub WriteEntryInfo(ByVal paramFormato As String,
                                 ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntryInfo

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Information)
                    SafeWriter.WriteLine(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoInformation()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryInfo), InformeFinal, ex)
                End Try
            End If

        End Sub
#End Region


#Region "Métodos <WriteEntrySuccessAudit> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.SuccessAudit" específico EVENTO DE AUDITORÍA CORRECTA
        ''' 
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Sub WriteEntrySuccessAudit(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntrySuccessAudit

            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.SuccessAudit)
                    SafeWriter.WriteLine(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoSuccessAudit()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntrySuccessAudit), semanticaAuto, ex)
                End Try
            End If

        End Sub


        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.SuccessAudit" específico EVENTO DE AUDITORÍA CORRECTA
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Sub WriteEntrySuccessAudit(ByVal paramFormato As String,
                                ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntrySuccessAudit

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.SuccessAudit)
                    SafeWriter.WriteLine(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados
                    Contadores.SumarUnoTotalEventoSuccessAudit()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntrySuccessAudit), InformeFinal, ex)
                End Try
            End If

        End Sub
#End Region


#Region "Métodos <WriteEntry> "

        ''' <summary>
        ''' <paramref name="paramTexto">Texto a insertar</paramref>  
        ''' </summary>    
        ''' <remarks> 
        ''' Sobrecargas: equivale a <c>WriteEntry(EventLogEntryType.Information, paramFormato)</c>
        ''' 
        ''' NO INCREMENTA NINGUN CONTADOR 
        ''' </remarks>
        Public Overloads Sub WriteEntry(ByVal paramTexto As String) Implements ILogParaInformes2025.WriteEntry

            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                ' This overload holds objBloqueador around the whole write, unlike the typed Write
                ' methods. AuxMontarLinea takes the same lock again, which SyncLock allows on the
                ' same thread.
                SyncLock objBloqueador

                    Dim semanticaAuto As String = String.Empty
                    Try
                        ' The line is marked with type None, but no counter changes.
                        semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.None)
                        SafeWriter.WriteLine(semanticaAuto)

                        semaforoHayDatosSinGrabar = True

                    Catch ex As Exception
                        Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntry), semanticaAuto, ex)
                    End Try
                End SyncLock
            End If
        End Sub


        ''' <summary>
        ''' <para><paramref name="paramEntryType">Se incorpora a la línea la semántica del mensaej</paramref></para>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="paramArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>    
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos con el nivel de impoortancia indicado
        ''' 
        ''' Para lo anterior equivale al uso de    string.Format(paramFormato, ParamArgs) 
        '''           
        ''' </remarks>
        Public Overloads Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType,
                                ByVal paramFormato As String,
                                  ByVal ParamArray paramArgs() As Object) Implements ILogParaInformes2025.WriteEntry

            If SafeWriter Is Nothing Then

            Else
                SyncLock objBloqueador
                    Dim semanticaAutoFinal As String = String.Empty
                    Try
                        Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                        Dim textoFormateado = String.Format(proveedor, paramFormato, paramArgs)
                        semanticaAutoFinal = AuxMontarLinea(textoFormateado, paramEntryType)
                        SafeWriter.WriteLine(semanticaAutoFinal)

                        semaforoHayDatosSinGrabar = True

                        ' Incremento los contadores 
                        ' Total de Eventos o Informaciones
                        Select Case paramEntryType
                            ' With None, this overload adds to Total tratados and to the None
                            ' counter. The untyped WriteEntry overloads write a None line too, but
                            ' they change no counter.
                            Case MyEventLogEntryType.None
                                ' Es equivalente a la información
                                ' Incremento el contador total de tratados 
                                Contadores.SumarUnoTotalTratados()
                                Contadores.SumarUnoTotalEventoNone()
                                Exit Select

                            Case MyEventLogEntryType.Error
                                ' Incremento el contador total de tratados 
                                Contadores.SumarUnoTotalTratados()
                                Contadores.SumarUnoTotalEventoError()
                                Exit Select

                            Case MyEventLogEntryType.FailureAudit
                                ' No incrementan el contador TOTAL de tratados
                                Contadores.SumarUnoTotalEventoFailureAudit()
                                Exit Select

                            Case MyEventLogEntryType.Information
                                ' Incremento el contador total de tratados 
                                Contadores.SumarUnoTotalTratados()
                                Contadores.SumarUnoTotalEventoInformation()
                                Exit Select

                            Case MyEventLogEntryType.SuccessAudit
                                ' No incrementan el contador TOTAL de tratados
                                Contadores.SumarUnoTotalEventoSuccessAudit()
                                Exit Select

                            Case MyEventLogEntryType.Warning
                                ' Incremento el contador total de tratados 
                                Contadores.SumarUnoTotalTratados()
                                Contadores.SumarUnoTotalEventoWarning()
                                Exit Select
                            Case Else
                                ' Values outside the six named types throw here. By then the line
                                ' is already in the writer and the pending flag is set. The catch
                                ' below wraps this exception like any other.
                                Throw New EnumeracionElseException2020(paramEntryType, NameOf(MyEventLogEntryType))
                        End Select


                    Catch ex As Exception
                        Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntry), semanticaAutoFinal, ex)

                    End Try
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>    
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs) 
        '''           
        ''' NO INCREMENTA NINGUN CONTADOR 
        ''' </remarks>
        Public Overloads Sub WriteEntry(ByVal paramFormato As String,
                                    ByVal ParamArray ParamArgs() As Object) Implements ILogParaInformes2025.WriteEntry

            If SafeWriter Is Nothing Then

            Else
                SyncLock objBloqueador
                    Dim semanticaAuto As String = String.Empty
                    Try
                        Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                        ' Same format rules as the other format overloads. No counter changes.
                        Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                        semanticaAuto = AuxMontarLinea(textoFormateado, MyEventLogEntryType.None)
                        SafeWriter.WriteLine(semanticaAuto)

                        semaforoHayDatosSinGrabar = True

                    Catch ex As Exception
                        Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntry), semanticaAuto, ex)
                    End Try
                End SyncLock
            End If
        End Sub

#End Region

#End Region ' Escribir Líneas en el LOG  -------------------------------


#Region "Gestionar el UTIL-CONTADORES"

        ''' <summary>
        ''' Resetear los contadores individuales del objeto 
        ''' Deja tantas cadenas vacías como contadores viva
        ''' </summary>
        Private Sub ResetContadores()

            ' Contadores is a ReadOnly auto-property. Inside the class its backing field
            ' _Contadores can still be assigned, which is how a missing dictionary is created.
            If (Me.Contadores Is Nothing) Then

                Me._Contadores = DiccionarioContadores.CreateNew()
            End If
            Me.Contadores.Clear()

            ' The counter block is labelled with the client name, or left without a name when none
            ' is given.
            If (String.IsNullOrWhiteSpace(Me.ClienteQueEjecutaEsteLog)) Then
                Me.Contadores.ValorEntradaNombreDeEsteContador = String.Empty
            Else
                Me.Contadores.ValorEntradaNombreDeEsteContador = Me.ClienteQueEjecutaEsteLog
            End If

        End Sub


        ''' <summary>
        ''' Resetear el objeto COMPLETAMENTE 
        ''' Lo deja recién creado -> "String.Empty"
        ''' </summary>
        Public Sub Reset() Implements ILogParaInformes2025.Reset

            ' The old writers are dropped without being closed and everything written so far is
            ' discarded. The next entry will again receive the header block.
            Me.WriterSW = New StringWriter() ' Vacio el StringWriter
            Me.SafeWriter = TextWriter.Synchronized(Me.WriterSW)

            ResetContadores()

            ' The flag is cleared so that Save and Close do not write a report for an empty
            ' buffer.
            semaforoHayDatosSinGrabar = False

            ' The elapsed time in the report counts from the last Reset.
            Me.campoObjStopWatch = New Stopwatch()
            Me.campoObjStopWatch.Start()

            ' Clearing this makes the backup name be derived again from the current log file name
            ' on the next read.
            Me.campoNombreCompletoFicheroBackString = String.Empty
        End Sub


        ''' <summary>
        ''' Genera el contenido del INFORME
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String Implements ILogParaInformes2025.ToString
            Dim resultado As String = String.Empty

            ' An empty buffer yields an empty string, and every Save treats an empty report as
            ' nothing to save. This reads WriterSW, which Close and Dispose set to Nothing.
            If (String.IsNullOrWhiteSpace(Me.WriterSW.ToString())) Then
            Else
                Using swSalida As StringWriter = New StringWriter()

                    swSalida.WriteLine($"------------------------------------")
                    swSalida.WriteLine($"Informe")
                    If (String.IsNullOrWhiteSpace(Me.ClienteQueEjecutaEsteLog)) Then
                        swSalida.WriteLine($"Cliente que ejecuta este Log [No especificado]")
                    Else
                        swSalida.WriteLine($"Cliente que ejecuta este Log [{Me.ClienteQueEjecutaEsteLog}]")
                    End If
                    ' Local date and time in the long formats of the current culture. The closing
                    ' timestamp further down uses universal time.
                    swSalida.WriteLine($"Ejecutado el [{System.DateTime.Now.ToLongDateString} a las {System.DateTime.Now.ToLongTimeString} ]")

                    If (String.IsNullOrWhiteSpace(Me.TextoEncabezadoDelInfome)) Then
                    Else
                        swSalida.WriteLine()
                        swSalida.WriteLine($"------------------------------------")
                        swSalida.WriteLine($"{Me.TextoEncabezadoDelInfome}")
                    End If

                    swSalida.WriteLine($"------------------------------------")
                    Me.WriterSW.Flush()
                    swSalida.WriteLine(Me.WriterSW.ToString)

                    swSalida.WriteLine(Contadores.ToInforme)

                    ' Fecha Actual --------------
                    swSalida.WriteLine($"------------------------------------")
                    ' Universal time with a "Z" suffix, the year padded to four digits and the
                    ' other fields to two.
                    Dim ahora As DateTime = System.DateTime.UtcNow
                    swSalida.WriteLine($"Fecha y hora actual : | {ahora.Year:0000}/{ahora.Month:00}/{ahora.Day:00}T{ahora.Hour:00}:{ahora.Minute:00}:{ahora.Second:00}Z")

                    ' Tiempo de duración del proceso -------------
                    Me.campoObjStopWatch.Stop()

                    Dim ts As System.TimeSpan = Me.campoObjStopWatch.Elapsed
                    ' Whole days are added to the hours, and the last field is hundredths of a
                    ' second. Example: 1 day 2 h 3 min 4.567 s prints "Tiempo invertido:
                    ' 26:03:04.56". Here 567 \ 10 gives the Integer 56.
                    Dim elapsedTime As String = String.Format("Tiempo invertido: {0:00}:{1:00}:{2:00}.{3:00}", ts.Days * 24 + ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds \ 10)
                    swSalida.WriteLine($"{elapsedTime}")

                    ' --------------
                    swSalida.WriteLine($" ----------- ")
                    ' --------------
                    swSalida.WriteLine($"------------------------------------")
                    swSalida.WriteLine($" ---------")
                    swSalida.WriteLine($" Información importante sobre los  CONTADORES")
                    swSalida.WriteLine($" ---------")
                    ' These notes list which methods touch which counters, so they have to change
                    ' whenever the Write methods change. The typed WriteEntry and WriteEntryAsync
                    ' overloads do count, including None.
                    swSalida.WriteLine($" A) NO incrementan ningún contador")
                    swSalida.WriteLine($"    [WriteEntry y [WriteEntryAsync]")
                    swSalida.WriteLine($" ---------")
                    swSalida.WriteLine($" B) SI incrementan DOS contadores , el contador de [Total tratados] y el [Contador particular]")
                    swSalida.WriteLine($"    [WriteEntryError], [WriteEntryWarning], [WriteEntryInfo]")
                    swSalida.WriteLine($"    [WriteEntryErrorAsync], [WriteEntryWarningAsync], [WriteEntryInfoAsync]")
                    swSalida.WriteLine($" ---------")
                    swSalida.WriteLine($" C) SI incrementan UN ÚNICO contador,  solo el [Contador particular] ")
                    swSalida.WriteLine($"    [FailureAudi], y [SuccessAudit]")
                    swSalida.WriteLine($"    [FailureAudiAsync], y [SuccessAuditAsync]")
                    swSalida.WriteLine($"    No incrementan el contador de tratados, no cuentan como tratados")
                    swSalida.WriteLine($"    Se considera información de lo que va ocurriendo mientras se hace el informe")
                    swSalida.WriteLine($"    Pero figuran en el total de contadores")
                    swSalida.WriteLine($" ---------")
                    swSalida.WriteLine($"------------------------------------")
                    swSalida.WriteLine($"/Eof Informe ")

                    Me.campoObjStopWatch.Start()

                    swSalida.Flush()
                    resultado = swSalida.ToString()

                End Using
            End If

            Return resultado

        End Function


        ''' <summary>
        ''' Hace un VACIADO de los elementos 
        ''' Lo deja dispuesto para un nuevo uso
        ''' </summary>
        Public Sub Flush() Implements ILogParaInformes2025.Flush
            ' Nothing is cleared here: the entries stay in WriterSW and appear again in the next
            ' report. Only Reset and Open empty the buffer.
            Me.WriterSW.Flush()
            Me.SafeWriter.Flush()
        End Sub

#End Region ' -------------------------Gestionar el WRITER-------------------------------------------------

#Region "Gestionar los ficheros FÍSICOS "


        ''' <summary>
        ''' Rebuilds the in-memory state. Both writers are closed and replaced by empty ones, the
        ''' stopwatch restarts, and the counter dictionary is replaced. Unsaved entries are
        ''' discarded without saving, and the pending flag is left as it was.
        ''' </summary>
        Friend Overridable Sub Open()
            SyncLock objBloqueador
                ' -------------------------
                Thread.Sleep(25)

                If Me.SafeWriter Is Nothing Then
                Else
                    ' The synchronized wrapper is closed before the StringWriter it wraps, the
                    ' same order Close uses.
                    Me.SafeWriter.Close()
                    Me.SafeWriter.Dispose()
                    Me.SafeWriter = Nothing

                End If

                ' -------------------------
                Thread.Sleep(25)

                'cierro el Writer
                If Me.WriterSW Is Nothing Then
                Else
                    Me.WriterSW.Close()
                    Me.WriterSW.Dispose()
                    Me.WriterSW = Nothing
                End If

                ' Crear NUEVO WRITER -> Vacío
                Me.WriterSW = New StringWriter()
                Me.SafeWriter = TextWriter.Synchronized(Me.WriterSW)


                ' A new stopwatch, so the elapsed time in the report counts from this Open.
                Me.campoObjStopWatch = New Stopwatch()
                Me.campoObjStopWatch.Start()

                ' Limpio los contadores
                Me._Contadores = DiccionarioContadores.CreateNew()
                ' Unlike ResetContadores, the counter name stays empty here even when
                ' ClienteQueEjecutaEsteLog is set.
                Me.Contadores.ValorEntradaNombreDeEsteContador = String.Empty
            End SyncLock
        End Sub

        ''' <summary>
        ''' Previamente graba el contenido pendiente ....
        ''' </summary>
        ''' <remarks>
        ''' Cierra el Log, cierra el fichero y El cliente debería NO PODER volver a utilizarlo
        ''' </remarks>
        Public Overridable Sub Close() Implements ILogParaInformes2025.Close

            ' Once SafeWriter is Nothing, a second Close does nothing. Every write method then
            ' skips its entry without error.
            If SafeWriter Is Nothing Then
            Else
                SyncLock objBloqueador
                    ' Sólo graba si hay algo para grabar
                    If (semaforoHayDatosSinGrabar) Then
                        ' The synchronous Save is used even if entries came from the Async
                        ' methods, and it runs while objBloqueador is held. If Save throws, both
                        ' writers stay open.
                        Save()
                    End If
                    ' Dispongo de un tiempo para ejecutar la operación de SAVE ASYNC previamente
                    ' La espera se debe realizar, en el caso de que sea un proceso asíncrono
                    ' En el caso de SINCRONO Si tienen que esperar, daría igual
                    Thread.Sleep(25)

                    ' Impide nuevas inserciones
                    If SafeWriter Is Nothing Then
                    Else
                        SafeWriter.Close()
                        SafeWriter.Dispose()
                        SafeWriter = Nothing
                    End If


                    Thread.Sleep(25)

                    'cierro el Writer
                    If WriterSW Is Nothing Then
                    Else
                        ' After this, ToString cannot run because it reads WriterSW. Close does
                        ' not reopen the instance; Open does.
                        WriterSW.Close()
                        WriterSW.Dispose()
                        WriterSW = Nothing
                    End If

                End SyncLock
            End If
        End Sub


        ''' <summary>
        ''' Guarda los valores en el fichero de entrada que le haya indicado el cliente
        '''  
        ''' * Si el PathFile de LOG ( que es generado de forma automática e inteligente) no 
        ''' * existía lo crea
        ''' * Si el PathFile de LOG SI existía lo machaca con el actual
        '''  
        ''' <b>Da las máximas garantías de que se grabarán los valores en disco</b>
        ''' </summary>
        ''' <remarks><b>EMPIRICO: hay garantías de que el fichero NO VA A ESTAR AUSENTE Y GRABADO</b></remarks>
        Public Sub Save() Implements ILogParaInformes2025.Save
            ' Nothing is written when no entry was added since the last successful save or the
            ' last Reset. The buffer is not emptied by saving. Each save builds the report from
            ' every entry since the last Reset or Open.
            If Me.semaforoHayDatosSinGrabar = True Then

                Dim InformeFinal As String = Me.ToString()

                If (String.IsNullOrWhiteSpace(InformeFinal)) Then
                    Return
                End If

                ' Without a generated file name the report is not saved and the pending flag stays
                ' set.
                If Me.NombreDeFicheroLogUsadoFI Is Nothing Then
                Else

                    ' Crear el directorio si no existiera
                    If Not System.IO.Directory.Exists(Me.NombreDeFicheroLogUsadoFI.Directory.FullName) Then
                        ' The directory has to exist before both the backup step and the final
                        ' write.
                        System.IO.Directory.CreateDirectory(Me.NombreDeFicheroLogUsadoFI.Directory.FullName)
                    End If

                    ' Crear "backup" --------------------------------------------------------
                    Using objFileBack As FileHacerCopiaDeSeguridad2025Cqs = FileHacerCopiaDeSeguridad2025Cqs.CreateNew
                        objFileBack.NombreDeFicheroLogUsadoFI = Me.NombreDeFicheroLogUsadoFI
                        ' The backup step runs before the final write. The backup name it reports
                        ' replaces the cached one read by NombreCompletoFicheroBackString.
                        objFileBack.Execute()
                        Me.campoNombreCompletoFicheroBackString = objFileBack.NombreCompletoFicheroBackString
                    End Using

                    ' SAVE - 'Definitivo' ---------------------------------------------------------
                    Using objContenedor As FileSaveTxtCqs2024 = New FileSaveTxtCqs2024
                        objContenedor.ValorEntradaNombreFicheroFI = Me.NombreDeFicheroLogUsadoFI
                        objContenedor.ValorEntradaTextoQueSeGraba = InformeFinal
                        objContenedor.ExecuteSaveFile()
                        ' The flag is cleared only after ExecuteSaveFile returns. If that call or
                        ' the backup step throws, the flag stays set and the next Save or Close
                        ' tries again.
                        Me.semaforoHayDatosSinGrabar = False
                    End Using
                End If
            End If
        End Sub


        ''' <summary>
        ''' Guarda los valores en el fichero de entrada que le haya indicado el cliente
        '''  
        ''' * Si el PathFile (Directorio + Nombre de fichero de LOG ) no 
        ''' * existía lo crea
        ''' * Si el PathFile SI existía lo machaca con el actual
        '''  
        ''' <b>Da las máximas garantías de que se grabarán los valores en disco</b>
        ''' </summary>
        ''' <remarks><b>EMPIRICO: hay garantías de que el fichero NO VA A ESTAR AUSENTE Y GRABADO</b></remarks>
        Public Sub Save(ByVal paramNombreFicheroFileInfo As FileInfo) Implements ILogParaInformes2025.Save
            ' Same steps as Save() but with a file given by the caller. Afterwards
            ' NombreCompletoFicheroBackString names the backup of this file, not of the generated
            ' log.
            If Me.semaforoHayDatosSinGrabar = True Then

                Dim InformeFinal As String = Me.ToString()

                If (String.IsNullOrWhiteSpace(InformeFinal)) Then
                    Return
                End If

                ' A Nothing file is ignored silently: nothing is saved and the pending flag stays
                ' set.
                If paramNombreFicheroFileInfo Is Nothing Then
                Else

                    ' Crear el directorio si no existiera
                    If Not System.IO.Directory.Exists(paramNombreFicheroFileInfo.Directory.FullName) Then
                        System.IO.Directory.CreateDirectory(paramNombreFicheroFileInfo.Directory.FullName)
                    End If

                    ' Crear "backup" --------------------------------------------------------
                    Using objFileBack As FileHacerCopiaDeSeguridad2025Cqs = FileHacerCopiaDeSeguridad2025Cqs.CreateNew
                        objFileBack.NombreDeFicheroLogUsadoFI = paramNombreFicheroFileInfo
                        objFileBack.Execute()
                        Me.campoNombreCompletoFicheroBackString = objFileBack.NombreCompletoFicheroBackString
                    End Using

                    ' SAVE - 'Definitivo' ---------------------------------------------------------
                    Using objContenedor As FileSaveTxtCqs2024 = New FileSaveTxtCqs2024
                        objContenedor.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                        objContenedor.ValorEntradaTextoQueSeGraba = InformeFinal
                        objContenedor.ExecuteSaveFile()
                        Me.semaforoHayDatosSinGrabar = False
                    End Using
                End If
            End If
        End Sub

#End Region ' Gestionar los ficheros FÍSICOS


#Region "IDisposable Support"

        ''' <summary>
        ''' Indica cuándo el objeto actual ya se ha desechado
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed() As Boolean Implements ILogParaInformes2025.IsDisposed
            Get
                Return Me.campoDisposedValue
            End Get
        End Property
        Private campoDisposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' The cleanup runs only once. Later calls do nothing, and so does any call with False.
            If Not Me.campoDisposedValue Then
                ' The disposed flag is set before Close, so IsDisposed already reports True while
                ' pending entries are saved.
                If paramQuienMeLLama Then

                    ' ----------------------

                    ' Gestionar el fichero sin nombre 
                    Me.campoDisposedValue = True
                    ' Cerrarlo
                    Me.Close()

                    ' Dispose
                    ' Este código se realiza justo tras el .Close()
                    ' Liberar el StringWriter
                    If Me.SafeWriter Is Nothing Then
                    Else
                        'cierro el Writer
                        Me.SafeWriter.Close()
                        Me.SafeWriter = Nothing
                    End If
                    ' Close normally leaves both writers as Nothing already. These checks only
                    ' matter when one of them is still set.
                    If Me.WriterSW Is Nothing Then
                    Else
                        'cierro el Writer
                        Me.WriterSW.Close()
                        Me.WriterSW = Nothing
                    End If

                    ' Limpiar los contadores
                    ' Esto obliga a que al salirse del 'USING' -> NO PUEDA
                    ' utilizar el objeto con seguridad
                    If (Me._Contadores Is Nothing) Then

                    Else
                        ' After this, Contadores is Nothing. SafeWriter is also Nothing by now, so
                        ' the write methods return before they touch the counters.
                        Me._Contadores.Clear()
                        Me._Contadores = Nothing
                    End If


                    ' Elimino el objeto de composición
                    If Me.objetoContenidoGeneradorNombres Is Nothing Then
                    Else
                        ' The instance owns the name generator and disposes it here.
                        ' NombreDeFicheroLogUsadoFI, SalidaNuevoNombreFicheroGeneradoFI and the
                        ' backup name must not be read afterwards.
                        Me.objetoContenidoGeneradorNombres.Dispose()
                        Me.objetoContenidoGeneradorNombres = Nothing
                    End If
                End If
            End If
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements ILogParaInformes2025.Dispose
            ' VBNET ( No tocar )
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(ByVal paramQuienMeLLama As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


#Region "Métodos Asíncronos"

#Region "Métodos Asíncrono <WriteEntryError> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Error" específico EVENTO DE ERROR
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador especííco <c>Error</c>
        ''' </remarks>
        Public Async Function WriteErrorAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteErrorAsync
            ' The returned task carries an exception from the catch below, so the caller can
            ' await it and catch it.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Error)
                    ' Visual Basic does not allow Await inside SyncLock. The async writes
                    ' therefore run outside objBloqueador and depend on the synchronization of
                    ' SafeWriter alone.
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    ' The pending flag and the counters change only after the awaited write has
                    ' completed.
                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoError()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteErrorAsync), semanticaAuto, ex)
                End Try
            End If

        End Function

        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Error" específico EVENTO DE ERROR
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs) 
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico <c>Error</c>
        ''' </remarks>
        Public Async Function WriteErrorAsync(ByVal paramFormato As String,
                                    ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteErrorAsync

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    semanticaFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Error)
                    Await SafeWriter.WriteLineAsync(semanticaFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoError()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteErrorAsync), semanticaFinal, ex)
                End Try
            End If

        End Function
#End Region


#Region "Métodos Asíncrono <WriteEntryWarning> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Warning"
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Warning</c>
        ''' </remarks>
        Public Async Function WriteEntryWarningAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryWarningAsync
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Warning)
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoWarning()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryWarningAsync), semanticaAuto, ex)
                End Try
            End If

        End Function


        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Warning"
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Warning</c>
        ''' </remarks>
        Public Async Function WriteEntryWarningAsync(ByVal paramFormato As String,
                                               ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryWarningAsync

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    semanticaFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Warning)
                    Await SafeWriter.WriteLineAsync(semanticaFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoWarning()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryWarningAsync), semanticaFinal, ex)
                End Try
            End If

        End Function

#End Region

#Region "Metodo Asíncrono <WriteEntryFailureAudit> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.FailureAudit"
        ''' 
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Async Function WriteEntryFailureAuditAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryFailureAuditAsync
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.FailureAudit)
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 

                    Contadores.SumarUnoTotalEventoFailureAudit()

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryFailureAuditAsync), semanticaAuto, ex)
                End Try
            End If

        End Function


        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.FailureAudit" 
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Async Function WriteEntryFailureAuditAsync(ByVal paramFormato As String,
                                                     ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryFailureAuditAsync

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.FailureAudit)
                    Await SafeWriter.WriteLineAsync(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoFailureAudit()

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryFailureAuditAsync), InformeFinal, ex)
                End Try
            End If

        End Function

#End Region


#Region "Métodos Asíncrono <WriteEntryInfo> "


        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.Information"
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Information</c>
        ''' </remarks>
        Public Async Function WriteEntryInformationAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryInformationAsync

            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.Information)
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoInformation()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryInformationAsync), semanticaAuto, ex)
                End Try
            End If

        End Function

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramFormato></Parametro>
        ''' <Parametro ParamArgs></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.Information"
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' 
        ''' Incrementa el contador   <c>total de tratados</c> 
        ''' Si se hubiera tratado algo,    ( si se hubiera o no grabado en disco es otra cosa )
        ''' 
        ''' NO INCREMENTA el contador genérico       <c>total de grabados</c>
        ''' 
        ''' Incrementa el contador específico       <c>total de Information</c>
        ''' </remarks>
        Public Async Function WriteEntryInformationAsync(ByVal paramFormato As String,
                                                    ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryInformationAsync

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.Information)
                    Await SafeWriter.WriteLineAsync(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) Incremento el contador total de tratados 
                    Contadores.SumarUnoTotalTratados()
                    Contadores.SumarUnoTotalEventoInformation()


                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryInformationAsync), InformeFinal, ex)
                End Try
            End If

        End Function

#End Region

#Region "Metodo Asíncrono <WriteEntrySuccessAudit> "

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramTexto></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el nivel de impoortancia
        ''' "EventLogEntryType.SuccessAudit"
        ''' 
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Async Function WriteEntrySuccessAuditAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync

            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else
                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.SuccessAudit)
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoSuccessAudit()

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntrySuccessAuditAsync), semanticaAuto, ex)
                End Try
            End If

        End Function

        ''' <summary>
        ''' </summary>
        ''' <Parametro paramFormato></Parametro>
        ''' <Parametro ParamArgs></Parametro>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' con el nivel de impoortancia
        ''' "EventLogEntryType.SuccessAudit"
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' NO incrementa el contador genérico       <c>total de tratados</c>
        ''' </remarks>
        Public Async Function WriteEntrySuccessAuditAsync(ByVal paramFormato As String,
                                                     ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntrySuccessAuditAsync

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.SuccessAudit)
                    Await SafeWriter.WriteLineAsync(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                    ' 1º) No se incrementa el contador total de tratados 
                    Contadores.SumarUnoTotalEventoSuccessAudit()

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntrySuccessAuditAsync), InformeFinal, ex)
                End Try
            End If

        End Function

#End Region


#Region "Métodos Asíncrono <WriteEntry> "

        ''' <summary>
        ''' <paramref name="paramTexto">Texto a insertar</paramref> 
        ''' </summary>     
        ''' <remarks> 
        ''' Sobrecargas: equivale a <c>WriteEntryInfo(paramFormato)</c>
        ''' 
        ''' NO INCREMENTA NINGUN CONTADOR 
        ''' </remarks>
        Public Overloads Async Function WriteEntryAsync(ByVal paramTexto As String) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync
            ' Blank text is ignored as in the synchronous version, and no counter changes.
            If (String.IsNullOrWhiteSpace(paramTexto)) Then
                Return
            End If

            If SafeWriter Is Nothing Then

            Else

                Dim semanticaAuto As String = String.Empty
                Try
                    semanticaAuto = AuxMontarLinea(paramTexto, MyEventLogEntryType.None)
                    Await SafeWriter.WriteLineAsync(semanticaAuto)

                    semaforoHayDatosSinGrabar = True

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryError), semanticaAuto, ex)
                End Try
            End If
        End Function

        ''' <summary>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="ParamArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)
        ''' 
        ''' NO INCREMENTA NINGUN CONTADOR 
        ''' </remarks>
        Public Overloads Async Function WriteEntryAsync(ByVal paramFormato As String,
                                                   ByVal ParamArray ParamArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, ParamArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, MyEventLogEntryType.None)
                    Await SafeWriter.WriteLineAsync(InformeFinal)

                    semaforoHayDatosSinGrabar = True

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryError), InformeFinal, ex)
                End Try
            End If

        End Function

        ''' <summary>
        ''' <para><paramref name="paramEntryType">Se incorpora a la línea la semántica del mensaej</paramref></para>
        ''' <para><paramref name="paramFormato">Almacena un formato como una cadena</paramref></para>
        ''' <para><paramref name="paramArgs">Lista de argumentos de la cadena de origen</paramref></para>
        ''' </summary>    
        ''' <remarks>
        ''' Escribe una única línea en el Writer con el Formato
        ''' indicado como una cadena de origen y argumentos 
        ''' 
        ''' Equivale al uso de    string.Format(paramFormato, ParamArgs)  
        '''           
        ''' </remarks>
        Public Overloads Async Function WriteEntryAsync(ByVal paramEntryType As MyEventLogEntryType,
                                                  ByVal paramFormato As String,
                                                  ByVal ParamArray paramArgs() As Object) As System.Threading.Tasks.Task Implements ILogParaInformes2025.WriteEntryAsync

            If SafeWriter Is Nothing Then

            Else
                Dim InformeFinal As String = String.Empty
                Try
                    Dim proveedor As IFormatProvider = CultureInfo.CurrentCulture
                    Dim textoFormateado = String.Format(proveedor, paramFormato, paramArgs)
                    InformeFinal = AuxMontarLinea(textoFormateado, paramEntryType)
                    Await SafeWriter.WriteLineAsync(InformeFinal)

                    semaforoHayDatosSinGrabar = True


                    ' Incremento los contadores 
                    ' Total de Eventos o Informaciones
                    Select Case paramEntryType

                        ' As in the synchronous typed overload, None counts in Total tratados and
                        ' in the None counter.
                        Case MyEventLogEntryType.None
                            ' Incremento el contador total de tratados 
                            Contadores.SumarUnoTotalTratados()
                            Contadores.SumarUnoTotalEventoNone()
                            Exit Select

                        Case MyEventLogEntryType.Error
                            Contadores.SumarUnoTotalTratados()
                            Contadores.SumarUnoTotalEventoError()
                            Exit Select

                        Case MyEventLogEntryType.FailureAudit
                            ' No incrementan el contador TOTAL de tratados
                            Contadores.SumarUnoTotalEventoFailureAudit()
                            Exit Select

                        Case MyEventLogEntryType.Information
                            ' Incremento el contador total de tratados 
                            Contadores.SumarUnoTotalTratados()
                            Contadores.SumarUnoTotalEventoInformation()
                            Exit Select

                        Case MyEventLogEntryType.SuccessAudit
                            ' No incrementan el contador TOTAL de tratados
                            Contadores.SumarUnoTotalEventoSuccessAudit()
                            Exit Select

                        Case MyEventLogEntryType.Warning
                            Contadores.SumarUnoTotalTratados()
                            Contadores.SumarUnoTotalEventoWarning()
                            Exit Select
                        Case Else
                            ' Thrown after the line has been written and the pending flag set.
                            Throw New EnumeracionElseException2020(paramEntryType, NameOf(MyEventLogEntryType))
                    End Select

                Catch ex As Exception
                    Throw New LogParaInformesBaseException2025(Me, NameOf(WriteEntryError), InformeFinal, ex)
                End Try

            End If
        End Function

#End Region

#Region "Gestión del fichero  "


        ''' <summary>
        ''' Guarda los valores en el fichero de entrada que le haya indicado el cliente y deja disponible su uso posterior,
        ''' por ejemplo para hacer un APPEND de nuevos datos
        ''' 
        ''' * Si el PathFile (Directorio + Nombre de fichero de LOG ) no existía , lo crea
        ''' 
        ''' * Si SI existía lo machaca con el contenido actual
        '''  
        ''' <b>Da las máximas garantías de que se grabarán los valores en disco</b>
        ''' </summary>
        ''' <remarks><b>EMPIRICO: hay garantías de que el fichero NO VA A ESTAR AUSENTE Y GRABADO</b></remarks>
        Public Async Function SaveAsync() As System.Threading.Tasks.Task
            ' Same rules as Save(). Only the final write is awaited; the directory and backup
            ' steps finish before the first Await. The returned task tells the caller when the
            ' file is complete.
            If Me.semaforoHayDatosSinGrabar = True Then

                Dim InformeFinal As String = Me.ToString()

                If (String.IsNullOrWhiteSpace(InformeFinal)) Then
                    Return
                End If

                If Me.NombreDeFicheroLogUsadoFI Is Nothing Then
                Else
                    ' Crear el directorio si no existiera
                    If Not System.IO.Directory.Exists(Me.NombreDeFicheroLogUsadoFI.Directory.FullName) Then
                        System.IO.Directory.CreateDirectory(Me.NombreDeFicheroLogUsadoFI.Directory.FullName)
                    End If

                    ' Crear "backup" --------------------------------------------------------
                    Using objFileBack As FileHacerCopiaDeSeguridad2025Cqs = FileHacerCopiaDeSeguridad2025Cqs.CreateNew
                        objFileBack.NombreDeFicheroLogUsadoFI = Me.NombreDeFicheroLogUsadoFI
                        objFileBack.Execute()
                        Me.campoNombreCompletoFicheroBackString = objFileBack.NombreCompletoFicheroBackString
                    End Using


                    ' SAVE - 'Definitivo'  ---------------------------------------------------------
                    Using objContenedor As FileSaveTxtCqs2024 = New FileSaveTxtCqs2024
                        objContenedor.ValorEntradaNombreFicheroFI = Me.NombreDeFicheroLogUsadoFI
                        objContenedor.ValorEntradaTextoQueSeGraba = InformeFinal
                        Await objContenedor.ExecuteSaveFileAsync()
                        ' Cleared only after the awaited write finishes. An exception leaves it
                        ' set.
                        Me.semaforoHayDatosSinGrabar = False
                    End Using
                End If
            End If
        End Function

        ''' <summary>
        ''' Guarda los valores en el fichero de entrada que le haya indicado el cliente y deja disponible su uso posterior,
        ''' por ejemplo para hacer un APPEND de nuevos datos
        ''' 
        ''' * Si el PathFile (Directorio + Nombre de fichero de LOG ) no existía , lo crea
        ''' 
        ''' * Si SI existía lo machaca con el contenido actual
        '''  
        ''' <b>Da las máximas garantías de que se grabarán los valores en disco</b>
        ''' </summary>
        ''' <remarks><b>EMPIRICO: hay garantías de que el fichero NO VA A ESTAR AUSENTE Y GRABADO</b></remarks>
        Public Async Function SaveAsync(ByVal paramNombreFicheroFileInfo As FileInfo) As System.Threading.Tasks.Task
            ' Same steps as SaveAsync() with a file given by the caller. A Nothing file is ignored
            ' and the pending flag stays set.
            If Me.semaforoHayDatosSinGrabar = True Then

                Dim InformeFinal As String = Me.ToString()

                If (String.IsNullOrWhiteSpace(InformeFinal)) Then
                    Return
                End If

                If paramNombreFicheroFileInfo Is Nothing Then
                Else
                    ' Crear el directorio si no existiera
                    If Not System.IO.Directory.Exists(paramNombreFicheroFileInfo.Directory.FullName) Then
                        System.IO.Directory.CreateDirectory(paramNombreFicheroFileInfo.Directory.FullName)
                    End If

                    ' Crear "backup" --------------------------------------------------------
                    Using objFileBack As FileHacerCopiaDeSeguridad2025Cqs = FileHacerCopiaDeSeguridad2025Cqs.CreateNew
                        objFileBack.NombreDeFicheroLogUsadoFI = paramNombreFicheroFileInfo
                        objFileBack.Execute()
                        Me.campoNombreCompletoFicheroBackString = objFileBack.NombreCompletoFicheroBackString
                    End Using


                    ' SAVE - 'Definitivo'  ---------------------------------------------------------
                    Using objContenedor As FileSaveTxtCqs2024 = New FileSaveTxtCqs2024
                        objContenedor.ValorEntradaNombreFicheroFI = paramNombreFicheroFileInfo
                        objContenedor.ValorEntradaTextoQueSeGraba = InformeFinal
                        Await objContenedor.ExecuteSaveFileAsync()
                        Me.semaforoHayDatosSinGrabar = False
                    End Using
                End If
            End If
        End Function


#End Region ' Gestión del fichero


#End Region


    End Class

End Namespace
