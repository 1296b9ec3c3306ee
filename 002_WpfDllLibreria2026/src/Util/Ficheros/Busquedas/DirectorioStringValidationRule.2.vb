' Checks a directory path against a set of search options and reduces the findings to one
' ResultadoValidacionPersonalizada holding a validity flag, a problem type and a message. Callers
' supply the options and the path through a constructor or the properties, then call Validate; the
' string and DirectoryInfo overloads store the path and fall through to the parameterless
' Validate. That method rejects a blank path or missing options at once. Otherwise it runs the
' existence, emptiness, read-only, hidden and system checks, formats one line per finding with
' ComponerMensajeParaErrorContent, and joins the lines in its Finally block. Dispose also disposes
' the options object, so the rule owns whatever options it is given.
Imports System.IO
Imports System.Reflection

Namespace Util.Ficheros.Busquedas


    Public Class DirectorioStringValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Replaced by a new object on every Validate call, so a caller holding an older result
        ''' keeps a snapshot that later validations do not change.
        ''' </summary>
        Private _ResultadoValidacion As ResultadoValidacionPersonalizada
        Private _OpcionesDeBusqueda As OpcionesDeBusquedaVO
        Private _DirectorioQueSeAnalizaString As String
        ''' <summary>
        ''' Assigned only when a run ends valid on an existing directory; a later run that fails or
        ''' stops at the existence check does not clear it, so it keeps the last successful
        ''' directory.
        ''' </summary>
        Private _DirectorioQueSeAnalizaDI As DirectoryInfo

        Public ReadOnly Property ResultadoValidacion() As ResultadoValidacionPersonalizada
            Get
                Return _ResultadoValidacion
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            Get
                ' Reads through ResultadoValidacion, so it reports the outcome of the most recent
                ' Validate call, or of the empty result created by the constructor before any
                ' call.
                Return ResultadoValidacion.IsValid
            End Get
        End Property

        Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO
            Get
                Return _OpcionesDeBusqueda
            End Get
            Set(value As OpcionesDeBusquedaVO)
                _OpcionesDeBusqueda = value
            End Set
        End Property

        Public Property DirectorioQueSeAnalizaString() As String
            Get
                Return _DirectorioQueSeAnalizaString
            End Get
            Set(value As String)
                _DirectorioQueSeAnalizaString = value
            End Set
        End Property

        Public ReadOnly Property DirectorioQueSeAnalizaDI() As DirectoryInfo
            Get
                Return _DirectorioQueSeAnalizaDI
            End Get
        End Property

        Public Sub New()
            ' Creating an empty result here means ResultadoValidacion returns an object instead of
            ' Nothing before the first Validate call.
            _ResultadoValidacion = New ResultadoValidacionPersonalizada()
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor first so the initial empty result exists before
        ''' the options and path are stored.
        ''' </summary>
        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO,
               paramDirectorioQueSeAnalizaString As String)
            Me.New()
            OpcionesDeBusqueda = paramOpcionesBusqueda
            DirectorioQueSeAnalizaString = paramDirectorioQueSeAnalizaString
        End Sub

        Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
            ' The path starts as String.Empty, so calling Validate() without setting
            ' DirectorioQueSeAnalizaString or passing a path always ends in the ArgumentException
            ' result for a blank path.
            Me.New(paramOpcionesBusqueda, String.Empty)
        End Sub

        ''' <summary>
        ''' Builds one message line. The validity flag is left-aligned in five characters, then
        ''' either the problem type or, only when the type is None, the directory name, then the
        ''' description if it is not blank, and a closing space. For example, (True, "C:\Datos",
        ''' None, Nothing) gives " ** Ruta IsValid True  | C:\Datos | ". Because any other type
        ''' replaces the name, failure lines never show the path.
        ''' </summary>
        Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreDirectorio As String, paramTipoProblema As TipoProblemaValidacionE, paramDescripcionDelProblema As String) As String

            ' The StringWriter is scoped to this call, and its text is read with ToString before
            ' Using disposes it.
            Using SW As StringWriter = New StringWriter()

                SW.Write(" ** Ruta IsValid {0,-5} |", Convert.ToString(paramIsValid))

                If (paramTipoProblema <> TipoProblemaValidacionE.None) Then
                    SW.Write(" {0} |", paramTipoProblema.ToString())
                Else
                    If Not String.IsNullOrWhiteSpace(paramNombreDirectorio) Then
                        SW.Write(" {0} |", paramNombreDirectorio)
                    End If
                End If

                If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                    SW.Write(" {0} ", paramDescripcionDelProblema)
                End If

                SW.Write(" ")
                SW.Flush()

                Return SW.ToString()

            End Using

        End Function

#Region "Los metodos Validate"

        Public Function Validate(ByVal paramNombreDirectorioString As String) As ResultadoValidacionPersonalizada

            ' Storing the argument in the property keeps the path on the instance, so a later
            ' parameterless Validate call checks the same directory again.
            Me.DirectorioQueSeAnalizaString = paramNombreDirectorioString
            Return Validate()

        End Function

        Public Function Validate(ByVal paramNombreDirectorioFileInfo As DirectoryInfo) As ResultadoValidacionPersonalizada

            ' The argument is dereferenced for FullName, so it must not be Nothing. The absolute
            ' path it gives is what the drive-root comparison later sees.
            Return Validate(paramNombreDirectorioFileInfo.FullName)

        End Function

        Public Function Validate() As ResultadoValidacionPersonalizada

            ' Starts as True and is only ever set to False. Findings that are allowed produce a
            ' note line but leave the result valid.
            Dim lComponenteBooleanoDeValidacion As Boolean = True
            ' Each check that matches overwrites this value, so the final result carries the type
            ' of the last matching check, or None when the run ends valid on an existing
            ' directory.
            Dim lTipoProblemaValidacion As TipoProblemaValidacionE = TipoProblemaValidacionE.None

            Dim lComponenteCadenaMensaje As String = String.Empty

            ' Collects one formatted line per finding. The Finally block joins these lines into
            ' the single message of the result.
            Dim lListaMensajesError As New List(Of String)

            ' Resetting here means no result from an earlier call survives, whichever return path
            ' this call takes.
            _ResultadoValidacion = New ResultadoValidacionPersonalizada()


            '/// Se controla si es Nothing o si tiene un valor Empty o WhiteSpace
            '/// que serían códigos NO válidos. En este caso devolvemos un Argumento Exception controlado
            '/// con el texto correspondiente
            If (String.IsNullOrWhiteSpace(DirectorioQueSeAnalizaString)) Then

                ' This early return and the null-options return below happen before the Try, so
                ' the Finally joining step does not run and the result holds exactly one line.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.ArgumentException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, MethodBase.GetCurrentMethod().Name, lTipoProblemaValidacion, "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")

                _ResultadoValidacion = New ResultadoValidacionPersonalizada(lComponenteBooleanoDeValidacion,
                                                                             lTipoProblemaValidacion,
                                                                             lComponenteCadenaMensaje)
                Return _ResultadoValidacion

            End If


            '/// Se controla que el objeto que contiene las opciones de búsqueda exista (No sea NULL)
            If (OpcionesDeBusqueda Is Nothing) Then

                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.ArgumentNullException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, MethodBase.GetCurrentMethod().Name, lTipoProblemaValidacion, "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")

                _ResultadoValidacion = New ResultadoValidacionPersonalizada(lComponenteBooleanoDeValidacion,
                                                                             lTipoProblemaValidacion,
                                                                             lComponenteCadenaMensaje)
                Return _ResultadoValidacion

            End If


            Try

                ' Building DirectoryInfo can itself throw for malformed or overlong paths. It sits
                ' inside the Try so those errors become results through the Catch blocks instead
                ' of escaping.
                Dim lDirectorioQueSeAnaliza As DirectoryInfo = New DirectoryInfo(DirectorioQueSeAnalizaString)

                ' Exists is also False when the path names a file rather than a directory. Both
                ' cases take this branch, which skips every later check.
                If (lDirectorioQueSeAnaliza.Exists = False) Then

                    lTipoProblemaValidacion = TipoProblemaValidacionE.DirectoryNotFoundException

                    ' El directorio no existe en disco
                    If (OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False) Then

                        lComponenteBooleanoDeValidacion = False
                        lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "ERROR - El directorio no existe en el disco")
                        lListaMensajesError.Add(lComponenteCadenaMensaje)

                        ' Si la opción de permitir directorios que no existen en disco está activada
                        ' no aportamos un error de validación, sino un Warning analizando el
                        ' directorio de hecho existente

                    Else 'If (OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False) Then

                        ' With the option enabled the flag stays True, but the success block
                        ' further down sits in the Else branch and is not reached. The result is
                        ' valid with type DirectoryNotFoundException, and DirectorioQueSeAnalizaDI
                        ' is left unchanged.
                        lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "OBSERVACION - Se permiten nombres de directorio que no existen en disco, pero este directorio no existe en el disco")
                        lListaMensajesError.Add(lComponenteCadenaMensaje)

                    End If 'If (OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco = False) Then

                    ' Se termina el análisis puesto que el directorio no existe, y, por tanto
                    ' no merece la pena analizar sus directorios y subdirectorios

                Else 'If (lDirectorioQueSeAnaliza.Exists = False) Then

                    ' A directory counts as empty only when it has neither subdirectories nor
                    ' files. Listing the contents can throw, for example
                    ' UnauthorizedAccessException, which the Catch blocks turn into a failed
                    ' result.
                    If (lDirectorioQueSeAnaliza.GetDirectories.Count = 0 AndAlso
                        lDirectorioQueSeAnaliza.GetFiles.Count = 0) Then

                        lTipoProblemaValidacion = TipoProblemaValidacionE.DirectoryEmpty

                        If (OpcionesDeBusqueda.PermitirDirectoriosVacios = False) Then

                            lComponenteBooleanoDeValidacion = False
                            lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "ERROR - El directorio esta vacío")
                            lListaMensajesError.Add(lComponenteCadenaMensaje)

                        Else 'If (Not OpcionesDeBusqueda.PermitirDirectoriosVacios) Then

                            lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "OBSERVACION - Se permiten directorios vacíos, pero este directorio esta vacío")
                            lListaMensajesError.Add(lComponenteCadenaMensaje)

                        End If 'If (Not OpcionesDeBusqueda.PermitirDirectoriosVacios) Then

                    End If 'If (lDirectorioQueSeAnaliza.GetDirectories.Count = 0 AndAlso lDirectorioQueSeAnaliza.GetFiles.Count = 0) Then

                    ' Comprobar si se trata de un directorio de tipo ReadOnly
                    If ((lDirectorioQueSeAnaliza.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then

                        ' These checks are not exclusive, so an empty read-only directory adds two
                        ' lines, and the type ends as the later one, DirectoryReadOnly.
                        lTipoProblemaValidacion = TipoProblemaValidacionE.DirectoryReadOnly

                        If (OpcionesDeBusqueda.PermitirDirectoriosReadOnly = False) Then

                            lComponenteBooleanoDeValidacion = False
                            lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "ERROR - El directorio es ReadOnly")
                            lListaMensajesError.Add(lComponenteCadenaMensaje)

                        Else 'If (OpcionesDeBusqueda.PermitirDirectoriosReadOnly = False) Then

                            lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "OBSERVACION - Se permiten usar directorios ReadOnly, pero el directorio es ReadOnly")
                            lListaMensajesError.Add(lComponenteCadenaMensaje)

                        End If 'If (OpcionesDeBusqueda.PermitirDirectoriosReadOnly = False) Then

                    End If 'If ((lDirectorioQueSeAnaliza.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then

                    ' Set when the Hidden+System branch has already handled the system attribute,
                    ' so the System-only block below does not add a second system message for the
                    ' same directory.
                    Dim lPermitirsLaExploracionDeRaizDeUnidades As Boolean = False
                    ' Comprobar si se trata de un directorio de tipo Oculto
                    If ((lDirectorioQueSeAnaliza.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) Then

                        ' A hidden directory is first tagged DirectorySystem, and the inner Else
                        ' replaces that with DirectoryHidden when the System attribute is absent.
                        lTipoProblemaValidacion = TipoProblemaValidacionE.DirectorySystem

                        ' Comprobar si es un directorio de sistema
                        If ((lDirectorioQueSeAnaliza.Attributes And FileAttributes.System) = FileAttributes.System) Then

                            lPermitirsLaExploracionDeRaizDeUnidades = True

                            ' El directorio tiene los atributos Hidden y System
                            ' comprobar si se trata de la raíz de directorios
                            Dim DriveInfo As New DriveInfo(DirectorioQueSeAnalizaString)

                            ' Only the exact drive root passes, compared without regard to case.
                            ' "c:\" equals "C:\", but "C:\Windows" or "C:" without the separator
                            ' does not, so those fail even with the option enabled.
                            If (OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso
                                String.Equals(DriveInfo.Name.ToUpper(), DirectorioQueSeAnalizaString.ToUpper())) Then
                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Se permite la exploración de directorio raíz de unidades (Hidden + System)")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)
                            Else 'If (OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso
                                lComponenteBooleanoDeValidacion = False
                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "No se permite la exploración de directorios de sistema ")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)
                            End If 'If (OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso
                        Else
                            ' Hidden without System is decided by PermitirDirectoriosOcultos
                            ' alone; the drive-root option plays no part here.
                            lTipoProblemaValidacion = TipoProblemaValidacionE.DirectoryHidden

                            If (OpcionesDeBusqueda.PermitirDirectoriosOcultos = False) Then

                                lComponenteBooleanoDeValidacion = False
                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "ERROR - El directorio es oculto (Hidden)")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)

                            Else 'If (Not OpcionesDeBusqueda.PermitirDirectoriosOcultos) Then

                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "OBSERVACION - Se permiten directorios ocultos, y El directorio es oculto (Hidden)")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)

                            End If 'If (Not OpcionesDeBusqueda.PermitirDirectoriosOcultos) Then

                        End If
                    End If 'Comprobar si se trata de un directorio de tipo Oculto

                    ' Covers directories with the System attribute that were not already handled
                    ' as Hidden+System, using the same drive-root rule as above.
                    If (lPermitirsLaExploracionDeRaizDeUnidades = False AndAlso
                        ((lDirectorioQueSeAnaliza.Attributes And FileAttributes.System) = FileAttributes.System)) Then

                        lTipoProblemaValidacion = TipoProblemaValidacionE.DirectorySystem

                        ' With the option disabled, any System directory fails, root or not,
                        ' without consulting DriveInfo.
                        If (OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades) Then

                            Dim DriveInfo As New DriveInfo(DirectorioQueSeAnalizaString)

                            ' Same case-insensitive test as above: the path must equal the drive
                            ' root name exactly to pass.
                            If (String.Equals(DriveInfo.Name.ToUpper(), DirectorioQueSeAnalizaString.ToUpper())) Then
                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Se permite la exploración de directorio raíz de unidades")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)
                            Else 'If (String.Equals(DriveInfo.Name.ToUpper, DirectorioQueSeAnalizaString.ToUpper))

                                lComponenteBooleanoDeValidacion = False
                                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "No se permite la exploración de directorio raíz de unidades ERROR - El directorio es oculto (Hidden)")
                                lListaMensajesError.Add(lComponenteCadenaMensaje)

                            End If 'If (String.Equals(DriveInfo.Name.ToUpper(), DirectorioQueSeAnalizaString.ToUpper())) Then

                        Else 'If (OpcionesDeBusqueda.PermitirRaizDeUnidades) Then

                            lComponenteBooleanoDeValidacion = False
                            lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "No se permite la exploración de directorio de sistema")
                            lListaMensajesError.Add(lComponenteCadenaMensaje)

                        End If 'If (OpcionesDeBusqueda.PermitirRaizDeUnidades) Then

                    End If

                    ' Según vayan produciéndose errores al realizar el análisis de la ruta, estos se van incorporando
                    ' a la lista de mensajes, formando un texto que se mostrará en la ventana de errores o mediante el
                    ' Tooltip si así lo tiene definido el control en el que se instance el UserControl
                    If (lComponenteBooleanoDeValidacion) Then
                        ' Reached only for an existing directory with no disallowed finding.
                        ' Storing it here is what gives DirectorioQueSeAnalizaDI its value after a
                        ' successful run.
                        _DirectorioQueSeAnalizaDI = lDirectorioQueSeAnaliza

                        ' Resetting the type to None hides any allowed finding from the type,
                        ' while its note line stays in the message ahead of this success line.
                        lTipoProblemaValidacion = TipoProblemaValidacionE.None
                        lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, Nothing)
                        lListaMensajesError.Add(lComponenteCadenaMensaje)

                    End If 'If (lComponenteBooleanoDeValidacion) Then

                End If 'If (lDirectorioQueSeAnaliza.Exists = False) Then

            Catch ex As ArgumentNullException

                ' ArgumentNullException derives from ArgumentException, so it must be caught
                ' first, or the handler below would take it.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.ArgumentNullException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, MethodBase.GetCurrentMethod().Name, lTipoProblemaValidacion, "ERROR - La cadena de entrada tiene un valor [Nothing]")
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As ArgumentException

                ' Any ArgumentException raised inside the Try ends here, including one from the
                ' DriveInfo constructor, and always with this fixed description.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.ArgumentException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, MethodBase.GetCurrentMethod().Name, lTipoProblemaValidacion, "ERROR - La cadena de entrada tiene un valor [Empty] o [WhiteSpace]")
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As UnauthorizedAccessException

                ' Listing a directory's contents or reading its attributes without permission
                ' lands here. The exception text is appended to the description.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.UnauthorizedAccessException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Acceso a FileName denegado " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As System.Security.SecurityException

                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.SecurityException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "El llamador no dispone del permiso requerido " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As PathTooLongException

                ' PathTooLongException derives from IOException, so this handler must stay before
                ' the IOException one to keep its own type and message.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.PathTooLongException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Ruta demasiado larga " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As IOException

                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.IOException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Error no determinado de entrada / salida " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As NotSupportedException

                ' Raised, for example, when the path has a format DirectoryInfo does not accept.
                ' Like the other handlers, it records one failure line and lets Finally build the
                ' result.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.NotSupportedException
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "FileName con cráteres extraños " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Catch ex As Exception

                ' Catches anything not handled above, so Validate reports every failure inside the
                ' Try as a result instead of throwing it.
                lComponenteBooleanoDeValidacion = False
                lTipoProblemaValidacion = TipoProblemaValidacionE.Exception
                lComponenteCadenaMensaje = ComponerMensajeParaErrorContent(lComponenteBooleanoDeValidacion, DirectorioQueSeAnalizaString, lTipoProblemaValidacion, "Error indeterminado " & ex.Message)
                lListaMensajesError.Add(lComponenteCadenaMensaje)

            Finally

                '/// Se devuelve siempre un único objeto ResultadoValidacion, con independencia de si
                '/// existen varios mensajes que deben ser mostrados al usuario, aportando la información al objeto
                '/// contenedor correspondiente incluido en la interfaz gráfica.

                Dim lcontador As Integer = 0

#Disable Warning IDE0068 ' Use recommended dispose pattern
                ' Finally runs after both normal completion and any Catch, so every path through
                ' the Try builds its result here from the collected lines.
                Using lSWStringWriter As StringWriter = New StringWriter()
#Enable Warning IDE0068 ' Use recommended dispose pattern

                    ' Lines are separated by line breaks with none before the first, so three
                    ' findings give three lines and two separators.
                    For Each lItemMensaje As String In lListaMensajesError

                        If (lcontador > 0) Then
                            lSWStringWriter.WriteLine()
                        End If

                        lSWStringWriter.Write(lItemMensaje)
                        lcontador += 1

                    Next lItemMensaje

                    lSWStringWriter.Flush()
                    ' With no collected lines this would be an empty string, but every path
                    ' through the Try adds at least one line before reaching here.
                    lComponenteCadenaMensaje = lSWStringWriter.ToString()

                End Using

                If (lComponenteCadenaMensaje.EndsWith(System.Environment.NewLine)) Then
                    lComponenteCadenaMensaje = lComponenteCadenaMensaje.Remove(lComponenteCadenaMensaje.Length - 2)
                End If
                ' Flag, type and joined text become the single returned result and replace the one
                ' created at the start of the call.
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(lComponenteBooleanoDeValidacion,
                                                                             lTipoProblemaValidacion,
                                                                             lComponenteCadenaMensaje)

            End Try

            ' Returns the object assigned in Finally. Only the two early returns before the Try
            ' bypass it.
            Return _ResultadoValidacion

        End Function

#End Region 'Los métodos Validate

#Region "IDisposable Support"

        ''' <summary>
        ''' Set once on the first Dispose call, so repeated calls do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean ' To detect redundant calls

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set before cleanup, so a re-entrant call during cleanup returns without
        ''' repeating it.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            If (campoDisposedValue = False) Then

                campoDisposedValue = True

                If (paramQuienMeLLama) Then

                    ' Clearing the result means ResultadoValidacion returns Nothing after
                    ' disposal.
                    If (ResultadoValidacion IsNot Nothing) Then
                        _ResultadoValidacion = Nothing
                    End If

                    If (OpcionesDeBusqueda IsNot Nothing) Then
                        ' The options object is disposed, not just released, so a caller sharing
                        ' it with other objects must not use it after this rule is disposed.
                        OpcionesDeBusqueda.Dispose()
                        OpcionesDeBusqueda = Nothing
                    End If

                    If (DirectorioQueSeAnalizaDI IsNot Nothing) Then
                        _DirectorioQueSeAnalizaDI = Nothing
                    End If

                End If

                ' Cleared whether or not managed cleanup was requested, so after disposal the
                ' instance holds no path.
                DirectorioQueSeAnalizaString = Nothing

            End If ' IF (campoDisposedValue = false)

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            ' No cambie este código. Ponga el código de limpieza en Dispose(disposing As Boolean), arriba.
            Dispose(True)
            ' Tells the runtime not to finalize this instance, since Dispose(True) has already
            ' done the cleanup.
            GC.SuppressFinalize(Me)

        End Sub

#End Region 'IDisposable Support

    End Class

End Namespace
