' Decides whether a FileInfo names an image by looking up its extension in InternetMimeType and
' accepting it when any matching entry has the main type "image". The object-typed Validate checks
' for Nothing and casts the value to FileInfo, then hands off to the FileInfo overload. That
' overload does the lookup and turns each MimeTypeException category either into an invalid result
' or, for two categories, into a new exception thrown to the caller. Every outcome is stored
' through SetResultadoValidacion and read back through ResultadoValidacion, so the last Validate
' call's result is what IsValid reports until the next call. Only the extension string reaches the
' lookup, so the file never needs to exist on disk.
Imports System.Globalization
Imports System.IO


Imports Dll_Infraestructura2026.Util.Net.Mime

Namespace Util.Net.ValidationRule
''' <summary>
''' Compruebo que un fichero (FileInfo) corresponde a una iamgen
''' </summary>
Public Class MimeTypeEsImagenValidationRule
    Implements IDisposable

    ''' <summary>
    ''' The result starts out as an invalid "not executed" result, so IsValid is False before Validate has ever been called.
    ''' </summary>
    Public Sub New()
        Me.SetResultadoValidacion = Nothing
    End Sub
#Region "Result de la validación"
    ''' <summary>
    ''' Contiene set/get a una clase ValidationResult que contiene el resultado de la validación
    ''' </summary>    
    Public ReadOnly Property ResultadoValidacion() As ValidationResult2026
        Get
            ' Returns the stored object itself, which the setter always builds as a fresh
            ' ValidationResult2026. Later Validate calls replace that object rather than altering
            ' it.
            Return Me._ResultadoValidacion
        End Get
    End Property


    ''' <summary>
    ''' Contiene set/get a una clase ValidationResult que contiene el resultado de la validación
    ''' </summary>
    Public WriteOnly Property SetResultadoValidacion() As ValidationResult2026
        Set(ByVal value As ValidationResult2026)
            ' The setter never stores Nothing. Nothing becomes an invalid result whose message
            ' names this class, taken from the DeclaringType of the setter. Any other value is
            ' rebuilt from its IsValid and ErrorContent into a new object, so the stored result is
            ' never the caller's own instance.
            If value Is Nothing Then
                Me._ResultadoValidacion = New ValidationResult2026(False, String.Format("Proceso [Validate] de la clase [{0}] no ha sido ejecutado", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name))
            Else
                Me._ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Contiene set/get a una clase ValidationResult que contiene el resultado de la validación
    ''' </summary>
    Private _ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' Si el resultado de la validación es valido
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Reads through the property, so False is returned both for a failed validation and
            ' for the initial "not executed" result.
            If ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return ResultadoValidacion.IsValid
            End If
        End Get
    End Property


    ''' <summary>
    ''' Dependiendo de las distintas posibilidades que componerOpcionValidacion tenga establecidas
    ''' Te va componiendo el mensaje de error.
    ''' paramNombreDelError: Si el error tiene que ver con un control, campo X
    ''' paramDescripcionDelProblema: Te dice lo ocurrido.
    ''' </summary>        
    Private Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean, ByVal paramNombreImagen As String, ByVal paramNombreDelError As String, ByVal paramDescripcionDelProblema As String) As String
        ' All messages go through the shared log helper with the fixed category "Imagen"; the
        ' validity flag and the names are passed along unchanged.
        Return Util.Log.TextoInformativoLog.ComponerMensajeParaErrorContent(paramIsValid, "Imagen", paramNombreImagen, paramNombreDelError, paramDescripcionDelProblema)
    End Function
#End Region

#Region "Validate(..."
    ''' <summary>
    ''' Comprueba si el objeto paramValue contiene un objeto FileInfo que corresponde a una imagen.
    ''' </summary>    
    Public Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult2026

        ' A Nothing value is reported as an invalid result, with the method name "Validate" taken
        ' from reflection as the item name, and it never reaches the cast or the overload.
        If paramValue Is Nothing Then
            Dim valid As Boolean = False
            Dim message As String = Me.ComponerMensajeParaErrorContent(valid, System.Reflection.MethodBase.GetCurrentMethod().Name, "ArgumentNullException", "El objeto [value] que debería contener un objeto [FileInfo], tiene un valor [Nothing]")
            Me.SetResultadoValidacion = New ValidationResult2026(valid, message)

            Return Me.ResultadoValidacion
        End If

        ' A missing culture falls back to the current culture.
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        Dim filepath As FileInfo
        ' DirectCast throws InvalidCastException when paramValue is not a FileInfo. The catch
        ' turns that into an invalid result whose error name is the exception's type name and
        ' whose item name is Nothing.
        Try
            filepath = DirectCast(paramValue, System.IO.FileInfo)
        Catch ex As Exception
            Dim valid As Boolean = False
            Dim message As String = Me.ComponerMensajeParaErrorContent(valid, Nothing, ex.GetType.ToString, "ERROR - Problemas de conversion " & ex.Message)
            Me.SetResultadoValidacion = New ValidationResult2026(valid, message)
            Return Me.ResultadoValidacion
        End Try

        ' A successful cast delegates to the FileInfo overload, which stores and returns its own
        ' result.
        Return Validate(filepath)
    End Function
#End Region

#Region "Validate(Paremetro compuesto"
    ''' <summary>
    ''' Comprueba si el objeto fichero paramFileInfo contiene un fichero que corresponde a una iamen al menos a una categoria
    ''' </summary>    
    Public Function Validate(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As ValidationResult2026

        ' Nothing is turned into an ArgumentNullException inside the Try so that the dedicated
        ' catch below builds the result. That catch comes before the general Exception catch,
        ' whose message reads FullName and therefore needs a non-null file.
        Try
            If paramNombreFicheroFileInfo Is Nothing Then
                Throw New ArgumentNullException
            End If


            Dim ValidacionResulst As Boolean

            Dim valid As Boolean = False
            Dim message As String

            ValidacionResulst = False

            Using mimeType As InternetMimeType = New InternetMimeType()
                'busco que tipo de extension mime es
                mimeType.BuscarTiposMime(paramNombreFicheroFileInfo.Extension) 'Las imagenes jpeg tienen la extension .jpg = Extension + "."

                ' The first entry whose main type equals "image", ignoring case, sets a valid
                ' result and ends the loop, so an extension mapped to several types counts as an
                ' image if any one of them is. Example: if ".png" yields an entry with main type
                ' "IMAGE", the result is valid after that single entry.
                For Each objMime As MimeTypeVO In mimeType.ListaMimeTypesEncontrados
                    If String.Equals(objMime.TipoMimePrincipal, "image", StringComparison.OrdinalIgnoreCase) Then
                        ValidacionResulst = True
                        message = Me.ComponerMensajeParaErrorContent(ValidacionResulst, paramNombreFicheroFileInfo.FullName, Nothing, String.Empty)
                        Me.SetResultadoValidacion = New ValidationResult2026(ValidacionResulst, message)
                        Exit For
                    End If
                Next


                ' When no entry matches, including when the list is empty, ValidacionResulst stays
                ' False and the result "No es una imagen" is stored.
                If ValidacionResulst = False Then
                    valid = False
                    message = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, Nothing, "No es una imagen ")
                    Me.SetResultadoValidacion = New ValidationResult2026(valid, message)
                End If

            End Using
        Catch exMime As MimeTypeException
            Dim validacionAceptada As Boolean

            Dim valid As Boolean = False
            Dim message As String

            ' ExtensionConValorNull, ExtensionBuscadaNoExisteEnLaListaMime, ExcepcionNoControlada
            ' and None become invalid results, while the two CadenaMime categories throw. Any
            ' category that matches no Case leaves the previously stored result to be returned.
            Select Case exMime.TipoProblema
                Case MimeTypeException.TipoProblemaE.None
                    'codigo imposible ha llegar a ejecutarese.
                    validacionAceptada = False
                    message = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, "ArgumentException", "se dispara ha una excepción no critica y no se porque. Supongo que NO es una imagen ")
                    Me.SetResultadoValidacion = New ValidationResult2026(validacionAceptada, message)

                ' Reached for a file with no extension, which is reported as not being an image.
                Case MimeTypeException.TipoProblemaE.ExtensionConValorNull
                    validacionAceptada = False 'No tiene una extesión, lo considero un error y por tanto no es ni imagen ni documento ni nada.
                    message = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, "ArgumentException", "El fichero no tiene extensión. Supongo que NO es una imagen ")
                    Me.SetResultadoValidacion = New ValidationResult2026(validacionAceptada, message)

                ' The extension is quoted in the message; for "noRegistrada.xxx" that is ".xxx".
                Case MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime
                    validacionAceptada = False 'NO es un Oneo de los registrado por lo tanto no es ninguno de permitido.
                    message = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, "FormatException", String.Format("La extensión [{0}] no esta registrada como un tipo (valido) MymeTipe. Supongo que NO es una imagen ", paramNombreFicheroFileInfo.Extension))
                    Me.SetResultadoValidacion = New ValidationResult2026(validacionAceptada, message)

                ' Builds a multi-line diagnostic with the local date and time in the current
                ' culture's full pattern, the module, class and method names, the file name and
                ' the exception details, and throws it as a plain Exception.
                Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull
                    Dim texto As String
                    Using sw = New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))

                        sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a una imagen o no.")
                        sw.WriteLine("----")
                        sw.WriteLine("Valores de trabajo de la clase")
                        If paramNombreFicheroFileInfo Is Nothing Then
                            sw.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            sw.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If
                        sw.WriteLine("----")
                        sw.WriteLine("Datos del error")
                        sw.WriteLine("Problema GORDO de programación")
                        sw.WriteLine("Estoy analizando extensiones de fichero")
                        sw.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        sw.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        sw.WriteLine("y el error me esta indicando que la cadena Tiene un valor NULL, Empty o WhiteSpace")
                        sw.WriteLine("No tiene ningún sentido")
                        sw.WriteLine("----")
                        sw.WriteLine("Mensaje de error del sistema:")
                        If exMime Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If exMime.GetType Is Nothing Then
                                sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                sw.WriteLine("GetType: [{0}]", exMime.GetType.ToString)
                            End If
                            sw.WriteLine("TipoProblema: [{0}]", exMime.TipoProblema.ToString)
                            sw.WriteLine("Message: [{0}]", exMime.Message)
                        End If
                        sw.WriteLine("/ Eof")

                        sw.Flush()
                        texto = sw.ToString()
                    End Using
                    ' An exception thrown inside a Catch block is not handled by the later Catch
                    ' clauses of the same Try, so this one leaves Validate and reaches the caller
                    ' instead of becoming a stored result.
                    Throw New Exception(texto)


                ' Produces the same report as the null-string case, differing only in the line
                ' that describes the problem, and it too propagates to the caller.
                Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime
                    Dim texto As String
                    Using sw = New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture()))

                        sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a una imagen o no.")
                        sw.WriteLine("----")
                        sw.WriteLine("Valores de trabajo de la clase")
                        If paramNombreFicheroFileInfo Is Nothing Then
                            sw.WriteLine("Nombre de fichero recibido tiene un valor NULL")
                        Else
                            sw.WriteLine("Nombre original [{0}]", paramNombreFicheroFileInfo.FullName)
                        End If
                        sw.WriteLine("----")
                        sw.WriteLine("Datos del error")
                        sw.WriteLine("Problema GORDO de programación")
                        sw.WriteLine("Estoy analizando extensiones de fichero")
                        sw.WriteLine("Estoy Buscando los tipos mime correspondiente a una extension de fichero")
                        sw.WriteLine("Y este error viene del análisis de una cadena que contiene un tipo mime y busca las extensiones que le corresponden")
                        sw.WriteLine("y el error me esta indicando que la cadena no existe en la colección de elementos Mime")
                        sw.WriteLine("No tiene ningún sentido")
                        sw.WriteLine("----")
                        sw.WriteLine("Mensaje de error del sistema:")
                        If exMime Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                        Else
                            If exMime.GetType Is Nothing Then
                                sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                            Else
                                sw.WriteLine("GetType: [{0}]", exMime.GetType.ToString)
                            End If
                            sw.WriteLine("TipoProblema: [{0}]", exMime.TipoProblema.ToString)
                            sw.WriteLine("Message: [{0}]", exMime.Message)
                        End If
                        sw.WriteLine("/ Eof")

                        sw.Flush()
                        texto = sw.ToString()
                    End Using
                    Throw New Exception(texto)

                ' Unexpected failures reported by the lookup are kept as an invalid result that
                ' carries the exception's own message.
                Case MimeTypeException.TipoProblemaE.ExcepcionNoControlada
                    validacionAceptada = False
                    message = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & exMime.Message)
                    Me.SetResultadoValidacion = New ValidationResult2026(validacionAceptada, message)

            End Select

        Catch exArg As ArgumentNullException
            ' Nothing cannot supply FullName, so a fixed text is used in place of the file name.
            Dim valid As Boolean = False
            Dim message As String = Me.ComponerMensajeParaErrorContent(valid, "Falta el nombre fichero File Info", "ArgumentNullException", "El objeto fileinfoEntrada tiene un valor [Nothing]")
            Me.SetResultadoValidacion = New ValidationResult2026(valid, message)

        Catch ex As Exception
            ' Any other exception from the lookup or the loop becomes an invalid result with the
            ' exception message appended.
            Dim valid As Boolean = False
            Dim message As String = Me.ComponerMensajeParaErrorContent(valid, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & ex.Message)
            Me.SetResultadoValidacion = New ValidationResult2026(valid, message)
        End Try

        ' Every path that does not throw ends here, so the returned value and ResultadoValidacion
        ' are the same object.
        Return Me.ResultadoValidacion
    End Function

#End Region

#Region " IDisposable Support "
    Private campoDisposedValue As Boolean     ' To detect redundant calls

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The first call sets the flag that IsDisposed reports, and later calls find it already
        ' set and do nothing. Both the managed branch and the other branch release nothing else.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then
            End If
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal paramQuienMeLLama As Boolean) above.
        Me.Dispose(True)
        ' Follows the standard disposable pattern: after Dispose(True), the garbage collector is
        ' told to skip finalisation for this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
