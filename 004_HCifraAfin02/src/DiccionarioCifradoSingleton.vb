Imports System.IO
Imports System.Threading

''' <summary>
''' Es de tipo Singleton, no necesitamos hacer varios diccionarios con la misma configuración... Nos vale con un sólo DICCIONARIO
''' </summary>
Public Class DiccionarioCifradoSingleton
    Implements IDisposable
#Region "1. Propiedades, Campos y Atributos del Objeto"
    ''' <summary>
    ''' Representa el resultado del proceso de Cifrado, tabla de entradas = Valor numérico. Cada entrada de la tabla se llama "índice".
    ''' En la primera posición (índice = 0), si lo leemos como el DiccionarioTextoOriginal, está el primer carácter del Alfabeto, el carácter espacio ' '
    ''' Es lo que se llama descifrar, convertir el número en letra.
    ''' </summary>
    Public ReadOnly DiccionarioCifrado As List(Of Char)

    ''' <summary>
    ''' Privado para evitar problemas con las interacciones entre sesiones
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' One object for the whole process. Every caller of GetInstance gets this same instance,
    ''' so generating an alphabet on it changes what all holders see.
    ''' </summary>
    Private Shared campoObjSingleton As DiccionarioCifradoSingleton = Nothing
    Private Shared campoMutex As Mutex = New Mutex
#End Region

#Region "2. Métodos"

#Region "2.1  Propios del Objeto"
    ''' <summary>
    ''' Si la estructura ya existe, borro todos sus datos
    ''' </summary>
    Private Shared Sub KillInstance()
        ' Dropping the shared instance makes the next GetInstance build a fresh instance
        ' with an empty list.
        If (campoObjSingleton IsNot Nothing) Then
            campoObjSingleton = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Devuelve la única instancia del diccionario cifrado
    ''' </summary>
    Public Shared ReadOnly Property GetInstance As DiccionarioCifradoSingleton
        Get
            Try
                ' The outer test skips the mutex once the instance exists, so later calls cost
                ' only a null check.
                If campoObjSingleton Is Nothing Then
                    If campoMutex Is Nothing Then
                        campoMutex = New Mutex
                    End If
                    campoMutex.WaitOne()
                    ' Testing again after WaitOne stops a thread that waited from replacing an
                    ' instance built while it was blocked.
                    If campoObjSingleton Is Nothing Then
                        campoObjSingleton = New DiccionarioCifradoSingleton
                    End If
                    campoMutex.ReleaseMutex()
                End If
            Catch ex As Exception
                Using sw As New StringWriter
                    sw.WriteLine("Ha ocurrido un error al crear el objeto singleton")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    ' The original exception is kept as InnerException. The message only adds
                    ' a Spanish header in front of its text.
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try
            Return campoObjSingleton
        End Get
    End Property

    ''' <summary>
    ''' Devuelve la única instancia del diccionario cifrado, generando el alfabeto cifrado con la clave y el desplazamiento
    ''' </summary>
    Public Shared ReadOnly Property GetInstance(paramClaveByte As Byte, paramDesplazamiento As Byte) As DiccionarioCifradoSingleton
        Get
            ' This goes through the parameterless GetInstance, so the alphabet is generated on
            ' the shared instance, not on a new object.
            Dim objSingleton As DiccionarioCifradoSingleton = DiccionarioCifradoSingleton.GetInstance
            objSingleton.GenerarAlfabetoCifrado(paramClaveByte, paramDesplazamiento)
            Return objSingleton
        End Get
    End Property

    ''' <summary>
    ''' Número de caracteres del diccionario cifrado
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Dim resultado As Integer
            If Me.DiccionarioCifrado Is Nothing Then
                resultado = 0
            Else
                resultado = Me.DiccionarioCifrado.Count
            End If
            Return resultado
        End Get
    End Property

    ''' <summary>
    ''' Genera el alfabeto cifrado: posición = (índice * clave + desplazamiento) MOD número de caracteres
    ''' </summary>
    Private Sub GenerarAlfabetoCifrado(paramClave As Byte, paramDesplazamiento As Byte)
        ' Entry i of the encrypted list holds the original character at (i * clave +
        ' desplazamiento) Mod Count. For example, with clave 3 and desplazamiento 5, entry 2
        ' holds original index 11. Cifra and Descifra rely on both lists being index-aligned.
        Me.DiccionarioCifrado.Clear()
        Dim diccionarioOriginal As DiccionarioOriginalSingleton = Nothing
        Dim clave As Integer, desplazamiento As Integer, modulo As Integer
        Try
            diccionarioOriginal = DiccionarioOriginalSingleton.GetInstance
            clave = paramClave
            desplazamiento = paramDesplazamiento
            modulo = diccionarioOriginal.Count

            Dim letra As Char
            For indice As Integer = 0 To diccionarioOriginal.DiccionarioOriginal.Count - 1
                ' The arithmetic is done in Integer. With 112 characters the largest value is
                ' 111 * 255 + 255 = 28560, which fits.
                Dim posicion As Integer = indice * clave
                posicion = posicion + desplazamiento
                ' The mapping is one to one only when clave shares no factor with Count.
                ' Otherwise some characters repeat and others never appear in the encrypted
                ' list.
                posicion = posicion Mod modulo
                letra = diccionarioOriginal.DiccionarioOriginal(posicion)
                Me.DiccionarioCifrado.Add(letra)
            Next
        Catch ex As Exception
            Throw New CifradoExcepction(Convert.ToByte(clave), Convert.ToByte(desplazamiento), Convert.ToByte(modulo), diccionarioOriginal, Nothing, ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "2.2 - Interfaces Implementadas"

#End Region

#Region "2.3 Generales del Objeto"

#End Region

#End Region

#Region "3. Eventos del Objeto"

#End Region


#Region "4. Colecciones Personalizadas del Objeto"

#End Region

#Region "Constructores/Destructor del Objeto"
    ''' <summary>
    ''' Constructor inicializador de datos
    ''' </summary>
    Protected Sub New()
        ' The list starts empty and is filled only through GetInstance(clave, desplazamiento).
        Me.DiccionarioCifrado = New List(Of Char)
    End Sub

    ''' <summary>
    ''' Devuelve TRUE cuando el objeto ha sido [Disposed]
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True

                ' This clears the shared list before dropping the reference, so any holder of
                ' the old instance then sees Count 0.
                Me.DiccionarioCifrado?.Clear()
                KillInstance()
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
