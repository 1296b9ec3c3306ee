Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports Dll_Infraestructura2026.Util.Directorios
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Enumerable

Namespace Util.IO.Varios

    ''' <summary>
    ''' Devolvemos un nombre de ruta de carpetas de archivos evitando que lo tengan, 
    ''' garantizando unicidad en ese lugar.
    ''' Se basa en el análisis de una cadena string 
    ''' </summary>
    Public Class RutaGenerarNombreUnicoCqs2021
        Implements ICommandSencilla, IDisposable

        ''' <summary>
        ''' Holds the root plus every folder except the last, as built by
        ''' AuxConstructorAnalizaLaRuta.
        ''' </summary>
        Private campoRutaInicial As String
        ''' <summary>
        ''' Before Execute this holds only the last folder name. After Execute it holds the full
        ''' unique path, so RutaGenerada changes meaning.
        ''' </summary>
        Private campoRutaGenerada As String
        Private campoUltimaCarpeta As String

        Public ReadOnly Property RutaGenerada() As String
            Get
                Return campoRutaGenerada
            End Get
        End Property

        ''' <summary>
        ''' Para que la instancia sea util, hay que usar esta propiedad con una ruta completa. 
        '''  Solo de escritura
        ''' </summary>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public WriteOnly Property RutaCompletaParaAnalizar() As String
            Set(ByVal value As String)
                ' Re-analyses the path and replaces both fields. Blank input throws and leaves
                ' both fields unchanged, because the assignments come after the check.
                AuxConstructorAnalizaLaRuta(value)
            End Set
        End Property

        ''' <summary>
        ''' Constructor vacío y protegido
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            MyBase.New()
            campoRutaInicial = String.Empty
            campoRutaGenerada = String.Empty
            campoUltimaCarpeta = String.Empty
        End Sub

        ''' <summary>
        ''' Creamos una instacia con valor {String.Empty} en ambos parámetros y FALSE en su validación (Metodo Factory)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As RutaGenerarNombreUnicoCqs2021
            Dim NuevaInstancia As RutaGenerarNombreUnicoCqs2021
            NuevaInstancia = New RutaGenerarNombreUnicoCqs2021
            Return NuevaInstancia
        End Function

        ''' <summary>
        ''' Creamos una instancia desde una ruta en formato String (Metodo Factory).
        ''' Cuidado, este método contempla excepcion, esta respuesta diferente al resto según la recomendación
        ''' que hacen los MS docs
        ''' </summary>
        ''' <param name="paramRutaInicial"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Create(ByVal paramRutaInicial As String) As RutaGenerarNombreUnicoCqs2021
            Return New RutaGenerarNombreUnicoCqs2021(paramRutaInicial)
        End Function

        ''' <summary>
        ''' Al constructor con string de entrada hay que hacerlo con Public aunqueel constructor vacio no
        ''' </summary>
        ''' <param name="paramRutaInicial"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramRutaInicial As String)
            ' Me.New runs first so both fields are String.Empty before analysis. A failed analysis
            ' then throws out of the constructor.
            Me.New
            AuxConstructorAnalizaLaRuta(paramRutaInicial)
        End Sub

        Public Event CanExecuteChanged As EventHandler

        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Verificamos que hay datos en los campos
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim canBeExecute As Boolean
            ' Only checks that both parts are non-blank; nothing is checked on disk.
            If String.IsNullOrWhiteSpace(campoRutaInicial) OrElse String.IsNullOrWhiteSpace(campoRutaGenerada) Then
                canBeExecute = False
            Else
                canBeExecute = True
            End If

            If Not campoCanExecuteAnterior.Equals(canBeExecute) Then
                campoCanExecuteAnterior = canBeExecute
                RaiseEvent CanExecuteChanged(Me, New EventArgs)
            End If

            Return canBeExecute
        End Function

        Public Sub Execute() Implements ICommandSencilla.Execute
            ' Does not call CanExecute first. The result replaces the last-folder value held in
            ' campoRutaGenerada.
            campoRutaGenerada = Combine(campoRutaInicial, campoUltimaCarpeta)
        End Sub

#Region "PARTE PRIVADA"

        ''' <summary>
        ''' Analiza una cadena de entrada y genera los campos ya debidamente tratados
        ''' </summary>
        ''' <param name="paramRutaCompletaString"></param>
        ''' <remarks></remarks>
        Public Sub AuxConstructorAnalizaLaRuta(ByVal paramRutaCompletaString As String)
            ' The previous item is appended at the top of each pass, so the last item is held
            ' back. For items a, b, c, the root text gains a and b, and c ends in textoUltimo.
            ' With no items, campoRutaGenerada stays empty and CanExecute returns False.
            Try
                If String.IsNullOrWhiteSpace(paramRutaCompletaString) Then
                    Throw New ArgumentException("Ruta completa tiene un valor NULL, empty o WhiteSpace")
                End If
                Dim rutaEnumerable As New RutaToCarpetasEnumerable(paramRutaCompletaString)
                Dim enumerator As IEnumerator = rutaEnumerable.GetEnumerator
                enumerator.Reset()

                Dim textoPathRoot As String = rutaEnumerable.GetPathRoot

                Dim textoUltimo As String = String.Empty
                Do While enumerator.MoveNext
                    'textoPathRoot, con el valor que éste en la interación anterior
                    textoPathRoot += textoUltimo
                    'Preparar el textoPathRoot, añadiandole el \\
                    textoPathRoot = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(textoPathRoot)
                    textoUltimo = CStr(enumerator.Current)
                Loop

                campoRutaInicial = textoPathRoot
                campoRutaGenerada = textoUltimo
                campoUltimaCarpeta = textoUltimo
            Catch ioEx As ArgumentException
                ' ------------ Gestión del error  ---------------
                Dim ErrorGestionadoString As String = GenerarTextoError(ioEx)
                Throw New ArgumentException(ErrorGestionadoString, ioEx)
            Catch ex As Exception
                ' ------------ Gestión del error  ---------------
                Dim ErrorGestionadoString As String = GenerarTextoError(ex)
                Throw New Exception(ErrorGestionadoString, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Dadas dos partes de una ruta, devuelve un union con garantia y 
        ''' directorio único y sin colisión
        ''' </summary>
        ''' <param name="paramRutaInicial"></param>
        ''' <param name="paramRutaAñadida"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Combine(ByVal paramRutaInicial As String, ByVal paramRutaAñadida As String) As String
            ' Catch order matters below. ArgumentNullException derives from ArgumentException, so
            ' its catch must stay first or it would be rewrapped as a plain ArgumentException.
            Try
                If paramRutaInicial Is Nothing AndAlso paramRutaAñadida Is Nothing Then
                    Throw New ArgumentNullException
                End If
                'paramRutaInicial = String.Empty o paramRutaAñadida = String.Empty
                If paramRutaInicial Is Nothing AndAlso paramRutaAñadida.Length = 0 Then
                    Throw New ArgumentException
                End If
                'paramRutaAñadida = String.Empty 0 paramRutaAñadida = String.Empty
                If paramRutaInicial.Length = 0 AndAlso paramRutaAñadida Is Nothing Then
                    Throw New ArgumentException
                End If

                Dim textoCombinado As String = Path.Combine(paramRutaInicial, paramRutaAñadida)
                ' A result equal to its own root, such as "C:\", is rejected by business rule. It
                ' is signalled as ArgumentNullException, and that type is preserved by the catch
                ' below.
                If Path.GetPathRoot(textoCombinado) = textoCombinado Then
                    Dim stringFinal As String
                    Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
                        stringWriter.WriteLine("He recibido un directorio raíz  [{0}]", textoCombinado)
                        stringWriter.WriteLine("Por regla de negocio, esos valores no están permitidos")
                        stringWriter.WriteLine("Se dispara un error")
                        stringWriter.Flush()
                        stringFinal = stringWriter.ToString()
                    End Using
                    Throw New ArgumentNullException(Nothing, stringFinal)
                Else
                    textoCombinado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(textoCombinado)
                    'Ya estoy seguro que textoCombinado y de ser una ruta correcta
                    'Ahora hay que buscar la unicidad
                    Dim rutaAlternativaValida As Boolean = False
                    ' The counter is incremented before its first use, so the first alternative is
                    ' " (2)". Example: with C:\Data\Reports\ and C:\Data\Reports (2)\ both
                    ' present, the result is C:\Data\Reports (3)\. Only Directory.Exists is
                    ' consulted, and no folder is created.
                    Dim contador As Integer = 1
                    Do
                        rutaAlternativaValida = True
                        If Directory.Exists(textoCombinado) Then
                            rutaAlternativaValida = False
                            contador = contador + 1
                            textoCombinado = Path.Combine(paramRutaInicial, $"{paramRutaAñadida} ({contador})")
                            textoCombinado = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(textoCombinado)
                        End If
                    Loop While rutaAlternativaValida = False
                End If

                Return textoCombinado
            Catch ioEx As ArgumentNullException
                ' ------------ Gestión del error ---------------
                Dim ErrorGestionadoString As String = GenerarTextoError(ioEx)
                Throw New ArgumentNullException(ErrorGestionadoString, ioEx)
            Catch ioEx As ArgumentException
                ' ------------ Gestión del error ---------------
                Dim ErrorGestionadoString As String = GenerarTextoError(ioEx)
                Throw New ArgumentException(ErrorGestionadoString, ioEx)
            Catch ex As Exception
                ' ------------ Gestión del error ---------------
                Dim ErrorGestionadoString As String = GenerarTextoError(ex)
                Throw New Exception(ErrorGestionadoString, ex)
            End Try
        End Function

        ''' <summary>
        ''' ' Utilización de WriteLine en lugar de Write
        ''' https://stackoverflow.com/questions/13424520/streamwriter-newline
        ''' </summary>
        ''' <returns></returns>
        Private Function GenerarTextoError(ByVal paramExcepcion As Exception) As String
            ' GetCurrentMethod here reports GenerarTextoError itself, not the method that failed.
            ' The field values shown are those at the moment of the failure.
            Dim textoFinal As String
            Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
                stringWriter.WriteLine("----")
                ' Same fixed 16-character label width and culture "F" date pattern as the other
                ' error reports.
                stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                stringWriter.WriteLine("ERROR {0} > {1} > {2}",
                                       System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name)
                stringWriter.WriteLine("Problemas al generar un nombre de directorio único.")
                stringWriter.WriteLine("----")

                stringWriter.WriteLine("Valores de trabajo de la clase")
                If String.IsNullOrWhiteSpace(campoRutaInicial) = True Then
                    stringWriter.WriteLine("Ruta (menos ultima carpeta)  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    stringWriter.WriteLine("Ruta (menos ultima carpeta) [{0}]", campoRutaInicial)
                End If
                If String.IsNullOrWhiteSpace(campoRutaGenerada) = True Then
                    stringWriter.WriteLine("Ruta ultima carpeta  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    stringWriter.WriteLine("Ruta ultima carpeta  [{0}]", campoRutaGenerada)
                End If
                If String.IsNullOrWhiteSpace(Me.RutaGenerada) = True Then
                    stringWriter.WriteLine("Ruta Generada  [{0}]", "Tiene un valor NULL, [Empty +, o [WhiteSpace]")
                Else
                    stringWriter.WriteLine("Ruta Generada [{0}]", Me.RutaGenerada)
                End If
                stringWriter.WriteLine("----")

                stringWriter.WriteLine("Mensaje de error del sistema:")
                If paramExcepcion Is Nothing Then
                    stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If paramExcepcion.GetType Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        stringWriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If
                    stringWriter.WriteLine("Message: [{0}]", paramExcepcion.Message)
                End If
                stringWriter.WriteLine("/ Eof")
                stringWriter.Flush()
                textoFinal = stringWriter.ToString()
            End Using
            Return textoFinal
        End Function

#End Region

#Region "Dispose"

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Valor de la base Dispose
        ''' </summary>
        ''' <returns></returns>
        ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The bulk of the clean-up code is implemented in Dispose(bool)
        ''' </summary>
        ''' <param name="paramQuienMeLLama"></param>
        ''' <remarks></remarks>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If campoDisposedValue Then
                Exit Sub
            End If

            ' Marked disposed before clearing, so a repeated call exits at the check above. Both
            ' fields are cleared on either path, so RutaGenerada returns Nothing afterwards.
            campoDisposedValue = True
            If paramQuienMeLLama Then
                'dispose managed state (managed objects).                
            Else
                ' Si NO es True, nos están llamando desde el finalizador. 
                ' En ese punto NO deben de estar accesibles otros objetos 
            End If

            'dispose unmanaged state (unmanaged objects).

            campoRutaInicial = Nothing
            campoRutaGenerada = Nothing
        End Sub

        ''' <summary>
        ''' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(bool disposing).
            Dispose(True)

            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
