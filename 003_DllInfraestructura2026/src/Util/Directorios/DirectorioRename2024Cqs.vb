Imports System.IO
Imports Dll_Infraestructura2026.Util.Interfaces
Imports System.Reflection
Namespace Util.Directorios
    ''' <summary>
    ''' Command that renames a directory, keeping it in its current parent. The new name is the Name
    ''' of ValorEntradaNombreDirectorioNuevoFI. Validation reuses CopiarDirectorioValidationRule, so
    ''' the old directory must exist, the new full path must not, and the two must differ.
    ''' </summary>
    Public Class DirectorioRename2024Cqs
        Implements Interfaces.ICommandSencilla, IDisposable

        ' pasos
        ' 1. Estamos ante un CommandSencilla
        ' con todas las propiedades, metodos y conafabulaciones que esto significa

        ' 2. Como tenemos varios objetos independientes y necesitamos acompañar
        ' un ValidationResult2026, vamos a utilizar un patron Wrapper/Decorator
        ' Es decir voy a poner mas capas de objetos que se sobre escriben unos a otros 

        ' OJO: tengo que tener cuidado con el asunto del orden de ejecucion del codigo
        ' porque puede dar sorpresas en lso valores compartidos

        ' Este es el caso de Wrapper
        ' El elemento mas basico directo y simple
        Private ReadOnly objetoContenidoValorEntradaNombreDirectorioViejoFI As NombreDirectorioDirectoryInfo
        ''' <summary>
        ''' Reads and writes go through the NombreDirectorioDirectoryInfo wrapper. It stores a new
        ''' DirectoryInfo built from value.FullName, so Get returns the wrapper's copy, not the
        ''' object that was set.
        ''' </summary>
        Property ValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo
            Get
                Return objetoContenidoValorEntradaNombreDirectorioViejoFI.ValorEntradaNombreDirectorioDI
            End Get
            Set(ByVal value As System.IO.DirectoryInfo)
                objetoContenidoValorEntradaNombreDirectorioViejoFI.ValorEntradaNombreDirectorioDI = value
            End Set
        End Property

        Private ReadOnly objetoContenidoValorEntradaNombreDirectorioNuevoFI As NombreDirectorioDirectoryInfo
        Property ValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo
            Get
                Return objetoContenidoValorEntradaNombreDirectorioNuevoFI.ValorEntradaNombreDirectorioDI
            End Get
            Set(ByVal value As System.IO.DirectoryInfo)
                objetoContenidoValorEntradaNombreDirectorioNuevoFI.ValorEntradaNombreDirectorioDI = value
            End Set
        End Property

        ''' <summary>
        ''' Starts with an invalid "not executed" result and with True as the previous CanExecute
        ''' value. Because of that, the first CanExecute call that returns False raises
        ''' CanExecuteChanged.
        ''' </summary>
        Protected Sub New()
            Me.ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] no ejecutado")

            Me.campoCanExecuteAnterior = True

            Me.objetoContenidoValorEntradaNombreDirectorioViejoFI = NombreDirectorioDirectoryInfo.CreateNew()
            Me.objetoContenidoValorEntradaNombreDirectorioNuevoFI = NombreDirectorioDirectoryInfo.CreateNew()
        End Sub
        Public Shared Function CreateNew() As DirectorioRename2024Cqs
            Dim rVal As New DirectorioRename2024Cqs()
            Return rVal
        End Function
        ''' <summary>
        ''' Unlike the public constructor, this factory and CreateNew do not reject Nothing paths.
        ''' </summary>
        Public Shared Function Create(
                                     paramValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo,
                                     paramValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo) As DirectorioRename2024Cqs

            Dim rVal As New DirectorioRename2024Cqs() With {
                .ValorEntradaNombreDirectorioViejoFI = paramValorEntradaNombreDirectorioViejoFI,
                .ValorEntradaNombreDirectorioNuevoFI = paramValorEntradaNombreDirectorioNuevoFI
            }
            Return rVal
        End Function

        Public Sub New(
            paramValorEntradaNombreDirectorioViejoFI As System.IO.DirectoryInfo,
            paramValorEntradaNombreDirectorioNuevoFI As System.IO.DirectoryInfo)
            Me.New()

            ' Both paths are required when building through this constructor.
            ArgumentNullException.ThrowIfNull(paramValorEntradaNombreDirectorioViejoFI, "paramValorEntradaNombreDirectorioViejoFI")
            ArgumentNullException.ThrowIfNull(paramValorEntradaNombreDirectorioNuevoFI, "paramValorEntradaNombreDirectorioNuevoFI")

            ' Las validaciones se hacen llamando a la propiedad --> Me.Resultadovalidacion
            Me.ValorEntradaNombreDirectorioViejoFI = paramValorEntradaNombreDirectorioViejoFI
            Me.ValorEntradaNombreDirectorioNuevoFI = paramValorEntradaNombreDirectorioNuevoFI
        End Sub
        Property ResultadoValidacion As ValidationResult2026
        ' Esto es lo que tiene c## pero VB.net no.... asi que lo voy a tener que programar "a mano" 


        ' inclujo las funcionalidades propias de la interface
        Public Function Validate() As ValidationResult2026
            ' Every call rebuilds the result; nothing is reused from an earlier call.
            ResultadoValidacion = AuxFuncionValidadora()
            Return ResultadoValidacion
        End Function
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Validate always assigns a non-Nothing result, so this is only reached after
                ' Dispose or before any validation.
                If Me.ResultadoValidacion Is Nothing Then
                    ' si me preguntan por el IsValid, debemos de validar los datos
                    Me.Validate()
                    ' volvemos a preguntar a ver si hay resultado
                    If Me.ResultadoValidacion Is Nothing Then
                        ' sigue sin haber resultado
                        Return False
                    End If
                End If

                Return Me.ResultadoValidacion.IsValid

            End Get
        End Property

        Private Function AuxFuncionValidadora() As ValidationResult2026
            Dim listaDeProblemas As New List(Of String)

            ' Dentro de las distintas validaciones encadenadas
            ' Vamos a aprovechar una para otra
            Me.ResultadoValidacion = New ValidationResult2026(True, Nothing)

            ' The rename is checked as a single-directory copy, with the old path as original and
            ' the new path as destination. That means the copy rule's checks on existence and
            ' equality apply to it.
            Using NombreNuevoDirectoryBien As Directorios.CopiarDirectorioCQS =
                             CopiarDirectorioCQS.CreateNew()

                NombreNuevoDirectoryBien.ValorEntradaDirectorioOriginalDI = Me.ValorEntradaNombreDirectorioViejoFI
                NombreNuevoDirectoryBien.ValorEntradaDirectorioDestinoDI = Me.objetoContenidoValorEntradaNombreDirectorioNuevoFI.ValorEntradaNombreDirectorioDI
                NombreNuevoDirectoryBien.ValorEntradaFormaDeHacerlaCopiaE = CopiarDirectorioCQS.FormaDeHacerlaCopiaE.CopiarSoloUnDirectorio


                ' La validacion
                Using NombreNuevoDirectoryBienRuleValidator As CopiarDirectorioValidationRule =
                                         CopiarDirectorioValidationRule.CreateNew()

                    Me.ResultadoValidacion = NombreNuevoDirectoryBienRuleValidator.Validate(NombreNuevoDirectoryBien, Globalization.CultureInfo.CurrentCulture)

                End Using ' NombreNuevoDirectoryBienRuleValidator 
            End Using ' NombreNuevoDirectoryBien 

            If Me.ResultadoValidacion.IsValid Then
                Me.ResultadoValidacion = New ValidationResult2026(True, "Los datos son correctos")
            End If

            If (listaDeProblemas.Count > 0) Then
                Using objetoRetorno As New StringWriter(Globalization.CultureInfo.CurrentCulture)

                    objetoRetorno.WriteLine("----")
                    objetoRetorno.WriteLine("{0,-11} [{1}]", "Clase", MethodBase.GetCurrentMethod.DeclaringType.Name)
                    objetoRetorno.WriteLine("{0,-11} [{1}]", "Función", MethodBase.GetCurrentMethod.Name)
                    objetoRetorno.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                    objetoRetorno.WriteLine("----")
                    objetoRetorno.WriteLine("PROBLEMAS DE VALIDACION ")
                    ' The count line appears only when there are two or more problems.
                    If listaDeProblemas.Count > 1 Then
                        objetoRetorno.WriteLine("Encontrados  {0}", listaDeProblemas.Count)
                    End If

                    For Each itemLinea As String In listaDeProblemas
                        objetoRetorno.WriteLine(itemLinea)
                    Next

                    ' vaciado para el disco
                    objetoRetorno.Flush()
                    ' pasamos el mensaje al objeto de retorno
                    Dim mensaje As String = objetoRetorno.ToString()
                    ' creamos el objeto y se lo devolvemos 
                    Me.ResultadoValidacion = New ValidationResult2026(False, mensaje)
                End Using
            End If
            Return Me.ResultadoValidacion
        End Function

        Public Event CanExecuteChanged As EventHandler
        ' con la antes mencionada "a Mano" la vuelvo a programar.

        ' el valor que lo controla todo / pero hay que hacer algo
        Private campoCanExecuteAnterior As Boolean
        ''' <summary>
        ''' Validates on every call, so each call reads the disk through the Exists checks.
        ''' CanExecuteChanged is raised only when the result differs from the previous call.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Me.Validate()
            Dim rVal As Boolean = Me.IsValid

            ' en VB.net no pasa nada automaticamente...hay que programarlo

            If campoCanExecuteAnterior.Equals(rVal) = False Then
                campoCanExecuteAnterior = rVal

                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return rVal
        End Function

        ''' <summary>
        ''' Renames only when the inputs pass validation. Otherwise nothing happens and no error is
        ''' raised. The outcome is left in ResultadoValidacion.
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            If CanExecute() Then
                ProcesoCambioNombre()
            End If
        End Sub

        ''' <summary>
        ''' Se intendata cambiar el nombre a un nuevo directorio
        ''' Cambia el Nombre de un directorio por otro
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ProcesoCambioNombre() As ValidationResult2026
            Dim ResultadoBooleanoProceso As Boolean
            Dim ResultadoMensajeProceso As [String]

            Dim rVal As ValidationResult2026

            Try
                ' Refresh drops the cached state of the old directory just before the rename.
                Me.ValorEntradaNombreDirectorioViejoFI.Refresh()

                ' RenameDirectory takes a name, not a path, so only the last segment of the new
                ' DirectoryInfo is used. It throws when that name is already in use, and the Catch
                ' below turns that into a failing result.
                Microsoft.VisualBasic.FileIO.FileSystem.RenameDirectory(
                                Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                Me.ValorEntradaNombreDirectorioNuevoFI.Name)

                ResultadoBooleanoProceso = True
                ResultadoMensajeProceso = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                        ResultadoBooleanoProceso,
                                                                        IDENTIFICACION_DEL_PROCESO,
                                                                        Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                                                        Nothing,
                                                                        String.Format(" Ok. Nombre cambiado por: [{0}] ", Me.ValorEntradaNombreDirectorioNuevoFI.Name)
                                                                        )

                rVal = New ValidationResult2026(ResultadoBooleanoProceso, ResultadoMensajeProceso)

            Catch ex As Exception
                ' Any failure is returned as a failing result carrying the exception type and
                ' message, instead of propagating.
                ResultadoBooleanoProceso = False
                ResultadoMensajeProceso = ImplementacionValidationResult.ComponerMensajeParaErrorContent(
                                                                        ResultadoBooleanoProceso,
                                                                        IDENTIFICACION_DEL_PROCESO,
                                                                        Me.ValorEntradaNombreDirectorioViejoFI.FullName,
                                                                        ex.GetType().ToString(),
                                                                        ex.Message
                                                                        )

                rVal = New ValidationResult2026(ResultadoBooleanoProceso, ResultadoMensajeProceso)
            End Try

            ' The rename outcome replaces the validation result. Until the next Validate or
            ' CanExecute, IsValid reports whether the rename succeeded.
            Me.ResultadoValidacion = rVal

            Return rVal
        End Function


#Region "IDisposable Support"
        'Para detectar llamadas redundantes
        Private campoDisposedValue As Boolean
        Private Const IDENTIFICACION_DEL_PROCESO As String = "Rename Directorio"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Clearing the two paths goes through the property setters. Each wrapper therefore clears
        ''' its DirectoryInfo and raises its NombreDirectorioChanged event.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.campoDisposedValue = False Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True

                    If Me.ResultadoValidacion IsNot Nothing Then
                        Me.ResultadoValidacion = Nothing
                    End If

                    If Me.ValorEntradaNombreDirectorioViejoFI IsNot Nothing Then
                        Me.ValorEntradaNombreDirectorioViejoFI = Nothing
                    End If

                    If Me.ValorEntradaNombreDirectorioNuevoFI IsNot Nothing Then
                        Me.ValorEntradaNombreDirectorioNuevoFI = Nothing
                    End If

                Else
                End If
            End If
        End Sub

        ' Código agregado para implementar el patrón descartable correctamente.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza anterior
            ' en el método Dispose(disposing) que aparece arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
