Imports System.IO
Imports System.Reflection
Imports System.Text.Json.Serialization
Imports System.Windows
Imports System.Windows.Controls

#Region "CQS"
''' <summary>
''' La ideaa que subyace para hacer CQS es insistir en el Patrón "Interfaz gráfica + Clases de dominio(lógica de negocio) hay que desacoplarlas".
''' Pensar SIEMPRE o casi en el PRISMA
''' <ul>
''' <li>Antes que nada tenemos que procurar separar la Interfaz de usuario de la lógica de negocio. </li>
''' <li>Las clases de Dominio aparte nos permite hacer tests de unidad sencillos. </li>
''' </ul>
''' </summary>
''' <remarks>
''' 
''' </remarks>
<Serializable()>
Public MustInherit Class ClaseBaseCQS
    Implements IClaseBaseCQS
    Implements IDisposable

    ''' <summary>
    ''' Input text, set only by the JSON constructor through the private setter and left empty by
    ''' the protected constructor.
    ''' </summary>
    Private campoValorEntradaString As String
    ''' <summary>
    ''' Output text, written only by Execute: either the work result or, when validation fails, a
    ''' copy of the input.
    ''' </summary>
    Private campoValorSalidaString As String

#Region "IClaseBaseCQS-Implementacion-Interfaz"

    ''' <summary>
    ''' Función que tiene que implementar la lógica para devolver una salida en forma de string
    ''' desde una entrada en forma de string.
    ''' Dicha lógica ha de estar basada en una serie de reglas (Reglas de Negocios) las cuales
    ''' garantizan que se cumplen las restricciones que el usuario a impuesto. 
    '''
    ''' La función ha de generar un error controlado en el caso que no se pueda llevar a cabo la
    ''' salida esperada. Y la forma que adopta debe ser la siguiente:
    '''          Throw New Exception(sw.ToString, ex)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function FuncionQueHaceElTrabajo() As String

#End Region


    ''' <summary>
    ''' Same effect as SetResultadoValidacion, but builds the ValidationResult from a flag and a
    ''' message directly.
    ''' </summary>
    Public Sub SetResultadoValidacionDos(paramIsValid As Boolean, paramErrorContent As String)
        _ResultadoValidacion = New ValidationResult(paramIsValid, paramErrorContent)
    End Sub

    Public Property ValorEntradaString As String
        Get
            Return campoValorEntradaString
        End Get
        Private Set(value As String)
            campoValorEntradaString = value
        End Set
    End Property

    Public ReadOnly Property ValorSalidaString As String Implements IClaseBaseCQS.ValorSalidaString
        Get
            Return campoValorSalidaString
        End Get
    End Property

    ''' <summary>
    ''' Returns the double quote character, Unicode code point 34.
    ''' </summary>
    Public Shared Function COMILLAS_DOBLES() As Char
        Return CChar(Char.ConvertFromUtf32(34))
    End Function

    ''' <summary>
    ''' Auto-implemented and read-only from outside; every change goes through its backing field
    ''' _ResultadoValidacion. Excluded from JSON.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property ResultadoValidacion() As ValidationResult Implements IClaseBaseCQS.ResultadoValidacion

    ''' <summary>
    ''' Esta asignada a pelito, es igual a la del Prisma.
    ''' Cuando se lanza el proceso [Validate] comprueba si el [ValidationResult] tiene error 
    ''' si se produce devuelve una salida (ErrorContent) que muestra un MessageBox con el mensaje...
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    <JsonIgnore>
    Public WriteOnly Property SetResultadoValidacion() As ValidationResult
        Set(value As ValidationResult)
            ' Stores a fresh ValidationResult built from the given flag and content rather than
            ' the given instance; the value must not be Nothing.
            _ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
        End Set
    End Property

    Public Event CanExecuteChanged As EventHandler Implements IClaseBaseCQS.CanExecuteChanged

    ''' <summary>
    ''' Starts True, so a first CanExecute with empty input raises CanExecuteChanged, while a first
    ''' call with text raises nothing.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Input that is Nothing, empty or only whitespace is rejected. Each call also overwrites
    ''' ResultadoValidacion, so calling it only to query still replaces any earlier message.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements IClaseBaseCQS.CanExecute
        Dim loResult As Boolean = False

        If (String.IsNullOrWhiteSpace(ValorEntradaString)) Then
            loResult = False
            SetResultadoValidacion = New ValidationResult(False, "El valor de entrada, esta vacío, no se puede ejecutar")
        Else
            loResult = True
            SetResultadoValidacion = New ValidationResult(True, "El valor de entrada OK")
        End If

        ' The event fires only on a change between True and False, after the stored previous value
        ' is updated.
        If Equals(campoCanExecuteAnterior, loResult) Then
            ' No ha habido ningún cambio
        Else
            ' Hay cambio
            campoCanExecuteAnterior = loResult
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return loResult
    End Function

    ''' <summary>
    ''' Execute re-runs CanExecute, so validation and the change event happen on every execution; on
    ''' failure it shows a blocking error MessageBox.
    ''' </summary>
    Sub Execute() Implements IClaseBaseCQS.Execute
        If CanExecute() Then
            campoValorSalidaString = FuncionQueHaceElTrabajo()
        Else
            Dim AuxMessageBoxString As String = AuxGenerarMensajeDeError()
            MessageBox.Show(AuxMessageBoxString, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)
            ' The output mirrors the input rather than keeping a previous result.
            campoValorSalidaString = campoValorEntradaString
            SetResultadoValidacion = New ValidationResult(False, AuxMessageBoxString)
        End If
    End Sub

    ''' <summary>
    ''' Builds the multi-line error text and records it as an invalid result. GetCurrentMethod here
    ''' names this helper and ClaseBaseCQS, never the derived class.
    ''' </summary>
    Private Function AuxGenerarMensajeDeError() As String
        Dim loMensaje As String
        Using loSW As StringWriter = New StringWriter
            loSW.WriteLine("PROBLEMA")
            Dim loMB As MethodBase = MethodInfo.GetCurrentMethod
            If loMB IsNot Nothing Then
                loSW.WriteLine("Nombre del ensamblado [{0}]", MethodInfo.GetCurrentMethod.Module.Name)
                loSW.WriteLine("Nombre de la clase ...[{0}]", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                loSW.WriteLine("Nombre de la función .[{0}]", MethodInfo.GetCurrentMethod.Name)
            Else
                loSW.WriteLine("Clase: [ClaseBaseCQS]")
            End If
            loSW.WriteLine("Se trabaja UNICAMENTE con cadenas (String)")
            loSW.WriteLine("Problema, Falta el texto del [Valor de entrada]")
            loSW.WriteLine("El proceso no puede ejecutarse")
            loSW.Flush()
            loMensaje = loSW.ToString
        End Using
        SetResultadoValidacion = New ValidationResult(False, loMensaje)
        Return loMensaje
    End Function


    ''' <summary>
    ''' Every instance starts invalid with a not-executed message naming ClaseBaseCQS, because the
    ''' constructor's declaring type is the base class, and with both strings empty, so reading the
    ''' output before Execute gives an empty string.
    ''' </summary>
    Protected Sub New()
        Dim loMensaje As String = "Proceso [Validate] no ejecutado"
        Dim loMB As MethodBase = MethodInfo.GetCurrentMethod
        If loMB IsNot Nothing Then
            loMensaje = String.Format("Identificación [{0}]. Proceso [Validate] no ejecutado", MethodInfo.GetCurrentMethod.DeclaringType.Name)
        End If
        SetResultadoValidacion = New ValidationResult(False, loMensaje)
        campoValorEntradaString = String.Empty
        campoValorSalidaString = String.Empty
    End Sub


#Region "MiInterface-Implementacion"

    ''' <summary>
    ''' The parameter name matches the ValorEntradaString property, which is how System.Text.Json
    ''' binds it during deserialization; Me.New() runs first to set the defaults.
    ''' </summary>
    <JsonConstructor>
    Public Sub New(ValorEntradaString As String)
        Me.New()
        Me.ValorEntradaString = ValorEntradaString
    End Sub

#End Region ''#MiInterface-Implementacion

#Region "DisposeAgregado-IDisposable"
    ''' <summary>
    ''' Becomes True on the first Dispose(True) and stays True.
    ''' </summary>
    Private campoDisposedValue As Boolean ''To detect redundant calls


    <JsonIgnore>
    Public ReadOnly Property IsDisposed As Boolean Implements IClaseBaseCQS.IsDisposed
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' IDisposable
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Only the first call with True clears the state; a call with False does nothing and
        ' leaves the instance not disposed.
        If Not campoDisposedValue Then
            If paramQuienMeLLama = True Then
                ' ::Este caso, Se comprueba no por si se ha inicializado campos no son nulos aún
                campoDisposedValue = True

                If ResultadoValidacion IsNot Nothing Then
                    _ResultadoValidacion = Nothing
                End If
                campoDisposedValue = True
                campoValorEntradaString = Nothing
                campoValorSalidaString = Nothing
                ' Assigning Nothing to a Boolean stores False.
                campoCanExecuteAnterior = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dispose.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose, IClaseBaseCQS.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
        Dispose(True)
        ' SuppressFinalize tells the runtime not to run a finalizer for this instance once it is
        ' disposed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
#End Region
