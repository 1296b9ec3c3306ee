Imports H_CifraAfin02.Util.Numeros
Imports System.IO
Imports System.Threading

''' <summary>
''' Es de tipo Singleton, no necesitamos hacer varios diccionarios con la misma configuración... Nos vale con un sólo DICCIONARIO. Que podamos usar en todo el código
''' </summary>
Public Class DiccionarioOriginalSingleton
    Implements IDisposable

#Region "1. Propiedades, Campos y Atributos del Objeto"
    'No tiene sentido que no compartamos el diccionario original en toda la aplicación
    Public DiccionarioOriginal As List(Of Char)

    ''' <summary>
    ''' Privado para evitar problemas con las interacciones entre sesiones
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' One alphabet for the whole application. Its order defines the index of every character,
    ''' and the encrypted alphabet is built from those indices.
    ''' </summary>
    Private Shared campoObjSingleton As DiccionarioOriginalSingleton = Nothing
    Private Shared campoMutex As Mutex = New Mutex
#End Region

#Region "2. Métodos"

#Region "2.1. Propios del Objeto"
    ''' <summary>
    ''' Si la estructura ya existe, borro todos sus datos
    ''' </summary>
    Public Shared Sub KillInstance()
        'AnyMoreInstances -kill the instance(s) 
        ' KillInstance is public here, so any code can force the next GetInstance to build
        ' and reload the alphabet.
        If (campoObjSingleton IsNot Nothing) Then
            campoObjSingleton = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Devuelve la única instancia del diccionario original
    ''' </summary>
    Public Shared ReadOnly Property GetInstance As DiccionarioOriginalSingleton
        Get
            Try
                ' The outer test avoids the mutex once the instance exists. The inner test
                ' after WaitOne keeps a waiting thread from building a second one.
                If campoObjSingleton Is Nothing Then
                    If campoMutex Is Nothing Then
                        campoMutex = New Mutex
                    End If
                    campoMutex.WaitOne()
                    If campoObjSingleton Is Nothing Then
                        campoObjSingleton = New DiccionarioOriginalSingleton
                    End If
                    campoMutex.ReleaseMutex()
                End If
            Catch ex As Exception
                Using sw As New StringWriter
                    sw.WriteLine("Ha ocurrido un error al crear el objeto singleton")
                    sw.WriteLine("MENSAJE DEL SISTEMA: ")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    ' Failures from CargarDiccionario, including the prime-count check, reach
                    ' callers wrapped in this exception with the original as InnerException.
                    Throw New Exception(sw.ToString, ex)
                End Using
            End Try
            Return campoObjSingleton
        End Get
    End Property

    ''' <summary>
    ''' Número de caracteres del diccionario original
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            ' Returns 0 after Dispose, because Dispose sets the list to Nothing.
            Dim resultado As Integer
            If Me.DiccionarioOriginal Is Nothing Then
                resultado = 0
            Else
                resultado = Me.DiccionarioOriginal.Count
            End If
            Return resultado
        End Get
    End Property

    ''' <summary>
    ''' Meto todos los Juego de Caracteres en el diccionario
    ''' </summary>
    Public Function CargarDiccionario() As Integer
        ' A new list is created on every call, so calling this again rebuilds the same
        ' characters in the same order instead of duplicating them.
        Me.DiccionarioOriginal = New List(Of Char)

        'Primero Cargo las Letras Originales

        'Creo un string con el ALFABETO Y LO ESPECIAL
        Dim strDiccionario As String
        ' The order of these writes is the index order. Inserting, removing or moving a
        ' character renumbers everything after it and changes the output of every key. As
        ' written there are 112 characters, all distinct.
        Using swDiccionario As New StringWriter

            'El Juego de Caracteres más primigenios
            swDiccionario.Write(" ")

            swDiccionario.Write("!¡")
            swDiccionario.Write("""")
            swDiccionario.Write("#$%&'()*+,-./")

            'Todos los números
            swDiccionario.Write("0123456789")

            swDiccionario.Write(":;<=>?¿")

            '[0xF1, 0xD1] = ["ñ", "Ñ"]
            swDiccionario.Write("@ABCDEFGHIJKLMNÑOPQRSTUVWXYZ[\]")

            '[0xe1, 0xc1] = ["á", "Á"]
            '[0xe9, 0xc9] = ["é", "É"]
            '[0xed, 0xcd] = ["í", "Í"]
            '[0xf3, 0xd3] = ["ó", "Ó"]
            '[0xf6, 0xd6] = ["ö", "Ö"]
            '[0xfa, 0xda] = ["ú", "Ú"]
            '[0xfc, 0xdc] = ["ü", "Ü"]
            swDiccionario.Write("ÁÉÍÓÖÚÜ")

            swDiccionario.Write("^")

            ' original: 95 = 5f = ALT + 95
            ' compilador: 5f  = ALT + 95
            '             _
            swDiccionario.Write("_")

            ' original: 96 = 60 = ALT + 96
            ' compilador: 60  = ALT + 96
            '             `            
            swDiccionario.Write("`")

            'TENEMOS LAS DE MINUSCULAS
            swDiccionario.Write("abcdefghijklmnñopqrstuvwxyz")

            '\N{LEFT CURLY BRACKET}|\N{RIGHT CURLY BRACKET}
            swDiccionario.Write("{|}")

            '[0xe1, 0xc1] = ["á", "Á"]
            '[0xe9, 0xc9] = ["é", "É"]
            '[0xed, 0xcd] = ["í", "Í"]
            '[0xf3, 0xd3] = ["ó", "Ó"]
            '[0xf6, 0xd6] = ["ö", "Ö"]
            '[0xfa, 0xda] = ["ú", "Ú"]
            '[0xfc, 0xdc] = ["ü", "Ü"]
            swDiccionario.Write("áéíóöúü")

            swDiccionario.Flush()

            strDiccionario = swDiccionario.ToString

        End Using

        'Ahora recorro el diccionario inicial y los pongo en la colección
        Dim contador_de_letras_diccionario As Integer = 0
        Dim letraDelJuego As Char
        ' Each Char becomes one entry. Every character in the set is a single UTF-16 unit, so
        ' index and character match one to one.
        For Each letraDelJuego In strDiccionario
            Me.DiccionarioOriginal.Add(letraDelJuego)
            contador_de_letras_diccionario += 1
        Next

        'En el generador de números pseudoaleatorios después, necesito calcular el MODULO o resto del al dividir el resultado de la multiplicación de
        'la clave * el número del diccionario... siempre lo tengo que hacer contodos los números menos un único bucle puede dar valores inadecuados
        Dim contador = Convert.ToInt64(contador_de_letras_diccionario)
        ' A prime count makes construction throw ArgumentException. The current 112 = 2^4 × 7
        ' passes this check.
        If NumerosPrimos.EsPrimo(contador) Then
            Throw New ArgumentException("El número de caracteres del diccionario no puede ser un número primo, porque da errores en los cálculos, por favor revise el diccionario")
        End If

        ' The returned value always equals Count right after loading.
        Return contador_de_letras_diccionario
    End Function

    ''' <summary>
    ''' Devuelve la única instancia del diccionario original
    ''' </summary>
    Public Shared Function CreateNew() As DiccionarioOriginalSingleton
        ' Despite its name, this returns the shared instance from GetInstance, not a new
        ' object.
        Return DiccionarioOriginalSingleton.GetInstance
    End Function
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
        ' Loading runs in the constructor, so the first GetInstance pays for it and any
        ' loading exception surfaces there.
        CargarDiccionario()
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

                ' After this, Count reports 0. KillInstance then makes the next GetInstance
                ' reload the alphabet.
                If Me.DiccionarioOriginal IsNot Nothing Then
                    Me.DiccionarioOriginal.Clear()
                    Me.DiccionarioOriginal = Nothing
                End If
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
