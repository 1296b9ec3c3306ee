' Validates a value as an email address string and returns a ValidationResult2026 holding a pass
' flag and, on failure, a Spanish explanation. Validate turns the input into text, then runs its
' checks in a fixed order: null value, conversion failure, inconsistent limits, null, empty or
' blank text, limits outside the 8–250 constants, text length, and finally a case-insensitive
' regular expression. The first failing check decides the result, and no later check runs. The two
' length properties are the only per-instance state: the constructors and Reset seed them from the
' constants, and Dispose sets them to zero.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports System.Windows
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Util.Net.ValidationRule


    ''' <summary>
    ''' Validador de un correo electrónico personalizado
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class CorreoElectronicoValidationRule
        Implements IDisposable

#Region "CONSTANTES"

        ' Tamaño máximo recomendado
        ' Fuente: https://www.campaignmonitor.com/resources/guides/email-address/
        Private Const CARATERES_MINIMOS As Integer = 8
        ''' <summary>
        ''' Together with the minimum above, this sets the allowed range for the configurable
        ''' limits: Validate rejects a minimum below 8 or a maximum above 250 before it measures the
        ''' text.
        ''' </summary>
        Private Const CARATERES_MAXIMOS As Integer = 250

#End Region 'CONSTANTES

#Region "PROPIEDADES"

        ''' <summary>
        ''' Lower length limit, compared with the untrimmed text. If it is below CARATERES_MINIMOS
        ''' or above the maximum, Validate fails every non-blank value.
        ''' </summary>
        Public Property CarateresMinimosPermitidos As Integer

        ''' <summary>
        ''' Upper length limit. Any value above CARATERES_MAXIMOS makes Validate fail every
        ''' non-blank value, whatever the text.
        ''' </summary>
        Public Property CarateresMaximosPermitidos As Integer

#End Region 'PROPIEDADES

#Region "CONSTRUCTORES"

        Public Sub New()
            MyBase.New()
            ' Reset seeds both limits from the constants, so a default instance accepts texts of
            ' length 8 through 250.
            Me.Reset()
        End Sub

        ''' <summary>
        ''' Stores the limits without checking them. New(5, 100) is kept as given, and Validate then
        ''' rejects every non-blank text because 5 is below 8.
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
        ''' Restores the default limits, including after Dispose has set them to zero. It does not
        ''' clear the disposed flag.
        ''' </summary>
        Public Sub Reset()
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
        End Sub

        ''' <summary>
        ''' Returns at the first failing check. Only a regex match gives a True result, and that
        ''' result carries a Nothing message.
        ''' </summary>
        Public Function Validate(ByVal value As Object,
                                 ByVal cultureInfo As System.Globalization.CultureInfo) As ValidationResult2026
            ' The culture only formats the two conversion messages. Every later message is
            ' formatted with CurrentCulture.
            If cultureInfo Is Nothing Then
                cultureInfo = System.Globalization.CultureInfo.CurrentCulture
            End If
            ' Comprobamos que el tipo de datos que hay en la propiedad
            ' Text del control es un String
            Dim text As String
            ' A Nothing value is reported before the limits are checked, so it gets this message
            ' even when the limits are inconsistent.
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
                    ' Any exception from the conversion becomes a failed result instead of
                    ' propagating to the caller.
                    Using sw As New StringWriter(cultureInfo)
                        sw.WriteLine("Problemas de conversión")
                        sw.WriteLine("En teoría... el objeto [value] debe contener (en realidad) un objeto [String]")
                        sw.WriteLine("Problema: {0}", ex.Message)
                        sw.Flush()
                        Return New ValidationResult2026(False, sw.ToString())
                    End Using
                End Try
            End If

            ' Checked before any text test, so an instance built with New(100, 50) rejects every
            ' non-null value with this message.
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

            ' Convert.ToString can still give Nothing for an object whose ToString returns
            ' Nothing.
            If text Is Nothing Then
                Return New ValidationResult2026(False, "La dirección de correo a validar no puede ser una cadena nula (Nothing)")

            ElseIf text.Length = 0 Then
                Return New ValidationResult2026(False, "La dirección de correo a validar no puede ser una cadena vacía (Empty)")

            ElseIf text.Trim.Length = 0 Then
                Return New ValidationResult2026(False, "La dirección de correo a validar no puede ser una cadena de espacios")

            ElseIf Me.CarateresMinimosPermitidos < CARATERES_MINIMOS Then
                ' The limit range is checked after the blank checks, so an empty text reports that
                ' it is empty even when the limits are out of range.
                Return New ValidationResult2026(False, "Los caracteres mínimos que tiene que tener La dirección de correo no pueden ser menores que [" & CARATERES_MINIMOS & "]")

            ElseIf Me.CarateresMaximosPermitidos > CARATERES_MAXIMOS Then
                Return New ValidationResult2026(False, "Los caracteres máximos que tiene que tener La dirección de correo no pueden ser mayores de [" & CARATERES_MAXIMOS & "]")

            ElseIf text.Length < Me.CarateresMinimosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con la dirección de correo a validar [{0}] ", text)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", text.Length)
                    sw.WriteLine("que es inferior al mínimo permitido de [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using

            ElseIf text.Length > Me.CarateresMaximosPermitidos Then
                ' Measured against the instance maximum, which the earlier checks keep at or below
                ' 250.
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con la dirección de correo a validar [{0}] ", text)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", text.Length)
                    sw.WriteLine("que es superior al máximo permitido de [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString())
                End Using

            Else
                ' TENGO que validar la cadena de caracteres
                Dim expreg As Regex

                Try
                    ' IMPORTANTE 
                    ' La generación de  expresiones regulares en tiempo de ejecución 
                    ' es bastante lento. HAY que analizar si compensa el compilar
                    ' las expresiones regulares como solución óptima

                    ' http://msdn.microsoft.com/en-us/library/ms974570.aspx
                    ' Para dar diseño a una expression regular
                    ' http://expreg.com/
                    ' https://www.regextester.com/
                    Dim expresionRegular As String = "\A(mailto:)?([\w\-]{2,})(\.[\w\-]{2,})*@([\w\-]{2,}\.){1,}(\w{2,4})\Z"

                    If String.IsNullOrEmpty(expresionRegular) Then
                        Return New ValidationResult2026(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")
                    End If

                    ' Generamos la expresión regular
                    expreg = New Regex(expresionRegular, RegexOptions.IgnoreCase)

                    ' Miramos si se corresponde con la expresión
                    Dim unResultado As Boolean = expreg.IsMatch(text)
                    ' A match returns at once, and the Finally block still runs afterwards.
                    If unResultado Then
                        Return New ValidationResult2026(True, Nothing)
                    End If

                    ' Registramos el caso para abordarlo correctamente
                    Using registroExplicaciones As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        registroExplicaciones.WriteLine("La cadena con la dirección de correo a validar (Email) ")
                        registroExplicaciones.WriteLine("[{0}] ", text)
                        registroExplicaciones.WriteLine("no cumple con la expresión regular de validación ")
                        registroExplicaciones.WriteLine("y está expuesto a posibles ataques ")
                        registroExplicaciones.WriteLine("por inyección de HTML y/o SQL")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.WriteLine("El formato de correo analizado es:")
                        registroExplicaciones.WriteLine("mailto:nombreAA.nombreBB@servidor.departamento.compañia.dominio")
                        registroExplicaciones.WriteLine(" A) Los caracteres PERMITIDOS son:")
                        registroExplicaciones.WriteLine("  * Cualquier carácter alfanumérico")
                        registroExplicaciones.WriteLine("  * Vocales acentuadas y la letra (ñ)")
                        registroExplicaciones.WriteLine("  * El carácter de subrayado (_)")
                        registroExplicaciones.WriteLine("  * El carácter signo menos (-)")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.WriteLine(" B) ATENCIÓN ¡¡NO!! ESTÁN PERMITIDOS:")
                        registroExplicaciones.WriteLine("  * el carácter espacio")
                        registroExplicaciones.WriteLine("")
                        registroExplicaciones.WriteLine(" C) RESTRICCIONES  ")
                        registroExplicaciones.WriteLine("   * Debes escribirla de forma: mailto:nombreAA.nombreBB@servidor.departamento.compañia.dominio")
                        registroExplicaciones.WriteLine("   * [mailto:]........- No es obligatorio - Exactamente la cadena [mailto:] en minúsculas")
                        registroExplicaciones.WriteLine("   * [nombreAA].......- Obligatorio.......- Tres (3) caracteres como mínimo")
                        registroExplicaciones.WriteLine("   * [nombreBB].......- No es obligatorio - Tres (3) caracteres como mínimo")
                        registroExplicaciones.WriteLine("   * [@]..............- Obligatorio")
                        registroExplicaciones.WriteLine("   * [servidor].......- Obligatorio.......- Dos (2) caracteres como mínimo")
                        registroExplicaciones.WriteLine("   * [departamento]...- No es obligatorio - Dos (2) caracteres como mínimo")
                        registroExplicaciones.WriteLine("   * [compañía].......- No es obligatorio - Dos (2) caracteres como mínimo")
                        registroExplicaciones.WriteLine("   * [dominio]........- Obligatorio.......- De dos (2) a cuatro (4) caracteres")

                        registroExplicaciones.Flush()
                        ' The explanation is multi-line text, because every part is written with
                        ' WriteLine.
                        Return New ValidationResult2026(False, registroExplicaciones.ToString)
                    End Using

                Catch exception As Exception
                    ' Reached when building or matching the pattern throws. The exception message
                    ' is added to the explanation.
                    Using registroExplicaciones As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        registroExplicaciones.WriteLine("La dirección de correo a validar tiene un formato extraño")
                        registroExplicaciones.WriteLine(exception.Message)
                        registroExplicaciones.Flush()
                        Return New ValidationResult2026(False, registroExplicaciones.ToString)

                    End Using
                Finally
                    ' Clears the local variables after the result is fixed. This does not change
                    ' the value already being returned.
                    text = Nothing
                    expreg = Nothing
                End Try

            End If
        End Function

#End Region 'METODOS

#Region "DISPOSED"

#Region "Atributos"

        ' Indica que ya se han liberado los recursos
        Private campoDisposedValue As Boolean      ' Para detectar llamadas redundantes

#End Region 'Atributos

#Region "Propiedades"

        ''' <summary>
        ''' Becomes True only after Dispose() or Dispose(True). A call with False leaves it False.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

#End Region 'Propiedades

#Region "Metodos"

        ''' <summary>
        ''' Takes effect once: the flag is set and both limits are set to zero only when called with
        ''' True, and later calls do nothing. After that, Validate rejects any non-blank text at the
        ''' lower-limit check, because 0 is below 8. It does this until Reset restores the limits.
        ''' </summary>
        Protected Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Chequeamos no realizar el proceso de 'Dispose'
            ' más de una vez
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' libera Otros objetos manejados (objetos administrados).
                    Me.campoDisposedValue = True
                    Me.CarateresMinimosPermitidos = 0
                    Me.CarateresMaximosPermitidos = 0
                Else
                    ' Si no me ha llamado explícitamente el programador
                    ' debemos dejar que el Finalizador (Garbague Collector)
                    ' libere Otros objetos manejados (objetos administrados).
                    '
                    ' ES MEJOR NO HACER NADA
                End If
            End If
        End Sub

        ' Este codigo lo incluyo para implementar correctamente el patrón descartable (Dispose).
        ''' <summary>
        ''' Liberamos la memoria y los recursos de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código.Ponga el código de limpieza en el método Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region 'Metodos

#End Region 'DISPOSED

End Class 'FIN de la Clase

End Namespace 'FIN del Namespace
