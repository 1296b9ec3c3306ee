' Wraps one optional FileInfo naming a file and gives it value semantics: two instances are equal
' when their full paths match under a current-culture, case-insensitive comparison, and the hash
' code uses the same comparer. A name can be set through NombreFicheroFI, which stores its own
' FileInfo copy and raises NombreFicheroChanged only on a real change. It can also be set through
' SetNombreCompletoFicheroString, which first runs UnFicheroFileInfoValidationRule on the string
' and throws if it fails. Validate hands the whole object to that same rule and keeps a copy of
' the outcome, which IsValid reads. Reset, run by the parameterless constructor and so by
' New(FileInfo), clears the name and seeds a failed "not executed" result; Dispose clears both
' fields.
Imports System.IO
Imports System.Globalization

Imports Dll_Infraestructura2026.Util.Extension

Namespace Util.NomFic
''' <summary>
''' Implements IEquatable for name-based equality, ICloneable through Clone, and IDisposable, whose
''' cleanup only drops references and sets IsDisposed.
''' </summary>
<Serializable()> Public Class UnFicheroFI
    Implements IEquatable(Of UnFicheroFI)
    Implements ICloneable
    Implements IDisposable

#Region "Campos privados (variables internas)"

    'Creamos un Evento para informar u opcionalmente avisar del proceso
    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Lets a derived class raise NombreFicheroChanged with its own sender and arguments; the
    ''' parameterless overload below always passes Me and a new EventArgs.
    ''' </summary>
    Protected Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)
        'Lanzando este Evento, informamos a quien quiera del cambio de valor..
        RaiseEvent NombreFicheroChanged(sender, e)

    End Sub

    Protected Sub OnNombreFicheroChanged()
        'Lanzando este Evento, informamos a quien quiera del cambio de valor..
        RaiseEvent NombreFicheroChanged(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' Holds the current file name or Nothing; every assignment path builds a new FileInfo from a
    ''' full name, so this instance never keeps the caller's own FileInfo object.
    ''' </summary>
    Private campoNombreFicheroFI As FileInfo

    ''' <summary>
    ''' Reset stores a failed "not executed" result here, so after the parameterless constructor
    ''' this is not Nothing; Dispose sets it back to Nothing.
    ''' </summary>
    Private _ResultadoValidacion As ValidationResult2026

    ''' <summary>
    ''' Set once by Dispose(True) and never cleared; it keeps the cleanup from running twice.
    ''' </summary>
    Private campoDisposedValue As Boolean

#End Region

#Region "Propiedades"

    Public Property NombreFicheroFI() As FileInfo
        Get
            If Me.campoNombreFicheroFI Is Nothing Then
                Return Nothing
            Else
                Return Me.campoNombreFicheroFI
            End If
        End Get
        Set(ByVal value As FileInfo)
            ' Four cases on (current, new): both Nothing changes nothing; Nothing to a value
            ' copies it; a value to Nothing clears it; value to value replaces only when full
            ' names differ ignoring case, e.g. C:\Datos\a.txt to c:\datos\A.TXT keeps the old
            ' object and raises no event.
            Dim hayCambios As Boolean = False

            If Me.campoNombreFicheroFI Is Nothing AndAlso value Is Nothing Then
                hayCambios = False
            End If

            If Me.campoNombreFicheroFI Is Nothing AndAlso value IsNot Nothing Then
                Me.campoNombreFicheroFI = New FileInfo(value.FullName)
                hayCambios = True
            End If

            If Me.campoNombreFicheroFI IsNot Nothing AndAlso value Is Nothing Then
                hayCambios = True
                Me.campoNombreFicheroFI = Nothing
            End If

            If Me.campoNombreFicheroFI IsNot Nothing AndAlso value IsNot Nothing Then
                If Not String.Equals(Me.campoNombreFicheroFI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    Me.campoNombreFicheroFI = New FileInfo(value.FullName)
                    hayCambios = True
                End If
            End If

            ' The event fires after the field is updated, so handlers reading NombreFicheroFI see
            ' the new value.
            If hayCambios Then
                Me.OnNombreFicheroChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns String.Empty rather than Nothing when no name is set, so callers need no null check.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            If Me.campoNombreFicheroFI Is Nothing Then
                Return String.Empty
            Else
                Return Me.campoNombreFicheroFI.FullName
            End If
        End Get
    End Property

    Public WriteOnly Property SetNombreCompletoFicheroString() As String
        Set(ByVal value As String)
            ' A null, empty or whitespace string clears the name through the property, which
            ' raises NombreFicheroChanged only if a name was set.
            If String.IsNullOrWhiteSpace(value) Then
                Me.NombreFicheroFI = Nothing
            Else
                Dim resultado As ValidationResult2026 = New ValidationResult2026(True, "Sin problemas")

                ' The string takes the rule's String branch, which builds a FileInfo and applies
                ' the length, device-name and character checks.
                Using validador As UnFicheroFileInfoValidationRule = New UnFicheroFileInfoValidationRule
                    resultado = validador.Validate(value, CultureInfo.CurrentCulture)
                End Using

                If Not resultado.IsValid Then
                    Dim mensaje As String
                    Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("ArgumentException")
                        sw.WriteLine("La cadena con el nombre completo del fichero (ruta + nombre + extension) no tiene un formato correcto")
                        sw.WriteLine(resultado.ErrorContent.ToString())
                        sw.WriteLine("Nombre completo del fichero:")
                        sw.WriteLine(" [{0}] ", value)
                        sw.Flush()
                        mensaje = sw.ToString()
                    End Using
                    ' The message text begins with the word ArgumentException and embeds the
                    ' rule's report, but the thrown type is System.Exception.
                    Throw New Exception(mensaje)
                End If

                Try
                    ' The field is assigned directly, not through NombreFicheroFI, so
                    ' NombreFicheroChanged is not raised on this path; a FileInfo constructor
                    ' failure is rethrown with the original exception as InnerException.
                    Me.campoNombreFicheroFI = New FileInfo(value)
                Catch ex As Exception
                    Dim mensajeError As String
                    Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("ArgumentException")
                        sw.WriteLine("El nombre de fichero no tiene un formato correcto")
                        sw.WriteLine(ex.Message)
                        sw.WriteLine("Nombre completo del fichero:")
                        sw.WriteLine(" [{0}] ", value)
                        sw.Flush()
                        mensajeError = sw.ToString()
                    End Using
                    Throw New Exception(mensajeError, ex)
                End Try
            End If
        End Set
    End Property

#End Region

#Region "Constructores y otros métodos de inicio"

    ''' <summary>
    ''' Protected, so outside code creates instances through CreateNew, Create, Empty or the public
    ''' constructors; Reset leaves no name and a failed "not executed" validation result.
    ''' </summary>
    Protected Sub New()
        'Inicializamos los valores internos
        Me.Reset()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first so Reset runs before the name is set; passing
    ''' Nothing leaves the instance empty and raises no event.
    ''' </summary>
    Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
        Me.New()
        Me.NombreFicheroFI = paramNombreFicheroFileInfo
    End Sub

    Public Shared Function CreateNew() As UnFicheroFI
        Dim resultado As UnFicheroFI = New UnFicheroFI
        Return resultado
    End Function

    ''' <summary>
    ''' Same outcome as the public FileInfo constructor: the setter stores a separate FileInfo built
    ''' from the argument's FullName.
    ''' </summary>
    Public Shared Function Create(ByVal paramNombreFicheroFileInfo As FileInfo) As UnFicheroFI
        Dim resultado As UnFicheroFI = New UnFicheroFI
        resultado.NombreFicheroFI = paramNombreFicheroFileInfo
        Return resultado
    End Function

    ''' <summary>
    ''' Clearing through the property, and only when a name is set, means NombreFicheroChanged is
    ''' raised only when there was a name to lose.
    ''' </summary>
    Public Sub Reset()
        Me.SetResultadoValidacion = Nothing

        If Me.NombreFicheroFI IsNot Nothing Then
            Me.NombreFicheroFI = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Each call returns a new empty instance, not a shared one, so callers may modify the result.
    ''' </summary>
    Public Shared Function Empty() As UnFicheroFI

        Dim resultado As UnFicheroFI = CreateNew()

        Return resultado

    End Function

    ''' <summary>
    ''' True when no name is set; it gives the same answer as testing NombreFicheroFI for Nothing.
    ''' </summary>
    Public Function IsNothing() As Boolean
        '-- IMPORTANTE --
        'No confundir PROPIEDAD con campo interno
        'Y evitar posibles problemas de recursividad innecesaria
        If Me.campoNombreFicheroFI Is Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "Validación"

    Public ReadOnly Property ResultadoValidacion() As ValidationResult2026
        Get
            Return Me._ResultadoValidacion
        End Get
    End Property

    ''' <summary>
    ''' Protected Friend, so derived classes and code in the same assembly can store a result; a new
    ''' ValidationResult2026 is always built from IsValid and ErrorContent, and Nothing becomes a
    ''' failed "not executed" result.
    ''' </summary>
    Protected Friend WriteOnly Property SetResultadoValidacion() As ValidationResult2026
        Set(ByVal value As ValidationResult2026)
            If value Is Nothing Then
                Me._ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] de la clase [UnFicheroFI] no ha sido ejecutado")
            Else
                Me._ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The rule receives Me, so it takes its UnFicheroFI branch and checks NombreFicheroFI; an
    ''' instance with no name comes back invalid. The result is stored through
    ''' SetResultadoValidacion, so the returned object is a copy, not the rule's own instance.
    ''' </summary>
    Public Function Validate() As ValidationResult2026
        Using validador As UnFicheroFileInfoValidationRule = New UnFicheroFileInfoValidationRule
            Me.SetResultadoValidacion = validador.Validate(Me, CultureInfo.CurrentCulture)
        End Using
        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' False when no result is stored, as after Dispose; otherwise the stored result's IsValid. It
    ''' never runs Validate itself.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return Me.ResultadoValidacion.IsValid
            End If
        End Get
    End Property

#End Region

#Region "Clonación"

    ''' <summary>
    ''' Copy constructor that does not chain to New(), so Reset is not run; name and result are
    ''' copied as new objects. objNuevo must not be Nothing, since its members are read directly.
    ''' </summary>
    Public Sub New(ByVal objNuevo As UnFicheroFI)
        Me.NombreFicheroFI = objNuevo.NombreFicheroFI
        Me.SetResultadoValidacion = objNuevo.ResultadoValidacion
    End Sub

    ''' <summary>
    ''' The clone gets its own FileInfo built from FullName and a new result with the same IsValid
    ''' and ErrorContent; a Nothing result on the source becomes a failed "not executed" result on
    ''' the clone.
    ''' </summary>
    Public Function Clone() As UnFicheroFI
        Dim resultado As UnFicheroFI = CreateNew()
        resultado.NombreFicheroFI = Me.NombreFicheroFI
        resultado.SetResultadoValidacion = Me.ResultadoValidacion
        Return resultado
    End Function

    ''' <summary>
    ''' Public version of Object.MemberwiseClone; unlike Clone, the copy shares the same FileInfo,
    ''' result object and event handler list.
    ''' </summary>
    Public Shadows Function MemberwiseClone() As Object
        Return MyBase.MemberwiseClone()
    End Function

    Protected Function ClonaMe() As Object
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' ICloneable.Clone goes through ClonaMe to Clone, so it yields the same copy as Clone.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.ClonaMe()
    End Function

#End Region

#Region "Comparación"

    ''' <summary>
    ''' Null instances equal only each other; then instances without a name equal only each other;
    ''' otherwise full names are compared ignoring case under the current culture. Any exception
    ''' yields False.
    ''' </summary>
    Public Overloads Shared Function Equals(ByVal item1 As UnFicheroFI, ByVal item2 As UnFicheroFI) As Boolean

        Dim resultado As Boolean = False

        Try
            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return True
            ElseIf item1 Is Nothing AndAlso item2 IsNot Nothing Then
                Return False
            ElseIf item1 IsNot Nothing AndAlso item2 Is Nothing Then
                Return False
            End If

            If item1.NombreFicheroFI Is Nothing AndAlso item2.NombreFicheroFI Is Nothing Then
                Return True
            ElseIf item1.NombreFicheroFI Is Nothing AndAlso item2.NombreFicheroFI IsNot Nothing Then
                Return False
            ElseIf item1.NombreFicheroFI IsNot Nothing AndAlso item2.NombreFicheroFI Is Nothing Then
                Return False
            End If

            resultado = String.Equals(item1.NombreFicheroFI.FullName, item2.NombreFicheroFI.FullName, StringComparison.CurrentCultureIgnoreCase)

        Catch ex As Exception
            resultado = False
        End Try

        Return resultado

    End Function

    Public Overloads Shared Function Equals(ByVal item1 As FileInfo, ByVal item2 As FileInfo) As Boolean

        Dim resultado As Boolean = False

        Try
            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return True
            ElseIf item1 Is Nothing AndAlso item2 IsNot Nothing Then
                Return False
            ElseIf item1 IsNot Nothing AndAlso item2 Is Nothing Then
                Return False
            End If

            resultado = String.Equals(item1.FullName, item2.FullName, StringComparison.CurrentCultureIgnoreCase)

        Catch ex As Exception
            resultado = False
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Uses the same current-culture, case-insensitive comparer as Equals, so equal instances hash
    ''' alike; an instance without a name hashes to 0.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        If Me.NombreFicheroFI Is Nothing Then
            Return 0
        End If
        Return StringComparer.CurrentCultureIgnoreCase.GetHashCode(Me.NombreFicheroFI.FullName)
    End Function

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        ' The runtime type must be exactly UnFicheroFI, so an instance of a derived class such as
        ' UtilFichero passed as Object returns False even with the same name.
        If obj Is Nothing OrElse Not (obj.GetType() Is GetType(UnFicheroFI)) Then
            Return False
        Else
            If obj.GetType() Is GetType(UnFicheroFI) Then
                Dim otro As UnFicheroFI = CType(obj, UnFicheroFI)
                Return UnFicheroFI.Equals(Me, otro)
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Delegates to the shared comparison, so Nothing as other returns False.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As UnFicheroFI) As Boolean Implements IEquatable(Of UnFicheroFI).Equals
        Return UnFicheroFI.Equals(Me, other)
    End Function

    ''' <summary>
    ''' Both operators use the shared Equals, so comparing two Nothing references gives True without
    ''' a NullReferenceException.
    ''' </summary>
    Public Shared Operator =(ByVal item1 As UnFicheroFI, ByVal item2 As UnFicheroFI) As Boolean
        Return UnFicheroFI.Equals(item1, item2)
    End Operator

    Public Shared Operator <>(ByVal item1 As UnFicheroFI, ByVal item2 As UnFicheroFI) As Boolean
        Return Not UnFicheroFI.Equals(item1, item2)
    End Operator

#End Region

#Region "IDisposable"

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Cleanup runs once, on the first call with True: it sets IsDisposed and drops the name and
    ''' result, so IsValid then returns False. The field is cleared directly, so
    ''' NombreFicheroChanged is not raised.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                Me.campoDisposedValue = True

                If Me.campoNombreFicheroFI IsNot Nothing Then
                    Me.campoNombreFicheroFI = Nothing
                End If

                If Me.ResultadoValidacion IsNot Nothing Then
                    Me._ResultadoValidacion = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' GC.SuppressFinalize follows the standard dispose pattern; the class declares no finalizer of
    ''' its own.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class


End Namespace
