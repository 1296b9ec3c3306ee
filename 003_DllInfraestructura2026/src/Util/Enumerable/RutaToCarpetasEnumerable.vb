Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO

Imports Dll_Infraestructura2026.Util.Directorios
Namespace Util.Enumerable

    ''' <summary>
    ''' ----
    ''' Clase Enumerable que permite manejar cada uno de los componentes
    ''' de una ruta válida del sistema operativo Windows.
    ''' 
    ''' [Componentes de una ruta] Son secuencias de caracteres separados con el 
    ''' marcador de directorios.
    ''' 
    ''' Caracteres de separación recomendados por Microsoft:
    '''         System.IO.Path.AltDirectorySeparatorChar = "/" (normalmente)
    '''         System.IO.Path.DirectorySeparatorChar    = "\" (opción preferente) 
    '''  
    ''' De tipo NON-Uri
    ''' Uso interno. Casos de uso.
    ''' La clase Utilidades
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Style", "IDE0021:Usar cuerpo de expresión para el constructor")>
    <CodeAnalysis.SuppressMessage("Style", "IDE0022:Usar cuerpo de expresión para el método")>
    <CodeAnalysis.SuppressMessage("Style", "IDE0025:Usar cuerpo de expresión para la propiedad")>
    Public Class RutaToCarpetasEnumerable
        Implements IEnumerable(Of String)
        Implements IDisposable


#Region "Propiedades - Variables - Constructor"

        ''' <summary>
        ''' Este valor, se inicializa desde el constructor.
        ''' Este valor de la variable, no puede cambiar, 
        ''' de forma que sólo se define el método Get (leer)
        ''' </summary>
        ''' <returns>string</returns>
        Public ReadOnly Property CadenaOriginal As String = String.Empty

        ''' <summary>
        ''' El valor de esta propiedad, se inicializa en el 
        ''' proceso de construir el enumerador. 
        ''' </summary>
        ''' <returns>String. Ya que no todas las rutas, llevan el código de raiz de unidad</returns>
        Public ReadOnly Property GetPathRoot As String
            Get
                ' Empty until the generic GetEnumerator has run, because only that method stores
                ' the enumerator. Enumerating through the non-generic IEnumerable leaves all three
                ' of these properties as they were. After several calls they reflect the most
                ' recent enumerator.
                Dim salida As String = String.Empty
                If (campoAuxRutaToCarpetasEnumerator IsNot Nothing) Then
                    salida = campoAuxRutaToCarpetasEnumerator.GetPathRoot
                End If
                Return salida
            End Get
        End Property


        ''' <summary>
        ''' For a bare drive root such as "C:\" this holds the root itself. Otherwise it holds what
        ''' Path.GetDirectoryName returned for the trimmed path.
        ''' </summary>
        Public ReadOnly Property GetDirectoryName As String
            Get
                Dim salida As String = String.Empty
                If (campoAuxRutaToCarpetasEnumerator IsNot Nothing) Then
                    salida = campoAuxRutaToCarpetasEnumerator.GetDirectoryName
                End If
                Return salida
            End Get
        End Property

        ''' <summary>
        ''' The path after its root has been cut off, still with its separators. For example, it is
        ''' "users\carpeta\" when the root is "C:\".
        ''' </summary>
        Public ReadOnly Property GetDirectoryNameSinRoot As String
            Get
                Dim salida As String = String.Empty
                If (campoAuxRutaToCarpetasEnumerator IsNot Nothing) Then
                    salida = campoAuxRutaToCarpetasEnumerator.GetDirectoryNameSinRoot
                End If
                Return salida
            End Get
        End Property


        ''' <summary>
        ''' Campo de memoria, en el que se memoriza el clase de 
        ''' Enumerador de esta clase de Enumerables. Dicha clase
        ''' está definida en la sección de [Clases Internas] de 
        ''' este mismo archivo.
        ''' </summary>
        ''' <remarks></remarks>
        Private campoAuxRutaToCarpetasEnumerator As AuxRutaToCarpetasEnumerator = Nothing

        ''' <summary>
        ''' Se da un valor por defecto de string.empty
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramRutaOriginal As String)
            ' The value is kept as received, with no check. A null, empty or blank path is only
            ' rejected when GetEnumerator is called.
            Me.CadenaOriginal = paramRutaOriginal
            'No aprovecho para asignar la ruta al enunerador,
            ' debido a que la responsabilidad de este constructor, es
            ' sólo tener en cuenta el valor recibido.
        End Sub

        ''' <summary>
        ''' Desarrollo del patrón [dispose]
        ''' </summary>
        ''' <remarks></remarks>
        Private campoDisposedValue As Boolean
#End Region

#Region "Métodos de IEnumerable"
        ''' <summary>Returns an enumerator that iterates through a collection.</summary>
        ''' <returns>An <see cref="T:System.Collections.IEnumerator" /> object that can be used to iterate through the collection.</returns>
        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            '====================================================

            If (String.IsNullOrWhiteSpace(CadenaOriginal) = True) Then
                ' La cadena original, está expresivamente mal.
                ' Por tanto, se dispara una excepcion que reconoce
                ' el error del proceso.

                Dim msgError As String
                ' A blank path is refused here rather than in the constructor. So building the
                ' object never throws, but enumerating it does. This includes after Dispose, which
                ' sets the path to Nothing.
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}",
                                 Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Problemas al realizarse intentar obtener el enumerador")
                    sw.WriteLine("----")
                    sw.WriteLine("Valores de trabajo de la clase")
                    sw.WriteLine("Problema originado en el constructor de la clase")
                    sw.WriteLine("La cadena original, tiene un valor NULL, Empty o WhiteSpace")
                    sw.WriteLine("Observación")
                    sw.WriteLine("La clase cliente, se tiene que encargar de que se reciba una cadena valida")
                    sw.WriteLine("revisa el proceso de instanciación de esta clase y comprueba el texto recibido")
                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    msgError = sw.ToString()
                End Using
                ' The parameter name passed is the method name, since the bad value came from the
                ' constructor.
                Throw New ArgumentException(msgError, NameOf(GetEnumerator))
            End If

            ' Preparo el enumerador de este enumerable de la primera carpeta de esta instancia....
            campoAuxRutaToCarpetasEnumerator = New AuxRutaToCarpetasEnumerator(CadenaOriginal)

            ' Each call builds a fresh enumerator over the same path and replaces the stored one,
            ' so the path is parsed again on every For Each.
            Return campoAuxRutaToCarpetasEnumerator
        End Function

        ''' <summary>Returns an enumerator that iterates through a collection.</summary>
        ''' <returns>An <see cref="T:System.Collections.IEnumerator" /> object that can be used to iterate through the collection.</returns>
        Private Function GetEnumerator_ICollection() As IEnumerator Implements IEnumerable.GetEnumerator
            ' This path has no blank check. A blank path gives an enumerator with no items instead
            ' of an ArgumentException. The enumerator is not stored, so the root and directory
            ' properties do not change.
            Dim objetoEnumerador As IEnumerator
            Try
                objetoEnumerador = New AuxRutaToCarpetasEnumerator(CadenaOriginal)

            Catch ex As Exception
                Dim msgError As String
                Using sw As New StringWriter
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}",
                                 Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Clase: Enumerador que separa una ruta en sus carpetas.")
                    sw.WriteLine("La ruta recibida tiene algún problema.")
                    sw.WriteLine("[{0}]", CadenaOriginal)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Mensaje de error del sistema:")
                    If (ex Is Nothing) Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")

                    Else

                        If (ex.GetType Is Nothing) Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                        End If

                        sw.WriteLine("Message: [{0}]", ex.Message)

                    End If

                    sw.WriteLine("/ Eof")
                    sw.Flush()
                    msgError = sw.ToString()
                End Using
                ' Every failure, including the ArgumentException for refused roots, is rewrapped
                ' as a plain Exception whose message carries the path. The original stays
                ' reachable as InnerException.
                Throw New Exception(msgError, ex)
            End Try
            Return objetoEnumerador
        End Function


#End Region

#Region "Dispose de esta clase"
        ''' <summary>
        ''' Desarrollo del patrón [dispose]
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Reservo memoria??
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            'si has llamado a esta zona, sabrás cuando se realiza la limpieza
            If campoDisposedValue = False Then
                ' The flag is set first, so a second Dispose call does nothing.
                campoDisposedValue = True
                If paramQuienMeLLama = True Then
                    'Aquí dejar los procedimientos de limpieza (eliminación de los objetos.
                    ' Si true, se trata de una llamada directa ...

                End If
                ' Si false, me ha llamado el Garbage Collector 
                '    ... no vayas buscado cosas en el patio de mi casa.

                ' Ponemos a NuLL los objetos y las referencias (si las hubiese..)
                _CadenaOriginal = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Desarrollo del patrón [dispose]
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(paramQuienMeLLama As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region "Clase Interna"
        ''' <summary>
        ''' Esta estructura es el tipo que se envía al llamar a IEnumerable.getEnumerador
        ''' </summary>
        Private Class AuxRutaToCarpetasEnumerator
            Implements IEnumerator(Of String)
            Implements IDisposable
            '
#Region "Propiedades - Variables -Constructor"

            ''' <summary>
            ''' Es la matriz que contiene las carpetas a enumerar
            ''' en esta Enumerable. Se debe rellenar en el constructor.
            ''' </summary>
            ''' <remarks>Si, campoCadenaDeTrabajo estaba inicializado a string.empty,
            ''' campoMatrizConLasLineasSeparadas, se tiene que inicializar en la 
            ''' posición '0 de la matriz.</remarks>
            Dim campoMatrizConLasLineasSeparadas() As String = Array.Empty(Of String)

            ''' <summary>
            ''' Es un valor que indica donde está el control de lectura
            ''' de este enumerador.
            ''' </summary>
            ''' <remarks>El valor, inicialmente es -1</remarks>
            Dim campoPosicionExtraccion As Integer = -1

            Public ReadOnly Property GetPathRoot As String
            Public ReadOnly Property GetDirectoryName As String
            Public ReadOnly Property GetDirectoryNameSinRoot As String

            ''' <summary>
            ''' Se trata en esta clase interna del enumerador,
            ''' en lugar de en la clase Enumerable, debido a que
            ''' una vez recibido... no te voy dar "positaje" ...
            ''' ven, salte tu propia "ración"....
            ''' </summary>
            ''' <param name="paramRutaOriginal"></param>
            Public Sub New(ByVal paramRutaOriginal As String)
                ' A blank path leaves the folder array empty. MoveNext then returns False at once,
                ' and the three path properties stay Nothing.
                If String.IsNullOrWhiteSpace(paramRutaOriginal) = True Then
                    ' No hay ninguna ruta de trabajo
                    ' No se realiza ninguna acción
                    ' quien reciba este valor, sabrá cómo actuar.

                Else
                    ' Si el parámetro de entrada es una rautaCorrecta
                    ' Entonces si que se cargan estos valores expuestos
                    GetPathRoot = String.Empty
                    GetDirectoryName = String.Empty
                    GetDirectoryNameSinRoot = String.Empty
                    campoMatrizConLasLineasSeparadas = Array.Empty(Of String)

                    ' Al valor de la variable original, hay que limpiar y recortar
                    ' dejar el nombreDeRuta en su expresión más clara...
                    Try
                        ' Limpiar, por si trae espacios demás...
                        paramRutaOriginal = paramRutaOriginal.Trim
                        ' Al hecho de que pueda recibir varias ortografías en los caracteres separadores...
                        ' libero toda esa lista de excepciones...... y dejo todos de un solo modo....
                        paramRutaOriginal = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(paramRutaOriginal)

                        ' El desarrollo de este separador de RUTAS válidas, está planeado que sirva,
                        ' tanto para rutas de Windows, cómo de Linux...
                        ' Si se trata de la ortografía de windows, no podria o no debería trabajar....
                        ' Por tanto, se dispara el error.

                        '//' --------------------------------------
                        '//' Resultado real de System.IO.Path
                        '//' Si a un mismo directorio le cambio el separador
                        '//' getPathRoot === ==> getDirectoryName
                        '//'
                        '//' "C:\users\"          ==> "C:\"          ==>  "C:\"
                        '//' "C:/users/"          ==> "C:\"          ==>  "C:\"
                        '//' "C:\users\carpeta"   ==> "C:\"          ==>  "C:\users"
                        '//' "C:/users/carpeta"   ==> "C:\"          ==>  "C:\users"
                        '//' "C:\users"           ==> "C:\"          ==>  "C:\"
                        '//' "C:/users"           ==> "C:\"          ==>  "C:\"
                        '//' "C:\"                ==>  error de paz  ==>  null
                        '//' "C:/"                ==>  error de paz  ==>  null
                        '//' ""                   ==> ""             ==>  Error de paz
                        '//' "carpeta"            ==>  ""            ==>  ""

                        ' A esta excepción sólo se llega cuando la rutaOriginal apunta directamente
                        ' a la etiqueta de unidad...  Ejemplo: "C:", "A:", "E:"

                        ' Explotar despacio el camelido [System.IO.Path]
                        ' La llamada al método [getDirectoryName]
                        ' me devuelve ya el DEVAGAR..... la ruta....
                        ' getDirectoryName es la función que me va a pelar la cebolla y me va 
                        ' enseñar de qué cartón viene la caja.

                        Dim esUnaCajaVacia As Boolean = False
                        ' Si la llamada a la Librería de Microsoft me devuelve un valor NULL
                        '     ó una cadena vacia .... 
                        '     ó un espacio en blanco..... 
                        ' ESTE .... PUEDE SER UN DIRECTORIO CON UNA LETRA

                        GetDirectoryName = System.IO.Path.GetDirectoryName(paramRutaOriginal)


                        ' Path.GetDirectoryName gives null for a root on its own. A
                        ' three-character path here is taken as a drive root like "C:\", which is
                        ' its own root and directory and yields no folders. Any other null or
                        ' empty result still goes on to the split below.
                        If String.IsNullOrWhiteSpace(GetDirectoryName) Then
                            'Si supiéramos que la ruta tiene el código de raiz de disco
                            If (paramRutaOriginal.Length = 3) Then
                                GetDirectoryName = paramRutaOriginal
                                GetPathRoot = paramRutaOriginal
                                '  Es una ruta con la forma 'C:\'
                                '  se trata de una ruta previa a 'C:\'
                                '  Recuerda que puedo recibir... 
                                '  respuesta = 'C:' 
                                esUnaCajaVacia = True
                            End If
                        End If

                        If (esUnaCajaVacia = False) Then
                            'Si el directorio tiene contenido

                            ' El formateador de System.IO.Path, me da un resultado
                            ' sólo entendible para cierto personal...
                            ' La explosición se debe de separar por grupos de carpetas.
                            ' Ejemplo, no es lo mismo:
                            '  'C:\Mis documentos'
                            ' que 
                            ' 'C:\Mis\documentos'

                            ' Sacamos la raiz de la ruta
                            GetPathRoot = System.IO.Path.GetPathRoot(paramRutaOriginal)

                            If String.Equals(GetPathRoot, Path.DirectorySeparatorChar) Then
                                ' La regla de negocio me obliga a lanzar una excepción al encontrar
                                ' esta ruta 
                                ' Eso significa que la regla de negocio, no la comprenden o no las deja plasmadas


                                Dim msg As String
                                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                                    sw.WriteLine("He recibido un directorio del tipo (/uno/dos/)  [{0}]", GetPathRoot)
                                    sw.WriteLine("Por regla de negocio, esos directorios no están permitidos")
                                    sw.WriteLine("Se dispara un error")
                                    sw.Flush()
                                    msg = sw.ToString
                                End Using
                                Throw New ArgumentException(msg)
                            End If

                            ' A root starting with two separators is a network share or device
                            ' path, such as "\\servidor\recurso", and it is also refused. Both
                            ' checks have to run before the root is cut off.
                            If GetPathRoot.StartsWith($"{Path.DirectorySeparatorChar}{Path.DirectorySeparatorChar}") Then
                                ' La regla de negocio me obliga a lanzar una excepción al encontrar
                                ' esta ruta 
                                ' Eso significa que la regla de negocio, no la comprenden o no las deja plasmadas


                                Dim msg As String
                                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                                    sw.WriteLine("He recibido un directorio del tipo (//uno/dos/)  [{0}]", GetPathRoot)
                                    sw.WriteLine("Por regla de negocio, esos directorios no están permitidos")
                                    sw.WriteLine("Se dispara un error")
                                    sw.Flush()
                                    msg = sw.ToString
                                End Using
                                Throw New ArgumentException(msg)
                            End If


                            ' Quito la raiz. El resultado es full estático. En lo relativo a los caracteres separadores
                            GetDirectoryNameSinRoot = paramRutaOriginal.Remove(0, GetPathRoot.Length)


                            ' la separación por los separableCaracteres, sólo debe de estar presente en rutas windows.
                            Dim carSep() As Char = {Path.DirectorySeparatorChar}
                            ' El array se inicializa con las carpetas que conforman este directorio.
                            campoMatrizConLasLineasSeparadas = GetDirectoryNameSinRoot.Split(carSep, StringSplitOptions.RemoveEmptyEntries)

                        End If
                        ' Una vez que se ha inicializado correctamente el array
                        ' de este enumerador... sólo falta controlar la 
                        ' expedición correcta de los datos a través del enumerador


                    Catch excepPath As PathTooLongException
                        ' Each handler rethrows with a bare Throw, so the original exception and
                        ' its stack trace pass through unchanged. ArgumentNullException derives
                        ' from ArgumentException and must stay above it, with Exception last.
                        Throw

                    Catch excepSecurity As Security.SecurityException
                        Throw

                    Catch excepNotSoportado As NotSupportedException
                        Throw

                    Catch excepArgumentNullException As ArgumentNullException
                        Throw

                    Catch excepArgumentException As ArgumentException
                        Throw

                    Catch ex As Exception
                        Throw

                    End Try

                End If
            End Sub

#End Region

#Region "Not Generic IEnumerator "
            ''' <summary>
            ''' Before the first MoveNext the position is -1, and after the last item it is past the
            ''' end. Both read out of range, which is reported as InvalidOperationException, as the
            ''' IEnumerator contract asks.
            ''' </summary>
            Private ReadOnly Property Current As Object Implements IEnumerator.Current
                Get
                    Try
                        Return campoMatrizConLasLineasSeparadas(campoPosicionExtraccion)

                    Catch ex As IndexOutOfRangeException
                        ' Si el índice está fuera de los limites
                        ' se está desbordando de la matriz 
                        Throw New InvalidOperationException
                    End Try
                End Get
            End Property

            ''' <summary>
            ''' Same rule as the non-generic Current. For Each over IEnumerable(Of String) reads
            ''' this one.
            ''' </summary>
            Private ReadOnly Property Current2 As String Implements IEnumerator(Of String).Current
                Get

                    Try
                        Return campoMatrizConLasLineasSeparadas(campoPosicionExtraccion)

                    Catch ex As IndexOutOfRangeException
                        ' Si el índice está fuera de los limites
                        ' se está desbordando de la matriz 
                        Throw New InvalidOperationException
                    End Try
                End Get
            End Property


            ''' <summary>
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                ' Inicializa la asignación de posiciones
                ' Este valor, es reutilizable 
                campoPosicionExtraccion = -1
            End Sub

            ''' <summary>
            ''' The position keeps growing on every call and never wraps. Once MoveNext has returned
            ''' False it keeps returning False until Reset.
            ''' </summary>
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                ' Avanza la posición de la lista
                campoPosicionExtraccion += 1
                Return (campoPosicionExtraccion < campoMatrizConLasLineasSeparadas.Length)
            End Function
#End Region

#Region "Dispose de esta Clase Inerna"
            ''' <summary>
            ''' Desarrollo del patrón [dispose]
            ''' </summary>
            ''' <remarks></remarks>
            Private campoDisposedValue As Boolean
            Public ReadOnly Property IsDisposed As Boolean
                Get
                    Return campoDisposedValue
                End Get
            End Property

            ''' <summary>
            ''' Reservo memoria??
            ''' </summary>
            ''' <param name="paramQuienMeLLama"></param>
            ''' <remarks></remarks>
            Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
                'si has llamado a esta zona, sabrás cuando se realiza la limpieza
                If campoDisposedValue = False Then
                    campoDisposedValue = True
                    If paramQuienMeLLama = True Then
                        'Aquí dejar los procedimientos de limpieza (eliminación de los objetos.
                        ' Si true, se trata de una llamada directa ...

                    End If
                    ' Si false, me ha llamado el Garbage Collector 
                    '    ... no vayas buscado cosas en el patio de mi casa
                    campoMatrizConLasLineasSeparadas = Nothing
                    campoPosicionExtraccion = 0
                End If
            End Sub

            ''' <summary>
            ''' Desarrollo del patrón [dispose]
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(paramQuienMeLLama As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class

#End Region

    End Class
End Namespace
