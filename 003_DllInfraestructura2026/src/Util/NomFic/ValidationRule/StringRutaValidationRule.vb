Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Util.NomFic.ValidationRule

''' <summary>
''' Validación de la ruta de un nombre de fichero
''' </summary>
Public Class StringRutaValidationRule
    Implements IDisposable

#Region "Construcción y destrucción"

    ''' <summary>
    ''' Construcción.
    ''' </summary>
    Public Sub New()
        ' The class keeps no state between calls, so one instance can validate any number of
        ' paths.
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' Validación real.
    ''' </summary>
    ''' <param name="paramValue">valor (ruta en este caso) a comprobar</param>
    ''' <param name="paramCultureInfo">cultura con la que se busca validar</param>
    ''' <returns>ValidationResult</returns>
    Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026

        ' The checks run in this order: Nothing, conversion, empty, whitespace only, reserved
        ' names, allowed character set, then characters Path rejects. The first failure is
        ' returned. Reserved names come first so that "CON", which also passes the character set,
        ' is reported as reserved.
        Dim loValidationResult As ValidationResult2026 = ValidationResult2026.ValidResult

        'Test de entrada
        If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

        'Convierto el texto libre en un tipo string
        Dim loRuta As String
        ' This is checked before CStr because CStr(Nothing) gives an empty string, which would
        ' otherwise get the empty-text message.
        If paramValue Is Nothing Then
            Dim lcadDatosValidos As String
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String] con la ruta de un fichero")
                loStringWriter.WriteLine("y en realidad contiene un valor [Nothing] ")
                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()
                lcadDatosValidos = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
            Return loValidationResult
        End If

        ' An object with no string conversion throws here, and that becomes a failed result
        ' carrying the exception message.
        Try
            loRuta = CStr(paramValue)
        Catch ex As Exception
            Dim lcad As String
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine("Problemas de conversión")
                loStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [string]")
                loStringWriter.WriteLine("Problema: {0}", ex.Message)
                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()
                lcad = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcad)
            Return loValidationResult
        End Try

        ' Empty text is checked before trimming so that "" and "   " get different messages.
        If loRuta.Length = 0 Then
            Dim lcadDatosValidos As String
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine(" La cadena que contiene la RUTA, esta vacía.")
                loStringWriter.WriteLine(" No se admiten cadenas vacías")
                loStringWriter.WriteLine(" /Eof")
                loStringWriter.Flush()
                lcadDatosValidos = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
            Return loValidationResult
        End If

        ' hay casos que si cadena solo tiene espacios en blanco al validarla con [Path] no detecta
        ' nada, y pasa la validación... por eso debemos eliminar antes
        loRuta = loRuta.Trim()

        ' Every later check sees the trimmed text. For example, "  CON" is caught as reserved, and
        ' leading spaces never reach the regex.
        If loRuta.Length = 0 Then
            Dim lcadDatosValidos As String
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine(" La cadena que contiene la RUTA, son espacios en blanco.")
                loStringWriter.WriteLine(" No se admiten  espacios en blanco")
                loStringWriter.WriteLine(" /Eof")
                loStringWriter.Flush()
                lcadDatosValidos = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
            Return loValidationResult
        End If

        ' Con expresiones regulares, nombres reservados
        loValidationResult = ValidarRutaDeJalvavel(loRuta)
        ' This rejects any path with a folder or file part that is a device name, with or without an extension.
        If Not loValidationResult.IsValid Then Return loValidationResult

        ' Con expresiones regulares y revisada por mi
        loValidationResult = ValidarRutaConExpresionesRegulares(loRuta)
        ' Only paths free of reserved names reach the character set check.
        If Not loValidationResult.IsValid Then Return loValidationResult

        ' usando el metodo y clase Path de microsoft
        loValidationResult = ValidarRutaConCaracteresNoValidosMicrosoft(loRuta)

        ' The result of the last check is returned as it is, whether valid or not.
        Return loValidationResult

    End Function

    ''' <summary>
    ''' Validación de la ruta de un nombre de fichero con expresiones regulares
    ''' </summary>
    ''' <param name="paramRutaFichero">Cadena de texto a analizar</param>
    ''' <returns>Resultado de la validación</returns>
    Private Shared Function ValidarRutaConExpresionesRegulares(paramRutaFichero As String) As ValidationResult2026

        ' The whitespace guard below also covers blank text, not only Nothing. Validate has
        ' already rejected both before calling.
        Dim loValidationResult As ValidationResult2026 = New ValidationResult2026(True, Nothing)

        If String.IsNullOrWhiteSpace(paramRutaFichero) Then
            ' Validacion previa fallida
            loValidationResult = New ValidationResult2026(False, "Ruta de fichero con valor NULL")
            Return loValidationResult
        End If

        ' caracteres permitidos alfanumericos[\w], espacio, :, _, -, +, =, ,, ;, \, /, ., &, (, )

        Dim lcadExpresionBase As String = "^([\w _:\-\+\=\,\;\\/.\&\(\)])*$"
        ' The set allows : \ / and the dot, so "C:\datos\informe.txt" passes. It does not allow [
        ' ] # % ! ¿ ¡, which the name rule accepts, so "C:\a[1]" fails here. As in .NET generally,
        ' \w accepts accented letters.
        Dim lbesValida As Boolean = True
        Dim leRegex As Regex = Nothing
        Try
            'Inicializo la expresión regular y la ignorecase por si acaso
            leRegex = New Regex(lcadExpresionBase, RegexOptions.IgnoreCase)

            ' Any exception from building or running the regex is rethrown as is.
            If Not leRegex.IsMatch(paramRutaFichero) Then lbesValida = False

        Catch ex As Exception
            'Seguro que hay un error... intento localizarlo
            Throw

        Finally
            'Libero la memoria de la regex
            If leRegex IsNot Nothing Then leRegex = Nothing

        End Try

        ' This message lists the allowed characters as separate text from the pattern, so a change
        ' to the pattern needs a matching change here.
        If Not lbesValida Then

            Using loStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine("[{0}]", paramRutaFichero)
                loStringWriter.WriteLine(" (Expresiones regulares) La ruta (o directorio) de un nombre de fichero NO ES VÁLIDA")
                loStringWriter.WriteLine(" Únicamente se permiten:")

                'permitido -> /w -> alfanuméricos
                loStringWriter.WriteLine(" {\w} permite cualquier carácter alfanumérico, ")

                ' permitido -> [TAB] -> espacios
                ' permitido -> _ -> Underscore
                ' permitido -> : -> Colon
                loStringWriter.WriteLine(" { } el espacio, {_} el carácter subrayado,  {:} los dos puntos")

                ' permitido ->  - -> Dash
                ' permitido ->  + -> plus sing
                ' permitido ->  = -> equal sign
                loStringWriter.WriteLine(" {-} el signo menos ,{+} el signo mas,  {=} el signo igual")

                '#5 permitido ->  \ -> backslash -> Ha separator
                '#5 permitido ->  / -> backslash -> Ha separator opcional
                loStringWriter.WriteLine(" {\} el separador,  {/} el separador")

                ' permitido ->  . -> period
                ' permitido ->  & -> AMP
                loStringWriter.WriteLine(" {.} El punto, {&} el carácter (&),")

                ' permitido ->  , -> comma
                ' permitido ->  ; -> semicolon
                loStringWriter.WriteLine(" {;} El punto y coma, {,} la coma,")

                ' permitido ->  ( -> bracket Left
                ' permitido ->  ) -> bracket Rigth 
                loStringWriter.WriteLine(" {(}, paréntesis apertura, {)}, paréntesis cierre")

                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()
                loValidationResult = New ValidationResult2026(False, loStringWriter.ToString())
            End Using

            Return loValidationResult
        End If

        Return loValidationResult

    End Function

    ''' <summary>
    ''' Validación de la ruta de un nombre de fichero con caracteres no validos por Microsoft
    ''' </summary>
    ''' <param name="paramRutaFichero">Cadena de texto a analizar</param>
    ''' <returns>Resultado de la validación</returns>
    Private Shared Function ValidarRutaConCaracteresNoValidosMicrosoft(paramRutaFichero As String) As ValidationResult2026

        ' The result stays valid, with no message, when none of the characters Path rejects occur
        ' in the path.
        Dim loValidationResult As ValidationResult2026 = New ValidationResult2026(True, Nothing)

        'PreTEST
        If String.IsNullOrWhiteSpace(paramRutaFichero) Then
            ' Validacion previa fallida
            loValidationResult = New ValidationResult2026(False, "Ruta de fichero con valor NULL")
            Return loValidationResult
        End If

        ' usando el metodo y clase Path de microsoft
        Dim lbesValida As Boolean = True

        ' obtengo todos los caracteres no validos para Windows
        For Each lcar As Char In Path.GetInvalidPathChars()

            ' comporbar si el caracter es alguno de los no validos, si es asi , no es valido
            For Each lcur As Char In paramRutaFichero
                If lcur = lcar Then
                    lbesValida = False
                    Exit For
                End If
            Next

            ' The loops stop at the first rejected character found.
            If Not lbesValida Then Exit For
        Next

        If Not lbesValida Then

            Using loStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                ' obtengo un String con los caracteres NO VALIDOS para agregar al resultado
                Dim ltextoLista As String = String.Empty
                ' Every rejected character is listed, not only those found in the path. NUL is
                ' left out because it cannot be shown in text.
                For Each lcur As Char In Path.GetInvalidPathChars()
                    If lcur <> Chr(0) Then
                        ltextoLista &= lcur.ToString()
                    End If
                Next

                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine(" (CaracteresMicrosoft) Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine("La ruta del fichero [{0}] contiene alguno(s)", paramRutaFichero)
                loStringWriter.Write("de los caracteres siguientes NO PERMITIDOS: {0}", ltextoLista)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()
                loValidationResult = New ValidationResult2026(False, loStringWriter.ToString())
            End Using

        End If

        Return loValidationResult

    End Function

    ''' <summary>
    ''' Validación de la ruta de un nombre de fichero frente a los nombres reservados
    ''' </summary>
    ''' <param name="paramRutaFichero">Cadena de texto a analizar</param>
    ''' <returns>Resultado de la validación</returns>
    Private Shared Function ValidarRutaDeJalvavel(paramRutaFichero As String) As ValidationResult2026
        ' The result stays valid unless a part of the path is one of the names in the pattern.
        Dim loValidationResult As ValidationResult2026 = New ValidationResult2026(True, Nothing)

        ' no puede contener ni empezar con estos nombres
        ' (asumiendo IgnoreCase)
        '  "CON" or
        '      "PRN" or
        '      "AUX" or
        '      "NUL" or
        '      "COM1" or
        '      "COM2" or
        '      "COM3" or
        '      "COM4" or
        '      "COM5" or
        '      "COM6" or
        '      "COM7" or
        '      "COM8" or
        '      "COM9" or
        '      "LPT1" or
        '      "LPT2" or
        '      "LPT3" or
        '      "LPT4" or
        '      "LPT5" or
        '      "LPT6" or
        '      "LPT7" or
        '      "LPT8" or
        '      "LPT9" or
        '      "CLOCK$")

        Dim lcadExpresionBase As String = "(^|[\\/:])(CON|PRN|AUX|NUL|COM[1-9]|LPT[1-9]|CLOCK\$)(\.[^\\/]*)?([\\/]|$)"
        ' The pattern matches a whole part of the path, between separators. "CON", "com3" and
        ' "LPT1.txt" match, and so does a name after a folder, as in "C:\CON", but "Contabilidad"
        ' and "auxiliar\x" do not. IgnoreCase makes the lowercase forms match.
        Dim lbesValida As Boolean = True
        Dim leRegex As Regex = Nothing
        Try
            'Inicializo la expresión regular y la ignorecase por si acaso
            leRegex = New Regex(lcadExpresionBase, RegexOptions.IgnoreCase)

            ' Here lbesValida ends True only when the path contains a reserved name. The True
            ' value is what produces the failed result below.
            If Not leRegex.IsMatch(paramRutaFichero) Then lbesValida = False

        Catch ex As Exception
            'Seguro que hay un error... intento localizarlo
            Throw

        Finally
            'Libero la memoria de la regex
            If leRegex IsNot Nothing Then leRegex = Nothing

        End Try

        'TEST
        If lbesValida Then
            ' Validacion previa fallida
            Using loStringWriter As New StringWriter(CultureInfo.CurrentCulture)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine(" Reglas de la RUTA de un nombre de fichero ")
                loStringWriter.WriteLine(" [{0}] ", paramRutaFichero)
                loStringWriter.WriteLine(" La ruta (o directorio) de un nombre de fichero NO ES VÁLIDA")
                loStringWriter.WriteLine(" Contiene y/o empieza con un nombre reservado")
                loStringWriter.WriteLine(" CON|PRN|AUX|NUL|COM[1-9]|LPT[1-9]|CLOCK")
                loStringWriter.WriteLine()
                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()
                loValidationResult = New ValidationResult2026(False, loStringWriter.ToString())
            End Using
        End If

        ' si existe esa cadena inicial en el fichero o ruta.. no es valido
        Return loValidationResult

    End Function

#Region "IDisposable Support"

    ''' <summary>
    ''' This is set once by Dispose and never reset.
    ''' </summary>
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Devuelve si se ha invocado a la destrucción o no
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Destrucción y liberación de memoria de la clase
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Si el origen de la invocación fue el usuario o el propio framework marca el valor con [True], en caso contrario con [False]
    ''' </param>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        ' A second or later call does nothing.
        If Not _disposedValue Then
            _disposedValue = True

            If paramQuienMeLLama Then
                'El liberar recursos se deja en la interrogante de si es necesaria la destrucción de esta clase
                'Cuando una clase que se debería destruir, no se hace y se queda a la espera de ser finalizada,
                'debemos dejar que se destruyan los “globals” o sus atributos ( si los hubiera ) inicializados por la clase
            End If
        End If
    End Sub

    ''' <summary>
    ''' La invocación a la destrucción va por aquí.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
