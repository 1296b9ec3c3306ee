Imports System.IO
Imports Dll_Infraestructura2026.Util.Log

Namespace Util.Interfaces
  ''' <summary>
  ''' Esta clase puede servir para validar la información que proporciona el usuario y mostrar esas validaciones en la vista.
  ''' Un ejemplo de su uso lo encontramos en el método Validate del interface<see cref="IDataErrorInfo"></see>
  ''' de forma que si el valor es incorrecto la propiedad <see cref="IsValid"></see> será false y el texto de error lo obtenemos en la propiedad <see cref="ErrorContent"></see> , que es una propiedad de la clase <see cref="ValidationResult"></see>
  ''' </summary>
  ''' <remarks>
  ''' Ver documentación:
  ''' -> <see cref="ValidationRule"></see>
  ''' -> <see cref="ValidationResult"></see>
  ''' </remarks>
  Public Class ImplementacionValidationResult
    Implements System.IDisposable

#Region "Propiedad de la Clase OBLIGATORIA que NO se puede modificar"
    ''' <summary>
    ''' Se ha añadido la propiedad de la clase <see cref="System.Windows.Controls.ValidationResult">ValidationResult</see>
    ''' </summary>
    ''' <remarks>Patron de la propiedad de la clase Wrapper
    ''' <see href="http://blogs.msdn.com/b/wpfsdk/archive/2006/10/26/uncommonly-used-wpf-controls---validationsummary.aspx">Ver documentación </see>
    ''' <see cref="System.Windows.Controls.ValidationRule">ValidationRule</see>
    ''' </remarks>
    Public ReadOnly Property ResultadoValidacion As ValidationResult2026
      Get
        ' This is Nothing after Dispose. Before that, the constructors and Reset always give it a
        ' value.
        Return campoResultadoValidacion
      End Get
    End Property

    ''' <summary>
    ''' Establece la propiedad de la Clase:<see cref="System.Windows.Controls.ValidationResult">ValidationResult</see> y se encarga
    '''  de convertir los nombres de las propiedades <see cref="System.Windows.Controls.ValidationResult">ValidationResult</see> en los nombres de las clases
    ''' </summary>
    ''' <remarks>Patron de la propiedad de la clase Wrapper
    ''' <see href="http://blogs.msdn.com/b/wpfsdk/archive/2006/10/26/uncommonly-used-wpf-controls---validationsummary.aspx">Ver documentación </see>
    ''' </remarks>
    Protected Friend WriteOnly Property SetResultadoValidacion As ValidationResult2026
      Set(value As ValidationResult2026)
        ' Never stores Nothing. It always stores a new instance built from IsValid and
        ' ErrorContent, so the instance passed in stays with the caller and Dispose releases only
        ' this class's own copy.
        If (value Is Nothing) Then
          campoResultadoValidacion = New ValidationResult2026(False,
                                        "Se ha recibido un valor NULL")
        Else
          campoResultadoValidacion = New ValidationResult2026(value.IsValid,
                 value.ErrorContent)
        End If

      End Set
    End Property

    Private campoResultadoValidacion As ValidationResult2026

#End Region

#Region "Resto de propiedades de la Clase"

    ''' <summary>
    ''' Indica el resultado del método Validation(). Devuelve un valor False en caso de error o True en caso de cumlirse los requisitos
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
      Get
        ' After Dispose the field is Nothing, so the object then reads as not valid.
        If (campoResultadoValidacion Is Nothing) Then
          Return False
        Else
          Return campoResultadoValidacion.IsValid
        End If

      End Get
    End Property
#End Region

#Region "Constructores"

    ''' <summary>
    ''' Starts in the Reset state, which is not valid. CreateNew is the public way to get this
    ''' state.
    ''' </summary>
    Protected Sub New()
      Reset()

    End Sub

    Public Shared Function CreateNew() As ImplementacionValidationResult
      Return New ImplementacionValidationResult()

    End Function

    ''' <summary>
    ''' paramNombreDelFicheroFI must not be Nothing, because reading FullName throws
    ''' NullReferenceException. The optional texts default to empty strings, not Nothing.
    ''' </summary>
    Public Sub New(paramIsValid As Boolean,
                   paramNombreDelFicheroFI As FileInfo,
                   Optional paramIdentificacion As String = "",
                   Optional paramNombreDelError As String = "",
                   Optional paramTextoConLaDescripcion As String = "")

      Dim textoErrorContent As String

      textoErrorContent = ComponerMensajeParaErrorContent(paramIsValid,
                                                          paramIdentificacion,
                                                          paramNombreDelFicheroFI.FullName,
                                                          paramNombreDelError,
                                                          paramTextoConLaDescripcion)

      ' Goes through the setter, so the stored result is a fresh copy of this one.
      SetResultadoValidacion = New ValidationResult2026(paramIsValid, textoErrorContent)

    End Sub

#End Region

#Region "Métodos de la Clase"

    ''' <summary>
    ''' Inicializa el valor del campo:<see cref="System.Windows.Controls.ValidationResult">ValidationResult</see> 
    ''' </summary>
    Public Sub Reset()

      ' DeclaringType is the class that declares Reset, so the message always names
      ' ImplementacionValidationResult, even on a derived instance.
      campoResultadoValidacion = New ValidationResult2026(False, String.Format(
             "Proceso [Validate] de la clase [{0}] en estado [Reset].",
             System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name))

    End Sub

    Public Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
                                                           Optional paramIdentificacionDelProceso As String = Nothing,
                                                           Optional paramNombreOriginalFicheroDirectorio As String = Nothing,
                                                           Optional paramNombreDelError As String = Nothing,
                                                           Optional paramTextoConLaDescripcionDelProblema As String = Nothing) As String

      ' All five arguments are forwarded unchanged, including any Nothing defaults.
      Return TextoInformativoLog.ComponerMensajeParaErrorContent(paramIsValid,
                                                                 paramIdentificacionDelProceso,
                                                                 paramNombreOriginalFicheroDirectorio,
                                                                 paramNombreDelError,
                                                                 paramTextoConLaDescripcionDelProblema)

    End Function

#End Region

#Region "Patrón Disposable"

    Private campoDisposedValue As Boolean ' = false

    ' Devuelve TRUE cuando se ha llamado a la función Dispose()
    Public ReadOnly Property IsDisposed As Boolean
      Get
        Return Me.campoDisposedValue
      End Get
    End Property

    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

      ' The flag is set first, so repeated Dispose calls do nothing.
      If (Me.campoDisposedValue = False) Then
        Me.campoDisposedValue = True

        If (paramQuienMeLLama) Then

          ' 1) Liberar recursos administrados


          If (Not Me.campoResultadoValidacion Is Nothing) Then

            ' The child is disposed only if it is not already disposed. The reference is then
            ' dropped, so IsValid returns False from then on.
            If (Me.campoResultadoValidacion.IsDisposed = False) Then
              Me.campoResultadoValidacion.Dispose()
            End If

            Me.campoResultadoValidacion = Nothing

          End If


        End If

        ' 2) Liberar recursos NO administrados aqui


        ' 3) Liberar objetos grandes aqui


      End If ' FinIf: (Not Me.disposing)


    End Sub

    ''' <summary>
    ''' Funcion que libera los Recursos / Objetos en memoria".
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
      Me.Dispose(True)
      System.GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

End Namespace
