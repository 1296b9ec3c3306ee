Option Explicit On
Option Infer Off
Option Strict On

''' 
''' <summary>
''' Clase ValidationResult2026 - Componente de respuesta a las validaciones
''' </summary>
Public Class ValidationResult2026
    Implements IDisposable
#Region "Campos privados"
    ''' <summary>
    ''' Indica si el resultado de la validación es válida o no
    ''' </summary>
    Private campoIsValid As Boolean

    ''' <summary>
    ''' Descripción asociada al resultado de la validación
    ''' </summary>
    Private campoErrorContent        As Object

    '''' <summary>
    '''' Campo diferenciador de llamada a Dispose
    '''' </summary>
    Private campoDisposedValue As Boolean 
#End Region
#Region "Propiedades"
    ''' <summary>
    ''' Indica si los datos validados son válidos o no
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return campoIsValid
        End Get
    End Property

    ''' <summary>
    ''' Descripción asociada al resultado de la validación
    ''' </summary>
    Public ReadOnly Property ErrorContent As Object
        Get
            Return campoErrorContent
        End Get
    End Property

    ''' <summary>
    ''' Devuelve un objeto de la Clase <c>ValidationResult</c>, indicando que el resultado 
    ''' de la validación es válida
    ''' </summary>
    ''' <returns>Un objeto de la Clase <c>ValidationResult</c></returns>
    ''' <remarks>En la llamada al constructor, se le indica que el resultado de la validación
    ''' es válido y que no hay descripción (ErrorContent = NULL)</remarks>
    Public Shared ReadOnly Property ValidResult As ValidationResult2026
        Get
            ' Each read builds a new instance, so disposing one valid result never changes
            ' what later reads return.
            Return New ValidationResult2026(True, Nothing)
        End Get
    End Property
#End Region
#Region "Constructor and create factory"
    ''' <summary>
    ''' Constructor por defecto de la Clase <c>ValidationResult</c>
    ''' </summary>
    ''' <remarks>Evita que puedan crear una instancia por defecto de la Clase desde otro componente ajeno</remarks>
    Protected Sub New()

        ' These defaults mean an instance built without arguments reads as invalid with no
        ' ErrorContent.
        campoErrorContent = Nothing
        campoIsValid = False

    End Sub

    ''' <summary>
    ''' Constructor de la Clase <c>ValidationResult</c>
    ''' </summary>
    ''' <paramref name="paramIsValid">Indica si la validación es válida o no</paramref>
    ''' <paramref name="paramErrorContent">Permite asignar una descripción cuando IsValid es FALSE</paramref>
    Public Sub New(ByVal paramIsValid As Boolean, ByVal paramErrorContent As Object)
        ' The parameterless constructor runs first, and its defaults are then overwritten by
        ' the arguments.
        Me.New()
        campoIsValid = paramIsValid
        campoErrorContent = paramErrorContent
    End Sub

    ''' <summary>
    ''' Forma correcta de crear una nueva instancia de la Clase desde otro componente ajeno
    ''' </summary>
    ''' <paramref name="paramIsValid">Indica si la validación es válida o no</paramref>
    ''' <paramref name="paramErrorContent">Permite asignar una descripción cuando IsValid es FALSE</paramref>
    ''' <returns>Una nueva instancia de la Clase <c>ValidationResult</c></returns>
    ''' <remarks>Crea una instancia y la devuelve al componente que la ha llamado</remarks>
    Public Shared Function Create(ByVal paramIsValid As Boolean, ByVal paramErrorContent As Object) As ValidationResult2026
        ' The object initializer can set the private fields because it runs inside the class.
        ' The result matches the public two-argument constructor.
        Dim validacionSalida As New ValidationResult2026 With {
            .campoIsValid = paramIsValid,
            .campoErrorContent = paramErrorContent
        }
        Return validacionSalida
    End Function

    ''' <summary>
    ''' Forma estándar de crear nuevas intancias de la Clase ValidationResult 
    ''' </summary>
    ''' <returns>Devuelve un objeto de la Clase ValidationResult sin asignaciones</returns>
    Public Shared Function CreateNew() As ValidationResult2026
        ' The returned object has IsValid False and ErrorContent Nothing. A caller that never
        ' assigns it sees a failed validation.
        Return New ValidationResult2026()
    End Function
#End Region
#Region "Dispose Pattern"
    ''' <summary>
    ''' Libera los recursos de la Clase
    ''' </summary>
    ''' <remarks>
    ''' Dispose(disposing As Boolean) se ejecuta en dos contextos distintos. Si disposing
    ''' es igual a true, el método fue invocado directamente o indirectamente por
    ''' el código de usuario. Se pueden liberar con seguridad los recursos administrados
    ''' y no administrados.
    ''' Si disposing es igual a false, el método fue invocado por el finalizador en
    ''' tiempo de ejecución, desde dentro de un objeto que finaliza. No debe tener
    ''' acceso a ningún otro objeto que se finaliza. Sólo se deben liberar los recursos
    ''' no administrados.
    ''' </remarks>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        ' This guard makes repeated Dispose calls harmless, because only the first call with
        ' True changes state.
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                ' libera otros estados (objetos administrados)
                campoDisposedValue = True

                ' liberar recursos administrados llamados explícitamente
                If ErrorContent IsNot Nothing Then
                    campoErrorContent = Nothing
                End If
                ' After disposal the object reads as invalid with no ErrorContent, whatever it
                ' held before, and IsDisposed is True.
                campoIsValid = False
            Else
                ' liberar recursos no administrados compartidos a los que hacen referencia
                ' estados derivados. No realices ninguna llamada a otros objetos derivados
                ' que hagan referencia a este método.

            End If
        End If
    End Sub

    ''' <summary>
    ''' Este código se agrega para implementar correctamente el patrón descartable.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        ' Dispose(True) has already cleared the fields, so finalization has nothing left to
        ' do.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Identifica cuando el sistema ha pasado por el método Dispose
    ''' </summary>
    ''' <returns>Verdadero si ya se ha ejecutado Dispose, Falso en caso contrario.</returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
#End Region
End Class
