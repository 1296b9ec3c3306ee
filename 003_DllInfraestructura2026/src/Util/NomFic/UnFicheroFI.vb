Imports System.ComponentModel.DataAnnotations
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text.Json.Serialization
Imports Dll_Infraestructura2026.Util.Extension
Imports System.ComponentModel
Imports Dll_Infraestructura2026.Util.Directorios

Namespace Util.NomFic

  ''' <summary>
  ''' Wraps a single FileInfo and is empty when that field is Nothing. Every exposed value is
  ''' derived from it, and equality and hashing use its FullName ignoring case. FullName is the only
  ''' member not marked JsonIgnore, so JSON holds just the path and rebuilds the object through the
  ''' string constructor.
  ''' </summary>
  Public Class UnFicheroFI
    Implements ICloneable, IEquatable(Of UnFicheroFI), IDisposable

    ''' <summary>
    ''' Raised only by the NombreFicheroFI setter, and only when the held path really changes; the
    ''' string setter, the FullName setter and Dispose write the field directly and do not raise it.
    ''' </summary>
    Public Event NombreFicheroChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Lets a derived class forward the event with its own sender and arguments.
    ''' </summary>
    Protected Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)
      RaiseEvent NombreFicheroChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Form used by the NombreFicheroFI setter: the sender is this instance and the arguments are a
    ''' new EventArgs.
    ''' </summary>
    Protected Sub OnNombreFicheroChanged()
      RaiseEvent NombreFicheroChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Nothing means the instance is empty; HasValue, IsEmpty, GetHashCode and the path getters
    ''' read it directly.
    ''' </summary>
    Private campoNombreFicheroFI As System.IO.FileInfo

    <JsonIgnore>
    Public Property NombreFicheroFI() As System.IO.FileInfo
      Get

        If campoNombreFicheroFI Is Nothing Then
          Return Nothing
        Else
          Return campoNombreFicheroFI
        End If

      End Get
      Set(value As System.IO.FileInfo)

        ' The four blocks cover every Nothing/non-Nothing combination and run in sequence. After
        ' the first assignment, the last block sees equal names and changes nothing. After
        ' clearing, the last block is skipped because the field is Nothing.
        Dim cambiado As Boolean = False
        If campoNombreFicheroFI Is Nothing AndAlso value Is Nothing Then
          cambiado = False
        End If

        If campoNombreFicheroFI Is Nothing AndAlso value IsNot Nothing Then
          ' Stores a new FileInfo built from value.FullName, so the caller's FileInfo object is
          ' not shared with this instance.
          campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)
          cambiado = True
        End If

        If campoNombreFicheroFI IsNot Nothing AndAlso value Is Nothing Then
          cambiado = True
          campoNombreFicheroFI = Nothing
          ' Marks the validation result as not valid; Reset finds the field already Nothing, so it
          ' does not re-enter this setter.
          Me.Reset()
        End If

        If campoNombreFicheroFI IsNot Nothing AndAlso value IsNot Nothing Then
          If Not String.Equals(campoNombreFicheroFI.FullName, value.FullName, StringComparison.OrdinalIgnoreCase) Then
            campoNombreFicheroFI = New System.IO.FileInfo(value.FullName)
            cambiado = True
          End If
        End If

        If cambiado Then
          Me.OnNombreFicheroChanged()
        End If

      End Set
    End Property

    ''' <remarks>
    ''' Se debe tener en cuenta que no permticmos con FileInfo que pueda contener caracteres comodines
    ''' </remarks>
    <JsonIgnore>
    Public WriteOnly Property SetNombreCompletoFicheroString() As String

      Set(ByVal value As String)

        ' Starts from a valid result so that a value accepted on the URL branch keeps it.
        SetResultadoValidacion = New ValidationResult2026(True, "[SetNombreCompletoFicheroString] Sin problemas")

        ' Blank input clears the file and records an invalid result without throwing. Clearing
        ' raises NombreFicheroChanged only if a file was held. Its Reset result is then
        ' overwritten with the null message.
        If String.IsNullOrWhiteSpace(value) Then
          NombreFicheroFI = Nothing
          SetResultadoValidacion = New ValidationResult2026(False, "[ArgumentNullException] La cadena con el nombre completo del fichero (ruta + nombre + extension) tiene un valor NULL")
        Else

          ' A value whose first four characters are "http" in any case skips the rule but still
          ' reaches the FileInfo constructor below.
          If value.Length >= 4 AndAlso String.Equals(value.Substring(0, 4), "http", StringComparison.CurrentCultureIgnoreCase) Then
            ' Es una URL no puede tener ListaCaracteresComodin  
          Else
            ' The rule checks the raw string before any FileInfo is built, and its verdict becomes
            ' ResultadoValidacion.
            Using validator As New UnFicheroFileInfoValidationRule()
              SetResultadoValidacion = validator.Validate(value, CultureInfo.CurrentCulture)
            End Using

            If Not Me.ResultadoValidacion.IsValid Then

              Dim msg As String = Nothing
              Using output = New StringWriter(CultureInfo.CurrentCulture)
                output.WriteLine("ArgumentException")
                output.WriteLine("La cadena con el nombre completo del fichero (ruta + nombre + extension) no tiene un formato correcto")
                output.WriteLine(Me.ResultadoValidacion.ErrorContent.ToString)
                output.WriteLine("Nombre completo del fichero:")
                output.WriteLine(" [{0}] ", value)
                output.Flush()
                msg = output.ToString()
              End Using

              ' The invalid result is stored before the throw, so a caller catching the exception
              ' can still read it; the field keeps its previous FileInfo.
              Throw New Exception(msg)

            End If

          End If

          ' Assigns the field directly, so NombreFicheroChanged is not raised, and the FileInfo
          ' constructor's own path checks are the last gate.
          Try
            campoNombreFicheroFI = New System.IO.FileInfo(value)
          Catch ex As Exception
            Dim msg As String = Nothing
            Using output = New StringWriter(CultureInfo.CurrentCulture)
              output.WriteLine("ArgumentException")
              output.WriteLine("El nombre de fichero no tiene un formato correcto")
              output.WriteLine(ex.Message)
              output.WriteLine("Nombre completo del fichero:")
              output.WriteLine(" [{0}] ", value)
              output.Flush()
              msg = output.ToString()
            End Using

            ' Records the failure before rethrowing with the original exception as the inner
            ' exception; the field keeps its previous value.
            SetResultadoValidacion = New ValidationResult2026(False, msg)

            Throw New Exception(msg, ex)
          End Try
        End If

      End Set

    End Property

    ''' <summary>
    ''' The serialized member; its getter returns an empty string for an empty instance.
    ''' </summary>
    Public Property FullName() As String
      Get
        If campoNombreFicheroFI Is Nothing Then
          Return String.Empty
        End If
        Return campoNombreFicheroFI.FullName
      End Get
      Set(ByVal desdeFullName As String)
        ' Routes through SetNombreCompletoFicheroString, so assignments, including those from the
        ' JSON constructor, are validated and can throw.
        SetNombreCompletoFicheroString = desdeFullName
      End Set
    End Property

    <JsonIgnore>
    Public ReadOnly Property Ruta() As String
      Get

        Dim RutaResult As String = String.Empty
        If campoNombreFicheroFI IsNot Nothing Then
          ' DirectoryName is then passed through
          ' UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar; an empty instance
          ' returns an empty string.
          RutaResult = Me.NombreFicheroFI.DirectoryName
          RutaResult = UtilDirectorios.RutaAñadirAlFinalElCaracterDirectorySeparatorChar(RutaResult)
        End If
        Return RutaResult

      End Get

    End Property

    <JsonIgnore>
    Public ReadOnly Property Name() As String
      Get
        Dim nombre As String = String.Empty
        If campoNombreFicheroFI IsNot Nothing Then
          nombre = NombreFicheroFI.Name
        End If
        Return nombre
      End Get
    End Property

    <JsonIgnore>
    Public ReadOnly Property ExtensionConPunto() As String
      Get
        Dim extensionResult As String = String.Empty
        If campoNombreFicheroFI IsNot Nothing Then
          ' FileInfo.Extension keeps the leading dot, so "Tres.txt" gives ".txt" and a name
          ' without an extension gives an empty string.
          extensionResult = NombreFicheroFI.Extension
        End If
        Return extensionResult
      End Get
    End Property
    <JsonIgnore>
    Public ReadOnly Property ExtensionSinPunto() As String
      Get
        Dim extensionResult As String = String.Empty
        If campoNombreFicheroFI IsNot Nothing Then
          extensionResult = NombreFicheroFI.Extension
          ' The dotted extension is passed to UtilExtension.ExtensionQuitarElPuntoInicial.
          extensionResult = UtilExtension.ExtensionQuitarElPuntoInicial(extensionResult)
        End If
        Return extensionResult
      End Get
    End Property

    <JsonIgnore>
    Public ReadOnly Property FileNameWithoutExtension() As String
      Get
        Dim nombre As String = String.Empty
        If campoNombreFicheroFI IsNot Nothing Then
          ' For "d:/Uno/Dos/Tres.txt" this gives "Tres".
          nombre = System.IO.Path.GetFileNameWithoutExtension(NombreFicheroFI.FullName)
        End If
        Return nombre

      End Get
    End Property


    ''' <summary>
    ''' Reset leaves a new instance empty with an invalid "Reset" result, so IsValid is False until
    ''' something validates it.
    ''' </summary>
    Protected Sub New()
      Me.Reset()
    End Sub

    Public Sub New(ByVal NombreFicheroFI As System.IO.FileInfo)
      Me.New()
      ' Nothing leaves the instance empty; otherwise the setter copies the path into a new
      ' FileInfo and raises NombreFicheroChanged, which has no subscribers yet.
      Me.NombreFicheroFI = NombreFicheroFI
    End Sub

    ''' <param name="FullName">
    ''' Necesita poder ser utilizado cuando en el archivo de acontiguración se deserializa el objeto
    ''' </param>
    <JsonConstructor>
    Public Sub New(ByVal FullName As String)
      ' JSON deserialization reaches this constructor with the stored FullName, so a stored path
      ' that fails validation makes deserialization throw.
      Me.New()
      Me.FullName = FullName
    End Sub

    ''' <summary>
    ''' Returns a new empty instance on every call; there is no shared empty singleton, so Empty
    ''' results may be modified freely.
    ''' </summary>
    Public Shared Function CreateNew() As UnFicheroFI
      Dim itemCreado As New UnFicheroFI()
      Return itemCreado
    End Function

    Public Shared Function Create(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) As UnFicheroFI
      Dim objNuevo As New UnFicheroFI() With {
              .NombreFicheroFI = paramNombreFicheroFileInfo
          }
      Return objNuevo
    End Function


    ''' <summary>
    ''' Devuelve todos los valores de sus propiedades a [Nothing]
    ''' </summary>
    Public Sub Reset()
      ' Clearing through the property raises NombreFicheroChanged when a file was held.
      If NombreFicheroFI IsNot Nothing Then
        NombreFicheroFI = Nothing
      End If
      Dim mensaje As String = String.Format("Identificación [{0}]. Proceso [Validate] en estado [Reset]", MethodBase.GetCurrentMethod().DeclaringType.Name)
      ' The message embeds the declaring type's name, obtained by reflection.
      SetResultadoValidacion = New ValidationResult2026(False, mensaje)
    End Sub

    Public Shared Function Empty() As UnFicheroFI
      Return UnFicheroFI.CreateNew
    End Function

    ''' <summary>
    ''' IsEmpty and HasValue are always opposite, both decided only by whether a FileInfo is held.
    ''' </summary>
    Public Function IsEmpty() As Boolean
      If campoNombreFicheroFI Is Nothing Then
        Return True
      End If
      Return False
    End Function

    <JsonIgnore>
    Public ReadOnly Property HasValue As Boolean
      Get
        If campoNombreFicheroFI Is Nothing Then
          Return False
        End If
        Return True

      End Get
    End Property

    ''' <summary>
    ''' Looks at the disk on every read, so a file created or deleted after the path was set is
    ''' seen; an empty instance gives False.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property Exists As Boolean
      Get
        Return campoNombreFicheroFI IsNot Nothing AndAlso System.IO.File.Exists(campoNombreFicheroFI.FullName)
      End Get
    End Property


#Region "Validate"

    ''' <summary>
    ''' Auto-property whose backing field _ResultadoValidacion is written by SetResultadoValidacion
    ''' and cleared by Dispose.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property ResultadoValidacion() As ValidationResult2026

    <JsonIgnore>
    Protected Friend WriteOnly Property SetResultadoValidacion() As ValidationResult2026
      Set(ByVal Value As ValidationResult2026)
        ' Nothing is turned into an invalid "not executed" result, so the stored value is Nothing
        ' only after Dispose.
        If Value Is Nothing Then
          _ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] de la clase [UnFicheroFI] no ha sido ejecutado")
        Else
          ' Stores a new ValidationResult2026 with the same IsValid and ErrorContent, so the
          ' caller's object is not kept.
          _ResultadoValidacion = New ValidationResult2026(Value.IsValid, Value.ErrorContent)
        End If

      End Set
    End Property

    ''' <summary>
    ''' Unlike the string setter, this passes the whole instance to the rule and never throws; the
    ''' verdict is stored and returned.
    ''' </summary>
    Public Function Validate() As ValidationResult2026
      Using validador As New UnFicheroFileInfoValidationRule()
        Me.SetResultadoValidacion = validador.Validate(Me, CultureInfo.CurrentCulture)
      End Using
      Return ResultadoValidacion
    End Function

    <JsonIgnore>
    Public ReadOnly Property IsValid() As Boolean
      Get
        ' ResultadoValidacion is Nothing only after Dispose, in which case the instance reports
        ' invalid.
        If ResultadoValidacion Is Nothing Then
          Return False
        Else
          Return ResultadoValidacion.IsValid
        End If
      End Get
    End Property

#End Region

#Region "ICloneable.Clone (copiar)"

    ' Implementación directa de la interface ICloneable
    ' A mano
    ' Constructor por copia
    Public Sub New(ByVal objNuevo As UnFicheroFI)
      ' Does not run the protected constructor, so Reset is skipped. The property setter still
      ' copies the path into a new FileInfo, and the validation result is copied as well.
      NombreFicheroFI = objNuevo.NombreFicheroFI
      SetResultadoValidacion = objNuevo.ResultadoValidacion
    End Sub

    Public Function Clone() As UnFicheroFI
      ' Starts from an empty, reset instance. The clone gets its own FileInfo and a copy of the
      ' result, but no event subscribers.
      Dim objNuevo As New UnFicheroFI
      objNuevo.NombreFicheroFI = Me.NombreFicheroFI
      objNuevo.SetResultadoValidacion = Me.ResultadoValidacion
      Return objNuevo
    End Function

    ''' <summary>
    ''' Hides Object.MemberwiseClone with a public version; the shallow copy shares the FileInfo,
    ''' the validation result, the disposed flag and the NombreFicheroChanged handlers.
    ''' </summary>
    Public Function MemberwiseClone() As Object
      Return MyBase.MemberwiseClone()
    End Function

    Protected Function ClonaMe() As Object
      Return Me.Clone()
    End Function

    ''' <summary>
    ''' Esta opcion sería autogenerada
    ''' Implementación explícita de la inferface ICloneable.Clone
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
      ' ICloneable callers reach Clone through ClonaMe, so both paths give the same independent
      ' copy.
      Return Me.ClonaMe()
    End Function

#End Region

#Region "Equals (HashCode, y ==) (Obligatorio IEquatable)"

    ''' <summary>
    ''' Nothing equals Nothing and two empty instances are equal; otherwise FullName values are
    ''' compared ignoring case, and any exception yields False.
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean

      Try

        ' Si ambos son Nothing --> True
        If item1 Is Nothing AndAlso item2 Is Nothing Then Return True

        ' Si sólo uno es Nothing --> False
        If item1 Is Nothing AndAlso item2 IsNot Nothing Then Return False
        If item1 IsNot Nothing AndAlso item2 Is Nothing Then Return False

        If item1.NombreFicheroFI Is Nothing AndAlso
         item2.NombreFicheroFI Is Nothing Then
          Return True
        End If

        If item1.NombreFicheroFI Is Nothing AndAlso
         item2.NombreFicheroFI IsNot Nothing Then
          ' Si sólo uno es Nothing --> False
          Return False
        End If

        If item1.NombreFicheroFI IsNot Nothing AndAlso
         item2.NombreFicheroFI Is Nothing Then
          ' Si sólo uno es Nothing --> False
          Return False
        End If

        ' FullName comes from FileInfo, which resolves relative paths against the current
        ' directory when built, so this compares resolved full paths.
        Return String.Equals(item1.NombreFicheroFI.FullName, item2.NombreFicheroFI.FullName, StringComparison.OrdinalIgnoreCase)

      Catch ex As Exception
        ' Por cualquier error, devolvemos false
        Return False
      End Try

    End Function

    ''' <summary>
    ''' Applies the same null rules and case-insensitive FullName comparison to bare FileInfo
    ''' values.
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As System.IO.FileInfo, item2 As System.IO.FileInfo) As Boolean

      Try

        ' Si ambos son Nothing --> True
        If item1 Is Nothing AndAlso item2 Is Nothing Then Return True

        ' Si sólo uno es Nothing --> False
        If item1 Is Nothing AndAlso item2 IsNot Nothing Then Return False
        If item1 IsNot Nothing AndAlso item2 Is Nothing Then Return False

        Return String.Equals(item1.FullName, item2.FullName, StringComparison.OrdinalIgnoreCase)

      Catch ex As Exception
        ' Por cualquier error, devolvemos false
        Return False
      End Try

    End Function

    ''' <summary>
    ''' Uses the same ordinal ignore-case comparer as Equals, so paths differing only in
    ''' case hash alike; an empty instance hashes to 0.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
      If campoNombreFicheroFI Is Nothing Then
        Return 0
      End If
      Return StringComparer.OrdinalIgnoreCase.GetHashCode(campoNombreFicheroFI.FullName)
    End Function

    ''' <summary>
    ''' Requires the exact type UnFicheroFI, so instances of derived classes are never equal through
    ''' this overload.
    ''' </summary>
    Public Overloads Overrides Function Equals(obj As Object) As Boolean
      ' If the types are different, then they are not equal.
      If obj Is Nothing OrElse obj.GetType IsNot GetType(UnFicheroFI) Then
        Return False
      End If


      If obj.GetType Is GetType(UnFicheroFI) Then
        Dim otroItem As UnFicheroFI = CType(obj, UnFicheroFI)
        Return Equals(Me, otroItem)
      Else
        Return False
      End If

    End Function

    ''' <summary>
    ''' Forwards to the shared Equals, which returns False when other is Nothing.
    ''' </summary>
    Public Overloads Function Equals(other As UnFicheroFI) As Boolean Implements IEquatable(Of UnFicheroFI).Equals
      ' Inside the shared Equals() method we already take care of Nothing.
      ' If other is nothing, it returns false,
      ' so we don't need to explicitly test for it here.

      ' the objects may as well be equal.
      Return Equals(Me, other)

    End Function

    ''' <summary>
    ''' Both operators use the shared Equals, so they compare paths, not references, and two Nothing
    ''' operands are equal.
    ''' </summary>
    Public Shared Operator =(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean
      Return Equals(item1, item2)
    End Operator

    Public Shared Operator <>(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean
      Return Not Equals(item1, item2)
    End Operator

    ''' <summary>
    ''' Nothing converts to an empty instance rather than to Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(value As System.IO.FileInfo) As UnFicheroFI
      Return New UnFicheroFI(value)
    End Operator

    ''' <summary>
    ''' Though widening, this conversion throws when SetNombreCompletoFicheroString rejects the
    ''' string; a blank string gives an empty instance.
    ''' </summary>
    Public Shared Widening Operator CType(value As String) As UnFicheroFI
      Dim objNuevo = UnFicheroFI.CreateNew()
      Try
        objNuevo.SetNombreCompletoFicheroString = value
      Catch ex As Exception
        Throw
      End Try
      Return objNuevo
    End Operator

    ''' <summary>
    ''' Returns the held FileInfo itself, not a copy, and Nothing for an empty instance.
    ''' </summary>
    Public Shared Narrowing Operator CType(value As UnFicheroFI) As System.IO.FileInfo
      Return value.NombreFicheroFI
    End Operator


#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Permitimos que alguien externo pueda quedarse con este [Objeto] deshabilitando el Dispose
    ''' desde una [DLL] externa y que se pueda usar el objeto para su labor.
    ''' </summary>
    ''' <remarks>
    ''' Es muy importante llamar cuando ya no se necesita este objeto al dispose
    ''' </remarks>
    <JsonIgnore>
    Public ReadOnly Property IsDisposed() As Boolean
      Get
        ' Set by Dispose(True) and never cleared.
        Return campoDisposedValue
      End Get
    End Property

    ' Para localizar las llamadas redundantes
    Private campoDisposedValue As Boolean

    'IDisposable
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      ' Work happens only on the first call with True; later calls and calls with False do
      ' nothing.
      If Not Me.campoDisposedValue Then
        If paramQuienMeLLama Then
          Me.campoDisposedValue = True

          ' Aqui si no es necesario -> Es necesario para tema de rendiminetod de memoria
          If Not campoNombreFicheroFI Is Nothing Then
            ' After disposal the instance reads as empty: FullName is empty, HasValue and IsValid
            ' are False, and no event is raised.
            campoNombreFicheroFI = Nothing
          End If

          If Not ResultadoValidacion Is Nothing Then
            _ResultadoValidacion = Nothing
          End If

        End If
      End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Coloque el código de limpieza en el método Dispose(paramQuienMeLLama).
      Me.Dispose(True)
      ' Part of the standard IDisposable pattern, so a finalizer in a derived class is not run
      ' after disposal.
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
