Imports System.Windows.Input

Namespace Util.Command
    ''' <summary>
    '''   Versión sin tipar del <see cref="System.Windows.Input.ICommand"/> haciendo 
    '''   manejable los comandos.------------------------------------------------------------------------------------------------------
    ''' </summary>
    Public Class DelegateCommand
        Implements System.Windows.Input.ICommand
        Implements IDisposable

        ''' <summary>
        '''   Contendrá el nombre de la clase (La representación del tipo).---------------------------------------------------------------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ComandoNombre As String = String.Empty

        ''' <summary>
        '''   Contendrá la descripción del comando. <br></br>
        '''   Incluso una documentación del mismo.----------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ComandoDescripcion As String = String.Empty

        ''' <summary>
        '''   Tecla aceleradora que lanza el comando.----------------------------------------------------------------------------------------------
        '''    Ejemplo:
        '''             + Ctrl+N
        '''             + Ctrl+Mayus+Z
        '''             + ...
        ''' </summary>
        ''' <remarks></remarks>
        Public Property KeyGesture As System.Windows.Input.KeyGesture = Nothing

        ''' <summary>
        '''   Si está seleccionado soltará dos eventos [<see cref="ExecuteStart"/>] cuando se 
        '''   empieza y [<see cref="ExecuterCompleted"/>] cuando ha acabado.-----------------------------------------------------------------------
        '''   Algo que puede servir para casos en los que se tarda en ejecutar un comando y el 
        '''   entorno [User Interfaz] lo necesite y esté pendiente de esos eventos.---------------------------------------------------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DispararEventosExecuterStartCompleted As Boolean = False

        ''' <summary>
        '''   Está en el medio de la ejecución.-------------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EstaEjecutandose As Boolean = False

        ''' <summary>
        '''   Texto/Validación que debe mostrar la interface [GUI].-----------------------------------------------------------------------------------
        '''   Ej. Ctrl+N - Formulario entrada Nombres.------------------------------------------------------------------------------------------------
        ''' </summary>
        Public Property TextoParaInterfazUsuario As String = String.Empty

        ''' <summary>
        ''' Returns this same instance typed as ICommand, for code that wants the interface view. In
        ''' a subclass that re-declares Implements ICommand, such as InternetProcessStartUrlCommnad,
        ''' calls made through this reference land on the subclass's own CanExecute and Execute, not
        ''' on the ones in this class.
        ''' </summary>
        Public ReadOnly Property GetCommand As System.Windows.Input.ICommand
            Get
                Return DirectCast(Me, System.Windows.Input.ICommand)
            End Get
        End Property

#Region "Constructores"
        ''' <summary>
        ''' Path for subclasses. It sets no action and no predicate, so the null check of the public
        ''' constructor is skipped. The subclass must assign campoExecuteAction itself, and
        ''' campoCanExecuteAction if it wants one. DirectoryLoadNombreCommand and
        ''' InternetProcessStartUrlCommnad use this path so they can assign AddressOf on their own
        ''' instance methods inside their constructor body.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        '''   Constructor para la creación del comando con solo 1 función para controlar 
        '''   la ejecución.---------------------------------------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="paramAction">Acción a ejecutar cuando se invoca el comando - <c>Execute</c>.--------------------------------------------------------</param>
        Public Sub New(paramAction As System.Action(Of Object))
            ' Chains to the two-argument constructor with no predicate. CanExecute will then
            ' always answer True, and CanExecuteChanged subscriptions are ignored.
            Me.New(paramAction, Nothing)
        End Sub

        ''' <summary>
        '''   Constructor para la creación del comando con 2 funciones una para controlar la 
        '''   ejecución y otra si se puede ejecutar o no.--------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="paramAction"><c>Action</c> a ejecutar cuando se dispara el comando.---------------------------------------------------------------------</param>
        ''' <param name="paramExecFunc">Devuelve true si puede ejecutarse el comando y false en caso contrario.--------------------------------------------</param>
        Public Sub New(paramAction As System.Action(Of Object),
                       paramExecFunc As System.Predicate(Of Object))
            Me.New()
            ' The action is mandatory because Execute calls it unconditionally. The predicate
            ' assigned below may legitimately be Nothing.
            System.ArgumentNullException.ThrowIfNull(paramAction, NameOf(paramAction))
            campoExecuteAction = paramAction

            'Obtenemos la función si se quiere usar.-Para saber lo que se puede hacer 
            'con esta función-
            campoCanExecuteAction = paramExecFunc

        End Sub

#End Region

        'Campos para la gestión de la lógica de esta clase para el correcto 
        'funcionamiento del mismo------------------------------------------------------------------------
        'Aquí es donde se añadirán las funciones que he creado para personalizar 
        'este comando-
        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Protected so that subclasses built through the parameterless constructor can plug in
        ''' their own handler. Execute invokes it without a null check, so it must be set whenever
        ''' the command can be run.
        ''' </summary>
        Protected campoExecuteAction As System.Action(Of Object) = Nothing
        ''' <summary>
        ''' Optional. When it is Nothing the command counts as always executable. It must be
        ''' assigned before WPF subscribes to CanExecuteChanged, because the add accessor checks it
        ''' at the moment of subscription.
        ''' </summary>
        Protected campoCanExecuteAction As System.Predicate(Of Object) = Nothing

        ''' <summary>
        '''   Gestión para saber si el comando puede ser ejecutado o no.-----------------------------------------------------------------------------
        ''' </summary>
        ''' <returns></returns>
        Public Custom Event CanExecuteChanged As System.EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
            'Devuelve el [action] indica si es-
            'o no el comando se puede ejecutar-
            'en un momento dado.------------------------------------------------------------------------------
            AddHandler(ByVal value As System.EventHandler)
                ' A handler is attached to CommandManager.RequerySuggested only when a predicate
                ' exists. Without one, the answer never changes, so the subscription is silently
                ' dropped. The test runs at subscription time, so a predicate assigned after a
                ' control has already subscribed brings no requery notifications for that control.
                If IsNothing(campoCanExecuteAction) = False Then
                    AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
                End If
            End AddHandler
            RemoveHandler(ByVal value As System.EventHandler)
                ' Mirrors the add accessor: removal is attempted when a predicate is present, or
                ' after disposal has cleared it.
                If IsNothing(campoCanExecuteAction) = False OrElse campoDisposedValue Then
                    RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
                End If
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

            End RaiseEvent
        End Event

        ''' <summary>
        '''   Devuelve un <see cref="Boolean"/> que indica si el comando puede ejecutarse o no.-------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <returns></returns>
        Public Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute

            ' Starting value only; both branches below overwrite it.
            Dim resultadoEjecucion As Boolean = False

            ' No predicate means the command is always executable.
            If campoCanExecuteAction Is Nothing Then
                resultadoEjecucion = True
            Else
                ' The raw binding parameter goes straight to the predicate, so the predicate must
                ' cope with Nothing and with unexpected types itself.
                resultadoEjecucion = campoCanExecuteAction(parameter)
            End If

            ' campoCanExecuteAnterior remembers the last answer, starting at True, so
            ' OnCanExecuteChanged runs only when the answer flips. Example: the first call returns
            ' False, which differs from the stored True, so False is stored and
            ' OnCanExecuteChanged runs. A second call that returns False finds the values equal
            ' and skips it.
            If Object.Equals(campoCanExecuteAnterior, resultadoEjecucion) = False Then
                campoCanExecuteAnterior = resultadoEjecucion
                OnCanExecuteChanged()
            End If


            ' The result is returned whether or not it changed, so callers always get the fresh
            ' predicate answer.
            Return resultadoEjecucion
        End Function

        ''' <summary>
        '''   Devuelve el resultado de la ejecución del método pasado.-------------------------------------------------------------------------------
        '''   Es el método que actua/ejecuta el comando--(DELEGADO COMMAND)-------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <returns></returns>
        Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute

            ' Marks the command busy for the length of the action so that UI code can read
            ' EstaEjecutandose.
            EstaEjecutandose = True

            ' Plain path: no events are raised, and any exception from the action reaches the
            ' caller of Execute.
            If DispararEventosExecuterStartCompleted = False Then
                Try
                    campoExecuteAction.Invoke(parameter)
                Finally
                    EstaEjecutandose = False
                End Try
            Else
                ' Event path: the start event, the action and the completion are wrapped so that
                ' failures are captured instead of thrown. The caller of Execute never sees the
                ' exception and has to read it from the ExecuterCompleted arguments.
                Dim exException As System.Exception = Nothing
                Try
                    ' Raised before the action so a handler can show progress. If a start handler
                    ' throws, that is caught like an action failure and the action does not run.
                    OnExecuteStart(parameter)
                    campoExecuteAction.Invoke(parameter)

                Catch ex As System.Exception
                    ' Unwraps exactly one level. An exception with an InnerException is reported
                    ' as that inner exception, otherwise as itself. Example: a wrapper around an
                    ' IOException reports the IOException, while a three-deep chain still reports
                    ' only the second level.
                    If ex.InnerException Is Nothing Then
                        exException = ex
                    Else
                        exException = ex.InnerException
                    End If
                Finally
                    'Lanza el evento para indicar que el comando ha finalizado
                    OnExecuteCompleted(parameter, exException)
                End Try
            End If

            ' On the event path this is always reached, because exceptions are caught above.
            EstaEjecutandose = False

        End Sub


        ''' <summary>
        '''   Cuando se empieza a disparar el comando se lanza este evento.------------------------------------------------------------------------
        '''   Solo si el objeto tiene activada la propiedad para conocer el estado <c>DispararEventosExecuterStartCompleted</c>.------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ExecuteStart As System.EventHandler(Of DelegateCommandEjecutadoEventArgs)

        ''' <summary>
        '''   Cuando termina la ejecución del comando se lanza este evento.------------------------------------------------------------------------
        '''   Solo si el objeto tiene activada la propiedad para conocer el estado <c>DispararEventosExecuterStartCompleted</c>.------------------
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ExecuterCompleted As System.EventHandler(Of DelegateCommandEjecutadoEventArgs)

#Region "Eventos"


        ''' <summary>
        ''' Called by CanExecute only when the newly computed answer differs from the stored one.
        ''' </summary>
        Protected Friend Sub OnCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, System.EventArgs.Empty)
        End Sub


        ''' <summary>
        '''   Lanza el evento de que el comando <c>DelegateCommand(Of T)</c> empieza a ejecutarse
        '''   <see cref="ExecuteStart"/>.---------------------------------------------------------------------------------------------------------------
        '''   Solo si el objeto tiene activada la propiedad para conocer el estado <c>DispararEventosExecuterStartCompleted</c>.------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnExecuteStart(parameter As Object)
            ' The start arguments carry the parameter and no exception. Only OnExecuteCompleted
            ' fills the exception slot.
            RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
        End Sub

        ''' <summary>
        '''   Lanza el evento de que el comando <c>DelegateCommand(Of T)</c> ya ha acabado de 
        '''   ejecutarse <seealso cref="ExecuterCompleted"/>.-------------------------------------------------------------------------------------
        '''   Solo si el objeto tiene activada la propiedad para conocer el estado <c>DispararEventosExecuterStartCompleted</c>.------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <param name="ex"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnExecuteCompleted(parameter As Object, ex As System.Exception)
            ' Called from the Finally block, so it fires on success and failure alike. ex is
            ' Nothing on success and holds the possibly unwrapped failure otherwise.
            RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
        End Sub
#End Region

#Region "IDisposable Support"
        'Para poder saber si se llamó a la función
        'Dispose----------------------------------
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' Becomes True once Dispose(True) has run. It lets owners avoid reusing a command
                ' whose delegates have been cleared.
                Return campoDisposedValue
            End Get
        End Property
        ''' <summary>
        ''' Set at the start of the disposing branch so that later Dispose calls do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean ' To detect redundant calls IDisposable

        ' Dispose (de adentro hacia fuera)----------------------------------------------
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Guard against repeated disposal.
            If Not Me.campoDisposedValue Then
                ' True when called from the public Dispose. Only that path clears state.
                If paramQuienMeLLama Then

                    ' The flag is set before the fields are cleared, so re-entry during cleanup is
                    ' a no-op.
                    campoDisposedValue = True

                    ' Dropping the delegates releases whatever objects they close over. Afterwards
                    ' Execute has no action to call, so the command must not be run again.
                    If campoExecuteAction IsNot Nothing Then
                        campoExecuteAction = Nothing
                    End If

                    If campoCanExecuteAction IsNot Nothing Then
                        campoCanExecuteAction = Nothing
                    End If

                    ' The gesture and texts become Nothing rather than the String.Empty defaults
                    ' they start with. Code that reads them after disposal must tolerate Nothing.
                    If Me.KeyGesture IsNot Nothing Then
                        Me.KeyGesture = Nothing
                    End If
                    Me.ComandoNombre = Nothing
                    Me.ComandoDescripcion = Nothing
                    Me.DispararEventosExecuterStartCompleted = False
                    Me.EstaEjecutandose = False
                    Me.TextoParaInterfazUsuario = Nothing

                Else
                    '*****************************************************************************************************************************
                    'AQUI NO HAY REGENERACION... NO SE LIBERA RECURSOS, 
                    '*****************************************************************************************************************************
                    'NO TIENE NADA DE MIEMBROS DECLARADOS CON VARIABLES----
                    'STATICAS---------------------------------------------
                    'libera tus propios estados sin gestionar-------------
                End If

            End If
        End Sub

        ' Se agrega este código para implementar correctamente el patrón descartable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal paramQuienMeLLama As Boolean).
            Dispose(True)
            ' Dispose-pattern step that tells the garbage collector not to finalize this object.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class


End Namespace
