Namespace Util.Command
    ''' <summary>
    '''   Versión tipada del <see cref="System.Windows.Input.ICommand"/> haciendo 
    '''   manejable los comandos.------------------------------------------------------------------------------------------------------
    ''' </summary>
    Public Class DelegateCommand(Of T)
        Implements System.Windows.Input.ICommand
        Implements System.IDisposable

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
        ''' Returns this same instance typed as ICommand, for callers and bindings that want the
        ''' interface view of the generic command.
        ''' </summary>
        Public ReadOnly Property GetCommand As System.Windows.Input.ICommand
            Get
                Return DirectCast(Me, System.Windows.Input.ICommand)
            End Get
        End Property

#Region "Eventos"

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

        ''' <summary>
        ''' Called by CanExecute only when the computed answer differs from the one stored in
        ''' campoCanExecuteAnterior.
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
            ' The start arguments carry the untyped parameter and no exception. Only the
            ' completion call fills the exception slot.
            RaiseEvent ExecuteStart(Me, New DelegateCommandEjecutadoEventArgs(parameter, Nothing))
        End Sub

        ''' <summary>
        '''   Lanza el evento de que el comando <c>DelegateCommand(Of T)</c> ya ha acabado de ejecutarse <seealso cref="ExecuterCompleted"/>.------
        '''   Solo si el objeto tiene activada la propiedad para conocer el estado <c>DispararEventosExecuterStartCompleted</c>.------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <param name="ex"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnExecuteCompleted(parameter As Object, ex As System.Exception)
            ' Called from the Finally block in Execute, so it fires whether the typed action
            ' succeeded or threw. ex is Nothing on success.
            RaiseEvent ExecuterCompleted(Me, New DelegateCommandEjecutadoEventArgs(parameter, ex))
        End Sub


#End Region

#Region "Constructores"
        ''' <summary>
        ''' Parameterless path. The delegate fields here are Private, unlike in DelegateCommand, so
        ''' only the public constructors can fill them. A subclass that chains only to this
        ''' constructor ends up with no action for Execute to call.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        '''   Constructor para la creación del comando con solo 1 función para controlar 
        '''   la ejecución.---------------------------------------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="paramExecuteMethod">Método pasado como una acción a ejecutar cuando se invoca el 
        '''   comando <c>Execute</c>.------------------------------------------------------------------------------------------------------------------
        ''' </param>
        Public Sub New(paramExecuteMethod As System.Action(Of T))
            ' Chains with no predicate, so CanExecute always answers True and CanExecuteChanged
            ' subscriptions are ignored.
            Me.New(paramExecuteMethod, Nothing)
        End Sub

        ''' <summary>
        '''   Constructor para la creación del comando con 2 funciones una para controlar la 
        '''   ejecución y otra si se puede ejecutar o no.--------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="paramExecuteMethod"><c>Action</c> a ejecutar cuando se dispara el comando.---------------------------------------------------------------------</param>
        ''' <param name="paramCanExecuteMethod">Permite ejecutar o no el <c>Action</c> que queremos hacer.------------------------------------------------------------------</param>
        Public Sub New(paramExecuteMethod As System.Action(Of T),
                       paramCanExecuteMethod As Func(Of T, Boolean))
            ' Runs the empty constructor first, so field initializers are applied before the
            ' assignments below overwrite them.
            Me.New()
            'Controla si es nulo o no el objeto----------------------------------------------------------
            If paramExecuteMethod Is Nothing Then
                ' The action is mandatory because Execute calls it without checking. The predicate
                ' assigned below may be Nothing.
                Throw New System.ArgumentNullException(NameOf(paramExecuteMethod))
            End If
            'Se pasan los objetos pasados por argumentos hacia la variable global.-------------------
            '----------------------------------------------------------------------------------------
            executeMethod = paramExecuteMethod
            ' Optional predicate. When it is Nothing the command counts as always executable and
            ' never joins RequerySuggested.
            canExecuteMethod = paramCanExecuteMethod
        End Sub
#End Region

        ''' <summary>
        ''' Last answer returned by CanExecute, starting at True. It is compared on every call to
        ''' decide whether OnCanExecuteChanged runs.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Typed delegates receive the Object that WPF passes to Execute and CanExecute. That value
        ''' therefore has to be usable as T, for example a String for DelegateCommand(Of String).
        ''' </summary>
        Private executeMethod As Action(Of T) = Nothing
        ''' <summary>
        ''' Typed predicate. It receives the same untyped parameter as the action, so it must cope
        ''' with Nothing as well.
        ''' </summary>
        Private canExecuteMethod As Func(Of T, Boolean) = Nothing

        ''' <summary>
        '''   Devuelve un <see cref="Boolean"/> que indica si el comando puede ejecutarse o no.-------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <returns></returns>
        Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
            ' Starting value only; both branches below overwrite it.
            Dim resultadoEjecucion As Boolean = False

            ' With a predicate, the untyped parameter is handed to the typed Func. Without one,
            ' the command is always executable.
            If canExecuteMethod IsNot Nothing Then
                resultadoEjecucion = canExecuteMethod(parameter)
            Else
                resultadoEjecucion = True
            End If
            ' Fires only on a flip. Example: the stored value is True and the predicate returns
            ' False, so False is stored and OnCanExecuteChanged runs. Repeated False answers then
            ' call nothing.
            If Object.Equals(campoCanExecuteAnterior, resultadoEjecucion) = False Then
                campoCanExecuteAnterior = resultadoEjecucion
                OnCanExecuteChanged()
            End If

            ' The fresh answer is returned even when it matches the stored one.
            Return resultadoEjecucion
        End Function

        ''' <summary>
        '''   Devuelve el resultado de la ejecución del método pasado.-------------------------------------------------------------------------------
        '''   Es el método que actua/ejecuta el comando--(DELEGADO COMMAND)-------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter">Objeto del mismo tipo que el objeto que se indico <c>DelegateCommand(Of T)</c></param>
        ''' <returns></returns>
        Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute

            ' Marks the command busy while the typed action runs, so UI code can check
            ' EstaEjecutandose.
            EstaEjecutandose = True

            ' Plain path: no events, and an exception from the action propagates to whoever called
            ' Execute.
            If DispararEventosExecuterStartCompleted = False Then
                Try
                    executeMethod.Invoke(parameter)
                Finally
                    EstaEjecutandose = False
                End Try
            Else
                ' Captured failure, reported through ExecuterCompleted instead of being thrown.
                ' With events enabled, callers of Execute never see exceptions.
                Dim exException As System.Exception = Nothing
                Try
                    'Lanza el evento para indicar que se ha-
                    'iniciado la ejecución del comando==========================================
                    OnExecuteStart(parameter)
                    ' Runs only if every ExecuteStart handler returned normally. A throwing
                    ' handler skips the action and is reported as the failure.
                    executeMethod.Invoke(parameter)
                Catch ex As System.Exception
                    ' One level of unwrapping: a wrapped failure is reported as its
                    ' InnerException, a plain one as itself.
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
        '''   Gestión para saber si el comando puede ser ejecutado o no.-----------------------------------------------------------------------------
        ''' </summary>
        ''' <returns></returns>
        Public Custom Event CanExecuteChanged As System.EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
            'Devuelve el [action] indica si es-
            'o no el comando se puede ejecutar-
            'en un momento dado.------------------------------------------------------------------------------
            AddHandler(ByVal value As System.EventHandler)
                ' Subscribes to CommandManager.RequerySuggested only when a predicate exists. The
                ' check happens at subscription time, so it depends on the constructor having
                ' already stored the predicate.
                If IsNothing(canExecuteMethod) = False Then
                    AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
                End If
            End AddHandler
            RemoveHandler(ByVal value As System.EventHandler)
                ' Mirrors the add accessor: removal is attempted when a predicate is present, or
                ' after disposal has cleared it.
                If IsNothing(canExecuteMethod) = False OrElse campoDisposedValue Then
                    RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
                End If
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)

            End RaiseEvent
        End Event

#Region "IDisposable Support"
        'Para poder saber si se llamó a la función
        'Dispose----------------------------------
        Public ReadOnly Property IsDisposed As Boolean
            Get
                ' True after Dispose(True). Owners can use it to avoid running a command whose
                ' delegates are gone.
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
                ' Only the call from the public Dispose clears state.
                If paramQuienMeLLama Then

                    ' The flag is set before the fields are cleared, so re-entry during cleanup is
                    ' a no-op.
                    campoDisposedValue = True

                    ' Releases the delegates and the objects they close over. After this Execute
                    ' has no action, so the command must not be executed again.
                    If executeMethod IsNot Nothing Then
                        executeMethod = Nothing
                    End If

                    If canExecuteMethod IsNot Nothing Then
                        canExecuteMethod = Nothing
                    End If

                    ' The gesture and texts become Nothing rather than their String.Empty
                    ' defaults, so readers after disposal must tolerate Nothing.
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
