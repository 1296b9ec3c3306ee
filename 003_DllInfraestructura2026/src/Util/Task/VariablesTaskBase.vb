' Keeps the shared state of a background task: a progress reporter, a cancellation token, a busy
' flag, a task status, and percentage counters bundled into a PorcentajeRealizadoEventArgs, plus
' log settings. Both constructors run Reset, which first resets the base class and then restores
' these defaults. The public constructor therefore assigns its progress and token only after Reset
' has run. Derived classes signal the end of their work through OnZTaskTerminada. ToInforme turns
' the state into a text report, and Dispose clears the same fields once, guarded by a flag.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Dll_Infraestructura2026.Util.Interfaces
Imports Dll_Infraestructura2026.Util.Log
Imports Dll_Infraestructura2026.Util.Numeros
Imports Dll_Infraestructura2026.Util.Extension
Imports System.Threading.Tasks

Namespace Util.Task

    Public MustInherit Class VariablesTaskBase
        Inherits ImplementacionValidationResult ' VariablesTaskBase
        Implements IDisposable
        'tengo dudas de si esta clase debe terminar en Log'
        ''' <summary>
        ''' Evento que se debe lanzar cuando termina la Tarea
        ''' </summary>
        Public Event ZTaskTerminada As EventHandler(Of EventArgs)

        ''' <summary>
        ''' This is the only place ZTaskTerminada is raised, with this instance as sender and a new
        ''' empty EventArgs, so a derived task must call it when its work ends.
        ''' </summary>
        Public Sub OnZTaskTerminada()
            RaiseEvent ZTaskTerminada(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Variable de para irnos comunicando 
        ''' </summary>
        Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)

        Private ReadOnly SourceCancellationToken As CancellationTokenSource =
                         New CancellationTokenSource()

        ''' <summary>
        ''' The initializer takes the token of SourceCancellationToken, but Reset runs later in the
        ''' constructor and sets this property to the default token, so a real token arrives only
        ''' through the public constructor or the setter.
        ''' </summary>
        Public Property TokenCancelacion As CancellationToken = SourceCancellationToken.Token

        Public Property IsBusy As Boolean
        Public Property TaskStatus As System.Threading.Tasks.TaskStatus

        Protected campoPorcentajeValor100x100Trabajo As Long = 0
        Protected campoPorcentajeTareaRealizada As Long = 0
        Protected campoPorcentajeTextoInformacion As String = String.Empty

        ''' <summary>
        ''' Built from the field values at initialization time (0, 0 and empty text); Reset replaces
        ''' it during construction with one built from 1, 100 and empty text.
        ''' </summary>
        Protected Friend PorcentajeEvent As New PorcentajeRealizadoEventArgs(
            campoPorcentajeTareaRealizada,
                campoPorcentajeValor100x100Trabajo,
                campoPorcentajeTextoInformacion)
        Public Property ValorSalida_NombreFicheroLOG_FI As System.IO.FileInfo
        Public Property ILog As ILogSencillo2020
        Public Property ValorEntradaSeEscribeElLog As Boolean = True

        Protected Sub New()
            Reset()
        End Sub
        Public Sub New(paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                       paramTokenCancelacion As CancellationToken)
            ' Reset must run before the two assignments below; in the other order it would
            ' overwrite the passed progress and token with Nothing and the default token.
            Me.New()
            Progress = paramProgress
            TokenCancelacion = paramTokenCancelacion
        End Sub
        ''' <summary>
        ''' Declared Overloads, not Overrides, so a call through a base-class reference runs only
        ''' the base version and leaves these fields untouched.
        ''' </summary>
        Public Overloads Sub Reset()
            MyBase.Reset()
            Progress = Nothing
            TokenCancelacion = Nothing
            IsBusy = False  'segurament o estara a false
            TaskStatus = TaskStatus.WaitingForActivation
            ' Sets a scale of 100 with 1 already done, so a freshly reset task reports 1 of 100
            ' rather than zero.
            campoPorcentajeValor100x100Trabajo = 100
            campoPorcentajeTareaRealizada = 1
            campoPorcentajeTextoInformacion = String.Empty

            ' Builds a new PorcentajeRealizadoEventArgs from the values just set, in the order
            ' done, total, text, giving 1, 100 and empty text.
            PorcentajeEvent = New PorcentajeRealizadoEventArgs _
                       (campoPorcentajeTareaRealizada,
                       campoPorcentajeValor100x100Trabajo,
                       campoPorcentajeTextoInformacion)

        End Sub
        ''' <summary>
        ''' Each line pads its label with dots to 40 characters and left-aligns it in a 40-wide
        ''' column, so " - IsBusy " (10 characters) gets 30 dots, followed by the value in brackets.
        ''' </summary>
        Friend Function ToInforme() As String

            Using writer As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                writer.WriteLine("------------------------------------")
                ' DeclaringType is the type that declares ToInforme, so the heading reads
                ' VariablesTaskBase even when the instance is a derived class.
                writer.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                writer.WriteLine("Datos de esta clase")
                writer.WriteLine("----")
                If Me.Progress Is Nothing Then
                    writer.WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Valor NULL")
                Else
                    writer.WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Esta definido OK")
                End If
                ' CancellationToken is a structure, so Nothing here means its default value; a
                ' default token, which equals CancellationToken.None, is reported as "Valor NULL".
                If Me.TokenCancelacion = Nothing Then
                    writer.WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Valor NULL")
                Else
                    writer.WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Esta definido OK")
                End If
                writer.WriteLine("{0,-40}: [{1}]", " - IsBusy ".PadRight(40, "."c), Me.IsBusy)
                writer.WriteLine("{0,-40}: [{1}]", " - TaskStatus ".PadRight(40, "."c), Me.TaskStatus)
                writer.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeValor100x100Trabajo ".PadRight(40, "."c), Me.campoPorcentajeValor100x100Trabajo)
                writer.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTareaRealizada ".PadRight(40, "."c), Me.campoPorcentajeTareaRealizada)
                writer.WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTextoInformacion ".PadRight(40, "."c), Me.campoPorcentajeTextoInformacion)
                If Me.PorcentajeEvent Is Nothing Then
                    writer.WriteLine("{0,-40}: [{1}]", " - PorcentajeEvent ".PadRight(40, "."c), "Valor NULL")
                Else
                    writer.WriteLine("{0,-40}: [{1}]", " - PorcentajeEvent ".PadRight(40, "."c), "Esta definido OK")
                    writer.WriteLine(Me.PorcentajeEvent.ToInforme)
                End If
                writer.WriteLine("----")
                writer.WriteLine("/Eof  Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                writer.Flush()

                Return writer.ToString()

            End Using 'writer As New StringWriter(Globalization.CultureInfo.CurrentCulture) 

        End Function

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean 'Detectar llamadas redundantes para liberar
        ''' <summary>
        ''' Obtiene un valor que indica si el objeto ha sido eliminado.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Metodo Interno
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Si es 
        ''' <c>True</c> libera los recursos 
        ''' administrados (Managed) y sin administrar (Unmanaged).</param>
        ''' <remarks>Cuando paramQuienMeLLama es 
        ''' <c>false</c>, el elemento se ejecuta 
        ''' desde el finalizador. No debe hacer 
        ''' referencia a otros objetos.
        ''' Solo los recursos no administrados 
        ''' deben liberarse.</remarks>
        Protected Overridable Shadows Sub Dispose(paramQuienMeLLama As Boolean)
            ' A second call returns here, so the clearing below runs at most once.
            If campoDisposedValue Then Exit Sub

            If paramQuienMeLLama Then

                ' The flag is set only when called with True; a call with False changes nothing
                ' and leaves the object not disposed.
                campoDisposedValue = True

                If Me.Progress IsNot Nothing Then Me.Progress = Nothing
                If Me.TokenCancelacion <> Nothing Then Me.TokenCancelacion = Nothing

                Me.IsBusy = False
                ' After disposal TaskStatus reads Created and the counters read 0, unlike Reset,
                ' which uses WaitingForActivation and 1 of 100.
                Me.TaskStatus = TaskStatus.Created
                campoPorcentajeValor100x100Trabajo = 0
                campoPorcentajeTareaRealizada = 0
                campoPorcentajeTextoInformacion = Nothing
                Me.PorcentajeEvent = Nothing

            Else

            End If

        End Sub

        ''' <summary>
        ''' Este código se agrega para implementar correctamente el patrón descartable.
        ''' </summary>
        Public Shadows Sub Dispose() Implements IDisposable.Dispose
            'No cambie este código.  Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
            Dispose(True)

            ' Dispose(True) has already cleared the state, so this tells the runtime not to run a
            ' finalizer for this instance.
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class 'Public MustInherit Class VariablesTaskBase


End Namespace 'Namespace Dll_Infraestructura2026.Util.Task
