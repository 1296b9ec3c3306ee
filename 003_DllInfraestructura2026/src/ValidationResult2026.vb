Imports System.Globalization
Imports System.Text.Json.Serialization

''' <summary>
'''     Represents a validation result. They are considered either a success or an error. This object does not contain
'''     metadata about the validation result, nor should derived classes. Any related information should be stored separately
'''     or within the error content.
''' </summary>
Public Class ValidationResult2026
    Implements IDisposable
    ''' <summary>
    '''     Gets a value that indicates if the validation result was successful.
    ''' </summary>
    ''' <value >
    ''' </value >

    <JsonIgnore>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' True only when a constructor or Create received True. A fresh CreateNew instance
            ' and any disposed instance report False.
            Return campoIsValid
        End Get
    End Property
    ''' <summary>
    ''' Set only through the constructors, Create and Dispose. Dispose resets it to False.
    ''' </summary>
    Private campoIsValid As Boolean

    ''' <summary>
    '''     Gets the error content that provides additional information.
    ''' </summary>
    ''' <remarks>
    '''     On an unsuccessful validation result, used to describe (in a presentable manner or culture invariant manner) the
    '''     error.
    '''     On a successful validation result, can be used for any arbitrary success object needed.
    ''' </remarks>
    <JsonIgnore>
    Public ReadOnly Property ErrorContent As Object
        Get
            Return campoErrorContent
        End Get
    End Property
    ''' <summary>
    ''' Holds any object. PruebaValidatioRule stores its formatted error list here, while
    ''' ValidResult stores Nothing.
    ''' </summary>
    Private campoErrorContent As Object
    ''' <summary>
    ''' Like the other public properties, this one is marked JsonIgnore, so System.Text.Json
    ''' writes none of this type's properties.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property ErrorContentToString As String
        Get
            ' Conversion uses the current culture. A null content, or any exception the
            ' conversion throws, leaves the result as the empty string.
            Dim localResultado As String = String.Empty

            Try
                If campoErrorContent IsNot Nothing Then
                    localResultado = Convert.ToString(campoErrorContent, CultureInfo.CurrentCulture)
                End If
            Catch ex As Exception

            End Try

            Return localResultado
        End Get
    End Property

    ''' <summary>
    '''     Gets the success validation result.
    ''' </summary>
    ''' <value >
    ''' </value >
    <JsonIgnore>
    Public Shared ReadOnly Property ValidResult As ValidationResult2026
        Get
            ' A new instance is built on every read, so disposing one result never affects
            ' another result taken from this property.
            Return New ValidationResult2026(True, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Clase con inicialización de un texto en null
    ''' </summary>
    Protected Sub New()
        ' A result made this way starts invalid with no content, so CreateNew yields a failure
        ' without a message.
        With Me
            .campoErrorContent = Nothing
            .campoIsValid = False
        End With
    End Sub
    ''' <summary>
    ''' Función compartida que deriva en el Constructor de la Clase
    ''' </summary>
    ''' <returns>Una nueva instancia de la Clase</returns>
    Public Shared Function CreateNew() As ValidationResult2026
        ' Goes through the protected constructor, which is the only way for outside code to
        ' get an instance without arguments.
        Return New ValidationResult2026
    End Function
    ''' <summary>
    ''' Función compartida de creación en la cual se le pasa el valor correspondiente a la propiedad publicado en la misma
    ''' </summary>
    ''' <param name="paramIsValid">Boleano que indica si ha pasado la validación</param>
    ''' <param name="paramErrorContent">Contiene el texto del contenido del error o success</param>
    ''' <returns></returns>
    Public Shared Function Create(ByVal paramIsValid As Boolean, ByVal paramErrorContent As Object) As ValidationResult2026
        ' The object initializer can set the private fields because Create is a member of the
        ' class. The result is the same as New(paramIsValid, paramErrorContent).
        Dim localResultado As New ValidationResult2026 With {
                    .campoIsValid = paramIsValid,
                    .campoErrorContent = paramErrorContent
                }
        Return localResultado
    End Function

    ''' <summary>
    '''     Initializes a new instance of the <see cref="ValidationResult" /> class.
    ''' </summary>
    ''' <param name="paramIsValid">
    '''     Whether the validation was successful.
    ''' </param>
    ''' <param name="paramErrorContent">
    '''     The error content of the validation.
    ''' </param>
    Public Sub New(ByVal paramIsValid As Boolean, ByVal paramErrorContent As Object)
        ' Chaining to the parameterless constructor first resets both fields, which are then
        ' overwritten with the arguments.
        Me.New()
        campoIsValid = paramIsValid
        campoErrorContent = paramErrorContent
    End Sub

#Region "IDisposable Support"

    ''' <summary>
    ''' Only Dispose(True) sets this flag. The other members do not check it, so a disposed
    ''' result can still be read.
    ''' </summary>
    Private campoDisposedValue As Boolean = False ' Per detectar crides redundants
    ''' <summary>
    ''' Get para saber si les instances i els camps de la classe estan disposats o s'han eliminat per alliberació
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' The flag guards the cleanup, so only the first call clears the fields and later
        ' calls return at once.
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                ' After disposal the result reads as invalid with no content, which is the
                ' same state as CreateNew.
                Me.campoDisposedValue = True
                If ErrorContent IsNot Nothing Then
                    campoErrorContent = Nothing
                End If
                campoIsValid = False
            Else
                ' ( paramQuienMeLLama = "FALSO" ) => es desde el Destructor de la clase . Es Finalize

            End If

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No canviar aquest codi. Posau el codi de neteja a Dispose(disposing As Boolean).
        Dispose(True)
        ' All the cleanup happens in the True branch that is called here.
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
