Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Util.NomFic.ValidationRule

''' <summary>
''' Validación del NOMBRE ( solo el nombre , sin ruta y sin extension ) de un nombre de fichero
''' </summary>
Public Class StringNombreSinExtensionValidationRule
    Implements IDisposable

#Region "Construcción y destrucción"

    ''' <summary>
    ''' Construcción.
    ''' </summary>
    Public Sub New()
        ' The class keeps no state between calls, so one instance can validate any number of
        ' names. This includes calls made after Dispose, because Dispose only sets a flag that
        ' Validate never reads.
        MyBase.New
    End Sub

#End Region

    ''' <summary>
    ''' Validación real.
    ''' </summary>
    ''' <param name="paramValue">valor (nombre en este caso) a comprobar</param>
    ''' <param name="paramCultureInfo">cultura con la que se busca validar</param>
    ''' <returns>ValidationResult</returns>
    Public Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult2026

        ' The checks run in this order: Nothing, conversion to text, characters the operating
        ' system forbids, then the allowed character set. The first failure is returned with a
        ' multi-line message that starts with the class name. The result is valid only when every
        ' check passes.
        Dim loValidationResult As ValidationResult2026 = ValidationResult2026.ValidResult

        'Test de entrada
        If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture

        'Convierto el texto libre en un tipo string
        Dim loNombreSinExtension As String
        ' This is checked before CStr because CStr(Nothing) gives an empty string. Checking first
        ' keeps a separate message for a missing value, distinct from empty text.
        If paramValue Is Nothing Then
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine("Reglas del NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String] con un nombre sin extension de un fichero")
                loStringWriter.WriteLine("y en realidad contiene un valor [Nothing] ")
                loStringWriter.Flush()
                Dim lcadDatosValidos As String = loStringWriter.ToString()
                loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
                Return loValidationResult
            End Using
        End If

        ' CStr turns numbers and other convertible values into text. An object with no string
        ' conversion throws InvalidCastException here, and that becomes a failed result carrying
        ' the exception message instead of escaping to the caller.
        Try
            loNombreSinExtension = CStr(paramValue)
        Catch ex As Exception
            Using loStringWriter As New StringWriter(paramCultureInfo)
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine("Reglas del NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine("Problemas de conversión")
                loStringWriter.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [string]")
                loStringWriter.WriteLine("Problema: {0}", ex.Message)
                loStringWriter.Flush()
                Dim lcad As String = loStringWriter.ToString()
                loValidationResult = New ValidationResult2026(False, lcad)
                Return loValidationResult
            End Using
        End Try

        'Con la clase Path
        'Microsoft presenta una clase [Path] para realizar diversas tareas sobre ficheros
        'Con el método [Microsoft.Path.GetInvalidFileNameChars()] obtenemos todos los carajeres que Windows considera inválidos en un nombre de fichero
        'Además de estos caracteres, seguro hay otros... pero partimos de esta infraestructura
        loValidationResult = ValidarNombreSinExtensionConCaracteresNoValidosMicrosoft(loNombreSinExtension)
        ' This runs before the regex, so a character such as '?' or '*', which fails both checks,
        ' is reported with the list of characters the operating system forbids.
        ' Path.GetInvalidFileNameChars depends on the platform: on Windows it holds control
        ' characters and \ / : * ? " < > |, while on Unix it holds only NUL and '/'.
        If Not loValidationResult.IsValid Then Return loValidationResult

        'Con expresiones regulares
        loValidationResult = ValidarNombreSinExtensionConExpresionesRegulares(loNombreSinExtension)
        ' Blank text never reaches this point, because the previous check already rejected it.
        If Not loValidationResult.IsValid Then Return loValidationResult

        Return loValidationResult

    End Function

    ''' <summary>
    ''' Validación del NOMBRE (solo el nombre sin ruta y sin extension) con expresiones regulares
    ''' </summary>
    ''' <param name="paramNombreSinExtension">Cadena de texto a analizar</param>
    ''' <returns>Resultado de la validación</returns>
    Private Shared Function ValidarNombreSinExtensionConExpresionesRegulares(paramNombreSinExtension As String) As ValidationResult2026

        ' The whole name is compared against an allowed set and nothing is trimmed. Leading and
        ' trailing spaces therefore pass, since the space is in the set.
        Dim loValidationResult As New ValidationResult2026(True, Nothing)

        ' The pattern ends in * and so matches an empty string. This guard is what rejects empty
        ' and whitespace-only names.
        If String.IsNullOrWhiteSpace(paramNombreSinExtension) Then
            Dim lcadDatosValidos As String
            Using loStringWriter As New StringWriter()
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine("Reglas del NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine("La cadena que contiene (solo) el nombre de fichero , esta vacía.")
                loStringWriter.WriteLine("No se admiten cadenas vacías")
                loStringWriter.Flush()
                lcadDatosValidos = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
            Return loValidationResult
        End If

        ' caracteres alfanumericos [\w], espacio y _ - + = , ; & [ ] ( ) ¿ ! ¡ # %

        Dim lcadExpresionBase As String = "^([\w _\-\+\=\,\;\&\[\]\(\)\¿\¡\!\#\%])*$"
        ' In .NET, \w covers Unicode letters, digits and underscore, so names with á or ñ pass.
        ' The dot is not in the set, so "informe.v2" is rejected because a name here carries no
        ' extension. The ^ and $ anchors make every character count, e.g. "a<b" fails on '<'.
        Dim lbesValida As Boolean = True
        Dim leRegex As Regex = Nothing
        Try
            'Inicializo la expresión regular y la ignorecase por si acaso
            leRegex = New Regex(lcadExpresionBase, RegexOptions.IgnoreCase)

            ' Any exception from building or running the regex is rethrown as is.
            If Not leRegex.IsMatch(paramNombreSinExtension) Then lbesValida = False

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
                loStringWriter.WriteLine("Reglas del NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine(" Nombre analizado [{0}]", paramNombreSinExtension)
                loStringWriter.WriteLine(" El nombre de fichero (solo el nombre) NO ES VÁLIDO ")
                loStringWriter.WriteLine(" Únicamente se permiten:")

                'permitido -> /w -> alfanuméricos
                loStringWriter.WriteLine(" {\w} Cualquier carácter alfanumérico, ")

                ' permitido -> [TAB] -> espacios
                loStringWriter.WriteLine(" { } el espacio")

                ' permitido -> _ -> Underscore
                loStringWriter.WriteLine(" {_} el carácter subrayado")

                ' permitido ->  - -> Dash
                loStringWriter.WriteLine(" {-} el signo menos")

                ' permitido ->  + -> plus sign
                loStringWriter.WriteLine(" {+} el signo mas")

                ' permitido ->  = -> equal sign
                loStringWriter.WriteLine(" {=} el signo igual")

                ' permitido ->  , -> comma
                loStringWriter.WriteLine(" {,} La coma")

                ' permitido ->  ; -> semicolon
                loStringWriter.WriteLine(" {;} El punto y coma")

                ' permitido ->  & -> AMP
                loStringWriter.WriteLine(" {&} el carácter (&)")

                ' permitido ->  [ -> bracket Left
                loStringWriter.WriteLine(" {[} el corchete de apertura  ")

                ' permitido ->  ] -> bracket Rigth 
                loStringWriter.WriteLine(" {]} el corchete de cierre")

                ' permitido ->  ( -> bracket Left
                loStringWriter.WriteLine(" {(}, paréntesis apertura")

                ' permitido ->   ) -> bracket Rigth 
                loStringWriter.WriteLine(" {)}, paréntesis cierre")

                ' permitido ->  ¿ -> Question mark Left
                loStringWriter.WriteLine(" {¿}, Apertura de interrogación")

                ' permitido ->  ! -> exclamation mark Rigth
                loStringWriter.WriteLine(" {!}, Cierre de admiración")

                ' permitido ->  ¡ -> exclamation mark left
                loStringWriter.WriteLine(" {¡}, Apertura de admiración")

                ' permitido ->  # -> number sign
                loStringWriter.WriteLine(" {#}, Almohadilla")

                ' permitido ->  % -> Percent 
                loStringWriter.WriteLine(" {%}, Porcentaje")

                ' permitido ->  ' -> Apostrofe
                loStringWriter.WriteLine(" {'}, Comilla simple")

                loStringWriter.WriteLine("/Eof")
                loStringWriter.Flush()

                loValidationResult = New ValidationResult2026(False, loStringWriter.ToString())
            End Using

        End If

        Return loValidationResult

    End Function

    ''' <summary>
    ''' Validación del NOMBRE (sin ruta y sin extension) con caracterres no validos por Microsoft
    ''' </summary>
    ''' <param name="paramNombreSinExtension">Cadena de texto a analizar</param>
    ''' <returns>Resultado de la validación</returns>
    Private Shared Function ValidarNombreSinExtensionConCaracteresNoValidosMicrosoft(paramNombreSinExtension As String) As ValidationResult2026

        ' The result stays valid, with no message, when none of the forbidden characters occur in
        ' the name.
        Dim loValidationResult As New ValidationResult2026(True, Nothing)

        If String.IsNullOrWhiteSpace(paramNombreSinExtension) Then
            Dim lcadDatosValidos As String
            Using loStringWriter As New StringWriter()
                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine("Reglas del NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine("La cadena que contiene (solo) el nombre de fichero , esta vacía.")
                loStringWriter.WriteLine("No se admiten cadenas vacías")
                loStringWriter.Flush()
                lcadDatosValidos = loStringWriter.ToString()
            End Using
            loValidationResult = New ValidationResult2026(False, lcadDatosValidos)
            Return loValidationResult
        End If

        ' usando el metodo y clase Path de microsoft
        Dim lbesValida As Boolean = True

        ' obtengo todos los caracteres no validos para Windows
        For Each lcar As Char In Path.GetInvalidFileNameChars()

            ' The loops stop at the first forbidden character found. The cost is the number of
            ' forbidden characters times the name length.
            For Each lcur As Char In paramNombreSinExtension
                If lcur = lcar Then
                    lbesValida = False
                    Exit For
                End If
            Next

            If Not lbesValida Then Exit For
        Next

        If Not lbesValida Then
            Using loStringWriter As New StringWriter()
                ' obtengo un String con los caracteres NO VALIDOS para agregar al resultado
                Dim ltextoLista As String = String.Empty

                loStringWriter.WriteLine()
                loStringWriter.WriteLine(MethodInfo.GetCurrentMethod().DeclaringType.Name)
                loStringWriter.WriteLine("Reglas sobre el NOMBRE ( solo el nombre sin ruta y sin extension) de un nombre de fichero ")
                loStringWriter.WriteLine("El nombre del fichero [{0}] contiene", paramNombreSinExtension)

                ' The message lists every forbidden character, not only the ones present in the
                ' name. NUL is left out because it cannot be shown in text.
                For Each lcur As Char In Path.GetInvalidFileNameChars()
                    If lcur <> Chr(0) Then
                        ltextoLista &= lcur.ToString()
                    End If
                Next

                loStringWriter.Write(" - el carácter NO PERMITIDO: {0}", ltextoLista)

                loStringWriter.WriteLine()
                loStringWriter.Flush()
                loValidationResult = New ValidationResult2026(False, loStringWriter.ToString())
            End Using
        End If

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
