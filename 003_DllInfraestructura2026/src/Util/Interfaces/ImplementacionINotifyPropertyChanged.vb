Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.ComTypes

Namespace Util.Interfaces
  ''' <summary>
  ''' Proporciona los métodos, las funciones y las Propiedades de Interface <see cref="System.ComponentModel.INotifyPropertyChanged">INotifyPropertyChanged</see> 
  ''' </summary>
  ''' <remarks>
  ''' P.D.: No olvidar añadir a la Clase: <see cref="SerializableAttribute()"></see> si debe ser Serializable
  ''' </remarks>
  <Serializable()>
  Public Class ImplementacionINotifyPropertyChanged
    Implements System.ComponentModel.INotifyPropertyChanged, INotifyPropertyChanging, IDisposable

#Region "Implementación de la interfaces con los eventos"

    ''' <summary>
    ''' Ocurre cuando se modifica el Valor de una Propiedad
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Both event fields are left out of serialization, so subscribed handlers are not stored and a
    ''' deserialized instance starts with none.
    ''' </summary>
    <NonSerialized()>
    Public Event PropertyChanging(sender As Object, e As System.ComponentModel.PropertyChangingEventArgs) Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
#End Region

#Region "Métodos para lanzar el evento c"

    ''' <summary>
    ''' Throws only when the arguments object is Nothing. A blank PropertyName passes this check,
    ''' and the overload it calls then drops it without raising anything.
    ''' </summary>
    Public Sub OnPropertyChanged(e As PropertyChangedEventArgs)

      If (e Is Nothing) Then
        Throw New System.ArgumentException("No se admiten valores Nothing")
        ' Los eventos en realidad nunca llegaran con un valor nulo
      End If

      OnPropertyChanged(e.PropertyName)

    End Sub

    Public Sub OnPropertyChanging(e As PropertyChangingEventArgs)

      If (e Is Nothing) Then
        Throw New System.ArgumentException("No se admiten valores Nothing")
      End If

      OnPropertyChanging(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Called with no argument from inside a property, Visual Basic supplies that property's name.
    ''' A blank name raises nothing. The name is stored before raising, so handlers can read it.
    ''' </summary>
    Protected Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
      If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False) Then
        Me.GetNamePropertyChanged = nombreDeLaPropiedadChanged
        RaiseEvent PropertyChanged(Me,
                             New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
      End If
    End Sub

    Protected Sub OnPropertyChanging(<CallerMemberName> Optional nombreDeLaPropiedadChanging As String = Nothing)
      If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanging) = False) Then
        ' PropertyChanging also writes here, so GetNamePropertyChanged holds the last name sent
        ' through either method.
        Me.GetNamePropertyChanged = nombreDeLaPropiedadChanging
        RaiseEvent PropertyChanging(Me,
                             New System.ComponentModel.PropertyChangingEventArgs(nombreDeLaPropiedadChanging))
      End If
    End Sub
#End Region

#Region "Metodos del Nombre"

    ''' <summary>
    ''' This value is never cleared. It keeps the last name raised until the next one.
    ''' </summary>
    Public Property GetNamePropertyChanged As String = String.Empty
    Private Function CorregirNombrePropiedad(nombreDeLaPropiedadChanged As String) As String

      Dim resultado As String
      Dim mayusculas As String

      resultado = String.Empty

      If (String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged)) Then
        Return resultado
      End If

      resultado = nombreDeLaPropiedadChanged
      mayusculas = nombreDeLaPropiedadChanged.ToUpper(System.Globalization.CultureInfo.CurrentCulture)

      If (mayusculas.StartsWith("SET_", StringComparison.CurrentCultureIgnoreCase)) OrElse
         (mayusculas.StartsWith("GET_", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 4)
      End If

      If (mayusculas.StartsWith(".CTOR", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 5)
      End If

      If (mayusculas.StartsWith(".CCTOR", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 6)
      End If

      If (mayusculas.StartsWith("FINALIZE", StringComparison.CurrentCultureIgnoreCase)) Then
        resultado = resultado.Remove(0, 8)
      End If


      Return resultado
    End Function

    <System.Diagnostics.Conditional("DEBUG")>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub AuxVerificarNombrePropiedad(nombreDeLaPropiedadChanged As String)
      'El proceso solo es importante en modo Debug
      ' http://msdn.microsoft.com/en-us/library/ms229614.aspx

      Dim colectionPropertyDescriptor As PropertyDescriptorCollection
      Dim strDeclaringType As String  'Nombre de Clase
      Dim strClassName As String      'Nombre del Dato
      Dim objetosNulosExistentes As List(Of String)

      colectionPropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me)

      If (colectionPropertyDescriptor IsNot Nothing) AndAlso
          (colectionPropertyDescriptor.Item(nombreDeLaPropiedadChanged) Is Nothing) Then

        strDeclaringType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        strClassName = System.ComponentModel.TypeDescriptor.GetClassName(Me)

        objetosNulosExistentes = New List(Of String)

        For Each StPropertyDescriptor As PropertyDescriptor In colectionPropertyDescriptor
          objetosNulosExistentes.Add(StPropertyDescriptor.Name)
        Next

      End If

    End Sub

    Private Shared Function ListaPropiedadesDeLaClase(unaClase As Object) As List(Of String)

      Dim resultado As New List(Of String)
      Dim PDCol As PropertyDescriptorCollection

      If (unaClase IsNot Nothing) Then
        PDCol = System.ComponentModel.TypeDescriptor.GetProperties(unaClase)

        If (PDCol IsNot Nothing) Then
          For Each pd As PropertyDescriptor In PDCol
            resultado.Add(pd.Name)
          Next
        End If

      End If


      Return resultado

    End Function
#End Region

#Region "Patrón Disposable"

    Private _disposedValue As Boolean ' = False

    ' Devuelve TRUE cuando se ha llamado a la función Dispose()
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me._disposedValue
      End Get
    End Property

    ' Patrón "Skeleton", para disponer de un objeto Disposable
    ' IDisposable
    Protected Overridable Sub Dispose(quienMeLLama As Boolean)

      ' Comprobamos si ya se ha llamado a la función
      If Me._disposedValue = False Then
        ' Indica si ya se ha llamado al método Dispose.
        Me._disposedValue = True

        ' Disposal only sets IsDisposed. Handlers stay attached, and the raise methods keep
        ' working afterwards.
        If (quienMeLLama) Then

        End If ' FinIf: (disposing)

        '  Liberar otros recursos no administrados aqui

        ' Externalizar valores grandes en disposing = False

        ' Liberar instancias de objetos  aqui

      End If ' FinIf (disposedValue = False)

    End Sub

    ''' <summary>
    ''' Llamar a las funciones de disposable para liberar los recursos en el Sistema
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código.  Ponga el código de limpieza en el método Dispose(disposing As Boolean).
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region


  End Class

End Namespace
