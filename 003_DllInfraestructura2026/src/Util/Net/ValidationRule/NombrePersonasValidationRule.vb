Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Util.Net.ValidationRule
    ''' <summary>
    ''' 06072025
    ''' Validador que comprueba que un valor String tenga un tener un
    ''' formato de [ nombre de persona ] de acuerdo con las especificaciones
    ''' y el estándar de DLL_Infraestructura2026
    ''' </summary>
    Public NotInheritable Class NombrePersonasValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Numero mínimo de caracteres permitidos
        ''' </summary>
        Private Const CARATERES_MINIMOS As Integer = 3
        ''' <summary>
        ''' Numero máximo de caracteres permitidos
        ''' </summary>
        Private Const CARATERES_MAXIMOS As Integer = 250


        ''' <summary>
        ''' Numero mínimo de caracteres con los que se va a verificar que
        ''' el valor de la cadena String tiene la apariencia de un nombre de persona.
        ''' </summary>
        Public Property CarateresMinimosPermitidos As Integer
        ''' <summary>
        ''' Numero máximo de caracteres con los que se va a verificar que
        ''' el valor de la cadena String tiene la apariencia de un nombre de persona.
        ''' </summary>
        Public Property CarateresMaximosPermitidos As Integer


        ''' <summary>
        ''' True, si se permite que el nombre de la persona venga ''porque NO se introdujo'
        ''' False, si no se permite que venga [String.Empty]
        ''' </summary>
        Public Property ValoresEmptyPermitidos As Boolean

        ''' <summary>
        ''' Defaults are 3 to 250 characters, with empty not allowed.
        ''' </summary>
        Public Sub New()
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False

            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False

        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="carateresMinimosPermitidos"></param>
        ''' <param name="carateresMaximosPermitidos"></param>
        ''' <param name="valoresEmptyPermitidos"></param>
        Public Sub New(ByVal carateresMinimosPermitidos As Integer, ByVal carateresMaximosPermitidos As Integer, ByVal valoresEmptyPermitidos As Boolean)
            ' llama al constructor sin parámetros
            Me.New()
            ' y ahora modifica lo que tenga que modificar
            Me.CarateresMinimosPermitidos = carateresMinimosPermitidos
            ' Limits are not checked here. Validate rejects a minimum below 3, a maximum above
            ' 250, and a minimum greater than the maximum, so these arguments can only narrow
            ' 3..250.
            Me.CarateresMaximosPermitidos = carateresMaximosPermitidos
            Me.ValoresEmptyPermitidos = valoresEmptyPermitidos
        End Sub
        ''' <summary>
        ''' Constructor que por defecto utiliza 3 y un máximo de 250 caracteres 
        ''' </summary>
        ''' <param name="valoresEmptyPermitidos"></param>
        Public Sub New(ByVal valoresEmptyPermitidos As Boolean)
            ' llama al constructor sin parámetros
            Me.New()
            ' y ahora modifica lo que tenga que modificar
            Me.ValoresEmptyPermitidos = valoresEmptyPermitidos
        End Sub


        ''' <summary>
        ''' Resetea la clase con valores por defecto
        ''' </summary>
        Public Sub Reset()
            Me.CarateresMinimosPermitidos = CARATERES_MINIMOS
            Me.CarateresMaximosPermitidos = CARATERES_MAXIMOS
            Me.ValoresEmptyPermitidos = False
        End Sub
        ''' <summary>
        ''' Comprueba si un String aparece como un nombre de persona válido 
        ''' </summary>
        ''' <param name="cultureInfo">Cultura de los datos para el mensaje de error</param>
        ''' <returns>ValidationResult2026</returns>
        ''' <remarks>NO acepta NULL en el valor recibido</remarks>
        Public Function Validate(ByVal value As Object, ByVal cultureInfo As System.Globalization.CultureInfo) As ValidationResult2026
            ' valores a  paramValue   [ of Nothing, of String, String ... ]
            If cultureInfo Is Nothing Then cultureInfo = System.Globalization.CultureInfo.CurrentCulture

            ' Must come before Convert.ToString. That call turns Nothing into an empty string,
            ' which would pass whenever ValoresEmptyPermitidos is True.
            If value Is Nothing Then
                Using sw As New StringWriter(cultureInfo)
                    sw.WriteLine("En teoría... el objeto [value] debe contener un objeto [String]")
                    sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If


            ' Comprobar que los valores mínimos y máximos tengan sentido natural

            If Me.CarateresMinimosPermitidos > Me.CarateresMaximosPermitidos Then
                ' Checked before looking at the value, so inverted limits make every input
                ' invalid, including empty.
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("Problema con los tamaños. No son coherentes")
                    sw.WriteLine("Tamaño mínimo [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.WriteLine("Tamaño máximo [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.WriteLine("Posiblemente están al revés")
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If


            ' si el objeto recibido no es un String
            Dim nombrePersonas As String
            ' Non-string values are formatted first. The Integer 12345 becomes "12345", which can
            ' pass the pattern.
            Try
                ' casi Siempre la conversión [CType] de un objeto object a un String funciona
                nombrePersonas = Convert.ToString(value)
            Catch ex As Exception
                Using sw As New StringWriter(cultureInfo)
                    sw.WriteLine("Problemas de conversión")
                    sw.WriteLine("En teoría... el objeto [value] debe contener (en realidad) un objeto [String]")
                    sw.WriteLine("Problema: {0}", ex.Message)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End Try

            ' Compruebo que tengo un objeto de tipo [String] no nulo
            If nombrePersonas Is Nothing Then
                Return New ValidationResult2026(False, "El nombre de persona a validar no puede ser una cadena nula (Nothing)")
            End If

            ' compruebo algunos valores de la cadena a validar
            If nombrePersonas.Length = 0 Then
                ' This runs before any limit check, so with ValoresEmptyPermitidos an empty string
                ' is valid, even though it is shorter than the minimum of 3.
                If Me.ValoresEmptyPermitidos Then
                    Return New ValidationResult2026(True, Nothing)
                Else
                    Return New ValidationResult2026(False, "El nombre de persona a validar no puede ser una cadena vacia (Empty)")
                End If
            End If

            ' Spaces only is always invalid, even when empty values are allowed.
            If nombrePersonas.Trim.Length = 0 Then
                Return New ValidationResult2026(False, "El nombre de persona a validar no puede ser una cadena de espacios")
            End If

            ' Out-of-range limits reject every non-blank value, but an allowed empty string was
            ' already accepted above.
            If Me.CarateresMinimosPermitidos < CARATERES_MINIMOS Then
                Return New ValidationResult2026(False, "Los caracteres mínimos que puede tener un nombre de persona no pueden ser menores que [" & CARATERES_MINIMOS & "]")
            End If

            If Me.CarateresMaximosPermitidos > CARATERES_MAXIMOS Then
                Return New ValidationResult2026(False, "Los caracteres máximos que puede tener un nombre de persona no pueden ser mayores de [" & CARATERES_MAXIMOS & "]")
            End If

            ' Length counts every character, including leading and trailing spaces. " Al " has 4
            ' characters and passes a minimum of 3.
            If nombrePersonas.Length < Me.CarateresMinimosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con el nombre de persona a validar [{0}] ", nombrePersonas)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", nombrePersonas.Length)
                    sw.WriteLine("que es inferior al mínimo permitido de [{0}] caracteres ", Me.CarateresMinimosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If
            If nombrePersonas.Length > Me.CarateresMaximosPermitidos Then
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("La cadena con el nombre de persona a validar [{0}] ", nombrePersonas)
                    sw.WriteLine("tiene una longitud de [{0}] caracteres ", nombrePersonas.Length)
                    sw.WriteLine("que es superior al máximo permitido de [{0}] caracteres ", Me.CarateresMaximosPermitidos)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If


            Dim objetoExpresionRegular As Regex
            Try

                '   ^ : inicio de la cadena
                '    [] : Rango de caracteres
                '        \w : Comodín de cualquier carácter alfanumérico. Equivale a la expresión [a-zA-Z_0-9]
                '        \s : Comodín de carácteres en blanco (Espacio, tabulador, salto de línea, retorno de carro, avance de página)
                '        \ : El carácter de escape de caracteres especiales
                '    $ : Fin de la cadena

                ' Siguiente e importante paso: NO contemplar los caracteres:
                ' aquí pueden estar las pruebas de inyección sql y html [@ . < > " ]

                Dim regularexpresion_pattern As String

                ' Solo comprueba las cadenas
                '  a-z A-Z 1-0 ñÑáéíóúüÁÉÍÓÚÜ espacio , ( ) , _ -

                regularexpresion_pattern = "^([\(\)\,\w\s\ áéíóúüÁÉÍÓÚÜñÑ_-])*$"

                If String.IsNullOrEmpty(regularexpresion_pattern) Then
                    Return New ValidationResult2026(False, "La cadena con la expresión regular de validación no puede ser una cadena nula o vacía")
                End If

                ' In .NET, \w matches any Unicode letter, digit or underscore, so letters such as
                ' ë pass too. \s also accepts tabs and line breaks, not just a space. Characters
                ' outside the class, such as @ . < > " ' ; /, make the match fail.
                objetoExpresionRegular = New Regex(regularexpresion_pattern, RegexOptions.IgnoreCase)


                ' Examples: "María-José (hija)" is valid. "O'Brien" fails on the apostrophe and
                ' "J. Pérez" fails on the period.
                Dim laValidacion As Boolean = objetoExpresionRegular.IsMatch(nombrePersonas)
                If laValidacion Then
                    Return New ValidationResult2026(True, Nothing)
                Else
                    Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                        sw.WriteLine("La cadena con el nombre de persona a validar [{0}] ", nombrePersonas)
                        sw.WriteLine("no cumple con criterios mínimos de seguridad ")
                        sw.WriteLine("ni con la expresión regular de validación ")
                        sw.WriteLine("y está expuesto a posibles ataques ")
                        sw.WriteLine("por inyección de HTML y/o SQL ")
                        sw.WriteLine("")
                        sw.WriteLine(" Los caracteres PERMITIDOS son: ")
                        sw.WriteLine("  * Cualquier carácter alfanumérico. ")
                        sw.WriteLine("  * Vocales acentuadas (solo las españolas). ")
                        sw.WriteLine("  * La letra eñe [ñ/Ñ]. ")
                        sw.WriteLine("  * Los paréntesis (). ")
                        sw.WriteLine("  * La coma [,]. ")
                        sw.WriteLine("  * Un espacio en blanco. [ ] ")
                        sw.WriteLine("  * El carácter subrayado [_]. ")
                        sw.WriteLine("  * El carácter guion [-] (el menos de matemáticas). ")
                        sw.WriteLine("")
                        sw.WriteLine(" Los caracteres NO PERMITIDOS son: ")
                        sw.WriteLine("  * El carácter Arroba [@]. ")
                        sw.WriteLine("  * El carácter Punto  [.]. ")
                        sw.WriteLine("  * Los Angulitos  [<>]. ")
                        sw.WriteLine("  * El carácter Comillas Dobles.    [{0}] ", """")
                        sw.WriteLine("  * El carácter Comillas sencillas. ['] ")

                        sw.Flush()
                        Return New ValidationResult2026(False, sw.ToString)
                    End Using
                End If

            Catch ex As Exception
                ' Any failure building or running the Regex becomes an invalid result, not an
                ' exception.
                Using sw As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("El Objeto [nombre de persona] a validar tiene un formato extra�o")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            Finally
                ' celar objetos (es conveniente siempre asignar el valor de retorno)
                nombrePersonas = Nothing
                ' The Finally block runs after the Return value has been computed, so clearing
                ' these locals does not affect the result.
                objetoExpresionRegular = Nothing
                ' no utilizo GC.Collect() porque tarda mucho
            End Try
        End Function

#Region "IDisposable Support"
        Private _disposedValue As Boolean ' Para detectar llamadas redundantes.

        ' IDisposable
        Protected Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    ' Liberar recursos administrados llamados explícitamente
                End If

            End If
            ' Only records the call, because the class holds no resources. Validate does not check
            ' this flag.
            Me._disposedValue = True
            ' liberar los recursos no administrados compartidos
        End Sub
        ' NO llames a la base [Dispose(true)] en esta clase
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Este código lo añade Visual Basic para implementar correctamente el patrón Disposable.
            Dispose(True)    '  Limpieza personalizada aquí
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
