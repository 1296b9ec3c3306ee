Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Util.NomFic.ValidationRule


    ''' <summary>
    ''' Checks a file extension such as ".pdf". Unlike the full-name rule, it stops at the first
    ''' failed check and returns that single report.
    ''' </summary>
    Public Class StringExtensionValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Nothing, a non-text object, an empty string and a string of only blanks are rejected
        ''' here. An empty extension therefore always fails, which makes a file name without a dot
        ''' fail the full-name check. Later checks see the trimmed text, so " .pdf " is judged as
        ''' ".pdf".
        ''' </summary>
        Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026

            Dim vResultado As ValidationResult2026 = ValidationResult2026.ValidResult


            If paramCultureInfo Is Nothing Then
                paramCultureInfo = CultureInfo.CurrentCulture
            End If


            If (paramValue Is Nothing) Then

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" En teoría... el objeto [paramValue] debe contener un objeto [String] con la extension de un fichero")
                    sw.WriteLine(" y en realidad contiene un valor [Nothing] ")
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            Dim vExtensionDeFichero As String

            Try

                ' CType from Object uses the Visual Basic runtime conversion, so numbers become
                ' their text and only non-convertible objects reach the catch.
                vExtensionDeFichero = CType(paramValue, String)

            Catch ex As Exception

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" Problemas de conversión")
                    sw.WriteLine(" En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [string]")
                    sw.WriteLine(" Problema: {0}", ex.Message)
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()

                End Using

                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End Try

            'El String.Empty en una cadena vacía "" (sin ningún carácter)
            If vExtensionDeFichero.Length = 0 Then

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" La cadena que contiene la extension de fichero , esta vacía.")
                    sw.WriteLine(" No se admiten cadenas vacías")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            'Si la cadena tiene datos, recortar posibles espacios en blanco
            'para que LTRIM() o RTRIM() (en otros lenguajes) funcione y
            'se valide un verdadero texto
            vExtensionDeFichero = vExtensionDeFichero.Trim()

            'Si se quitan los espacios en blanco y se queda la cadena vacía es porque
            'es incorrecta
            If vExtensionDeFichero.Length = 0 Then

                Dim vMensaje As String
                Using sw As New StringWriter(paramCultureInfo)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" La cadena que contiene la extension de fichero, son espacios en blanco.")
                    sw.WriteLine(" No se admiten  espacios en blanco")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using


                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado
            End If


            ' The order decides which single report the user sees: forbidden characters first,
            ' then the pattern, then the dot and quote rules. An exception from the pattern check
            ' is not caught here and reaches the caller.
            vResultado = ValidarExtensionConCaracteresNoValidosMicrosoft(vExtensionDeFichero)

            If vResultado.IsValid = False Then
                Return vResultado
            End If

            vResultado = ValidarExtensionConExpresionesRregulares(vExtensionDeFichero)

            If vResultado.IsValid = False Then
                Return vResultado
            End If

            ' When every check passes, the returned result carries no error text.
            vResultado = ValidarExtensionDeJalvavel(vExtensionDeFichero)

            Return vResultado

        End Function

        ''' <summary>
        ''' Se completan las reglas de AdaptaNombreFichero () (la función de Combina-Doc 2014)
        ''' </summary>
        ''' <param name="paramExtensionFicheroAValidar"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function ValidarExtensionConExpresionesRregulares(paramExtensionFicheroAValidar As String) As ValidationResult2026

            ' Builds and applies the character pattern. An unexpected Regex failure is rethrown
            ' with a report rather than returned as an invalid result.
            Dim vResultado As New ValidationResult2026(True, Nothing)

            'Definir las REGLAS para validar el nombre del fichero de word
            'permitidos en todo windows
            'permitidos en todos los DBMS - sql-Server /mysql /Oracle /MariaDBMS
            Dim vPatternValidNotExt As String = "^([.]*)([\wñÑ \¿!\¡\-+=,;&()#%])*$"

            Dim vSuccess As Boolean = True
            Dim vRegex As Regex = Nothing

            Try

                ' The pattern is two groups that must appear in this order: leading dots, then
                ' any mix of the characters listed in the report below. ".txt" matches with the
                ' dot in the first group and the letters in the second.
                vRegex = New Regex(vPatternValidNotExt, RegexOptions.IgnoreCase)
                If Not vRegex.IsMatch(paramExtensionFicheroAValidar) Then
                    vSuccess = False
                End If

            Catch ex As Exception

                Dim vMensaje As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name,
                                                            MethodBase.GetCurrentMethod().DeclaringType.Name,
                                                            MethodBase.GetCurrentMethod().Name)

                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" Se ha producido un error inesperado")
                    sw.WriteLine("----")
                    sw.WriteLine("Datos del error")
                    sw.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    sw.WriteLine("----")
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    sw.WriteLine("Message: [{0}]", ex.Message)

                    sw.WriteLine("/ Eof")
                    sw.Flush()

                    vMensaje = sw.ToString()
                End Using

                ' The original exception stays as InnerException, and the report becomes the
                ' message of the new exception.
                Throw New Exception(vMensaje, ex)

            Finally

                If vRegex IsNot Nothing Then
                    vRegex = Nothing
                End If

            End Try


            If Not (vSuccess) Then

                Dim vMensaje As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    sw.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                    sw.WriteLine(" Únicamente se permiten:")
                    sw.WriteLine(" {\w} Cualquier carácter alfanumérico, ")
                    sw.WriteLine(" y el punto (.) -solo uno y al principio del texto")
                    sw.WriteLine(" { } el espacio")
                    sw.WriteLine(" {_} el carácter subrayado")
                    sw.WriteLine(" {-} el signo menos")
                    sw.WriteLine(" {+} el signo mas")
                    sw.WriteLine(" {=} el signo igual")
                    sw.WriteLine(" {,} La coma")
                    sw.WriteLine(" {;} El punto y coma")
                    sw.WriteLine(" {&} el carácter (&)")
                    sw.WriteLine(" {(}, paréntesis apertura")
                    sw.WriteLine(" {)}, paréntesis cierre")
                    sw.WriteLine(" {¿}, Apertura de interrogación")
                    sw.WriteLine(" {!}, Cierre de admiración")
                    sw.WriteLine(" {¡}, Apertura de admiración")
                    sw.WriteLine(" {#}, Almohadilla")
                    sw.WriteLine(" {%}, Porcentaje")
                    sw.WriteLine("/Eof")
                    sw.Flush()

                    vMensaje = sw.ToString()
                End Using

                vResultado = New ValidationResult2026(False, vMensaje)

            End If

            Return vResultado

        End Function

        ''' <summary>
        ''' Rejects any character returned by Path.GetInvalidFileNameChars. That set depends on the
        ''' operating system, so the same extension can pass on one platform and fail on another.
        ''' </summary>
        Private Shared Function ValidarExtensionConCaracteresNoValidosMicrosoft(paramExtensionFicheroAValidar As String) As ValidationResult2026

            Dim vResultado As New ValidationResult2026(True, Nothing)

            'Seis formas o maneras de validad un nombre de fichero con caracteres inválidos
            'aceptados por Microsoft
            'Tras analizar diferentes métodos y discusiones, se puede deducir 
            'que la opción más rápida es con un bucle FOR clásico.
            Dim vSuccess As Boolean = True
            ' Stops at the first forbidden character found. The inner Exit For leaves only the
            ' inner loop, so vSuccess is tested to leave the outer one.
            For Each chrInvalid As Char In Path.GetInvalidFileNameChars
                For Each chrParameter As Char In paramExtensionFicheroAValidar
                    If (chrParameter = chrInvalid) Then
                        vSuccess = False
                        Exit For
                    End If
                Next
                If Not (vSuccess) Then
                    Exit For
                End If
            Next


            'Únicamente... para dar un mensaje de error adecuado, y que
            'el usurio final comprenda el error que está cometiendo.
            If Not (vSuccess) Then

                ' The message lists the whole forbidden set, not the character that was actually
                ' found.
                Using sw As New StringWriter
                    Dim vTextoCaracteresInvalidos As String = String.Empty
                    For Each strInvalid As Char In Path.GetInvalidFileNameChars
                        ' NUL is left out so the message text never carries a NUL character.
                        If strInvalid <> ControlChars.NullChar Then
                            vTextoCaracteresInvalidos &= strInvalid.ToString()
                        End If
                    Next

                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine("La [Extension]  del fichero contiene alguno(s)")
                    sw.Write("de los caracteres siguientes NO PERMITIDOS: {0}", vTextoCaracteresInvalidos)
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vResultado = New ValidationResult2026(False, sw.ToString())
                End Using

            End If

            Return vResultado

        End Function

        ''' <summary>
        ''' More than one dot is rejected, and a single dot must be the first character; no dot at
        ''' all passes. For example, ".pdf" and "pdf" pass, while ".tar.gz" and "pd.f" fail. Text
        ''' from Path.GetExtension always starts with its only dot, so when called from the
        ''' full-name rule only the quote check can fail here.
        ''' </summary>
        Private Shared Function ValidarExtensionDeJalvavel(paramExtensionFicheroAValidar As String) As ValidationResult2026
            Dim vResultado As New ValidationResult2026(True, Nothing)

            Dim vNumeroPuntosEncontrados As Int32

            For Each chrParameter As Char In paramExtensionFicheroAValidar
                'Chr(46) Is Punto(.)
                'chr(46)= [Punto]
                If (chrParameter = Chr(46)) Then
                    vNumeroPuntosEncontrados += 1
                End If
            Next

            If (vNumeroPuntosEncontrados > 1) Then
                Dim vMensaje As String

                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine()
                    sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                    sw.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                    sw.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                    sw.WriteLine(" Únicamente se permite un punto (.) -solo uno y al principio del texto.")
                    sw.WriteLine(" /Eof")
                    sw.Flush()
                    vMensaje = sw.ToString()
                End Using

                vResultado = New ValidationResult2026(False, vMensaje)
                Return vResultado

            End If

            If (vNumeroPuntosEncontrados = 1) Then
                'Comprobar que el punto está al principio del todo
                If (paramExtensionFicheroAValidar.StartsWith("."c)) Then
                    'Todo correcto
                Else
                    Dim vMensaje As String
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine()
                        sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                        sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                        sw.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                        sw.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                        sw.WriteLine(" Únicamente se permite un punto (.) -solo uno y al principio del texto.")
                        sw.WriteLine(" /Eof")
                        sw.Flush()
                        vMensaje = sw.ToString()
                    End Using

                    vResultado = New ValidationResult2026(False, vMensaje)
                    Return vResultado
                End If

            End If


            'Saber si hay carácter comilla simple
            For Each chrParameter As Char In paramExtensionFicheroAValidar
                'Chr(39) Is comilla simple (')
                If (chrParameter = Char.Parse("'")) Then
                    'chr(39)= [comilla simple]

                    Dim vMensaje As String
                    ' A single quote anywhere is rejected, as in ".d'x". This check is reached
                    ' only after the dot rules have passed.
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine()
                        sw.WriteLine(MethodBase.GetCurrentMethod().DeclaringType.Name)
                        sw.WriteLine(" Reglas de la EXTENSIÓN de un nombre de fichero ")
                        sw.WriteLine(" --> {0} ", paramExtensionFicheroAValidar)
                        sw.WriteLine(" La extensión de un nombre de fichero NO ES VÁLIDA")
                        sw.WriteLine(" Contiene el carácter prohibido comilla simple (').")
                        sw.WriteLine(" /Eof")
                        sw.Flush()
                        vMensaje = sw.ToString()
                    End Using

                    vResultado = New ValidationResult2026(False, vMensaje)
                    Return vResultado
                End If

            Next

            Return vResultado

        End Function

#Region "Implementar IDisposable"

        ''' <summary>
        ''' Para detectar llamadas redundantes
        ''' </summary>
        ''' <remarks></remarks>
        Private _disposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _disposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag is set on the first call whatever the argument, so repeated Dispose calls
            ' do nothing.
            If (_disposedValue = False) Then

                _disposedValue = True

                If (paramQuienMeLLama) Then
                    'Llamada desde Me.Dispose
                Else
                    'Llamada desde el Finalize() + GC
                    '
                    'Si llega a ser llamada por el recolector de basura en su proceso de
                    'destrucción del objeto. 
                    'Be aquí llamar a un método que CIERRE O LIBERE RECURSOS NO ADMINISTRADOS 
                    'Y destruir cualquier referencia a este objeto

                    'NO LLAMAR EL BLOQUE de liberar recursos administrados
                    'esto debido a que el recolector 
                    '   1-no tiene tiempo de estar llamando a objetos de este objeto
                    '   2-algún objeto que es importante para calcular la liberación de recursos
                    '       podría haber sido destruido con anterioridad por el GC

                End If


            End If
            ' Liberados recursos propios del objeto que está siendo destruido

        End Sub

        ' Código agregado por Visual Basic para implementar correctamente el modelo descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Ponga el código de limpieza en Dispose(que disposing As Boolean). 
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region


    End Class


End Namespace
