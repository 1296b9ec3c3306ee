''' <summary>
''' Clase que contiene los cálculos necesarios para obtener los datos de [Entrada]
''' desde el texto a modo de clave
''' </summary>
Public Class ClaveCalculoEntradaDatos
    Inherits Clave

  ''' <summary>
  ''' Lista que contiene las claves permitidas
  ''' </summary>
  Private ListaClavesPermitidas As List(Of Integer) = Nothing

  ''' <summary>
  ''' Lista que contiene los desplazamientos permitidos
  ''' </summary>
  Private ListaDesplazamientosPermitidos As List(Of Integer) = Nothing

#Region "Construtores"

  ''' <summary>
  ''' Only the implicit base constructor runs. It zeroes the parameters and sets
  ''' DiccionarioOriginal, which ConvertirClave later replaces.
  ''' </summary>
  Protected Sub New()

  End Sub

  ''' <summary>
  ''' Metodo Factoría para el patrón CIRO o Factoría
  ''' </summary>
  ''' <returns></returns>
  Public Shared Function CreateNew() As ClaveCalculoEntradaDatos
    ' The returned object has no key yet. Clave, Desplazamiento and ModuloDeCifrado stay 0 and
    ' DiccionarioCifrado stays Nothing until ConvertirClave is called.
    Return New ClaveCalculoEntradaDatos
  End Function

  ''' <summary>
  ''' Constructor que construye los datos la clave a partir de [Entradas]
  ''' que se aceptan como texto
  ''' </summary>
  ''' <param name="paramCadenaTextoAModoDeClave">Cadena de texto con la que se define la clave</param>
  ''' <exception cref="ArgumentException"></exception>
  ''' <exception cref="IndexOutOfRangeException"></exception>
  Public Sub New(paramCadenaTextoAModoDeClave As String)
    Me.New
    ' Null, empty or blank text is rejected here with an ArgumentException before any sum is
    ' taken.
    ArgumentException.ThrowIfNullOrWhiteSpace(paramCadenaTextoAModoDeClave, NameOf(paramCadenaTextoAModoDeClave))
    Me.ConvertirClave(paramCadenaTextoAModoDeClave)
  End Sub

#End Region

#Region "Calculos auxiliares"

  ''' <summary>
  ''' Función que acepta una cadena de caracteres (A modo de clave)
  ''' devuelve un numero que es la CLAVE
  ''' y los datos asociados a esta clave en un objeto de la clase [Clave]
  ''' </summary>
  ''' <param name="paramClaveString">valor a evaluar</param>
  ''' <exception cref="CifradoExcepction"></exception>
   Public Sub ConvertirClave(paramClaveString As String)
    'Paso uno obtener el objeto Diccionario original
    Dim objDiccionarioOriginal As DiccionarioOriginalSingleton = DiccionarioOriginalSingleton.GetInstance()
    ' The dictionary size is the modulus n. It must be above zero, or the Mod below throws
    ' DivideByZeroException. It must be at most 255, because every parameter is stored through
    ' Convert.ToByte.
    Dim lngNumeroElementosDiccionarioOriginal As Integer = objDiccionarioOriginal.Count

    'Convertimos la cadena de texto a su valor numerico sumando sus numeros
    'Una separación de espacion (0x0020=[32]) aumenta la dificultad
    'No se usa el carácter cero (0x0000) para evitar que un carácter con un 
    'valor de cero produzca el mismo número ante 2 cadenas de texto diferentes
    Dim lngSumaTodosLosDigitos As Integer = 0
    ' The key depends only on the sum of character codes, so reordered passphrases give the same
    ' key. For example "AB" and "BA" both sum 65 + 66 = 131.
    System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    For I As Integer = 0 To paramClaveString.Length - 1
      Dim chrCaracterActual As Char = paramClaveString.Chars(I)
      Dim lngValorNumericoCarácter As Integer = Strings.Asc(chrCaracterActual)
      lngSumaTodosLosDigitos += lngValorNumericoCarácter
    Next I

    'Calculamos la clave que obtenida usando el carácter de la cadena y
    'el tamaño del diccionario original donde vamos a localizar la clave 
    Dim lngClave As Integer = lngSumaTodosLosDigitos Mod lngNumeroElementosDiccionarioOriginal

    ' The allowed-key list is built once per instance and then reused, which assumes the
    ' dictionary size does not change between calls.
    If ListaClavesPermitidas Is Nothing OrElse ListaClavesPermitidas.Count = 0 Then
      ListaClavesPermitidas = New List(Of Integer)
      Me.AuxCalcularClavesPermitidas()
    End If

    'Comprobamos si el sistema asigna una clave que esta en el rango permitido
    'si es así ok, si no buscaremos una clave que cumpla las reglas de negocio 
    'del cifrado, también recalcularemos el desplazamiento
    Dim lngClaveBoolean As Boolean = False
    ' This early exit depends on the list being ascending, as AuxCalcularClavesPermitidas builds
    ' it.
    For Each Clave As Integer In ListaClavesPermitidas
      If lngClave = Clave Then
        lngClaveBoolean = True
        Exit For
      End If
      'Al ser por orden ascendente en la lista en cuanto se lea un elemento con valor
      'mayor de la lista se puede parar la iteración.
      If lngClave < Clave Then
        Exit For
      End If
    Next

    'Si la clave calculada no esta en la lista de claves permitidas la buscaremos en ella
    If lngClaveBoolean = False Then
      ' Takes the smallest allowed key not below the computed one. With n = 26, a sum of 143 gives
      ' 143 Mod 26 = 13, which shares the factor 13 with 26, so the key becomes 15. A computed key
      ' of 0 is never in the list and is replaced by the first allowed key.
      Dim lngProteccion As Boolean = False
      For Each Clave As Integer In ListaClavesPermitidas
        If Clave >= lngClave Then
          lngClave = Clave
          lngProteccion = True
          Exit For
        End If
      Next
      'Proteccion de desbordamiento
      If lngProteccion = False Then
        ' When no allowed key is at or above the computed one, the second allowed key is used, or
        ' the first when the list has only one entry.
        If ListaClavesPermitidas.Count >= 2 Then
          lngClave = ListaClavesPermitidas.Item(1)
        Else
          lngClave = ListaClavesPermitidas.Item(0)
        End If
      End If
    End If

    'Salida de seguridad, de seguridad.
    If lngClave < 0 OrElse lngClave > lngNumeroElementosDiccionarioOriginal Then
      Dim lngMensajeString As String
      Using objSW As New IO.StringWriter()
        objSW.WriteLine("ERROR")
        objSW.WriteLine("Función: [{0}]", NameOf(ClaveCalculoEntradaDatos.ConvertirClave))
        objSW.WriteLine("Esta función esta diseñada para recibir una [Cadena de Caracteres] (a modo de clave) ")
        objSW.WriteLine("y la trasforma en un numero que se usara como clave en los cifrados.")
        objSW.WriteLine("")
        objSW.WriteLine("Restricciones")
        objSW.WriteLine("La [Clave Calculada] no puede ser un numero negativo,")
        objSW.WriteLine("La [Clave Calculada] no puede ser mayor que el [Modulo de Cifrado]")
        objSW.WriteLine("")
        objSW.WriteLine(" Información")
        objSW.WriteLine("[Modulo de Cifrado] es el numero de caracteres del diccionario")
        objSW.WriteLine("")
        objSW.WriteLine("La [Clave Calculada]  no cumple con las restricciones")
        objSW.WriteLine("{0,-36}: [{1}] ", "Valor de la [Cadena de Caracteres]", paramClaveString)
        objSW.WriteLine("{0,-36}: [{1}] ", "Valor del   [Modulo de Cifrado]...", lngNumeroElementosDiccionarioOriginal)
        objSW.WriteLine("{0,-36}: [{1}] ", "Valor de la [Clave Calculada].....", lngClave)

        objSW.WriteLine("")
        objSW.WriteLine("/Eof")
        objSW.Flush()
        lngMensajeString = objSW.ToString
      End Using

      ' Convert.ToByte throws OverflowException for values outside 0 to 255, so this path raises
      ' CifradoExcepction only when the key and modulus fit in a Byte.
      Throw New CifradoExcepction(Convert.ToByte(lngClave),
                               Convert.ToByte(0),
                               Convert.ToByte(lngNumeroElementosDiccionarioOriginal),
                               objDiccionarioOriginal,
                               Nothing,
                               lngMensajeString,
                               Nothing)
    End If

    'Calculamos los desplazamientos permitidos para la clave calculada
    ListaDesplazamientosPermitidos = New List(Of Integer)
    ' Shift candidates run from 1 to the count of allowed keys minus one, not to n minus one.
    ' Continuing the example, 26 has 12 allowed keys, so the candidates are 1 to 11. Those coprime
    ' with 15 are 1, 2, 4, 7, 8 and 11.
    For I As Integer = 1 To ListaClavesPermitidas.Count - 1
      Dim lngPosibleClave As Integer = I
      If ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(lngPosibleClave, lngClave) Then
        ListaDesplazamientosPermitidos.Add(lngPosibleClave)
      End If
    Next

    'Si no se encontró ninguna clave permitida se señala un error
    If ListaDesplazamientosPermitidos.Count = 0 Then
      ' The candidate loop is empty when fewer than two keys are allowed, which leads here.
      Dim lngMensajeString As String
      Using objSW As New IO.StringWriter()
        objSW.WriteLine("RESTRICCIÓN")
        objSW.WriteLine("Cifrado Afin")
        objSW.WriteLine("¡Cuidado!. No podemos utilizar cualquier valor para el desplazamiento;")
        objSW.WriteLine("La clave y el desplazamiento deben ser primos entre sí,")
        objSW.WriteLine("lo que significa que no deben tener divisores comunes que no sean 1.")
        objSW.WriteLine("Esta función calcula TODAS las claves posibles que cumplen la función de coprimo con la clave")
        objSW.WriteLine("ERROR")
        objSW.WriteLine("Función: [{0}]", NameOf(ClaveCalculoEntradaDatos.ConvertirClave))
        objSW.WriteLine("No se encontró un valor coprimo para la clave [{0}] ", lngClave)
        objSW.Flush()
        lngMensajeString = objSW.ToString
      End Using

      Throw New CifradoExcepction(Convert.ToByte(lngClave),
                               Convert.ToByte(0),
                               Convert.ToByte(lngNumeroElementosDiccionarioOriginal),
                               objDiccionarioOriginal,
                               Nothing,
                               lngMensajeString,
                               Nothing)
    End If

    'Calculamos el desplazamiento según el número de coprimos encontrados
    Dim lngNumeroCoprimos As Integer = ListaDesplazamientosPermitidos.Count
    Dim lngDesplazamiento As Integer
    ' The shift is read at a fixed index chosen by the size of the ascending coprime list, so the
    ' same key always yields the same shift. In the example the list has 6 entries and Item(1)
    ' gives shift 2.
    If lngNumeroCoprimos > 100 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(98)
    ElseIf lngNumeroCoprimos > 81 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(81)
    ElseIf lngNumeroCoprimos > 73 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(73)
    ElseIf lngNumeroCoprimos > 50 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(44)
    ElseIf lngNumeroCoprimos > 40 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(36)
    ElseIf lngNumeroCoprimos > 30 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(27)
    ElseIf lngNumeroCoprimos > 20 Then
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(15)
    Else
      lngDesplazamiento = ListaDesplazamientosPermitidos.Item(1)
    End If

    'Inicializamos los datos del objeto actual
    'El diccionario cifrado:
    DiccionarioCifrado = DiccionarioCifradoSingleton.GetInstance(Convert.ToByte(lngClave), Convert.ToByte(lngDesplazamiento))

    'La clave: Debemos cambiar su titularidad del padre a este hijo
    Me.Clave = Convert.ToByte(lngClave)

    'El desplazamiento Debemos cambiar su titularidad del padre a este hijo
    Me.Desplazamiento = Convert.ToByte(lngDesplazamiento)

    'El modulo de cifrado Debemos cambiar su titularidad del padre a este hijo
    Me.ModuloDeCifrado = Convert.ToByte(lngNumeroElementosDiccionarioOriginal)

    'El diccionario original Debemos cambiar su titularidad del padre a este hijo
    Me.DiccionarioOriginal = objDiccionarioOriginal

  End Sub

  ''' <summary>
  ''' Subrutina que calcula las claves permitidas
  ''' </summary>
  Private Sub AuxCalcularClavesPermitidas()
    ' Allowed keys are the values from 1 to n minus one that are coprime with n, added in
    ' ascending order. The search in ConvertirClave relies on that order, and zero is never added.
    ' For n = 26 this yields 1, 3, 5, 7, 9, 11, 15, 17, 19, 21, 23 and 25.
    Dim lngModulo As Integer = DiccionarioOriginalSingleton.GetInstance.Count
    For I As Integer = 1 To lngModulo - 1
      Dim lngPosibleClave As Integer = I
      If ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(lngPosibleClave, lngModulo) Then
        ListaClavesPermitidas.Add(lngPosibleClave)
      End If
    Next

    'Si no se encontró ninguna clave permitida se señala un error
    If ListaClavesPermitidas.Count = 0 Then
      ' Reached when n is 1, since the loop is then empty. A zero size has already failed at the
      ' Mod in ConvertirClave.
      Dim lngMensajeString As String
      Using objSW As New IO.StringWriter()
        objSW.WriteLine("RESTRICCIÓN")
        objSW.WriteLine("Cifrado Afin")
        objSW.WriteLine("¡Cuidado!. No podemos utilizar cualquier valor para la clave;")
        objSW.WriteLine("La clave y el ModuloDeCifrado (el numero de elementos del diccionario claro) deben ser primos entre sí,")
        objSW.WriteLine("lo que significa que no deben tener divisores comunes que no sean 1.")
        objSW.WriteLine("Esta función calcula TODAS las claves posibles que cumplen la función de coprimo con el modulo")
        objSW.WriteLine("ERROR")
        objSW.WriteLine("Función: [{0}]", NameOf(AuxCalcularClavesPermitidas))
        objSW.WriteLine("No se encontraron claves coprimos para el modulo [{0}] ", lngModulo)
        objSW.Flush()
        lngMensajeString = objSW.ToString
      End Using
      ' The message-only constructor leaves Clave, Desplazamiento and ModuloDeCifrado at 0 on the
      ' exception.
      Throw New CifradoExcepction(lngMensajeString)
    End If
  End Sub

#End Region

#Region "Dispose"

  ''' <summary>
  ''' Metodo que libira los elementos de la clase
  ''' </summary>
  ''' <param name="paramQuienMellama"></param>
  Protected Overrides Sub Dispose(paramQuienMellama As Boolean)
    ' IsDisposed reads the base flag, which MyBase.Dispose sets, so the lists are released on the
    ' first disposing call only.
    If Not Me.IsDisposed Then
      If paramQuienMellama Then
        'Liberar los objetos que implementan [IDisposable]
        'Estos recursos serán los que contengan [más recursos.]
        '--ninguno
        'Listas 
        'La lista de las claves permitidas
        If ListaClavesPermitidas IsNot Nothing Then
          ListaClavesPermitidas.Clear()
          ListaClavesPermitidas = Nothing
        End If

        'La lista de los desplazamientos permitidos
        If ListaDesplazamientosPermitidos IsNot Nothing Then
          ListaDesplazamientosPermitidos.Clear()
          ListaDesplazamientosPermitidos = Nothing
        End If

        'Liberamos los componentes de la clase padre
        MyBase.Dispose(True)
      End If

    End If
  End Sub

#End Region


End Class
