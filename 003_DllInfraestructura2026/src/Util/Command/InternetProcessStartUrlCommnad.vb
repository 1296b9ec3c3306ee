Imports System.Diagnostics
Imports System.Windows.Input

Namespace Util.Command
    ''' <summary>
    '''   Ejecuta la URL (que el Sistema Operativo se encargará de abrir el enlace 
    '''   dependiendo del Navegador que tenga asignado a los protocolos 
    '''   <![CDATA[(http:, ftp:, file:/,...)]]>.-------------------------------------------------------------------------------------------------------
    ''' </summary>
    Public Class InternetProcessStartUrlCommnad
        Inherits DelegateCommand
        Implements ICommand

        ''' <summary>
        '''   Se guarda en este valor la dirección URL, para poder hacer un seguimiento 
        '''   al historial, por lo demás no se utiliza.--------------------------------------------------------------------------------------------------
        '''   Se puede eliminar.------------------------------------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DireccionUrlQueSeMuestra As String
            Get
                ' Last string handed to the process. It stays empty after a rejected parameter and
                ' becomes Nothing after disposal.
                Return _DireccionUrlQueSeMuestra
            End Get
        End Property


        ''' <summary>
        ''' Lets subclasses set the shown URL. Execute writes the backing field directly instead.
        ''' </summary>
        Protected WriteOnly Property SetDireccionUrlQueSeMuestra As String
            Set(value As String)
                _DireccionUrlQueSeMuestra = value
            End Set
        End Property

        Private _DireccionUrlQueSeMuestra As String

        ''' <summary>
        ''' Outcome of the last Execute: the success flag plus the full log text that was built
        ''' during the run.
        ''' </summary>
        Public ReadOnly Property ResultadoOperacion As ValidationResult2026
            Get
                Return _ResultadoOperacion
            End Get
        End Property

        Private _ResultadoOperacion As ValidationResult2026

        ''' <summary>
        '''   Se utiliza para conocer el estado del parámetro al ejecutar el comando.------------------------------------------------------------------
        ''' </summary>
        ''' <returns></returns>
        Private Property ResultadoOperacionCanExecute As ValidationResult2026
            Get
                ' Outcome of the last parameter check. Execute reads it to explain a rejection in
                ' the log.
                Return _ResultadoOperacionCanExecute
            End Get
            Set(value As ValidationResult2026)
                _ResultadoOperacionCanExecute = value
            End Set
        End Property
        Private _ResultadoOperacionCanExecute As ValidationResult2026

        ''' <summary>
        '''   ___________________________________________________________________________________
        '''  Constructor : Función que se ejecuta al instanciar la clase
        '''   ___________________________________________________________________________________
        ''' </summary>
        Public Sub New()

            'Paso de las variables de entrada al constructor base----
            Dim paramAction As System.Action(Of Object) = AddressOf Execute
            ' The lambda calls this class's private CanExecute, not the base one, so the base
            ' command's requery checks apply the URL rules.
            Dim paramExecFunc As System.Predicate(Of Object) = Function(param) CanExecute(param)
            ' Reflection on the constructor gives "InternetProcessStartUrlCommnad" as the command
            ' name.
            Dim paramComandoNombre As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            'Creación de comando.------------------------------------
            Dim paramComandoDescripcion As String = "Pone en marcha la System.Uri recibida a través del parámetro, la idea es que sea una canción, o un video."
            Dim DispararEventosExecuterStartCompleted As Boolean = False

            'Paso de variables.-----------------------------
            campoExecuteAction = paramAction
            ' Assigned in the body rather than through a base constructor call, since these
            ' delegates point at this instance's own methods.
            campoCanExecuteAction = paramExecFunc 'Si es Nothing entonces siempre se podra ejecutar
            ComandoNombre = paramComandoNombre
            ComandoDescripcion = paramComandoDescripcion
            ' Me. reaches the inherited property rather than the local of the same name. With
            ' False, the base Execute raises no start or completion events.
            Me.DispararEventosExecuterStartCompleted = DispararEventosExecuterStartCompleted

        End Sub

        ''' <summary>
        '''   Iteración del comando.--------------
        '''   Implementación y Sobreescritura---
        ''' </summary>
        ''' <param name="parameter"></param>
        ''' <returns></returns>
        Private Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            ' This class re-declares Implements ICommand, so interface calls from WPF arrive here
            ' directly, and base Execute reaches Execute below through campoExecuteAction.
            Dim resultadoEjecucion As Boolean = False
            Try
                If parameter Is Nothing = False Then
                    ' Exact type test: only String instances pass. Nothing is excluded first
                    ' because GetType on Nothing would throw.
                    If parameter.GetType Is GetType(String) Then
                        Dim DatosIn As String = TryCast(parameter, String)
                        If String.IsNullOrWhiteSpace(DatosIn) = False Then
                            ' The parsed Uri is discarded; only whether parsing succeeds matters.
                            ' The constructor accepts only absolute URIs, so a bare word with no
                            ' scheme throws UriFormatException, which the Catch turns into False
                            ' with the message kept.
                            Dim uriResult As System.Uri = New Uri(DatosIn)
                            resultadoEjecucion = True
                        End If
                    End If
                End If

                ' Reached for Nothing, non-strings and blank strings. Each gives an invalid result
                ' with no error content.
                ResultadoOperacionCanExecute = New ValidationResult2026(resultadoEjecucion, Nothing)
            Catch ex As System.Exception
                resultadoEjecucion = False
                ' Keeps the parse error message so that Execute can write it into the log.
                Me.ResultadoOperacionCanExecute = New ValidationResult2026(False, ex.Message)
            End Try

            ' The outcome is returned and also stored in ResultadoOperacionCanExecute.
            Return resultadoEjecucion
        End Function

        ''' <summary>
        '''   ========================================================================================
        '''   IMPLEMENTACIÓN PROPIA DE LA CLASE BASE INVOCADA POR EL USUARIO
        '''   Solo tiene sentido para la interface [System.Windows.Input.ICommand]
        ''' </summary>
        ''' <param name="parameter"></param>
        Private Sub Execute(parameter As Object) Implements ICommand.Execute

            Dim resultadoEjecucion As Boolean
            Dim ProcOperacion As String

            ' Initialized before the Try so the assignment after the Using has a value even when a
            ' failure happens early.
            Dim EndOperacionUriString As String = String.Empty

            Dim MiMethodBase_Instancia As System.Reflection.MethodBase
            ' Every step is appended to this writer in the current culture. The text becomes the
            ' log entry and the content of ResultadoOperacion.
            Using mySw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

                mySw.WriteLine()
                mySw.WriteLine("---")
                mySw.WriteLine("Ensamblado [{0}]", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                mySw.WriteLine("Clase .... [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                mySw.WriteLine("Función .. [{0}]", System.Reflection.MethodBase.GetCurrentMethod.Name)

                mySw.WriteLine("Realiza la tarea de lanzar una dirección URL, en el navegador")
                mySw.WriteLine("---")

                Try
                    'ValidarEntidad--
                    resultadoEjecucion = True
                    ProcOperacion = String.Empty
                    EndOperacionUriString = String.Empty

                    mySw.WriteLine("Proceso [Start] - Comprobación parámetro - Iniciando")
                    ' Re-checks the parameter at run time, which also refreshes
                    ' ResultadoOperacionCanExecute for the rejection branch.
                    If Me.CanExecute(parameter) Then
                        mySw.WriteLine("Proceso [Start] - Comprobación parámetro - Finalizado OK")
                        mySw.WriteLine("Proceso [Start] - Conversion a cadena - Iniciando")
                        ' Safe because the check above guarantees the parameter is a non-blank
                        ' String.
                        EndOperacionUriString = TryCast(parameter, String)
                        mySw.WriteLine("Proceso [Start] - Conversion a cadena - Finalizado OK")

                        mySw.WriteLine("Proceso [Start] - Iniciando")

                        ' The Using disposes only the Process component after Start returns. The
                        ' program that was opened keeps running.
                        Using proces As New Process
                            With proces
                                mySw.WriteLine("Proceso [Start] - Cargando propiedades")

                                .StartInfo.FileName = EndOperacionUriString
                                mySw.WriteLine("Proceso [Start] - [.StartInfo.FileName = {0}] ", EndOperacionUriString)

                                ' UseShellExecute True lets the operating system open the string
                                ' with whatever program is registered for its scheme or file type,
                                ' which is how a link or media file reaches the default
                                ' application.
                                .StartInfo.UseShellExecute = True
                                mySw.WriteLine("Proceso [Start] - [.StartInfo.UseShellExecute = True] ")

                                .StartInfo.CreateNoWindow = True
                                mySw.WriteLine("Proceso [Start] - [.StartInfo.CreateNoWindow = True] ")

                                ' Start can throw, for example when no program is registered for
                                ' the target. The Catch below logs it and marks the run as failed.
                                .Start()
                                mySw.WriteLine("Proceso [Start] - Ejecutado")
                            End With
                        End Using

                        mySw.WriteLine("Proceso [Start] - Finalizado OK")
                        mySw.WriteLine("---")

                    Else

                        mySw.WriteLine("---")
                        mySw.WriteLine("El objeto [parámetro] recibido no cumple las condiciones necesarias")
                        ' IsValid is False both for a plain rejection and for a parse exception.
                        ' ErrorContent holds a message only in the exception case; otherwise it is
                        ' Nothing, which Convert.ToString writes as an empty line.
                        If Me.ResultadoOperacionCanExecute.IsValid = False Then
                            mySw.WriteLine("ERROR en el parámetro")
                            mySw.WriteLine("[{0}]", parameter)
                            mySw.WriteLine("---")
                            mySw.WriteLine(System.Convert.ToString(Me.ResultadoOperacionCanExecute.ErrorContent))
                        End If
                        mySw.WriteLine(" - Debe ser una cadena de texto (OBLIGATORIAMENTE)")
                        mySw.WriteLine(" - No puede ser NULL")
                        mySw.WriteLine(" - Tiene que contener un objeto String")
                        mySw.WriteLine(" - El String no puede ser Null, empty o WhiteSpace")
                        mySw.WriteLine(" - Tiene que poder convertirse en una URL Valida")
                        mySw.WriteLine()
                        mySw.WriteLine(" + Comprueba que el [correo de destino] (la cadena que esta delante de la interrogación [?]) sea correcto")
                        mySw.WriteLine(" + Comprueba que el [Subject] sea una cadena y que exista")
                        mySw.WriteLine(" + Comprueba que el [body]  sea una cadena y que exista")
                        mySw.WriteLine()
                        mySw.WriteLine("Proceso [Start] - Finalizado Problema con parámetro")
                        mySw.WriteLine("Proceso [Start] - No se ejecuta")
                        mySw.WriteLine("---")
                        ' Marks the run as failed without throwing. Callers learn this only
                        ' through ResultadoOperacion.
                        resultadoEjecucion = False
                    End If


                Catch ex As System.Exception
                    mySw.WriteLine("---")
                    mySw.WriteLine("Proceso [Start] - ERROR")
                    mySw.WriteLine("Proceso [Start] - No se ejecuta por un error")
                    mySw.WriteLine(ex.Message)
                    mySw.WriteLine("---")
                    ' Exceptions never leave the method from here on; they are recorded in the
                    ' text and in the success flag.
                    resultadoEjecucion = False

                Finally
                    ' Always runs, so ProcOperacion holds the complete text, ending in "/Eof",
                    ' even after an exception.
                    mySw.WriteLine("/Eof")
                    ProcOperacion = mySw.ToString
                End Try

            End Using
            ' Set after the writer is disposed. It stays empty when the parameter was rejected.
            _DireccionUrlQueSeMuestra = EndOperacionUriString
            ' Pairs the success flag with the full log text, so callers can show why a launch
            ' failed.
            _ResultadoOperacion = New ValidationResult2026(resultadoEjecucion, ProcOperacion)
            MiMethodBase_Instancia = System.Reflection.MethodBase.GetCurrentMethod
            If MiMethodBase_Instancia IsNot Nothing Then
                ' The module name identifies the log source. The text is written through
                ' WriteEntryError on every run, successful or not.
                Using myLog As New Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    myLog.WriteEntryError(ProcOperacion)
                End Using
            End If

        End Sub

        ''' <summary>
        ''' Drops the stored result and URL before handing over to the base cleanup, which clears
        ''' the delegates and texts.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then
                If paramQuienMeLLama Then
                    If ResultadoOperacion IsNot Nothing Then
                        _ResultadoOperacion = Nothing
                    End If
                    _DireccionUrlQueSeMuestra = Nothing
                    MyBase.Dispose(True)
                Else
                    '------------------------------------------------------------------------------------------------------
                    'Liberar espacio de recursos no gestionados...NO hay----------------------------------------
                    '------------------------------------------------------------------------------------------------------
                End If
            End If
        End Sub

    End Class
End Namespace
