Namespace Util.Command

    ''' <summary>
    '''   Comando que se encarga de cargar el nombre de un DIRECTORIO del sistema HDD en el 
    '''   control recibido en la llamada. El parámetro debe ser un Control [WPF.TextBox]---------------------
    ''' </summary>
    Public Class DirectoryLoadNombreCommand
        Inherits DelegateCommand

        ''' <summary>
        '''   Se actualiza al final del proceso con la RUTA que ha sido asignada por el proceso y
        '''   el usuario a lo largo del proceso, o bien no ha variado o la ha puesto.---------------------------------------------------------
        ''' </summary>
        ''' <returns></returns>
        Public Property ValorDeSalidaRutaSeleccionada As String = Nothing

        'Constructor
        Public Sub New()
            'Paso de las variables de entrada al constructor base----
            Dim paramAction As System.Action(Of Object) = AddressOf CmdExecute
            ' Wraps the private CmdCanExecute so that CanExecute in DelegateCommand answers True
            ' only for a TextBox parameter.
            Dim paramExecFunc As System.Predicate(Of Object) = Function(param) CmdCanExecute(param)
            ' Reflection gives the declaring type of this constructor, so the name is always
            ' "DirectoryLoadNombreCommand", even when a subclass is instantiated.
            Dim paramComandoNombre As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            'Creación de comando.------------------------------------

            Dim paramComandoDescripcion As String
            ' Builds a two-line description. Each WriteLine appends a newline, so the text ends
            ' with one.
            Using sw As New System.IO.StringWriter
                sw.WriteLine("Abrir un DIRECTORIO en el disco duro con un cuadro [OpenFolderDialog]")
                sw.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
                sw.Flush()
                paramComandoDescripcion = sw.ToString
            End Using

            ' Ctrl+N with "Ctrl+N" as its display string. Here it is only stored in the KeyGesture
            ' property and not registered as an input binding.
            Dim miKeyGesture = New System.Windows.Input.KeyGesture(System.Windows.Input.Key.N, System.Windows.Input.ModifierKeys.Control, "Ctrl+N")
            ' This local has the same name as the inherited property. Me. is used below to reach
            ' the property instead of the local.
            Dim DispararEventosExecuterStartCompleted As Boolean = False
            Dim paramTextoParaInterfazUsuario As String = "Abrir un Directorio"


            'Paso de variables.-----------------------------
            campoExecuteAction = paramAction
            ' Assigned in the body rather than through a base constructor call, since these
            ' delegates point at this instance's own methods. The null check of the public base
            ' constructor therefore does not apply.
            campoCanExecuteAction = paramExecFunc 'Si es Nothing entonces siempre se podra ejecutar
            ComandoNombre = paramComandoNombre
            ComandoDescripcion = paramComandoDescripcion
            ' Me. selects the inherited property; without it the assignment would target the local
            ' of the same name.
            Me.DispararEventosExecuterStartCompleted = DispararEventosExecuterStartCompleted
            Me.KeyGesture = miKeyGesture
            Me.TextoParaInterfazUsuario = paramTextoParaInterfazUsuario


        End Sub

        ''' <summary>
        '''   Ejucuta el comando <see cref="DirectoryLoadNombreCommand"/>.----------------------------------------------------------------------
        '''   Abre un cuadro de dialogo para abrir un DIRECTORIO en el disco duro y carga el 
        '''   archivo en el TextBox pasado como parámetro.--------------------------------------------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter">
        '''   Un control del tipo [WPF.TextBox] donde se cargará el Nombre del DIRECTORIO.------------------------------------------------------------
        ''' </param>
        ''' <remarks></remarks>
        Private Sub CmdExecute(parameter As Object)
            ' A Nothing parameter does nothing, and neither does any non-TextBox value. No error
            ' is raised in either case.
            If parameter IsNot Nothing Then
                Dim txtb As System.Windows.Controls.TextBox = Nothing
                Try
                    ' TryCast yields Nothing instead of throwing, so a wrong control type falls
                    ' through silently.
                    txtb = TryCast(parameter, System.Windows.Controls.TextBox)
                    If txtb IsNot Nothing Then
                        ' Single selection only. FolderName is the one path read back after the
                        ' dialog closes.
                        Dim openFileDialog As New Microsoft.Win32.OpenFolderDialog With {
                        .Multiselect = False}
                        openFileDialog.Title = "Selecciona un DIRECTORIO"

                        'Leo el [Tag] para -comparar sin con lo que tuviera antes-
                        Dim tagText As String = CType(txtb.Tag, String)
                        ' The Tag holds the previously chosen path, so the dialog reopens where
                        ' the user last picked. An empty or blank Tag leaves the dialog's default
                        ' start folder.
                        If String.IsNullOrWhiteSpace(tagText) = False Then
                            openFileDialog.FolderName = tagText
                        End If

                        'Quedo esperando a que pulsen los botones y si se acepta------
                        '(True) se saca el Directorio--------------------------------------
                        Dim aceptadoOpcionOK As System.Nullable(Of Boolean) = openFileDialog.ShowDialog()
                        'IF= se acepta y se acaba el trabajo----------------
                        If aceptadoOpcionOK.GetValueOrDefault = True Then
                            ' Only an accepted dialog updates anything. Cancel leaves
                            ' ValorDeSalidaRutaSeleccionada, Tag and Text as they were, so the
                            ' property may still be Nothing.
                            Me.ValorDeSalidaRutaSeleccionada = openFileDialog.FolderName
                            'se carga en el control
                            txtb.Tag = openFileDialog.FolderName
                            ' Tag is updated before Text, so TextChanged handlers on the TextBox
                            ' already see the new path in Tag.
                            txtb.Text = openFileDialog.FolderName
                        End If
                    End If

                Catch ex As System.Exception
                Finally
                    'Limpiamos.-----
                    If txtb IsNot Nothing Then
                        ' Any exception inside the Try is swallowed by the empty Catch, so the
                        ' caller gets no signal and the TextBox keeps whatever had been written
                        ' before the failure.
                        txtb = Nothing
                    End If

                End Try
            End If
        End Sub

        ''' <summary>
        '''   Devuelve un <see cref="Boolean"/> que indica si el comando puede ejecutarse o no.-------------------------------------------------------
        '''    El <paramref name="parameter"/> tiene que ser un objeto del tipo [WPF.TextBox-Control]--------------------------------------------------------
        ''' </summary>
        ''' <param name="parameter">
        '''           Tiene que ser un objeto del tipo [WPF.TextBox-Control].-------------------------------------------------------------------------------------
        '''   </param>
        ''' <returns></returns>
        Private Function CmdCanExecute(parameter As Object) As Boolean
            ' Starts at False, so Nothing and non-TextBox parameters disable the command.
            Dim resultadoEjecucion As Boolean = False
            If parameter Is Nothing = False Then
                Dim txt As System.Windows.Controls.TextBox = TryCast(parameter, System.Windows.Controls.TextBox)
                If txt IsNot Nothing Then
                    resultadoEjecucion = True
                End If
            End If
            ' Because this predicate is set, WPF bindings subscribe to RequerySuggested and re-ask
            ' whenever command state is requeried.
            Return resultadoEjecucion
        End Function

    End Class
End Namespace
