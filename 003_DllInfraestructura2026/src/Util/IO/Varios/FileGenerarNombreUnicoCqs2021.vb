Imports Dll_Infraestructura2026.Util.Interfaces
Imports System.IO
Imports Dll_Infraestructura2026.Util.NomFic


Namespace Util.IO.Varios

#Disable Warning BC40000 ' Tipo o miembro está obsoleto
    ''' <summary>
    ''' Finds a name that does not exist yet in the folder of the requested file. It uses the
    ''' requested name itself if that is free, otherwise "name - copia.ext", then "name - copia
    ''' (2).ext", "(3)" and upward. Nothing is written to disk; the result is left in
    ''' SalidaNombreFicheroGenerado and ResultadoValidacion.
    ''' </summary>
    <Obsolete("Usar en su lugar la clase [FileGenerarNombreUnicoCqs2025]")>
    Public Class FileGenerarNombreUnicoCqs2021
        Implements ICommandSencilla, IDisposable
#Enable Warning BC40000 ' Tipo o miembro está obsoleto


#Region "CONSTRUCTORES Y DESTRUCTORES"


        ''' <summary>
        ''' Both names start as empty instances rather than Nothing, and the validation result
        ''' starts as not valid, so IsValid is False until Execute finishes a search.
        ''' </summary>
        Protected Sub New()
            campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
            campoNombreFicheroGenerado = NombreDeFichero2020.CreateNew
            Me.ResultadoValidacion = New ValidationResult2026(False, "Validación no realizada")
        End Sub

        ''' <summary>
        ''' Create Método Factoría
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function CreateNew() As FileGenerarNombreUnicoCqs2021
            ' The generated name stays empty here, so CanExecute returns False until a name is
            ' supplied through a constructor, Create or EntradaNombreOriginal.
            Return New FileGenerarNombreUnicoCqs2021()
        End Function


        ''' <summary>
        ''' Create Método Factoría
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramNombreFicheroOriginal As NombreDeFichero2020) As FileGenerarNombreUnicoCqs2021
            ' The requested name goes into the generated name, not the original. The original is
            ' only filled from it when Execute runs.
            Return New FileGenerarNombreUnicoCqs2021() With {.SetSalidaNombreFicheroGenerado = paramNombreFicheroOriginal}
        End Function


        ''' <summary>
        ''' Crea una clase, con un valor por defecto de un fichero ya que se trabaja
        ''' muy pocas veces con nombre de fichero VACIO. Se trabaja siempre con datos de fichero
        ''' </summary>
        ''' <param name="paramNombreFicheroDestino"></param>
        Public Sub New(paramNombreFicheroDestino As NombreDeFichero2020)
            ' Me.New must run first so that campoNombreFicheroGenerado holds an instance before
            ' the setter compares against it.
            Me.New()
            Me.SetSalidaNombreFicheroGenerado = paramNombreFicheroDestino
        End Sub


#End Region

#Region "PROPIEDADES"


        ''' <summary>
        ''' ENTRADA
        '''
        ''' JUEVES 18 DE SEPTIEMBRE DE 2014
        '''
        ''' RECIBE UN NOMBRE COMPLETO DE FICHERO. Cuento me lo manda
        ''' solo me lo manda a mi. Asi me aseguro que lo puedo validar
        ''' Genero el nombre para el fichero copia y construyo el nombre del fichero generado
        ''' y todos sus datos de forma automática. Lo construye SetSalidaNombreFicheroGenerado
        ''' al recibir la información.
        ''' Posteriormente NO puede modificarse
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EntradaNombreOriginal As NombreDeFichero2020
            Set(paramNombreFicheroOriginal As NombreDeFichero2020)
                'Esta entrada es a través de la propiedad. Al hacer un valor Clonado.
                'Ya que en caso de modificar cualquier de los valores en el origen no puede
                'modificarse ya que es una PROPIEDAD DE SOLO ESCRITURA
                Me.campoNombreFicheroOriginal = paramNombreFicheroOriginal.Clone
                Me.SetSalidaNombreFicheroGenerado = paramNombreFicheroOriginal
            End Set
            Get
                Return Me.campoNombreFicheroOriginal.Clone
            End Get
        End Property
        Private campoNombreFicheroOriginal As NombreDeFichero2020


        Public ReadOnly Property SalidaNombreFicheroGenerado As NombreDeFichero2020
            Get
                Return Me.campoNombreFicheroGenerado.Clone
            End Get
        End Property
        ''' <summary>
        ''' NombreDeFichero2020 es una propiedad de SOLO SALIDA. Solo se puede modifciar
        ''' en este código y solo se obtiene una nueva instancia completa cuando hay una nueva
        ''' información. Este Set es el único que esta autorizado a actualizar esta propiedad
        ''' </summary>
        ''' <value></value>
        Private WriteOnly Property SetSalidaNombreFicheroGenerado As NombreDeFichero2020
            Set(paramNombreFicheroDestino As NombreDeFichero2020)
                ' Nothing is replaced by an empty instance, so IsEmpty, Exists and Clone can be
                ' called on campoNombreFicheroGenerado without a Nothing check.
                If paramNombreFicheroDestino Is Nothing Then
                    'El objeto que recibe no es válido. Se crea una instancia para
                    'tener un valor válido mínimo, aunque sea vacio
                    campoNombreFicheroGenerado = NombreDeFichero2020.CreateNew
                Else
                    ' An equal value keeps the current instance; only a different one is cloned
                    ' in.
                    If Not (NombreDeFichero2020.Equals(campoNombreFicheroGenerado, paramNombreFicheroDestino)) Then
                        campoNombreFicheroGenerado = paramNombreFicheroDestino.Clone
                        'Si hay una nueva información, se modifica el valor. El get v
                    End If
                End If
            End Set
        End Property
        Private campoNombreFicheroGenerado As NombreDeFichero2020


        ''' <summary>
        ''' Valida el estado y los valores
        ''' </summary>
        Public Property ResultadoValidacion As ValidationResult2026
            Get
                Return campoResultadoValidacion
            End Get
            Private Set(value As ValidationResult2026)
                campoResultadoValidacion = value
            End Set
        End Property
        Private campoResultadoValidacion As ValidationResult2026

        ''' <summary>
        ''' Indica si es válido, en base a los datos obtenidos en ResultadoValidación
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Relies on ResultadoValidacion holding an object, which the constructor
                ' guarantees. Dispose sets it back to Nothing.
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property


        ''' <summary>
        ''' With these constants "informe.txt" becomes "informe - copia.txt", then "informe - copia
        ''' (2).txt". The text with the opening parenthesis is what the counter search looks for.
        ''' </summary>
        Private Const TEXTO_COPIA As String = " - copia"
        Private Const TEXTO_COPIA_MAS_ABRE_PARENTESIS As String = " - copia ("
        Private Const CIERRA_PARENTESIS As String = ")"
#End Region


#Region "VALIDACION"


        ''' <summary>
        ''' Tras recibir los datos y hacer los calculos procede a validar. Los datos que tiene
        ''' se extaen DEL NOMBRE DE FICHERO GENERADO
        ''' </summary>
        Private Sub CargarResultadoValidacion()
            'Preparo texto de salida positivo
            Dim textoFinal As String

            ' Only reached on success, so the result is always valid. "{0,-10}" pads to at least
            ' 10 characters, but "Nombre-Copy" has 11, so it prints unpadded. "{1,-5}" turns True
            ' into "True " (5 characters).
            Using sw As New StringWriter
                'Todo salio todo OK. Preparo texto OK.
                'Solo informará del nombre de fichero generado. El nombre Original ya no
                'hace ninguna falta.
                sw.Write("{0,-10} {1,-5} |", "Nombre-Copy", True)
                ' The original is shown by Name only; the generated one is shown by FullName.
                sw.Write(" ===> Original [{0}] |", Me.campoNombreFicheroOriginal.Name)
                sw.Write(" ===> Generado [{0}] |", Me.campoNombreFicheroGenerado.FullName)
                sw.Write(" ")
                sw.Flush()
                textoFinal = sw.ToString

            End Using

            'Dejo cargado el campo-propiedad
            Me.ResultadoValidacion = New ValidationResult2026(True, textoFinal)

        End Sub


#End Region


#Region "PRINCIPAL "


        ''' <summary>
        ''' En la ruta del fichero original, mirará si hay un fichero con el nombre
        ''' de fichero generado. Si existe. Modificará el nombre del fichero
        ''' </summary>
        Private Sub ObtenerNombreUnicoFicheroCopia()
            '************************************
            ' VALIDACION INICIAL SOLO LECTURA
            '************************************
            If Me.campoNombreFicheroGenerado.IsEmpty Then
                ' Checked before any disk access. An empty name throws and leaves
                ' ResultadoValidacion as it was.
                Throw New ArgumentNullException("NombreFicheroCopia",
                                                "El nombre para el fichero copia no es valido. Tiene un valor NULL, Empty o WhiteSpace")
            End If


            'Los cálculos los hago con este objeto
            Me.campoNombreFicheroOriginal = Me.campoNombreFicheroGenerado.Clone

            ' By now the original has been overwritten with a copy of the requested name, so the
            ' message shows what was asked for. A requested name that is not on disk is returned
            ' unchanged.
            If Not (Me.campoNombreFicheroGenerado.Exists) Then
                'No existe el fichero que viene por parámetros
                'Me.campoNombreFicheroGenerado se usa el mismo NOMBRE Los cambios de nombres los hago con este objeto

                CargarResultadoValidacion()
                Exit Sub
            End If

            '*********************************************************************
            ' Está en el fichero ORIGINAL y lo generado será un fichero  - copia
            ' si no esta - copia
            ' si estubiese lo que pienso es:
            ' Mirar si existe - copia (2)
            ' Mirar si existe - copia (3)
            '.......
            '.......
            ' Mirar si existe - copia (999)
            '*********************************************************************


            '... voy a ver que puedo sacar del nombre completo

            'Obtengo la ruta de la carpeta
            Dim ruta As String = Me.campoNombreFicheroGenerado.Ruta
            '... la obtengo TAMBIEN
            Dim nombreDeFichero = Me.campoNombreFicheroGenerado.Name
            'Obtengo el nombre de fichero SIN EXTENSION
            Dim nombreFicheroSinExtension As String = Me.campoNombreFicheroGenerado.FileNameWithoutExtension
            '... y tambien me tengo que quedar con el CORRECTO.... con este evito el . de la extensión
            Dim extension = Me.campoNombreFicheroGenerado.ExtensionSinPunto
            'Como es lo mismo la que recibe directamente que la de nombre generado. Lo coojo del que procede
            '... vuelvo a concatenar el nombre
            nombreFicheroSinExtension = String.Format("{0}{1}", nombreFicheroSinExtension, TEXTO_COPIA)

            ' Ruta is joined directly to the new name, so it must already end with a directory
            ' separator. The extension comes without its dot, which the format adds back.
            Dim nombreFicheroTotal As String
            Dim myFileInfo As System.IO.FileInfo

            '************************************************************************
            'Nombre potencial de fichero y creo un objeto fileinfo
            '************************************************************************
            nombreFicheroTotal = String.Format("{0}{1}.{2}",
                                               ruta,
                                               nombreFicheroSinExtension,
                                               extension)
            myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
            ' Refresh makes Exists reflect the disk at this moment rather than an earlier state.
            myFileInfo.Refresh()


            'Si - copia no existe...se acabó...
            If Not (myFileInfo.Exists) Then
                ' Only the generated name changes; the original keeps the requested name.
                Me.campoNombreFicheroGenerado.NombreFicheroFI = myFileInfo
                CargarResultadoValidacion()
                Exit Sub
            Else
                '************************************************************************
                'Si esta - copia SI existe
                '************************************************************************
                'Compruebo si existe
            End If

            '************************************************************************
            'ESTA -COPIA
            '************************************************************************
            '... si llegamos hasta aquí existe....buscare - copia (2)


            '************************************************************************
            'Nombre potencial de fichero y creo un objeto fileinfo
            '************************************************************************
            Dim posicionApertura = nombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, StringComparison.CurrentCulture)

            ' The search text is found only if the base name already contained it before " -
            ' copia" was appended. For example, "a - copia (5)" becomes "a - copia (5) - copia".
            ' In that case the (2) step is skipped and the existing counter is reused.
            If posicionApertura = -1 Then
                nombreFicheroSinExtension = String.Format("{0} (2)",
                                                          nombreFicheroSinExtension)
                nombreFicheroTotal = String.Format("{0}{1}.{2}",
                                                   ruta,
                                                   nombreFicheroSinExtension,
                                                   extension)
                myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
                myFileInfo.Refresh()

                '************************************************************************
                'Si esta - copia (2) no existe...se acabó...
                '************************************************************************

                If Not (myFileInfo.Exists) Then
                    Me.campoNombreFicheroGenerado.NombreFicheroFI = myFileInfo
                    CargarResultadoValidacion()
                    Exit Sub
                End If
            End If

            '************************************************************************
            'Esta -copia (2) ... voy a ver si existe (3)
            '************************************************************************

            'Si llegamos a este punto, es por que existe copia (2)
            'Antes de nada miremo la posición de inicio
            Dim PI As Integer = nombreFicheroSinExtension.IndexOf(TEXTO_COPIA_MAS_ABRE_PARENTESIS, StringComparison.CurrentCulture)
            'Avanzo las del texto final para que me quede el verdadero texto
            PI = PI + TEXTO_COPIA_MAS_ABRE_PARENTESIS.Length 'Ademas de los dos espacios en blanco

            'FIN extracción
            Dim PF As Integer = nombreFicheroSinExtension.IndexOf(CIERRA_PARENTESIS, PI)

            'Miramos si es extraño 
            If PI = -1 Then
                Throw New FormatException($"[A] Nombre de fichero Copia [{campoNombreFicheroGenerado.Name}] extraño, no puedo tratarlo")
            End If
            If PF = -1 Then
                Throw New FormatException($"[B] Nombre de fichero Copia [{campoNombreFicheroGenerado.Name}] extraño, no puedo tratarlo")
            End If
            ' PF is searched from PI, so it is never less than PI. It equals PI when the
            ' parentheses are empty, as in " - copia ()".
            If PI >= PF Then
                Throw New FormatException($"[C] Nombre de fichero  Copia[{campoNombreFicheroGenerado.Name}] extraño, no puedo tratarlo")
            End If

            'Si llegó hasta aquí significa que es un número dentro del parentesis seguro NO
            'Preparo las variables de trabajo
            Dim numero As Integer = 1
            ' Splits the name around the counter. For "informe - copia (2)": PI = 7 + 10 = 17 and
            ' PF = 18, giving "informe - copia (", "2" and ")".
            Dim posicion As String = nombreFicheroSinExtension.Substring(0, PI)
            Dim posicionFinal As String
            Dim posicionDentroParentesis As String = nombreFicheroSinExtension.Substring(PI, PF - PI)
            posicionFinal = nombreFicheroSinExtension.Substring(PF, nombreFicheroSinExtension.Length - PF)

            'Miro si es un valor real
            If Not (Integer.TryParse(posicionDentroParentesis, numero)) Then
                ' A counter that is not an integer, such as "(a)", stops the search with a
                ' FormatException.
                Throw New FormatException($"[D] Nombre de fichero Copia [{campoNombreFicheroGenerado.Name}] extraño, no puedo tratarlo")
            End If

            'Hago el bucle para que salga del número 3 en adelante
            Do
                ' The first pass probes the parsed number again, for example (2), which is already
                ' known to exist; the next free number wins. There is no upper limit, so counting
                ' goes on until a name is free. On exit numero is one past the number used.
                nombreFicheroSinExtension = String.Format("{0}{1}{2}", posicion, numero, posicionFinal)

                nombreFicheroTotal = String.Format("{0}{1}.{2}",
                                                   ruta,
                                                   nombreFicheroSinExtension,
                                                   extension)
                myFileInfo = New System.IO.FileInfo(nombreFicheroTotal)
                myFileInfo.Refresh()
                'Incremento el numero en uno
                numero = numero + 1
            Loop While myFileInfo.Exists


            '************************************************************************
            'Si nombre no existe...se acabó...No hace falta mas comprobaciones
            '************************************************************************
            Me.campoNombreFicheroGenerado.NombreFicheroFI = myFileInfo
            ' Failures throw before this point, so ResultadoValidacion only changes on success.
            CargarResultadoValidacion()

        End Sub


#End Region


#Region "COMMAND SENCILLO"

        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Starts as True, so the first CanExecute that returns False raises CanExecuteChanged,
        ''' while a first True does not.
        ''' </summary>
        Dim campoCanExecuteAnterior As Boolean = True

        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim resultado As Boolean

            ' Only checks that a name was given; whether the file exists is not looked at here.
            If (Me.SalidaNombreFicheroGenerado.IsEmpty) Then
                resultado = False
            Else
                resultado = True
            End If

            'Se van cambiando los estados que capturan el cambio de situación para WPF.
            'Lanzo el evento CanExecuteChanged solo en caso de QUE HAYA CAMBIADO.
            'La clase que implemente el evento y quien lo provoque deben ser el mismo objeto
            If (Not (campoCanExecuteAnterior.Equals(resultado))) Then 'si cambia actualizo el valor
                campoCanExecuteAnterior = resultado
                'Levanto el evento solo en caso de que haya cambiado
                RaiseEvent CanExecuteChanged(Me, New System.EventArgs)
            End If

            Return resultado

        End Function


        ''' <summary>
        ''' Ejecuta las acciones definidas y si hay -Overload- fijar los parámetros a los que pueda
        ''' ser invocados por otros objetos
        ''' </summary>
        Public Sub Execute() Implements ICommandSencilla.Execute
            ' Does not call CanExecute first. An empty name surfaces as the ArgumentNullException
            ' thrown by the search.
            Me.ObtenerNombreUnicoFicheroCopia()
        End Sub

#End Region

#Region "Dispose"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Dim campoDisposedValue As Boolean ' Para detectar llamadas redundantes

        ' IDisposable
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' The flag is set before cleanup, so a second call does nothing.
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True

                If paramQuienMeLLama Then
                    'objetos que son llamadas directas. Ojo con objetos que heredan de objetos que heredan de...
                    If Me.campoNombreFicheroOriginal IsNot Nothing Then Me.campoNombreFicheroOriginal.Dispose()
                    If Me.campoNombreFicheroGenerado IsNot Nothing Then
                        Me.campoNombreFicheroGenerado = Nothing
                    End If
                    If Me.campoResultadoValidacion IsNot Nothing Then
                        Me.campoResultadoValidacion = Nothing
                    End If
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            ' No finalizer is declared in this class; the call follows the usual dispose pattern.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
