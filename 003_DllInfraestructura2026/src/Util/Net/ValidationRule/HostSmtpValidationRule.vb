Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports System.Windows
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Util.Net.ValidationRule

    ''' <summary>
    ''' Validador de Host Smtp | Imap | Pop3
    ''' </summary>
    ''' <remarks></remarks>
    Public Class HostSmtpValidationRule
        Implements IDisposable

#Region "CONSTANTES"

        ' Tamaño máximo recomendado
        ' FUENTE: https://www.campaignmonitor.com/resources/guides/email-address/
        Private Const CARATERES_MINIMOS As Integer = 8
        Private Const CARATERES_MAXIMOS As Integer = 250

#End Region 'CONSTANTES

#Region "PROPIEDADES"

        ''' <summary>
        ''' These are the same inclusive 8..250 bounds as the e-mail rule. Validate refuses a
        ''' minimum below 8 or a maximum above 250, so custom limits can only narrow the range.
        ''' "pop3.es" has 7 characters and fails on length before the pattern, even though the
        ''' pattern alone would accept it.
        ''' </summary>
        Public Property CarateresMinimosPermitidos As Integer

        Public Property CarateresMaximosPermitidos As Integer

#End Region 'PROPIEDADES

#Region "CONSTRUCTORES"

        Public Sub New()
            MyBase.New()
            Me.Reset()
        End Sub

        ''' <summary>
        ''' Me.New() runs Reset first, so these arguments overwrite the defaults. The range is only
        ''' checked in Validate.
        ''' </summary>
        Public Sub New(ByVal carateresMinimosPermitidos As Integer,
                       ByVal carateresMaximosPermitidos As Integer)
            Me.New()
            Me.CarateresMinimosPermitidos = carateresMinimosPermitidos
            Me.CarateresMaximosPermitidos = carateresMaximosPermitidos
        End Sub

#End Region 'CONSTRUCTORES

#Region "METODOS"

        ''' <summary>
        ''' Restores 8..250. Dispose leaves the limits untouched in this class.
        ''' </summary>
        Public Sub Reset()
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
        End Sub

        ''' <summary>
        ''' Checks run in order and the first failure returns: null value, conversion, inverted
        ''' limits, empty or blank text, limits outside 8..250, length, then the pattern. Success
        ''' returns True with no message. Conversion or pattern exceptions become failed results.
        ''' </summary>
        Public Function Validate(ByVal value As Object,
                                 ByVal cultureInfo As System.Globalization.CultureInfo) As ValidationResult2026
            ' cultureInfo only formats the null and conversion messages. Later messages use
            ' CurrentCulture.
            If cultureInfo Is Nothing Then
                cultureInfo = System.Globalization.CultureInfo.CurrentCulture
            End If
            ' Comprobamos que el tipo de datos que hay en la propiedad
            ' Text del control es un String
            Dim text As String
            ' Nothing fails here, before Convert.ToString can turn it into an empty string.
            If value Is Nothing Then
                Using sw As New StringWriter(cultureInfo)
                    sw.WriteLine("En teoría... el objeto [value] debe contener un objeto [String]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using
            Else
                ' Puede que la conversión nos genere una excepción
                Try
                    ' pueder que nos de un Error por conversión
                    text = Convert.ToString(value)
                Catch ex As Exception
                    Using sw As New StringWriter(cultureInfo)
                        sw.WriteLine("Problemas de conversión")
                        sw.WriteLine("En teoría... el objeto [value] debe contener (en realidad) un objeto [String]")
                        sw.WriteLine("Problema: {0}", ex.Message)
                        sw.Flush()
                        Return New ValidationResult2026(False, sw.ToString())
                    End Using
                End Try
            End If

            ' This is checked before the text, so an inverted pair reports it even for empty
            ' input.
            If Me.CarateresMinimosPermitidos > Me.CarateresMaximosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("Problema con los tamaños. No son coherentes")
                    sw.WriteLine("Tamaño mínimo [{0}] caracteres ",
                                 Me.CarateresMinimosPermitidos)
                    sw.WriteLine("Tamaño máximo [{0}] caracteres ",
                                 Me.CarateresMaximosPermitidos)
                    sw.WriteLine("Posiblemente están al revés")
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using
            End If

            If text Is Nothing Then
                Return New ValidationResult2026(False, "El Host SMTP a validar no puede ser una cadena nula (Nothing)")

            ElseIf text.Length = 0 Then
                Return New ValidationResult2026(False, "El Host SMTP a validar no puede ser una cadena vacía (Empty)")

            ElseIf text.Trim.Length = 0 Then
                Return New ValidationResult2026(False, "El Host SMTP a validar no puede ser una cadena de espacios")

            ElseIf Me.CarateresMinimosPermitidos < CARATERES_MINIMOS Then
                ' A minimum under 8 stops every non-blank input here, even a host that matches the
                ' pattern.
                Return New ValidationResult2026(False, "Los caracteres mínimos que tiene que tener El Host SMTP no pueden ser menores que [" & CARATERES_MINIMOS & "]")

            ElseIf Me.CarateresMaximosPermitidos > CARATERES_MAXIMOS Then
                Return New ValidationResult2026(False, "Los caracteres máximos que tiene que tener El Host SMTP no pueden ser mayores de [" & CARATERES_MAXIMOS & "]")

            ElseIf text.Length < Me.CarateresMinimosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con El Host SMTP  a validar [{0}] ", text)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", text.Length)
                    sw.WriteLine("que es inferior al mínimo permitido de [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using

            ElseIf text.Length > Me.CarateresMaximosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con El Host SMTP  a validar [{0}] ", text)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", text.Length)
                    sw.WriteLine("que es superior al máximo permitido de [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using

            Else
                ' TENGO que validar la cadena de caracteres
                Dim expreg As Regex

                ' The host must start with smtp, pop3 or imap in any case. Then come zero or more
                ' ".label" segments of at least three word characters, a dot, and a final label of
                ' at least 2 word characters. Last is an optional ":" plus two to five digits, ":"
                ' and one digit. "smtp.correo.es:587:1" matches as smtp, ".correo", ".", "es",
                ' ":587:1". "smtp.mi.es" fails because middle labels need three characters, hyphens
                ' are never accepted, and "mail.correo.es" fails the prefix. Any exception while
                ' building or matching is caught below.
                Try
                    ' IMPORTANTE 
                    ' La generación de  expresiones regulares en tiempo de ejecución 
                    ' es bastante lento. HAY que analizar si compensa el compilar
                    ' las expresiones regulares como solución óptima

                    ' http://msdn.microsoft.com/en-us/library/ms974570.aspx
                    ' Para dar diseño a una expression regular
                    ' http://expreg.com/
                    ' https://www.regextester.com/
                    Dim expresionRegular As String = "\A(smtp|pop3|imap)(\.\w{3,})*(\.)(\w{2,})(:[0-9]{2,5}:[0-9]{1})?\Z"

                    If String.IsNullOrEmpty(expresionRegular) Then
                        Return New ValidationResult2026(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")
                    End If

                    ' Generamos la expresión regular
                    expreg = New Regex(expresionRegular, RegexOptions.IgnoreCase)

                    ' Miramos si se corresponde con la expresión
                    Dim unResultado As Boolean = expreg.IsMatch(text)
                    If unResultado Then
                        Return New ValidationResult2026(True, Nothing)
                    End If

                    ' Registramos el caso para abordarlo correctamente
                    Using registroExplicaciones As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        registroExplicaciones.WriteLine("La cadena con un Host SMTP a validar")
                        registroExplicaciones.WriteLine("[{0}] ", text)
                        registroExplicaciones.WriteLine("no cumple con la expresión regular de validación ")
                        registroExplicaciones.WriteLine("y está expuesto a posibles ataques ")
                        registroExplicaciones.WriteLine("por inyección de HTML y/o SQL")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.WriteLine("El formato de correo analizado es:")
                        registroExplicaciones.WriteLine("smtp.gmail.com:465:1")
                        registroExplicaciones.WriteLine("imap.gmail.com:993:1")
                        registroExplicaciones.WriteLine("pop3.gmail.com")
                        registroExplicaciones.WriteLine("smtp.gmail.otroSubdominio.com.dominio")
                        registroExplicaciones.WriteLine(" A) Los caracteres PERMITIDOS son:")
                        registroExplicaciones.WriteLine("  * Cualquier carácter alfanumérico")
                        registroExplicaciones.WriteLine("  * Vocales acentuadas y la letra ñ")
                        registroExplicaciones.WriteLine("  * El carácter de subrayado")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.WriteLine(" B) ATENCIÓN ¡¡NO!! ESTÁN PERMITIDOS:")
                        registroExplicaciones.WriteLine("  * el carácter espacio")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.Flush()
                        Return New ValidationResult2026(False, registroExplicaciones.ToString)
                    End Using

                Catch exception As Exception
                    Using registroExplicaciones As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        registroExplicaciones.WriteLine("La dirección del Host smtp|pop3|imap tiene un formato extraño")
                        registroExplicaciones.WriteLine(exception.Message)
                        registroExplicaciones.Flush()
                        Return New ValidationResult2026(False, registroExplicaciones.ToString)

                    End Using
                Finally
                    ' This runs after the Return value is built, so clearing these locals does not
                    ' alter the result.
                    text = Nothing
                    expreg = Nothing
                End Try

            End If
        End Function

#End Region 'METODOS

#Region "DISPOSED"

#Region "Atributos"

        ' Indica que ya se han liberado los recursos
        Private _disposedValue As Boolean   ' Code Analysis to detect redundant calls

#End Region 'Atributos

#Region "Metodos"

        ''' <summary>
        ''' Marks the instance disposed on every call, with either argument. Validate never reads
        ''' the flag, so a disposed instance still validates normally.
        ''' </summary>
        Protected Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                End If
            End If
            Me._disposedValue = True
        End Sub

        ' Este codigo lo incluyo para implementar correctamente el patrón descartable (Dispose).
        ''' <summary>
        ''' Liberamos la memoria y los recursos de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código.Ponga el código de limpieza en el método Dispose(ByVal disposing As Boolean).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Metodos

#End Region 'DISPOSED

End Class 'FIN de la Clase

End Namespace 'FIN del Namespace
