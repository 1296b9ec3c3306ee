' Defines an exception that carries the affine-cipher inputs in effect when a key calculation
' failed: key, shift, modulus and the original and cipher dictionaries. The richer constructors
' pass all of these to GenerarMensaje, which builds a multi-line diagnostic report that becomes
' the base Message. The same values are then copied into public properties so a handler can read
' them directly. The message-only constructors keep the caller's text as the message, zero the
' numeric properties and leave both dictionaries Nothing.
Imports System.Globalization
Imports System.IO

''' <summary>Clase que se usa para lanzar excepciones en INCidentes de cálculos pesadas en cifrado con clave</summary>
<Serializable()> Public Class CifradoExcepction
  Inherits Exception

#Region "Datos de los diccionarios"

  ''' <summary>La clave con la que se CIFRA
  ''' Un valor numérico superior a uno</summary>
  Public Property Clave As Byte

  ''' <summary>El desplazamiento [k] del alfabeto que se usa para la suma</summary>
  Public Property Desplazamiento As Byte

  ''' <summary>el módulo (el número de caracteres del diccionario sobre el que se usará)</summary>
  Public Property ModuloDeCifrado As Byte

  ''' <summary>El diccionario original</summary>
  Public Property DiccionarioOriginal As DiccionarioOriginalSingleton

  ''' <summary>El diccionario Cifrado</summary>
  Public Property DiccionarioCifrado As DiccionarioCifradoSingleton

#End Region

#Region "Generador de mensajes"

  ''' <summary>
  ''' Shared because it is evaluated inside the MyBase.New argument list, before the instance
  ''' exists. Each broken rule is written as a "Problema" line rather than stopping, so one report
  ''' can list several issues.
  ''' </summary>
  Private Shared Function GenerarMensaje(
             paramClaveByte As Byte,
             paramDesplazamientoByte As Byte,
             paramModuloDeCifradoByte As Byte,
             paramDiccionarioOriginal As DiccionarioOriginalSingleton,
             paramDiccionarioCifrado As DiccionarioCifradoSingleton,
             paramMensajeDeErrorString As String,
             paramExcepcion As Exception) As String
    Using sw As New StringWriter(CultureInfo.CurrentCulture)
      'Encabezado
      sw.WriteLine("----")
      ' Uses the current culture's "F" full date/time pattern, so the header text depends on both
      ' the machine's culture and the moment the exception is built.
      sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
      ' DeclaringType resolves to the type that declares this method, so the header names
      ' CifradoExcepction, while the next two lines describe Clave.
      sw.WriteLine("{0,-16} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
      sw.WriteLine("La clase [Clave] contiene la información necesaria para ")
      sw.WriteLine("hacer cifrados /descifrados con la cifra AFIN")

      'Los datos que generaron la excepción
      sw.WriteLine("Datos de esta clase")
      'Control de la inversión para el cifrado
      'Resolver la clave:
      'Restricciones
      '1. La [Clave] no puede ser un numero negativo
      sw.WriteLine("La [Clave]: [{0}]", paramClaveByte)
      Dim blValoresNegativoClave As Boolean
      If paramClaveByte < 0 Then
        sw.WriteLine(" - Problema - La [Clave]: [{0}] tiene un valor negativo", paramClaveByte)
        blValoresNegativoClave = True
      End If

      '2. La [Clave] no puede ser mayor que el [Modulo Algebraico de Cifrado]
      If paramClaveByte > paramModuloDeCifradoByte Then
        sw.WriteLine(" - Problema - La [Clave]: [{0}] tiene un valor superior al [ModuloDeCifrado]: [{1}] ", paramClaveByte, paramModuloDeCifradoByte)
        blValoresNegativoClave = True
      End If

      'Restricciones El desplazamiento
      '1. El [Desplazamiento] no puede ser un numero negativo
      sw.WriteLine("El [Desplazamiento]: [{0}]", paramDesplazamientoByte)
      Dim blValoresNegativoDesplazamiento As Boolean
      If paramDesplazamientoByte < 0 Then
        sw.WriteLine(" - Problema - El [Desplazamiento]: [{0}] tiene un valor negativo", paramDesplazamientoByte)
        blValoresNegativoDesplazamiento = True
      End If

      '2. El [Desplazamiento] no puede ser mayor que el [Modulo Algebraico de Cifrado]
      If paramDesplazamientoByte > paramModuloDeCifradoByte Then
        sw.WriteLine(" - Problema - El [Desplazamiento]: [{0}] tiene un valor superior al [ModuloDeCifrado]: [{1}] ", paramDesplazamientoByte, paramModuloDeCifradoByte)
        blValoresNegativoDesplazamiento = True
      End If

      'Restricciones modulo algebraico
      sw.WriteLine("El [ModuloDeCifrado]: [{0}]", paramModuloDeCifradoByte)
      Dim blValoresNegativoModuloDeCifrado As Boolean
      'El [ModuloAlgebraicoDeCrifrado] no puede ser un numero cero
      If paramModuloDeCifradoByte = 0 Then
        sw.WriteLine(" - Problema - El [ModuloDeCifrado]: [{0}] tiene un valor cero (0)", paramModuloDeCifradoByte)
        blValoresNegativoModuloDeCifrado = True
      End If

      'El [ModuloAlgebraicoDeCrifrado] no puede ser un numero negativo
      If paramModuloDeCifradoByte < 0 Then
        sw.WriteLine(" - Problema - El [ModuloDeCifrado]: [{0}] tiene un valor negativo", paramModuloDeCifradoByte)
        blValoresNegativoModuloDeCifrado = True
      End If

      sw.WriteLine("Restricciones:")

      'IMPORTANTE
      'Clave y el desplazamiento
      Dim isCoprimo As Boolean
      ' The coprime check is skipped only when both the key and the shift are flagged. If only one
      ' is out of range, for example key 30 over modulus 27 with shift 5, the check still runs and
      ' its True/False is printed.
      If blValoresNegativoClave AndAlso blValoresNegativoDesplazamiento Then
        sw.WriteLine("Por error No se comprueba: La [Clave] y el [Desplazamiento] deben ser primos entre si para que exista un inverso ")
      Else
        ' The Byte values widen to Integer for the shared helper, which delegates to the Euclides
        ' utility.
        isCoprimo = ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(paramClaveByte, paramDesplazamientoByte)
        sw.WriteLine("La [Clave]: [{0,3}] y el [Desplazamiento]:  [{1,3}] deben ser primos entre si para que exista un inverso [{2}]", paramClaveByte, paramDesplazamientoByte, isCoprimo)
      End If

      'La clave y el Modulo [ModuloDeCifrado]
      If blValoresNegativoClave AndAlso blValoresNegativoModuloDeCifrado Then
        sw.WriteLine("Por error No se comprueba: La [Clave] y el [ModuloDeCifrado] deben ser primos entre si ")
      Else
        isCoprimo = ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(paramClaveByte, paramModuloDeCifradoByte)
        sw.WriteLine("La [Clave]: [{0,3}] y el [ModuloDeCifrado]: [{1,3}] deben ser primos entre si [{2}].", paramClaveByte, paramModuloDeCifradoByte, isCoprimo)
      End If

      'El diccionario original:
      sw.WriteLine("Diccionarios:")
      ' Nothing is tested before Count, so Count is never read through a null reference. Nothing
      ' and an empty dictionary get different report lines.
      If paramDiccionarioOriginal Is Nothing Then
        sw.WriteLine(" - Problema :  El diccionario original tiene un valor NULL")
      ElseIf paramDiccionarioOriginal.Count = 0 Then
        sw.WriteLine(" - Problema :  El diccionario original NO tiene contenido, tiene cero (0) elementos")
      Else
        sw.WriteLine("Diccionario original OK, tiene [{0}] elementos", paramDiccionarioOriginal.Count)
      End If

      ' ConvertirClave throws with this class while passing Nothing for the cipher dictionary and
      ' 0 for the shift. Those reports therefore show shift 0 and the NULL cipher-dictionary line.
      If paramDiccionarioCifrado Is Nothing Then
        sw.WriteLine(" - Problema :  El diccionario Cifrado tiene un valor NULL")
      ElseIf paramDiccionarioCifrado.Count = 0 Then
        sw.WriteLine(" - Problema :  El diccionario Cifrado NO tiene contenido, tiene cero (0) elementos")
      Else
        sw.WriteLine("Diccionario Cifrado OK, tiene [{0}] elementos", paramDiccionarioCifrado.Count)
      End If

      sw.WriteLine("----")

      'El error
      sw.WriteLine("Datos del error")
      ' The caller's own message appears only if it contains non-whitespace text. The
      ' system-exception section below is always written.
      If Not String.IsNullOrWhiteSpace(paramMensajeDeErrorString) Then
        sw.WriteLine("Mensaje de error:")
        sw.WriteLine(paramMensajeDeErrorString)
      End If
      sw.WriteLine("Mensaje de error del sistema:")
      ' When no inner exception is supplied, the report still prints the section with a null
      ' notice. This happens every time the six-parameter constructor is used.
      If paramExcepcion Is Nothing Then
        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
      Else
        If paramExcepcion.GetType Is Nothing Then
          sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
        Else
          sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
        End If
        sw.WriteLine("Message: [{0}]", paramExcepcion.Message)
      End If

      sw.WriteLine()
      sw.WriteLine("/ Eof")
      sw.Flush()

      ' The text is read with ToString inside the Using block, before the writer is disposed.
      Return sw.ToString
    End Using

  End Function

#End Region

#Region "Constructores"

  ''' <summary>
  ''' Used by AuxCalcularClavesPermitidas. The properties end up 0 and Nothing, so a handler sees
  ''' the same values as a real zero key or modulus.
  ''' </summary>
  Public Sub New(message As String)
    MyBase.New(message)
    Me.Clave = 0
    Me.Desplazamiento = 0
    Me.ModuloDeCifrado = 0
    Me.DiccionarioOriginal = Nothing
    Me.DiccionarioCifrado = Nothing
  End Sub

  Public Sub New(message As String, inner As Exception)
    MyBase.New(message, inner)
    Me.Clave = 0
    Me.Desplazamiento = 0
    Me.ModuloDeCifrado = 0
    Me.DiccionarioOriginal = Nothing
    Me.DiccionarioCifrado = Nothing
  End Sub

  Public Sub New(
             paramClaveByte As Byte,
             paramDesplazamientoByte As Byte,
             paramModuloDeCifradoByte As Byte,
             paramDiccionarioOriginal As DiccionarioOriginalSingleton,
             paramDiccionarioCifrado As DiccionarioCifradoSingleton,
             paramMensajeDeErrorString As String,
             paramExcepcion As Exception)
    ' The report is generated first and passed as Message. The same paramExcepcion also becomes
    ' InnerException, so its message appears both inside the report and in the chain.
    MyBase.New(GenerarMensaje(paramClaveByte, paramDesplazamientoByte, paramModuloDeCifradoByte, paramDiccionarioOriginal, paramDiccionarioCifrado, paramMensajeDeErrorString, paramExcepcion), paramExcepcion)
    Me.Clave = paramClaveByte
    Me.Desplazamiento = paramDesplazamientoByte
    Me.ModuloDeCifrado = paramModuloDeCifradoByte
    Me.DiccionarioOriginal = paramDiccionarioOriginal
    Me.DiccionarioCifrado = paramDiccionarioCifrado
  End Sub

  Public Sub New(
             paramClaveByte As Byte,
             paramDesplazamientoByte As Byte,
             paramModuloDeCifradoByte As Byte,
             paramDiccionarioOriginal As DiccionarioOriginalSingleton,
             paramDiccionarioCifrado As DiccionarioCifradoSingleton,
             paramMensajeDeErrorString As String)
    ' Passes Nothing as the exception to GenerarMensaje and uses the base constructor without an
    ' inner exception. InnerException is therefore Nothing, and the report always contains the
    ' null-exception line.
    MyBase.New(GenerarMensaje(paramClaveByte, paramDesplazamientoByte, paramModuloDeCifradoByte, paramDiccionarioOriginal, paramDiccionarioCifrado, paramMensajeDeErrorString, Nothing))
    Me.Clave = paramClaveByte
    Me.Desplazamiento = paramDesplazamientoByte
    Me.ModuloDeCifrado = paramModuloDeCifradoByte
    Me.DiccionarioOriginal = paramDiccionarioOriginal
    Me.DiccionarioCifrado = paramDiccionarioCifrado
  End Sub

#End Region

End Class
