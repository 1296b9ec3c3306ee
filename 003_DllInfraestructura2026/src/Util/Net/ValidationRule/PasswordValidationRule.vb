Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Dll_Infraestructura2026.Util
Imports Dll_Infraestructura2026.Util.Xaml.ValidationRule

Namespace Util.Net.ValidationRule
''' <summary>
''' Comprobaciones que debe cumplir una CONTRASEÑA (textBox), para considerarse "aceptable"
''' 
''' Elevar a máximo la seguridad (pero sin caer en paranoías innecesarias), obliga, a (mínimo) pedirle al usuario:
''' 
''' * Contraseña ~~ "::la memoria del usuario::" ~~
''' 
'''         * CONTRASEÑA = 'Algo' que durante el minuto de comparecer la Pantalla de LogIn [YO, tu perfil de mecánico, ya validado, las certificaciones de motores de diésel, el carnet de patrón náutico, el carnet del muelle, las instrucciones                   
'''                        necesarias para ir a navegar... ], yo estoy OBLIGADO a recordar [solo deberian ser un minuto o dos], y "la cadena de caracteres" con la que he accedido, DEBE SER la que recuerdo.
'''         * "::La cadena de caracteres de la contraseña::" cuyo conocimiento, está relacionado (directamente), con su propio 'NombreDeLaPersona'
'''           El usuario tiene su "DNI","Nombre","Apellidos", "FechaDeNacimiento". O su 'Num_TarjetaUsuario' ("ID_Usuario" de la DB)
'''                _Nombre          _Apellido1          _Apellido2          _Fecha_Nac             _Num_TarjetaUsuario
'''            
'''            Contraseña 'chorra'
'''                a) Su 'Num_TarjetaUsuario' "::La contraseña (de todas) las contraseñas de un usuario::"
'''                b) Su nombre "::Su nombre de pila::"
'''                c) Sus apellidos "::alguno de sus apellidos::" y/o "::un espectacular combinado de apellidos::"
'''                d) Su DNI "::Su DNI (formateado de alguna manera ridícula-para ponerle más complicado o combinado que pueda recordar)::"
''' </summary>  
Public Class PasswordValidationRule
    Implements IDisposable

#Region "Creador de objetos"
    ''' <summary>
    ''' Metodo de creación
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function CreateNew() As Dll_Infraestructura2026.Util.Net.ValidationRule.PasswordValidationRule
        Dim pvr As PasswordValidationRule = Nothing
        pvr = New PasswordValidationRule()
        Return pvr
    End Function
#End Region

    ''' <summary>
    ''' Reset runs at the end of the constructor with the same values, so the values that stand are
    ''' the ones in Reset. A change of default has to be made there, and kept in step with the
    ''' optional defaults of ValidatePassword.
    ''' </summary>
    Public Sub New()
        ' -------------------------
        ' Convencimiento "personal" para MIS PROPIAS NECESIDADES momentaneas
        ' En desarrollo y validación de código, uso estos valores momentaneos que me han funcionado en ocasiones anteriores

        ' 1) La contraseña DEBE TENER al menos 
        '     8 caracteres
        '     1 mayúscula
        '     1 minuscula
        '     1 carácter numérico
        '     1 carácter especial
        ' 2) Si hay solo UNA mayúscula, ésta NO puede estar en el primer carácter
        ' 3) Los dos últimos caracteres NO PUEDEN SER LETRAS a la vez, (uno mínimo no debe serlo)
        ' 4) En la contraseña NO puede haber secuencias de la primera fila de teclado qwerty
        '     4 bis) En la contraseña NO puede haber secuencias de la segunda fila de teclado qwerty
        '     4 bis bis) En la contraseña NO puede haber secuencias de la tercera fila de teclado qwerty
        '     4 bis bis bis) En la contraseña NO puede haber secuencias numéricas del teclado
        ' ------------------------
        Me.NumeroMinimoCaracteresContraseña = 8
        Me.NumeroMinimoMayusculas = 1  '(solo 1 mínimo, por dos restricciones)
        Me.NumeroMinimoMinusculas = 1
        Me.NumeroMinimoCaracteresNumericos = 1
        Me.NumeroMinimoCaracteresEspeciales = 1
        Me.ControlSiSoloUnCaracterMayusculaNoSeaElPrimero = True
        Me.ControlDosUltimosCaracteresNoSeanLetras = True
        Me.ControlLetrasqwerty = True   ' <- DEBERÍA ser "ControlLetrasQwertyPython", pero de momento me siento perezoso

        Me.Reset()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' No range checks are made on these values; 0 turns the matching minimum off.
    ''' </summary>
    Public Property NumeroMinimoCaracteresContraseña As Integer
    Public Property NumeroMinimoMayusculas As Integer
    Public Property NumeroMinimoMinusculas As Integer
    Public Property NumeroMinimoCaracteresNumericos As Integer
    Public Property NumeroMinimoCaracteresEspeciales As Integer

    '' Resto de controles interesantes para mejorar la seguridad
    ''   ** Control mayúsculas, (si el monstruo solo contuviera 1 mayúscula, ésta NO puede estar en el primer caracter)
    Public Property ControlSiSoloUnCaracterMayusculaNoSeaElPrimero As Boolean
    ''  ** Control de que el final del monstruo, no sea letras (si, lo son, simplemente contienen 8.4 combinaciones de 1 caracter, 20.16 combinaciones de 2 caracteres... mientras que una "letra" tan solo tiene 26 )     
    Public Property ControlDosUltimosCaracteresNoSeanLetras As Boolean
    Public Property ControlLetrasqwerty As Boolean

#End Region

    ' --------------------------------------------------------
    ' Control de contraseña 
    ' ----------------
    Public Function Validate(paramValue As Object,
                             paramCultureInfo As CultureInfo) As ValidationResult2026
        Dim lResult As ValidationResult2026
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        ' Nothing is rejected before conversion; an empty string still reaches ValidatePassword
        ' and gets its messages there.
        If (paramValue Is Nothing) Then
            Using sw As New StringWriter(paramCultureInfo)
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [String]")
                sw.WriteLine("y en realidad contiene un valor [Nothing] ")
                sw.Flush()
                lResult = New ValidationResult2026(False, sw.ToString)
                Return lResult
            End Using
        End If

        ' --------------------------------------------------------------
        ' Conversión del tipo desconocido del parámetro(de entrada) de la rutina, al tipo INTERNO deseado
        Dim lStrParam As String
        ' A conversion failure returns an invalid result carrying the exception message instead of
        ' throwing.
        Try
            lStrParam = CType(paramValue, String)
        Catch ex As Exception
            Using sw As New StringWriter(paramCultureInfo)
                sw.WriteLine("Problemas de conversión")
                sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [String]")
                sw.WriteLine("Problema: {0}", ex.Message)
                sw.Flush()
                lResult = New ValidationResult2026(False, sw.ToString)
                Return lResult
            End Using
        End Try

        ' The instance properties are read at call time, so changes made after construction apply
        ' to the next Validate.
        lResult = ValidatePassword(lStrParam,
                                   Me.NumeroMinimoCaracteresContraseña,
                                   Me.NumeroMinimoMayusculas,
                                   Me.NumeroMinimoMinusculas,
                                   Me.NumeroMinimoCaracteresNumericos,
                                   Me.NumeroMinimoCaracteresEspeciales,
                                   Me.ControlSiSoloUnCaracterMayusculaNoSeaElPrimero,
                                   Me.ControlDosUltimosCaracteresNoSeanLetras,
                                   Me.ControlLetrasqwerty)
        Return lResult
    End Function

    ''' <summary>
    ''' Every failing check adds its own message and nothing stops early, so one password can
    ''' collect several messages. The result is valid only when no message was added.
    ''' </summary>
    Public Shared Function ValidatePassword(paramContraseña As String,
                                            Optional paramNumeroMinimoCaracteresContraseña As Integer = 8,
                                            Optional paramNumeroMinimoMayusculas As Integer = 1,
                                            Optional paramNumeroMinimoMinusculas As Integer = 1,
                                            Optional ParamNumeroMinimoCaracteresNumericos As Integer = 1,
                                            Optional ParamNumeroMinimoCaracteresEspeciales As Integer = 1,
                                            Optional ParamControlSiSoloUnCaracterMayusculaNoSeaElPrimero As Boolean = True,
                                            Optional ParamControlDosUltimosCaracteresNoSeanLetras As Boolean = True,
                                            Optional ParamControlLetrasQwerty As Boolean = True) As ValidationResult2026

        Dim rMayusculas As Regex = New Regex("[A-Z]")
        Dim rMinusculas As Regex = New Regex("[a-z]")
        Dim rNumeros As Regex = New Regex("[0-9]")
        ' Anything that is not an ASCII letter or digit counts as special, including "ñ", accented
        ' letters and spaces. Those characters never count as upper or lower case here. For
        ' example "contraseña1" has nine lowercase letters, one digit and one special character.
        Dim rEspeciales As Regex = New Regex("[^a-zA-Z0-9]")

        Dim lResult As ValidationResult2026
        lResult = New ValidationResult2026(True, Nothing)
        Dim lColeccionMensajes As List(Of String) = New List(Of String)

        ' ------------------------------------------------------------------
        ' TODOS mis controles comprueban un minimo reiteradamente
        Dim lNumeroCaracteres As Integer = 0
        Dim lNumeroMayusculas As Integer = 0
        Dim lNumeroMinusculas As Integer = 0
        Dim lNumeroNumeros As Integer = 0
        Dim lNumeroCaracteresEspeciales As Integer = 0

        ' ------------------------------------------------------------------
        ' 1. Que exista (y haya algo)
        If String.IsNullOrWhiteSpace(paramContraseña) Then
            lColeccionMensajes.Add("La contraseña tiene un valor [Nothing], [Empty], o [WhiteSpace].")
        Else
            ' -----------------------------------------------------------------
            ' 2.1 --Numero minimo de caracteres--
            If paramNumeroMinimoCaracteresContraseña = 0 Then
                ' Tamaño=0 es una farmacia abierta. Cualquier cosa vale
            Else
                lNumeroCaracteres = paramContraseña.Length
                If lNumeroCaracteres < paramNumeroMinimoCaracteresContraseña Then
                    lColeccionMensajes.Add(String.Format("La contraseña tiene una longitud [{0}] menor que el tamaño mínimo permitido [{1}].",
                                                         lNumeroCaracteres,
                                                         paramNumeroMinimoCaracteresContraseña))
                End If
            End If

            ' -------------------------------------------------------------------------
            ' **** Control mayúsculas (que es mas logico, poner el problema mas gordo automaticamente),
            '      porque es lo que a poco que se menos emburujado tenga, ya solucionaria el problema 
            ' 2.2 Que tenga algo, tenga letras, mayúsculas, numeros, caracteres especiales...
            '     MAYÚSCULAS
            If paramNumeroMinimoMayusculas = 0 Then
                ' Sin mínimo de mayúsculas, no se comprueba
            Else
                ' Only ASCII A-Z is counted, so "Ñ" or "É" do not satisfy the uppercase minimum.
                lNumeroMayusculas = rMayusculas.Matches(paramContraseña).Count
                If lNumeroMayusculas < paramNumeroMinimoMayusculas Then
                    lColeccionMensajes.Add(String.Format("La contraseña tiene [{0}] mayúsculas, y NO cumple la condición de tener [{1}] mayúsculas como mínimo.",
                                                         rMayusculas.Matches(paramContraseña).Count,
                                                         paramNumeroMinimoMayusculas))
                End If
            End If
        End If

        ' Sin contraseña, las comprobaciones siguientes trabajan con una cadena vacía
        If paramContraseña Is Nothing Then
            ' Regex.Matches throws on Nothing, so Nothing is replaced before the remaining checks.
            ' The message for it was already added above.
            paramContraseña = String.Empty
        End If

        ' 2.2 Que tenga algo, tenga letras, mayúsculas, numeros, caracteres especiales...
        '     MINÚSCULAS
        If paramNumeroMinimoMinusculas = 0 Then
            ' Sin mínimo de minúsculas, no se comprueba
        Else
            lNumeroMinusculas = rMinusculas.Matches(paramContraseña).Count
            If lNumeroMinusculas < paramNumeroMinimoMinusculas Then
                lColeccionMensajes.Add(String.Format("La contraseña tiene [{0}] minúsculas, y NO cumple la condición de tener [{1}] minúsculas como mínimo.",
                                                     rMinusculas.Matches(paramContraseña).Count,
                                                     paramNumeroMinimoMinusculas))
            End If
        End If

        '     NUMEROS
        If ParamNumeroMinimoCaracteresNumericos = 0 Then
            ' Sin mínimo de números, no se comprueba
        Else
            lNumeroNumeros = rNumeros.Matches(paramContraseña).Count
            If lNumeroNumeros < ParamNumeroMinimoCaracteresNumericos Then
                lColeccionMensajes.Add(String.Format("La contraseña tiene [{0}] números, y NO cumple la condición de tener [{1}] números como mínimo.",
                                                     rNumeros.Matches(paramContraseña).Count,
                                                     ParamNumeroMinimoCaracteresNumericos))

            End If
        End If

        '     CARACTERES ESPECIALES
        If ParamNumeroMinimoCaracteresEspeciales = 0 Then
            ' Sin mínimo de caracteres especiales, no se comprueba
        Else
            lNumeroCaracteresEspeciales = rEspeciales.Matches(paramContraseña).Count
            If lNumeroCaracteresEspeciales < ParamNumeroMinimoCaracteresEspeciales Then
                lColeccionMensajes.Add(String.Format("La contraseña tiene [{0}] caracteres especiales, y NO cumple la condición de tener [{1}]  caracteres especiales como mínimo.",
                                                     rEspeciales.Matches(paramContraseña).Count,
                                                     ParamNumeroMinimoCaracteresEspeciales))
            End If
        End If

        ' This runs whenever the flag is on, even if the uppercase minimum is zero, and applies
        ' only when exactly one A-Z letter appears. A match means the string is not empty, so
        ' position 0 exists.
        If ParamControlSiSoloUnCaracterMayusculaNoSeaElPrimero Then
            'Si Tengo que hacer el control y Si solo aparece una mayÚscula, no puede ser el primer caracter
            If rMayusculas.Matches(paramContraseña).Count = 1 Then
                ' Solo hay una, y evaluo si está en la primera posición
                Dim lTmpCaracter As Char = paramContraseña(0)
                ' "Passw0rd!" fails here and "pAssw0rd!" passes.
                If Char.IsUpper(lTmpCaracter) Then
                    lColeccionMensajes.Add(String.Format("Problema, solo hay un [1] carácter en mayúsculas, y esta en la primera posición"))
                End If
            End If
        Else
            ' Si NO LO TIENES QUE HACER, ..no lo hagas :-)
        End If

        If ParamControlDosUltimosCaracteresNoSeanLetras Then
            ' Only strings longer than two characters are tested, so a two-character password is
            ' never rejected by this rule. Char.IsLetter accepts any Unicode letter, so "ñ" counts
            ' as a letter here even though it counted as special above. "Secreto1ab" fails and
            ' "Secreto1a2" passes.
            If paramContraseña.Length > 2 Then
                Dim lTmpCaracterUltimo As Char = paramContraseña(paramContraseña.Length - 1)
                Dim lTmpCaracteunoAntesDeUltimo As Char = paramContraseña(paramContraseña.Length - 2)

                If Char.IsLetter(lTmpCaracterUltimo) AndAlso Char.IsLetter(lTmpCaracteunoAntesDeUltimo) Then
                    lColeccionMensajes.Add(String.Format("Problema, Los dos últimos caracteres NO deben ser letras"))
                End If

            End If
        Else
            ' Si NO LO TIENES QUE HACER, ..no lo hagas :-)
        End If

        If ParamControlLetrasQwerty Then
            Dim lTmpCad As String
            Dim lTmpCadRef As String
            ' Both sides are compared in upper case, so "QwErTy" matches "qwerty". A password
            ' containing a longer run also contains every shorter run listed after it in its
            ' group, and each one adds its own message, e.g. "qwertyuiop" adds five. Runs shorter
            ' than the last one in each group add nothing: "qwert", "asdf", "zxc" and "123" pass.
            lTmpCad = paramContraseña.ToUpper()
            '-----
            ' El más chungo es el teclado actual... el normal. Hago más controles
            ' De izquierda a derecha. Primero la primera, después la segunda, finalmente la tercera fila del teclado
            ' La perfecta en sí misma, es "No dar ningún dato personal", después (menos aconsejable ya) datos del propio usuario, nombre de mascota, fecha de nacimiento, DNI, teléfono, apellidos...

            ' --------------------------------------------------------------------------------------------
            lTmpCadRef = "qwertyuiop".ToUpper()  ' Primera fila del teclado qwerty
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "qwertyuio".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "qwertyui".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "qwertyu".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "qwerty".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila superior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If

            ' --------------------------------------------------------------------------------------------
            lTmpCadRef = "asdfghjklñ".ToUpper()  ' Segunda fila del teclado qwerty
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "asdfghjkl".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "asdfghjk".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "asdfghj".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "asdfgh".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "asdfg".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila media del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If

            ' --------------------------------------------------------------------------------------------
            lTmpCadRef = "zxcvbnm".ToUpper()  ' Tercera fila del teclado qwerty
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "zxcvbn".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "zxcvb".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "zxcv".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres de la fila inferior del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If

            ' --------------------------------------------------------------------------------------------
            lTmpCadRef = "1234567890".ToUpper()
            ' Only ascending runs that start at 1 are caught, so "2345" and "4321" pass this
            ' group.
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "123456789".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "12345678".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "1234567".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "123456".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "12345".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
            lTmpCadRef = "1234".ToUpper()
            If lTmpCad.Contains(lTmpCadRef) Then
                lColeccionMensajes.Add(String.Format("Problema, La contraseña [{0}] tiene los caracteres numéricos del teclado [{1}]",
                                       paramContraseña,
                                       lTmpCadRef))
            End If
        Else
            ' Si NO LO TIENES QUE HACER, ..no lo hagas :-)
        End If

        ' --------------------------------------------------------------
        ' Mensajes añadidos, creación del resultado...
        If (lColeccionMensajes.Count > 0) Then
            ' The message text is written with the current culture, whatever culture was passed to
            ' Validate.
            Using lTextWriter As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                ' With three messages the text starts with "PROBLEMAS: (hay 3)" followed by one
                ' message per line.
                If (lColeccionMensajes.Count = 1) Then
                    lTextWriter.WriteLine("PROBLEMA: (solo 1)")
                Else
                    lTextWriter.WriteLine("PROBLEMAS: (hay {0})", lColeccionMensajes.Count)
                End If

                For Each lTmpMsg As String In lColeccionMensajes
                    lTextWriter.WriteLine(lTmpMsg)
                Next

                lTextWriter.Flush()
                Return New ValidationResult2026(False, lTextWriter.ToString())
            End Using
        Else
            ' No message was added, so the result is valid and carries no error content.
            Return lResult
        End If

    End Function

    Public Sub Reset()
        Me.NumeroMinimoCaracteresContraseña = 8
        Me.NumeroMinimoMayusculas = 1
        Me.NumeroMinimoMinusculas = 1
        Me.NumeroMinimoCaracteresNumericos = 1
        Me.NumeroMinimoCaracteresEspeciales = 1
        Me.ControlSiSoloUnCaracterMayusculaNoSeaElPrimero = True
        Me.ControlDosUltimosCaracteresNoSeanLetras = True
        Me.ControlLetrasqwerty = True
    End Sub

    ''' <summary>
    ''' Each call returns a new instance with the default rules, so changing its properties affects
    ''' no other caller.
    ''' </summary>
    Public Shared Function [Empty]() As Dll_Infraestructura2026.Util.Net.ValidationRule.PasswordValidationRule
        Return PasswordValidationRule.CreateNew()
    End Function

#Region "IDisposable"
    Private campoDisposedValue As Boolean
    Public Overloads ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag makes later Dispose calls do nothing.
        If campoDisposedValue = False Then
            ' -------------------------------------------------------------------
            ' Si esto es cierto, es porque, LO HAN LLAMADO PARA SER DESTRUIDO!!
            ' -------------------------------------------------------------------
            campoDisposedValue = True

            If paramQuienMeLLama Then
                ' --------------------------------------------------
                ' destruye lo que creaste TU (que lo llamas), y que
                ' sea objeto administrado (que SI conozcas su estado y composicion)
            End If

            ' --------------------------------------------------------
            ' Codificación Personalizada
            Me.NumeroMinimoCaracteresContraseña = Nothing
            ' Nothing assigns 0 to the Integer properties and False to the Boolean ones. After
            ' Dispose every minimum and control is therefore off. Validate does not check
            ' IsDisposed, so a disposed instance only reports a Nothing, empty or whitespace
            ' password.
            Me.NumeroMinimoMayusculas = Nothing
            Me.NumeroMinimoMinusculas = Nothing
            Me.NumeroMinimoCaracteresNumericos = Nothing
            Me.NumeroMinimoCaracteresEspeciales = Nothing
            Me.ControlSiSoloUnCaracterMayusculaNoSeaElPrimero = Nothing
            Me.ControlDosUltimosCaracteresNoSeanLetras = Nothing
            Me.ControlLetrasqwerty = Nothing
        End If
    End Sub

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambies el código. Coloque el código de limpieza dentro del método Dispose(disposing As Boolean)
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
