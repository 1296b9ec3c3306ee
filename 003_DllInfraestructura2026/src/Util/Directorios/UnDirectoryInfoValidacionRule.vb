' Checks that a value is a DirectoryInfo whose full path is an absolute, drive-letter directory
' path the program accepts, and produces a ValidationResult2026 holding either an OK message or a
' multi-line list of coded problems. Validate is the entry point for untyped values: it handles
' Nothing and failed casts itself, then hands off to ValidateUnDirectoryInfo and rewrites its
' result. ValidateUnDirectoryInfo runs its checks in a fixed order (length, root shape, device
' prefixes, forbidden characters, extension) inside a task it starts and waits on. That task
' stores the outcome in ResultadoValidacion, which both methods return and IsValid reads. Dispose
' only clears that stored result and marks the instance disposed.
Imports System.Globalization
Imports System.IO

Namespace Util.Directorios

    ' Informacion especifica de  la Ruta singular de DirectoryInfo
    Public Class UnDirectoryInfoValidacionRule
        Implements IDisposable

        ''' <summary>
        ''' Holds the outcome of the last Validate or ValidateUnDirectoryInfo call. It is shared
        ''' state between the task body and the caller, and it is the value both methods return.
        ''' </summary>
        Public Property ResultadoValidacion As ValidationResult2026

        ''' <summary>
        ''' False before any validation and after Dispose, because the stored result is Nothing at
        ''' those times. Otherwise it mirrors the last stored result.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If ResultadoValidacion Is Nothing Then
                    Return False
                End If
                Return ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Protected, so outside code builds instances through CreateNew, while subclasses can
        ''' still call it.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Factory for a fresh instance whose ResultadoValidacion is still Nothing, so IsValid is
        ''' False until something is validated.
        ''' </summary>
        Public Shared Function CreateNew() As UnDirectoryInfoValidacionRule
            Return New UnDirectoryInfoValidacionRule
        End Function

        ' Es una capa de acceso sobre " ValidateUnDirectoryInfo(Directorio)"
        Public Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult2026
            ' Every return path below overwrites this value. It only gives the property a passing
            ' value while the checks run.
            ResultadoValidacion = New ValidationResult2026(True, "Los datos son correctos")
            ' A Nothing culture falls back to the current culture, so the StringWriter calls below
            ' always get a non-null format provider.
            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If
            ' Nothing is rejected before the cast, so the caller gets a specific message instead
            ' of a cast failure or a null path check.
            If paramValue Is Nothing Then
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("")
                    sw.WriteLine("Problemas valor  [Nothing]")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.IO.DirectoryInfo]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.WriteLine("")
                    sw.Flush()
                    ' The failure text is the whole StringWriter buffer, including a leading and a
                    ' trailing blank line.
                    ResultadoValidacion = New ValidationResult2026(False, sw.ToString)
                    Return ResultadoValidacion
                End Using
            End If

            Dim IoDirectoryInfo As DirectoryInfo
            Try
                ' Any object that cannot be converted to DirectoryInfo, such as a String path,
                ' throws here and is turned into a failing result rather than an exception.
                IoDirectoryInfo = CType(paramValue, DirectoryInfo)
            Catch ex As Exception
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine("")
                    sw.WriteLine("Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [System.IO.DirectoryInfo]")
                    sw.WriteLine("Problema: {0}", ex.Message)
                    sw.WriteLine("")
                    sw.Flush()
                    ' The exception message is kept inside the failure text so the caller can see
                    ' why the conversion failed.
                    ResultadoValidacion = New ValidationResult2026(False, sw.ToString)
                    Return ResultadoValidacion
                End Using
            End Try
            ' The label "Ruta Original" is placed in each problem line that includes the label, so
            ' it tells these messages apart from ones produced with the default label.
            ResultadoValidacion = ValidateUnDirectoryInfo(IoDirectoryInfo, "Ruta Original")
            ' On success, the path-specific "Validacion OK [path]" text from the inner method is
            ' replaced by the generic message, so callers of Validate never see the path in a
            ' passing result.
            If ResultadoValidacion.IsValid Then
                ResultadoValidacion = New ValidationResult2026(True, "Los datos son correctos")
                Return ResultadoValidacion
            End If
            ' On failure, a new failing result is built from the inner result's error content as
            ' text, so the stored value is always created by this method.
            ResultadoValidacion = New ValidationResult2026(False, ResultadoValidacion.ErrorContent.ToString)
            Return ResultadoValidacion
        End Function

        ''' <summary>
        ''' Runs all path checks against paramDirectorio.FullName and returns ResultadoValidacion.
        ''' paramTextoInfo is only a label placed in the messages. A null directory returns a
        ''' failure without storing it, so IsValid then still reflects the previous call.
        ''' </summary>
        Public Function ValidateUnDirectoryInfo(ByVal paramDirectorio As DirectoryInfo, Optional ByVal paramTextoInfo As String = "Directorio inicial") As ValidationResult2026
            If paramDirectorio Is Nothing Then
                Return New ValidationResult2026(False, "[01] [La Ruta]  Problema: [Directorio] tiene un valor NULL")
            End If
            ' A blank label is replaced so the messages never show an empty pair of brackets.
            If String.IsNullOrWhiteSpace(paramTextoInfo) Then
                paramTextoInfo = "Directorio Inicial"
            End If
            ' The checks run as a task that is started and then waited on synchronously, so the
            ' caller blocks until they finish. The result travels back only through
            ' Me.ResultadoValidacion, not through the task itself.
            Dim t As System.Threading.Tasks.Task = New System.Threading.Tasks.Task(Sub()
                                         Dim _raiz As String = String.Empty
                                         Dim _remainder As String = String.Empty
                                         Dim _result As Boolean = True
                                         Dim _problemas As New List(Of String)
                                         ' _result gates each later check. Once one check fails,
                                         ' most later checks are skipped, so usually only the
                                         ' first problem is reported. Final validity is decided by
                                         ' the size of _problemas, not by _result.
                                         If _result Then
                                             ' FullName is tested for empty and then for
                                             ' whitespace as two separate steps, each with its own
                                             ' code, [02] and [03].
                                             If String.IsNullOrEmpty(paramDirectorio.FullName) Then
                                                 _result = False
                                                 _problemas.Add(String.Format("[02] [La Ruta] [{0}] Problema:  tiene un valor EMPTY", paramTextoInfo))
                                             End If
                                         End If
                                         If _result Then
                                             If String.IsNullOrWhiteSpace(paramDirectorio.FullName) Then
                                                 _result = False
                                                 _problemas.Add(String.Format("[03] [La Ruta] [{0}] Problema: Tiene un valor WhiteSpace", paramTextoInfo))
                                             End If
                                         End If
                                         If _result Then
                                             ' The limit is inclusive. A 260-character FullName
                                             ' already fails, and it records two lines: the
                                             ' general [04] message and the label together with
                                             ' the full path.
                                             If paramDirectorio.FullName.Length >= 260 Then
                                                 ' PathTooLongException The specified path, file name, or both exceed the system-defined maximum length.
                                                 ' ->> Es una cadena que tiene más de 260 caracteres.
                                                 ' Usa rutas de navegación UNC , por ejemplo \\servidor\recurso compartido\...
                                                 _result = False
                                                 _problemas.Add(String.Format("[04] [La Ruta] Problema: Nombre de directorio  es una cadena que tiene mas de 260 caracteres [NotSupportedException]"))
                                                 _problemas.Add(String.Format("[04] [La Ruta] Problema: [{0}] {1}", paramTextoInfo, paramDirectorio.FullName))
                                             End If
                                         End If
                                         Try
                                             ' GetPathRoot gives the root part of the path. For
                                             ' example, "C:\datos\x" gives "C:\" with length 3,
                                             ' and "\\servidor\recurso\x" gives
                                             ' "\\servidor\recurso". Each block below handles one
                                             ' root length.
                                             _raiz = System.IO.Path.GetPathRoot(paramDirectorio.FullName)
                                             If _result Then
                                                 ' A Nothing or empty root means the path has no
                                                 ' root, and such paths are rejected by rule with
                                                 ' [05] or [06].
                                                 If _raiz Is Nothing Then
                                                     _result = False
                                                     _problemas.Add(String.Format("[05] [La unidad de disco] [{0}] Problema: Es NULL. No se permiten por Regla de negocio", paramTextoInfo))
                                                 End If
                                             End If
                                             If _result Then
                                                 If _raiz.Length = 0 Then
                                                     _result = False
                                                     _problemas.Add(String.Format("[06] [La unidad de disco]  [{0}] Problema: Es EMPTY. No se permiten por Regla de negocio", paramTextoInfo))
                                                 End If
                                             End If
                                             If (_result) Then
                                                 ' A one-character root is rejected only when it is
                                                 ' "/". Any other single character passes this block,
                                                 ' because none of the later blocks handle length 1.
                                                 If _raiz.Length = 1 Then
                                                     If _raiz = "/" Then
                                                         _result = False
                                                         _problemas.Add(String.Format("[07] [La unidad de disco] [{0}] Problema: Es [/] Una ruta Unix. No se permiten porque no se tratan.", paramTextoInfo))
                                                     End If
                                                 End If
                                             End If
                                             If (_result) Then
                                                 ' For a two-character root, singleton never changes,
                                                 ' so all three tests run. A ".." root therefore
                                                 ' records [08] and then also [10], because '.' is
                                                 ' not a letter. A "\\" root records [09] and [10] in
                                                 ' the same way.
                                                 If _raiz.Length = 2 Then
                                                     Dim singleton As Boolean = False
                                                     Try
                                                         If singleton = False Then
                                                             If _raiz = ".." Then
                                                                 _result = False
                                                                 _problemas.Add(String.Format("[08] [La unidad de disco] [{0}] Problema: Es [..] es una ruta relativa. No se permiten porque no se tratan,", paramTextoInfo))
                                                             End If
                                                         End If
                                                         If singleton = False Then
                                                             If _raiz = "\\" Then
                                                                 _result = False
                                                                 _problemas.Add(String.Format("[09] [La unidad de disco] [{0}] Problema: Es [\\] una ruta de acceso windows UNC - que no se permiten porque no se tratan", paramTextoInfo))
                                                             End If
                                                         End If
                                                         If singleton = False Then
                                                             ' An accepted two-character root is a letter
                                                             ' followed by a colon, such as "C:". A digit in the
                                                             ' first position gives [10], and anything other than
                                                             ' ':' in the second position gives [11].
                                                             If Char.IsLetter(_raiz.Chars(0)) Then
                                                                 If _raiz.Chars(1) = ":"c Then
                                                                     _result = True
                                                                 Else
                                                                     _result = False
                                                                     _problemas.Add(String.Format("[11] [La unidad de disco] [{0}] Problema: El Segundo carácter tiene que ser los dos puntos (:)", paramTextoInfo))
                                                                 End If
                                                             Else
                                                                 _result = False
                                                                 _problemas.Add(String.Format("[10] [La unidad de disco] [{0}] Problema: El primer carácter tiene que ser una letra", paramTextoInfo))
                                                             End If
                                                         End If
                                                     Catch ex As Exception
                                                         _result = False
                                                         _problemas.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))
                                                     End Try
                                                 End If
                                             End If
                                             If (_result) Then
                                                 ' The three-character root must be a letter, then a
                                                 ' colon, then either directory separator, as in
                                                 ' "C:\" or "C:/". As in the two-character block,
                                                 ' "../" or "..\" records [13] and then [10].
                                                 If _raiz.Length = 3 Then
                                                     Dim singleton As Boolean = False
                                                     Try
                                                         If singleton = False Then
                                                             If _raiz = "../" OrElse _raiz = "..\" Then
                                                                 _result = False
                                                                 _problemas.Add(String.Format("[13] [La unidad de disco] [{0}] Problema: [../] es una ruta relativa - que no se permiten porque no se tratan", paramTextoInfo))
                                                             End If
                                                         End If
                                                         If singleton = False Then
                                                             If Char.IsLetter(_raiz.Chars(0)) Then
                                                                 If _raiz.Chars(1) = ":"c Then
                                                                     ' DirectorySeparatorChar and
                                                                     ' AltDirectorySeparatorChar are both accepted, so
                                                                     ' "C:/" passes as well as "C:\".
                                                                     If _raiz.EndsWith(System.IO.Path.DirectorySeparatorChar) OrElse _raiz.EndsWith(System.IO.Path.AltDirectorySeparatorChar) Then
                                                                         _result = True
                                                                     Else
                                                                         _result = False
                                                                         _problemas.Add(String.Format("[12] [La unidad de disco] [{0}] Problema: El tercer carácter tiene que ser un separador de directorios (/)", paramTextoInfo))
                                                                     End If
                                                                 Else
                                                                     _result = False
                                                                     _problemas.Add(String.Format("[11] [La unidad de disco] [{0}] Problema: El Segundo carácter tiene que ser los dos puntos (:)", paramTextoInfo))
                                                                 End If
                                                             Else
                                                                 _result = False
                                                                 _problemas.Add(String.Format("[10] [La unidad de disco] [{0}] Problema: El primer carácter tiene que ser una letra", paramTextoInfo))
                                                             End If
                                                         End If
                                                     Catch ex As Exception
                                                         _result = False
                                                         _problemas.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))
                                                     End Try
                                                 End If
                                             End If
                                             If (_result) Then
                                                 ' This test looks at the first four characters of
                                                 ' the full path, not at the root. It rejects device
                                                 ' paths that start with "\\?\" or "\\.\". The length
                                                 ' guard keeps Substring from throwing on shorter
                                                 ' paths.
                                                 If paramDirectorio.FullName.Length >= 4 Then
                                                     Dim _prefix = paramDirectorio.FullName.Substring(0, 4)
                                                     If _prefix = "\\?\" OrElse _prefix = "\\.\" Then
                                                         _result = False
                                                         _problemas.Add(String.Format("[14] [La unidad de disco] [{0}] Problema:  Es una Ruta [\\?\], [\\.\] de acceso de dispositivo DOS (que no se permiten porque no se tratan)", paramTextoInfo))
                                                     End If
                                                 End If
                                             End If
                                             If (_result) Then
                                                 ' Paths that start with one of these device names
                                                 ' followed by a colon are rejected with [15]. The
                                                 ' comparison ignores case, so "com1:" and "Lpt2:"
                                                 ' match as well.
                                                 If (paramDirectorio.FullName.StartsWith("AUX:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                      paramDirectorio.FullName.StartsWith("CON:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                      paramDirectorio.FullName.StartsWith("COM1:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                      paramDirectorio.FullName.StartsWith("COM2:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                      paramDirectorio.FullName.StartsWith("LPT1:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                         paramDirectorio.FullName.StartsWith("LPT2:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                         paramDirectorio.FullName.StartsWith("LPT3:", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                         paramDirectorio.FullName.StartsWith("LPT4:", StringComparison.CurrentCultureIgnoreCase)) Then

                                                     _result = False
                                                     _problemas.Add(String.Format("[15] [La unidad de disco]. [{0}] Problema: Se ha usado un nombre de archivo como AUX, CON, COM1, COM2, LPT1, LPT2, LPT3, LPT4 o NUL.", paramTextoInfo))
                                                 End If
                                             End If
                                         Catch ex As Exception
                                             ' Any exception from GetPathRoot or from the root
                                             ' checks becomes problem [18] with the path and the
                                             ' exception message. Its text calls it an unexpected
                                             ' error.
                                             _result = False
                                             _problemas.Add(String.Format("[18] [La unidad de disco]  [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))
                                         End Try

                                         ' Segundo chequeo la Ruta Relativa
                                         If _result Then

                                             Try
                                                 ' The remainder is the full path minus its root. For
                                                 ' "C:\datos\x" it is "datos\x". Only this part goes
                                                 ' through the character checks, so the colon in "C:"
                                                 ' is not flagged.
                                                 _remainder = paramDirectorio.FullName
                                                 If Not String.IsNullOrWhiteSpace(_raiz) Then
                                                     _remainder = _remainder.Remove(0, _raiz.Length)
                                                 End If
                                                 ' The custom list is checked in addition to the
                                                 ' platform's invalid path characters. Because it
                                                 ' contains '.', ':' and '~', a path such as
                                                 ' "C:\datos\v1.2" fails here on the dot.
                                                 Dim _remainderInvalidos() As Char = Global.Dll_Infraestructura2026.Util.Directorios.UnDirectoryInfoValidacionRule.MatrizSharedReadOnlyCharMios
                                                 Dim moWindowsInvalidos() As Char = System.IO.Path.GetInvalidPathChars()
                                                 ' iterar por todos los caracteres de la ruta (posterior a la unidad del disco)
                                                 For Each _carUnidadDir As Char In _remainder
                                                     ' 1.  recorrer los caracteres no permitidos por windows (creo Asoc con elemento invalido especifico)
                                                     ' recorramlos
                                                     For Each _carInvalid As Char In moWindowsInvalidos
                                                         ' Each occurrence of a forbidden character adds its
                                                         ' own [16] line. A path with two '|' characters
                                                         ' therefore reports the same problem twice, and a
                                                         ' character found in both lists is reported once for
                                                         ' each list.
                                                         If Object.Equals(_carUnidadDir, _carInvalid) Then
                                                             Using swError As New StringWriter()
                                                                 ' The code is written with AscW and X4 as four
                                                                 ' uppercase hex digits. For example, '|' appears as
                                                                 ' 007C.
                                                                 swError.WriteLine("[16] [La Ruta] Problema: [{0}] Carácter [({1:c})-- ({2:X4}) ] es un carácter no valido del sistema", paramTextoInfo, _carInvalid, AscW(_carInvalid))
                                                                 swError.Flush()
                                                                 _result = False
                                                                 _problemas.Add(swError.ToString)
                                                             End Using
                                                         End If
                                                     Next
                                                     ' 2.  recorrer los caracteres no permitidos por mi (devuelvo una collecion de las incumplidades)
                                                     For Each _carInvalid As Char In _remainderInvalidos
                                                         If Object.Equals(_carUnidadDir, _carInvalid) Then
                                                             Using swError As New StringWriter()
                                                                 ' This format string never uses {0}, so the label
                                                                 ' passed as paramTextoInfo does not appear in
                                                                 ' messages from the custom list.
                                                                 swError.WriteLine("[16] [La Ruta] Problema: Carácter [({1:c})-- ({2:X4}) ] es un caracter no valido declarado por mi", paramTextoInfo, _carInvalid, AscW(_carInvalid))
                                                                 swError.Flush()
                                                                 _result = False
                                                                 _problemas.Add(swError.ToString)
                                                             End Using
                                                         End If
                                                     Next
                                                 Next

                                             Catch ex As Exception
                                                 ' This catch records the problem but leaves _result
                                                 ' True, so the extension check below still runs. The
                                                 ' whole result still fails, because _problemas is
                                                 ' not empty.
                                                 _problemas.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))
                                             End Try
                                         End If

                                         ' tercer chequeo que la Ruta NO es una Archivo, directamente
                                         If _result Then
                                             Try
                                                 ' Any non-blank extension on the last path segment
                                                 ' is taken to mean the path names a file rather than
                                                 ' a directory, and it is rejected with [17].
                                                 Dim _extension = System.IO.Path.GetExtension(paramDirectorio.FullName)
                                                 If String.IsNullOrWhiteSpace(_extension) Then
                                                 Else
                                                     _result = False
                                                     _problemas.Add(String.Format("[17] [La Ruta]  [{0}] Problema: Es un nombre (completo) de fichero. No una ruta", paramTextoInfo))
                                                 End If
                                             Catch ex As ArgumentException
                                                 ' Esta excepcion curiosamente se dispara porque la ruta original 
                                                 ' contiene caracteres no permitidos.
                                                 ' Mas curioso resulta que el texto (explicativo) es [Nombre de archivo contiene caracteres no válidos]
                                                 _result = False
                                                 ' An ArgumentException from GetExtension gets its
                                                 ' own [18] text pointing at invalid characters. Any
                                                 ' other exception falls through to the general [18]
                                                 ' handler below.
                                                 _problemas.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] El error se dispara por [GetExtension] si el directorio tiene caracteres no permitidos [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))

                                             Catch ex As Exception
                                                 _result = False
                                                 _problemas.Add(String.Format("[18] [La Ruta] [{0}] Problema: [{1}] Error no previsto [{2}]", paramTextoInfo, paramDirectorio.FullName, ex.Message))
                                             End Try
                                         End If

                                         ' Validity depends only on whether any problem was
                                         ' recorded. With none, the stored result passes and its
                                         ' message includes the full path.
                                         If _problemas.Count = 0 Then
                                             Me.ResultadoValidacion = New ValidationResult2026(True, String.Format("Validacion OK [{0}]", paramDirectorio.FullName))
                                         End If

                                         If _problemas.Count > 0 Then
                                             ' All problems are written one per line, with a blank
                                             ' line before and after them, into a single failure
                                             ' message. This makes the stored result fail whenever
                                             ' at least one problem exists.
                                             Using sw As New StringWriter(CultureInfo.CurrentCulture)
                                                 sw.WriteLine("")
                                                 For Each _elem In _problemas
                                                     sw.WriteLine(_elem)
                                                 Next
                                                 sw.WriteLine("")
                                                 sw.Flush()
                                                 Me.ResultadoValidacion = New ValidationResult2026(False, sw.ToString)
                                             End Using
                                         End If
                                     End Sub)
            ' Start followed by Wait makes the method synchronous. If an exception escaped the
            ' task body, Wait would raise it here wrapped in an AggregateException.
            t.Start()
            t.Wait()
            ' The value returned is whatever the task body stored. Both branches above cover every
            ' possible count of problems, so it always comes from this run when FullName is not
            ' null.
            Return Me.ResultadoValidacion
        End Function

        ''' <summary>
        ''' Set to True by Dispose and exposed through IsDisposed. No method in this class checks it
        ''' before validating.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Only a call with True does any work, and only the first such call does. It clears the
        ''' stored result, so IsValid returns False until a later validation stores a new one.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If campoDisposedValue = False Then
                If paramQuienMeLLama Then
                    ' The flag is set before the result is cleared, so a repeated Dispose call
                    ' skips this block entirely.
                    campoDisposedValue = True 'ENSURE IsDisposed is True 
                    If (Me.ResultadoValidacion IsNot Nothing) Then
                        Me.ResultadoValidacion = Nothing
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the usual dispose pattern. Because the class has no finalizer, SuppressFinalize
        ''' matters only for any subclass that adds one.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#Region "Mis Constantes"
        ''' <summary>
        ''' Characters rejected by this class's own rule in the part of the path after the root,
        ''' checked in addition to Path.GetInvalidPathChars. Adding a character here makes every
        ''' path whose remainder contains it fail with [16].
        ''' </summary>
        Private Shared ReadOnly MatrizSharedReadOnlyCharMios As Char() = {
            ">"c,
            "<"c,
            ":"c,
            "'"c,
            """"c,
            "?"c,
            "*"c,
            "."c,
            "~"c,
            "#"c, ' El Almoadilla "#", es un carácter especial que no se admite en WPF
            "%"c, ' El porcentaje "%", es un carácter especial que no se admite en WPF
            "&"c,
            "¿"c,
            "¡"c,
            "!"c,
            "|"c
            }
#End Region

    End Class

End Namespace
