' Decides whether a file is a video by looking up the MIME types registered for its extension and
' checking whether any of them has the principal type "video". The Object overload rejects
' Nothing, casts the value to FileInfo and hands it to the FileInfo overload, which does the
' lookup. Every outcome is stored through SetResultadoValidacion and read back through
' ResultadoValidacion, so the instance keeps only the latest result and IsValid reflects that last
' call. Most lookup failures become an invalid result, but two MimeTypeException categories are
' rethrown as a plain Exception that carries a multi-line diagnostic report.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2026.Util.Net.Mime
Namespace Util.Net.ValidationRule

    ''' <summary>
    ''' Holds no resources of its own; IDisposable here only tracks the IsDisposed flag.
    ''' </summary>
    Public Class MimeTypeEsVideoValidationRule
        Implements IDisposable
        ' https://learn.microsoft.com/en-us/dotnet/desktop/wpf/data/data-validation?view=netframeworkdesktop-4.8
        ' https://www.tutorialspoint.com/wpf/wpf_data_validation.htm

        Private _ResultadoValidacion As ValidationResult2026
        ''' <summary>
        ''' Returns the same instance that the last Validate call returned, or the "not executed"
        ''' result seeded by the constructor.
        ''' </summary>
        Public ReadOnly Property ResultadoValidacion As ValidationResult2026
            Get
                Return Me._ResultadoValidacion
            End Get
        End Property
        ''' <summary>
        ''' Never stores the caller's instance; it builds a new ValidationResult2026 from IsValid
        ''' and ErrorContent, so later changes to the argument do not affect the stored result.
        ''' </summary>
        Public WriteOnly Property SetResultadoValidacion As ValidationResult2026
            Set(paramInstanciaValidationResult As ValidationResult2026)
                If paramInstanciaValidationResult Is Nothing Then
                    ' Inside this setter the declaring type is this class, so the stored message
                    ' reads "Proceso [Validate] de la clase [MimeTypeEsVideoValidationRule] no ha
                    ' sido ejecutado", with IsValid False.
                    Me._ResultadoValidacion = New ValidationResult2026(False, $"Proceso [Validate] de la clase [{Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}] no ha sido ejecutado")
                Else
                    Me._ResultadoValidacion = New ValidationResult2026(paramInstanciaValidationResult.IsValid, paramInstanciaValidationResult.ErrorContent)
                End If
            End Set
        End Property
        ''' <summary>
        ''' A new instance reports False here, because the constructor seeds a "not executed"
        ''' result before any Validate call.
        ''' </summary>
        Public ReadOnly Property IsValid() As Boolean
            Get
                ' Falls back to False when no result is stored, so callers never have to check for
                ' Nothing before reading IsValid.
                If ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return ResultadoValidacion.IsValid
                End If
            End Get
        End Property
        ''' <summary>
        ''' Crea la instancia
        ''' </summary>
        Public Sub New()
            MyBase.New

            ' Until the first Validate call, IsValid is False and ResultadoValidacion holds the
            ' "not executed" result.
            Me.SetResultadoValidacion = Nothing
        End Sub
        ''' <summary>
        ''' Always passes "Video" as the category, so every message this class produces is labelled
        ''' the same way; the second argument is the file's FullName, the method name, a descriptive
        ''' text or Nothing, depending on the caller.
        ''' </summary>
        Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreVideo As String, paramNombreDelError As String, paramDescripcionDelProblema As String) As String
            Return Util.Log.TextoInformativoLog.ComponerMensajeParaErrorContent(paramIsValid, "Video", paramNombreVideo, paramNombreDelError, paramDescripcionDelProblema)
        End Function

        ''' <summary>
        ''' This signature matches the Validate(Object, CultureInfo) shape that WPF validation rules
        ''' use, so the same class can be called from binding code or directly.
        ''' </summary>
        Public Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult2026
            ' valores a  paramValue   [ of Nothing, of String, String ... ]

            If paramValue Is Nothing Then
                ' A Nothing value is rejected before any cast, and GetCurrentMethod().Name puts
                ' "Validate" into the message.
                Dim laValidacion As Boolean = False
                Dim elmensaje As String = Me.ComponerMensajeParaErrorContent(laValidacion,
                                                                             Reflection.MethodBase.GetCurrentMethod().Name,
                                                                             "ArgumentNullException",
                                                                             "El objeto [value] que debería contener un objeto [FileInfo], tiene un valor [Nothing]")
                Me.SetResultadoValidacion = New ValidationResult2026(laValidacion, elmensaje)
                Return Me.ResultadoValidacion
            End If


            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If


            Dim objetoAAnalizar As System.IO.FileInfo
            ' A value that is not a FileInfo makes CType throw. For example, a String path such as
            ' "clip.mp4" is not turned into a FileInfo, so it ends up here as an invalid result
            ' rather than being looked up.
            Try
                ' No pasa la prueba
                objetoAAnalizar = CType(paramValue, FileInfo)
            Catch ex As Exception
                Dim laValidacion As Boolean = False
                ' No file name is known at this point, so Nothing is passed, and the exception's
                ' type name (for example System.InvalidCastException) becomes the error name.
                Dim elmensaje As String = Me.ComponerMensajeParaErrorContent(laValidacion, Nothing, ex.GetType.ToString(), "ERROR - Problemas de conversion " & ex.Message)
                Me.SetResultadoValidacion = New ValidationResult2026(laValidacion, elmensaje)
                Return Me.ResultadoValidacion
            End Try


            ' This call sits outside any Try, so exceptions rethrown by the FileInfo overload
            ' reach the caller of this method unchanged.
            Return Me.Validate(objetoAAnalizar)
        End Function


        ''' <summary>
        '''  Fichero de tipo video 
        '''  Método principal
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Nombre y ubicación del fichero (enlazado con su contenido)</param>
        ''' <returns>ValidationResult2026</returns>
        Public Function Validate(paramNombreFicheroFileInfo As FileInfo) As ValidationResult2026

            ' Every result is stored through SetResultadoValidacion inside this Try or its
            ' handlers, and the single Return after End Try hands back whatever was stored last.
            Try
                ' si el objeto recibido es Nulo
                If paramNombreFicheroFileInfo Is Nothing Then
                    ' Throwing here routes a Nothing argument to the ArgumentNullException handler
                    ' below, the only handler whose message does not read FullName.
                    Throw New ArgumentNullException
                End If
                Dim resultado_boolean As Boolean = False
                ' The Using block disposes the lookup object as soon as the search ends, including
                ' when BuscarTiposMime throws a MimeTypeException.
                Using infomimetipe As New Util.Net.Mime.InternetMimeType()

                    ' FileInfo.Extension keeps the leading dot, so "clip.mp4" is looked up as
                    ' ".mp4", and a name without an extension passes an empty string.
                    infomimetipe.BuscarTiposMime(paramNombreFicheroFileInfo.Extension)

                    ' The first entry whose principal type equals "video", ignoring case, decides
                    ' the result; later entries are not examined once Exit For runs.
                    For Each mimeVO As MimeTypeVO In infomimetipe.ListaMimeTypesEncontrados
                        ' Busco si hay un tipo de fichero de tipo video
                        ' Para mas info http://www.sitepoint.com/web-foundations/mime-types-complete-list/
                        ' para mas información aquí   https://learn.microsoft.com/es-es/openspecs/exchange_server_protocols/ms-oxcmail/0a72526d-2503-4144-b617-bb328323e028
                        ' O en último término aquí     http://www.iana.org/assignments/media-types/media-types.xhtml

                        If String.Equals(mimeVO.TipoMimePrincipal, "video", StringComparison.OrdinalIgnoreCase) Then
                            ' On success the error name is Nothing and the description is empty,
                            ' so the composed text records the file's full path as a positive
                            ' outcome.
                            resultado_boolean = True
                            Dim mensajeDeSalida As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, Nothing, String.Empty)
                            ' El valor dentro de la validación de ErrorContent tiene que ser un objeto
                            Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensajeDeSalida)

                            ' salimos
                            Exit For
                        End If
                    Next

                    ' Reached when no entry matched, including when the lookup found no entries at
                    ' all; the file is then reported as "No es un video".
                    If resultado_boolean = False Then
                        resultado_boolean = False
                        Dim mensajeDeSalida As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, Nothing, "No es un video ")
                        ' El valor dentro de la validación de ErrorContent tiene que ser un objeto
                        Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensajeDeSalida)
                    End If
                End Using

            Catch ex As MimeTypeException
                Dim resultado_boolean As Boolean = False
                ' Four categories (None, ExtensionConValorNull,
                ' ExtensionBuscadaNoExisteEnLaListaMime and ExcepcionNoControlada) become an
                ' invalid result, and the two CadenaMime categories are rethrown. A category not
                ' listed here leaves the stored result unchanged, so the method returns whatever
                ' the previous call stored.
                Select Case ex.TipoProblema

                    Case MimeTypeException.TipoProblemaE.None
                        resultado_boolean = False
                        Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, "ArgumentException", $"se dispara ha una excepción no critica y no se porque. Supongo que NO es un video ")
                        Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

                    Case MimeTypeException.TipoProblemaE.ExtensionConValorNull
                        resultado_boolean = False
                        Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, "ArgumentException", $"El fichero no tiene extensión. Supongo que NO es un video ")
                        Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

                    Case MimeTypeException.TipoProblemaE.ExtensionBuscadaNoExisteEnLaListaMime
                        resultado_boolean = False
                        ' The extension is quoted as read from FileInfo, for example "[.xyz]", so
                        ' the message shows exactly the string that was not found.
                        Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, "FormatException", $"La extensión [{paramNombreFicheroFileInfo.Extension}] no esta registrada como un tipo (valido) MymeTipe. Supongo que NO es un video ")
                        Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

                    Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNull ' hay mas
                        ' https://learn.microsoft.com/en-us/dotnet/visual-basic/developing-apps/training/standard-library/exception-class
                        ' Error  de programación Gordo
                        '    Error de programación: No hay un objeto fileinfo que analizar
                        ' Estoy comprobando si un objeto FileInfo es del tipo Video
                        Dim mensaje As String
                        ' The report is assembled in a StringWriter and thrown after the Using
                        ' block closes; it is thrown from inside a Catch, so the sibling
                        ' ArgumentNullException and Exception handlers do not catch it.
                        Using sw As New StringWriter(CultureInfo.CurrentCulture)
                            sw.WriteLine("----")
                            ' "{0,-16}" left-aligns the label in a 16-character column, and "F" is
                            ' the current culture's full date and time pattern.
                            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                            ' Reflection yields the module name, this class's name and "Validate",
                            ' giving a line shaped like "ERROR module > class > Validate".
                            sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                            sw.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a un video o no.")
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
                            If ex Is Nothing Then
                                sw.WriteLine($"Problema, el valor de la excepción recibida es Null")
                            Else
                                If ex.GetType() Is Nothing Then
                                    sw.WriteLine($"Problema, el valor de la excepción [ex.GetType] recibida es Null")
                                Else
                                    sw.WriteLine($"GetType: [{ex.GetType.ToString}]")
                                End If
                                sw.WriteLine($"TipoProblema: [{ex.TipoProblema.ToString}]")
                                sw.WriteLine($"Message: [{ex.Message}]")
                            End If
                            sw.WriteLine("/ Eof")
                            sw.Flush()
                            mensaje = sw.ToString()
                        End Using
                        ' The stored result is not updated on this path, so ResultadoValidacion
                        ' still holds the outcome of the previous call.
                        Throw New Exception(mensaje)

                    ' Same report layout as the previous case; only the line describing the cause
                    ' differs, saying the MIME string does not exist in the collection.
                    Case MimeTypeException.TipoProblemaE.CadenaMimeBuscadaNoExisteEnLaListaMime
                        Dim mensaje As String
                        Using sw As New StringWriter(CultureInfo.CurrentCulture)
                            sw.WriteLine("----")
                            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                            sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                            sw.WriteLine("Problemas en la clase que comprueba si un fichero (FileInfo) corresponde a un video o no.")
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
                            If ex Is Nothing Then
                                sw.WriteLine($"Problema, el valor de la excepción recibida es Null")
                            Else
                                If ex.GetType() Is Nothing Then
                                    sw.WriteLine($"Problema, el valor de la excepción [ex.GetType] recibida es Null")
                                Else
                                    sw.WriteLine($"GetType: [{ex.GetType.ToString}]")
                                End If
                                sw.WriteLine($"TipoProblema: [{ex.TipoProblema.ToString}]")
                                sw.WriteLine($"Message: [{ex.Message}]")
                            End If
                            sw.WriteLine("/ Eof")
                            sw.Flush()
                            mensaje = sw.ToString()
                        End Using
                        Throw New Exception(mensaje)

                    ' Appends the exception's Message to a generic description, so the caller can
                    ' still see the cause while getting a normal invalid result.
                    Case MimeTypeException.TipoProblemaE.ExcepcionNoControlada
                        resultado_boolean = False
                        Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & ex.Message)
                        Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

                End Select

            Catch ex As ArgumentNullException
                Dim resultado_boolean As Boolean = False
                ' The missing file is described in words instead of FullName, because there is no
                ' FileInfo to read a path from.
                Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, "Falta el nombre fichero File Info", "ArgumentNullException", "El objeto fileinfoEntrada tiene un valor [Nothing]")
                Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

            Catch ex As Exception
                Dim resultado_boolean As Boolean = False
                ' Catches any other failure raised during the lookup or while reading the FileInfo
                ' and reports it as an invalid result that includes the exception message.
                Dim mensaje As String = Me.ComponerMensajeParaErrorContent(resultado_boolean, paramNombreFicheroFileInfo.FullName, "Exception", "Ha ocurrido un error no determinado analizando el fichero. " & ex.Message)
                Me.SetResultadoValidacion = New ValidationResult2026(resultado_boolean, mensaje)

            End Try
            ' Returns the stored instance itself, so the value returned here and
            ' ResultadoValidacion are the same object.
            Return Me.ResultadoValidacion
        End Function

#Region "IDisposable Support"
        ''' <summary>
        ''' Set once by Dispose(Boolean) and exposed through IsDisposed; Validate does not consult
        ''' it, so the rule keeps working after disposal.
        ''' </summary>
        Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes.
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ':Sub que libera los recursos utilizados.
        ' Implementa Disposable. No escribas codigo en este método
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The flag is set before anything else, so a second call to Dispose does nothing.
            If Not Me.campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    ' Se disponen de los objetos administrados establecidos explícitamente 
                    ' tales como los campos instanciados: Public miObjeto1 As New Objeto1() 
                    ' y las Propiedades asignadas: Public Property base1 As New objetobase
                End If
                ' se liberan los recursos no administrados compartidos
            End If
        End Sub
        ''' <summary>
        ''' Public entry point of the dispose pattern: it runs the managed-cleanup branch with True
        ''' and then tells the garbage collector not to finalize this instance.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Como se indica en el comentario anterior, Código añadido por Visual Basic para implementar el modelo descartable correctamente.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

    End Class

End Namespace
