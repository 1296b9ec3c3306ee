Imports System.Globalization
Imports Dll_Infraestructura2026

''' <summary>
''' Clase que contiene los datos de [Entrada] del cifra afin
'''
'''Esto son:
'''-- La clave con la que se CIFRA  
'''-- El desplazamiento [k] del alfabeto que se usa para la suma
'''-- El modulo de Cifrado.
'''
'''También, por razones de rendimiento, esta clase obtendrá 
'''los datos necesarios para cifrar un grupo de datos usando un 
'''único [DicionarioCifrado].
'''
'''-- El diccionario original ordenado 
'''-- El diccionario Cifrado 
'''
'''Cada uno de estos datos se llamara [Parámetro de Cifrado] y es
''' - obtenido de forma automática.
''' - obtenido con funciones.
'''
'''Cada uno de estos datos se llamara [Parámetro de Cifrador]
'''A partir del [Parámetro de cifrador] se obtiene el [Parámetro de Cifrado]
'''
'''Ambos conjuntos se llamara "carácterísticas del cifrador"
'''
'''Estos valores que se calculan a partir de los [Parámetros de Cifrador]
'''se llaman [Datos Calculados].
''' - SIEMPRE y TODOS son calculados automáticamente.
''' - SIEMPRE y TODOS son calculados con funciones.
''' 
''' TODOS los datos de la clase [Clave] (Parámetros de Cifrado y Datos Calculados)
''' serán tratados como propiedades de la clase clave, estas propiedades 
''' serán de solo lectura y se podrán modificar cuando las propiedades lo indiquen 
''' con la palabra reservada [Set]. 
''' 
''' Finalmente, estas propiedades públicas estarán en español para
''' poder trabajar con estos datos en el diseño gráfico y funciones.
'''
'''Este es el conjunto de datos [datos_de_entrada]
''' 
''' </summary>
Public Class Clave
  Implements IDisposable

#Region "Datos de entrada de un Cifra afin"

  'A/
  ''' <summary>
  ''' La clave con la que se CIFRA
  ''' Un valor numérico superior a uno
  ''' </summary>
  Public Property Clave As Byte

  'k
  ''' <summary>
  ''' El desplazamiento [k] del alfabeto que se usa para la suma
  ''' </summary>
  Public Property Desplazamiento As Byte

	'n
	''' <summary>
	''' el módulo (el número de caracteres del diccionario sobre el que se usará)
	''' </summary>
	Public Property ModuloDeCifrado As Byte

  ''' <summary>El diccionario original</summary>
  Public Property DiccionarioOriginal As DiccionarioOriginalSingleton

  'E
  ''' <summary>El diccionario Cifrado</summary>
  Public Property DiccionarioCifrado As DiccionarioCifradoSingleton

#End Region

#Region "Constructores"

  'Constructor principal
  'Protegido para que nadie más lo pueda usar
  ''' <summary>Constructor por defecto</summary>
  Protected Sub New()
    'Alimentar los Elementos del Diccionario a partir de la clave
    'Inicialización
    Me.Clave = 0
    Me.Desplazamiento = 0
    Me.ModuloDeCifrado = 0
    ' Every instance built through this constructor, ClaveCalculoEntradaDatos included, gets a
    ' dictionary from CreateNew. ConvertirClave and AuxCalculosEntradaDatos later overwrite it.
    Me.DiccionarioOriginal = DiccionarioOriginalSingleton.CreateNew()
    ' Stays Nothing until a passphrase is converted, so a report on an unconverted instance flags
    ' it as an error.
    Me.DiccionarioCifrado = Nothing
  End Sub

  ''' <summary>Constructor angular a partir de una cadena de texto.
  ''' (La clave es una cadena de caracteres simple "Mi clave de prueba")
  ''' </summary>
  ''' <param name="paramClaveString"></param>
  Public Sub New(paramClaveString As String)
    ' Chains to the protected constructor first; the values it sets are then overwritten by the
    ' converted passphrase.
    Me.New()
    Me.AuxCalculosEntradaDatos(paramClaveString)
  End Sub

  ''' <summary>Constructor clonador</summary>
  Public Sub New(paramObjClave As Clave)
    ' This constructor does not chain to New(), so no new dictionary is created. Both dictionaries
    ' move from the source to the clone, so disposing the source no longer disposes them.
    ' ResultadoValidacion is not copied, so the clone is validated afresh.
    ArgumentNullException.ThrowIfNull(paramObjClave, NameOf(paramObjClave))

    'Inicialización
    Me.Clave = paramObjClave.Clave
    Me.Desplazamiento = paramObjClave.Desplazamiento
    Me.ModuloDeCifrado = paramObjClave.ModuloDeCifrado
    'El diccionario original y el cifrado Debemos cambiar su titularidad del padre a este hijo
    Me.DiccionarioOriginal = paramObjClave.DiccionarioOriginal
    Me.DiccionarioCifrado = paramObjClave.DiccionarioCifrado
    paramObjClave.DiccionarioOriginal = Nothing
    paramObjClave.DiccionarioCifrado = Nothing
  End Sub

#End Region

#Region "Calculos auxiliares"

  ''' <summary>Subrutina que calcula los datos de [Entrada]</summary>
  Private Sub AuxCalculosEntradaDatos(paramClaveString As String)
    'Alimentar los Elementos del Diccionario a partir de la clave
    Dim objClaveCalculoEntradaDatos As ClaveCalculoEntradaDatos = ClaveCalculoEntradaDatos.CreateNew
    ' Any CifradoExcepction from the conversion propagates out of the constructor. The helper is
    ' not disposed here, because disposing it would dispose the dictionaries copied below.
    objClaveCalculoEntradaDatos.ConvertirClave(paramClaveString)

    Me.Clave = objClaveCalculoEntradaDatos.Clave
    Me.Desplazamiento = objClaveCalculoEntradaDatos.Desplazamiento
    Me.ModuloDeCifrado = objClaveCalculoEntradaDatos.ModuloDeCifrado
    Me.DiccionarioOriginal = objClaveCalculoEntradaDatos.DiccionarioOriginal
    Me.DiccionarioCifrado = objClaveCalculoEntradaDatos.DiccionarioCifrado
  End Sub

#End Region

#Region "Validaciones"

  ''' <summary>
  ''' Informe del estado:
  ''' - Compila los datos de los [datos de entrada de un Cifra afin]
  ''' - Hace un diagnóstico de los valores
  ''' - Obtiene un estado de la clase
  ''' </summary> 
  ''' <returns>
  ''' Un [string] con todos los informes de estado
  ''' </returns>
  Friend Function ToInforme() As String
    ' Constant True; the coprimality results are compared against it.
    Dim blEstadoDeLaClase As Boolean = True
    ' Reset on entry. At the end it is replaced with a result built from boolisOK and the report
    ' text.
    Me.ResultadoValidacion = ValidationResult2026.ValidResult
    Dim boolisOK As Boolean = True

    Dim aux As String = String.Empty

    Try
      Using sw As New IO.StringWriter(CultureInfo.CurrentCulture)
        sw.WriteLine("----")
        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
        sw.WriteLine("{0,-16} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        sw.WriteLine("La clase [Clave] contiene la información necesaria para ")
        sw.WriteLine("hacer cifrados /descifrados con la cifra AFIN")

        sw.WriteLine("Datos de esta clase")
        'Control de la inversión para el cifrado
        'Resolver la clave:
        'Restricciones
        '1. La [Clave] no puede ser un numero negativo
        Dim blValoresNegativoClave As Boolean
        If Me.Clave < 0 Then
          sw.WriteLine(" - ERROR - Regla de negocio - La [Clave]: [{0,3}] tiene un valor negativo", Me.Clave)
          blValoresNegativoClave = True
          boolisOK = False
        End If

        '2. La [Clave] no puede ser mayor que el [Modulo de Cifrado]
        If Me.Clave > Me.ModuloDeCifrado Then
          ' Uses greater-than, so a key equal to the modulus passes this check and the coprime
          ' test with the modulus decides.
          sw.WriteLine(" - ERROR - Regla de negocio - La [Clave]:[{0,3}] tiene un valor superior al [ModuloDeCifrado]: [{1}] ", Me.Clave, Me.ModuloDeCifrado)
          blValoresNegativoClave = True
          boolisOK = False
        End If

        ' Printed only when neither key check above failed.
        If Not blValoresNegativoClave Then sw.WriteLine("La [Clave] OK.: [{0,3}]", Me.Clave)

        'Restricciones desplazamiento
        '1. El [Desplazamiento] no puede ser un numero negativo
        Dim blValoresNegativoDesplazamiento As Boolean
        If Me.Desplazamiento < 0 Then
          sw.WriteLine(" - ERROR - Regla de negocio - El [Desplazamiento]: [{0,3}] tiene un valor negativo", Me.Desplazamiento)
          blValoresNegativoDesplazamiento = True
          boolisOK = False
        End If

        '2. El [Desplazamiento] no puede ser mayor que el [Modulo de Cifrado]
        If Me.Desplazamiento > Me.ModuloDeCifrado Then
          sw.WriteLine(" - ERROR - Regla de negocio - El [Desplazamiento]: [{0,3}] tiene un valor superior al [ModuloDeCifrado]: [{1}] ", Me.Desplazamiento, Me.ModuloDeCifrado)
          blValoresNegativoDesplazamiento = True
          boolisOK = False
        End If

        If Not blValoresNegativoDesplazamiento Then sw.WriteLine("El [Desplazamiento] OK.: [{0,3}]", Me.Desplazamiento)

        'Restricciones Modulo de Cifrado
        sw.WriteLine(" - El [ModuloDeCifrado]: [{0,3}]", Me.ModuloDeCifrado)
        Dim blValoresNegativoModuloDeCifrado As Boolean
        'El [ModuloDeCrifrado] no puede ser un numero cero
        If Me.ModuloDeCifrado = 0 Then
          sw.WriteLine(" - ERROR - Regla de negocio - El [ModuloDeCifrado]: [{0,3}] tiene un valor cero (0)", Me.ModuloDeCifrado)
          blValoresNegativoModuloDeCifrado = True
          boolisOK = False
        End If

        'El [ModuloDeCrifrado] no puede ser un numero negativo
        If Me.ModuloDeCifrado < 0 Then
          sw.WriteLine(" - ERROR - Regla de negocio - El [ModuloDeCifrado]: [{0,3}] tiene un valor negativo", Me.ModuloDeCifrado)
          blValoresNegativoModuloDeCifrado = True
          boolisOK = False
        End If

        If Not blValoresNegativoModuloDeCifrado Then sw.WriteLine("El [ModuloDeCifrado] OK.: [{0,3}]", Me.ModuloDeCifrado)

        sw.WriteLine("Restricciones:")

        'IMPORTANTE
        'Clave y el desplazamiento
        Dim isCoprimo As Boolean
        ' Both flags must be set to skip the test. If only the key or only the shift failed,
        ' coprimality is still checked and reported.
        If blValoresNegativoClave AndAlso blValoresNegativoDesplazamiento Then
          sw.WriteLine("Error en La [Clave]  y/o en el [Desplazamiento] Existe un error en sus valores ")
          boolisOK = False
        Else
          isCoprimo = ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(Me.Clave, Me.Desplazamiento)
          If isCoprimo = blEstadoDeLaClase Then
            sw.WriteLine("Todo OK. - La [Clave]: [{0,3}] y el [Desplazamiento]:  [{1,3}] sonCoprimos  [{2}]", Me.Clave, Me.Desplazamiento, isCoprimo)
          Else
            sw.WriteLine("ERROR - Regla de negocio - La [Clave]: [{0,3}] y el [Desplazamiento]:  [{1,3}] NO sonCoprimos  [{2}]. Deben ser primos entre si para que exista un inverso", Me.Clave, Me.Desplazamiento, isCoprimo)
            boolisOK = False
          End If
        End If

        'La clave y el Modulo [ModuloDeCifrado]
        If blValoresNegativoClave AndAlso blValoresNegativoModuloDeCifrado Then
          sw.WriteLine("Error en La [Clave] y/o en el [ModuloDeCifrado] Existe un error en sus valores  ")
          boolisOK = False
        Else
          ' This test is what guarantees that an inverse of the key modulo n exists for
          ' deciphering.
          isCoprimo = ClaveCalculoCoprimos.IsNumerosPrimosEntreSi(Me.Clave, Me.ModuloDeCifrado)
          If isCoprimo = blEstadoDeLaClase Then
            sw.WriteLine("Todo OK. - La [Clave]: [{0,3}] y el [ModuloDeCifrado]: [{1,3}] Son primos entre si [{2}].", Me.Clave, Me.ModuloDeCifrado, isCoprimo)
          Else
            sw.WriteLine("ERROR - Regla de negocio - La [Clave]: [{0,3}] y el [ModuloDeCifrado]: [{1,3}] NO sonCoprimos [{2}].", Me.Clave, Me.ModuloDeCifrado, isCoprimo)
            boolisOK = False
          End If
        End If

        'El diccionario original:
        sw.WriteLine("Diccionarios:")
        ' The dictionary checks run even after parameter errors, so one report lists every
        ' problem.
        If Me.DiccionarioOriginal Is Nothing Then
          sw.WriteLine("ERROR - Regla de negocio:  El diccionario original tiene un valor NULL")
          boolisOK = False
        ElseIf Me.DiccionarioOriginal.Count = 0 Then
          sw.WriteLine("ERROR - Regla de negocio:  El diccionario original NO tiene contenido, tiene CERO (0) elementos")
          boolisOK = False
        Else
          sw.WriteLine("Diccionario original OK, tiene [{0}] elementos", Me.DiccionarioOriginal.Count)
        End If

        If Me.DiccionarioCifrado Is Nothing Then
          sw.WriteLine("ERROR - Regla de negocio:  El diccionario Cifrado tiene un valor NULL")
          boolisOK = False
        ElseIf Me.DiccionarioCifrado.Count = 0 Then
          sw.WriteLine("ERROR - Regla de negocio:  El diccionario Cifrado NO tiene contenido, tiene CERO (0) elementos")
          boolisOK = False
        Else
          sw.WriteLine("Diccionario Cifrado OK, tiene [{0}] elementos", Me.DiccionarioCifrado.Count)
        End If

        sw.Flush()
        aux = sw.ToString
      End Using
    Catch ex As Exception
      ' Any exception while writing replaces the whole report with its message and marks the
      ' result invalid.
      aux = ex.Message
      boolisOK = False
    End Try

    'Cargamos el objeto de validación
    Me.ResultadoValidacion = New ValidationResult2026(boolisOK, aux)

    'Devolvemos el control
    Return aux
  End Function

  ''' <summary>El resultado de la validación de la clave de cifrado, campo privada</summary>
  Private _ResultadoValidacion As ValidationResult2026 = Nothing
  ''' <summary>El resultado de la validación de la clave de cifrado, campo publica.
  ''' Si es <see cref="Nothing"/> la clave no ha sido validada.
  ''' Si no es <see cref="Nothing"/> - la clave ha sido validada.
  '''</summary>
  Public Property ResultadoValidacion As ValidationResult2026
    Get
      Return _ResultadoValidacion
    End Get
    Set(value As ValidationResult2026)
      _ResultadoValidacion = value
    End Set
  End Property

  ''' <summary>Función que valida la clave de cifrado y devuelve el resultado.</summary>
  Public Function Validate() As ValidationResult2026
    'Inicializamos el resultado de validación.
    Me.ResultadoValidacion = ValidationResult2026.ValidResult()

    'Obtenemos el resultado
    Me.ToInforme()
    ' Always recomputes, so the result reflects the current property values, unlike IsValid.
    Return Me.ResultadoValidacion
  End Function

  ''' <summary>Propiedad que indica si la [clave] esta validada.</summary>
  ''' <returns>
  '''  True clave validada<para/>
  ''' False clave invalidada
  ''' </returns>
  Public ReadOnly Property IsValid As Boolean
    Get
      'LLamada perezosa
      If Me.ResultadoValidacion Is Nothing Then Me.ToInforme()
      ' Validation runs only while ResultadoValidacion is Nothing. The properties are settable, so
      ' after a change IsValid keeps the old result until Validate is called.
      Return Me.ResultadoValidacion.IsValid
    End Get
  End Property

	#End Region

#Region "Dispose"

  Private campoDisposedValue As Boolean
  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return Me.campoDisposedValue
    End Get
  End Property

  Protected Overridable Sub Dispose(paramQuienMellama As Boolean)
    ' Dispose(False) does nothing. Only the first Dispose(True) releases anything.
    If Not Me.campoDisposedValue Then
      If paramQuienMellama Then
        'Liberar los objetos que implementan [IDisposable]
        Me.campoDisposedValue = True
        'Estos recursos serán los que contengan [más recursos.]
        'El diccionario original
        If Me.DiccionarioOriginal IsNot Nothing Then
          ' These dictionaries may also be referenced by clones made with the copy constructor,
          ' which lose them too.
          Me.DiccionarioOriginal.Dispose()
          Me.DiccionarioOriginal = Nothing
        End If
        'El diccionario Cifrado 
        If Me.DiccionarioCifrado IsNot Nothing Then
          Me.DiccionarioCifrado.Dispose()
          Me.DiccionarioCifrado = Nothing
        End If

        'Liberar las variables
        Me.Clave = 0
        Me.Desplazamiento = 0
        Me.ModuloDeCifrado = 0

      End If
    End If
  End Sub

  ''' <summary>Metodo que libera las referencias 
  ''' y los objetos usados por esta clase.</summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region


End Class
