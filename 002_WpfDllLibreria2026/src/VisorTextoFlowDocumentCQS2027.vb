Imports System.IO
Imports System.IO.Packaging
Imports System.Text.Json.Serialization

Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Input

Imports Microsoft.Win32
Imports System.Windows.Markup


Imports System.Windows.Media
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging

''' <summary>
''' Visor de Texto con FlowDocumentScrollViewer 
''' El valor de entrada se pasa como param en el constructor
''' </summary>
<Serializable()>
Public Class VisorTextoFlowDocumentCQS2027
    Implements IDisposable


#Region "VARIABLES-PROPIEDADES-CAMPOS - ResultadoValidacion"
    ''' <summary>
    ''' Almacena el resultado de la última ejecución del proceso de validación
    ''' Si el proceso no se ha llamado ni ejecutado
    ''' la respuesta indicará que no se ha ejecutado
    ''' </summary>
    ''' <remarks>Propiedades incluídas:
    ''' <list type="bullet">
    ''' <item>OK / False - IsValid </item>
    ''' <item>Mensaje de VALIDACION - ErrorContent </item>
    ''' </list></remarks>
    Private _ResultadoValidacion As Controls.ValidationResult

    ''' <summary>
    ''' Resultado de la validación
    ''' </summary>
    ''' <value>La respuesta del proceso [Validate]</value>
    ''' <returns>La respuesta del proceso [Validate]</returns>
    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property ResultadoValidacion() As Controls.ValidationResult
        Get
            ' Returns the stored result as is. The protected constructor always sets it to a
            ' not-valid result with a message naming the class, so it is not Nothing until Dispose
            ' clears it.
            Return _ResultadoValidacion
        End Get
    End Property

    ''' <summary>
    ''' Write-only setter used by the constructor, CanExecute and AuxGenerarMensajeDeError. It reads
    ''' value.IsValid and value.ErrorContent directly, so value must not be Nothing. The instance
    ''' stored is a new ValidationResult built from those two values, not the object passed in.
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore>
    Public WriteOnly Property SetResultadoValidacion() As Controls.ValidationResult
        Set(ByVal value As Controls.ValidationResult)
            _ResultadoValidacion = New Controls.ValidationResult(value.IsValid, value.ErrorContent)
        End Set
    End Property

    ''' <summary>
    ''' Same effect as SetResultadoValidacion but built from two plain values: for example (False,
    ''' "Falta texto") leaves ResultadoValidacion.IsValid False with that string as ErrorContent.
    ''' </summary>
    Public Sub SetResultadoValidacionDos(paramIsValid As Boolean, paramErrorContent As String)
        _ResultadoValidacion = New Controls.ValidationResult(paramIsValid, paramErrorContent)
    End Sub

#End Region


#Region "VARIABLES - PROPIEDADES - CAMPOS - ValorEntradaString"
    ''' <summary>
    ''' Dato de entrada string o texto
    ''' puede llegar vacío o a null le de valores
    ''' pero la propiedad [SetValorEntradaString] y el constructor
    ''' vigilan este valor
    ''' según el criterio de la clase
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore>
    Private campoValorEntradaString As String

    ''' <summary>
    ''' Only the constructors and Create can write this value, because the setter is private.
    ''' Nothing, empty or whitespace-only text is accepted here and rejected later by CanExecute.
    ''' </summary>
    Public Property ValorEntradaString() As String
        Get
            Return campoValorEntradaString
        End Get
        Private Set(ByVal value As String)
            campoValorEntradaString = value
        End Set
    End Property
#End Region

#Region "VARIABLES - PROPIEDADES - CAMPOS - ValorSalidaString"
    ''' <summary>
    ''' Dato de texto generado por la clase
    ''' al salir del proceso [Execute]
    ''' </summary>
    <System.Text.Json.Serialization.JsonIgnore>
    Private campoValorSalidaString As String

    ''' <summary>
    ''' Dato de salida string. Tras ejecutar el proceso [Execute]
    ''' si [ValorEntradaString] ha llegado vacío 
    ''' y ha generado datos
    ''' estos datos se traspasan al [campoValorSalidaString]
    ''' y esta propiedad recoge dicho [campoValorSalida]
    ''' </summary>
    ''' <value>No se debe dar valor al valor de salida</value>
    ''' <returns>Dato de salida tras ejecutar el proceso</returns>
    Public ReadOnly Property ValorSalidaString() As String
        Get
            ' Stays empty after construction. Execute fills it with the input text only when
            ' CanExecute returns True. Dispose sets the field to Nothing, but Execute keeps the
            ' value across the Dispose it runs after the window closes, so a caller can read it.
            Return campoValorSalidaString
        End Get
    End Property


#End Region

#Region "VARIABLES - PROPIEDADES - CAMPOS - COMILLAS_DOBLES"
    ''' <summary>
    ''' Unicode code point 34 is the double quote. ConvertFromUtf32 returns a one-character String,
    ''' and the implicit conversion to the Char return type keeps its first character. No other
    ''' member of the class calls this function.
    ''' </summary>
    Public Shared Function COMILLAS_DOBLES() As Char
        Return Char.ConvertFromUtf32(34)
    End Function
#End Region


#Region "VARIABLES - PROPIEDADES - CAMPOS - OrientacionDeLaPagina"
    ''' <summary>
    ''' Valor de la orientación de la página
    ''' Tipo [PageOrientation]
    ''' </summary>
    <JsonIgnore>
    Private campoOrientacionDeLaPagina As PageOrientation

    ''' <summary>
    ''' Valor de orientación de la página para imprimir
    ''' </summary>
    ''' <value>Modifica el valor del campoOrientacionDeLaPagina</value>
    ''' <returns>Obtiene el valor del campoOrientacionDeLaPagina</returns>
    Public Property OrientacionDeLaPagina() As PageOrientation
        Get
            Return campoOrientacionDeLaPagina
        End Get
        Set(ByVal value As PageOrientation)
            ' Unknown is mapped to Portrait so the page-size Select in GenerarFlowDocument gets a
            ' defined orientation; Portrait and Landscape are stored as given. Dispose writes
            ' Unknown to the field directly, which bypasses this rule.
            If value = PageOrientation.Unknown Then
                value = PageOrientation.Portrait
            End If
            campoOrientacionDeLaPagina = value
        End Set
    End Property
#End Region


#Region "VARIABLES - PROPIEDADES - CAMPOS - FuenteParaImpresion"
    ''' <summary>
    ''' Nombre de la fuente para crear el FlowDocument
    ''' </summary>
    <JsonIgnore>
    Private Const FUENTE_POR_DEFECTO As String = "DejaVu Sans Mono"

    ''' <summary>
    ''' Starts as FUENTE_POR_DEFECTO from the protected constructor. The three-argument constructor
    ''' overwrites it with whatever it receives, including Nothing or an empty string, and
    ''' AuxCrearFortFamilyImpresion turns those into Verdana when the document is built.
    ''' </summary>
    <JsonIgnore>
    Private campoFuenteParaImpresion As String

    ''' <summary>
    ''' Nombre de la fuente para crear el FlowDocument
    ''' </summary>
    ''' <value>Entra el nuevo valor para [campoFuenteParaImpresion]</value>
    ''' <returns>La respuesta es el valor del [campoFuenteParaImpresion]</returns>
    Public Property FuenteParaImpresion() As String
        Get
            Return campoFuenteParaImpresion
        End Get
        Set(ByVal value As String)
            ' No check is made here; the name is only validated when GenerarFlowDocument turns it
            ' into a FontFamily.
            campoFuenteParaImpresion = value
        End Set
    End Property



    ''' <summary>
    ''' Resolves the font for the document in two steps. Verdana is created first as the result. A
    ''' replacement is tried only when the name has visible characters. So Nothing, "" or "   "
    ''' yield Verdana without any message, while a name that makes the FontFamily constructor throw
    ''' yields Verdana after an error box.
    ''' </summary>
    Private Shared Function AuxCrearFortFamilyImpresion(ByVal paramNombreDeLaFuente As String) As Media.FontFamily
        ' Crear la instancia de FontFamily por defecto
        Dim fuenteImpresion As New Media.FontFamily("Verdana")
        If String.IsNullOrWhiteSpace(paramNombreDeLaFuente) = False Then
            Try
                ' If this constructor throws, the assignment never happens and fuenteImpresion
                ' still holds the Verdana instance built above. That is what makes the fallback
                ' work without extra code in the Catch.
                fuenteImpresion = New Media.FontFamily(paramNombreDeLaFuente)
            Catch ex As System.Exception
                Dim mensaje As String
' ReSharper disable LocalizableElement
                Using sWriter As StringWriter = New StringWriter()
                    ' WriteLine with a format string puts the rejected name between the brackets,
                    ' and each call ends with a line break, so the box shows two lines.
                    sWriter.WriteLine("Error al crear la fuente [{0}]", paramNombreDeLaFuente)
                    sWriter.WriteLine("Se usará la fuente por defecto [Verdana]")
                    sWriter.Flush()
                    mensaje = sWriter.ToString()
                End Using
' ReSharper restore LocalizableElement
                System.Windows.MessageBox.Show(mensaje, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
        'La respuesta es [fuenteImpresion]
        Return fuenteImpresion
    End Function

#End Region


#Region "New - Empty"
    ''' <summary>
    ''' Constructor - solo se usa para serializar
    ''' </summary>
    Protected Sub New()
        ' Default message if reflection cannot supply the current method; it says Validate has not
        ' run yet.
        Dim nombreProceso As String = "Proceso [Validate] no ejecutado"
' ReSharper disable ConditionIsAlwaysTrueOrFalse
        If Reflection.MethodBase.GetCurrentMethod() IsNot Nothing Then
            ' Inside this constructor DeclaringType is this class, so the message reads
            ' "Identificación [VisorTextoFlowDocumentCQS2027]. Proceso [Validate] no ejecutado".
            nombreProceso = String.Format("Identificación [{0}]. Proceso [Validate] no ejecutado", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        End If
        ' ReSharper restore ConditionIsAlwaysTrueOrFalse
        SetResultadoValidacion = New Controls.ValidationResult(False, nombreProceso)

        ' Input and output start as empty strings rather than Nothing. An instance built only
        ' through this constructor therefore fails CanExecute as empty input.
        campoValorEntradaString = String.Empty
        campoValorSalidaString = String.Empty

        ' Builds the document, viewer and window before any content exists. The window is the one
        ' GenerarCargarVentana fills and ShowDialog shows. The document is the single instance
        ' that the viewer displays and that save, print and copy read. The viewer created here is
        ' replaced when the window is built.
        localDocFD = New FlowDocument()
        localVisorFDSV = New FlowDocumentScrollViewer()
        localVentanaWin = New Window()

        ' Defaults for a new instance are Portrait and FUENTE_POR_DEFECTO; the three-argument
        ' constructor may replace both.
        campoOrientacionDeLaPagina = PageOrientation.Portrait
        campoFuenteParaImpresion = FUENTE_POR_DEFECTO

    End Sub

    ''' <summary>
    ''' Create
    ''' </summary>
    Public Shared Function Create(paramValorEntrada As String) As VisorTextoFlowDocumentCQS2027
        ' Runs the protected constructor, so orientation and font keep their defaults, then writes
        ' the input field directly. Like the constructors, it accepts any text and leaves the
        ' check to CanExecute.
        Dim respuesta As New VisorTextoFlowDocumentCQS2027
        respuesta.campoValorEntradaString = paramValorEntrada
        Return respuesta
    End Function

    ''' <summary>
    ''' Chains to the protected constructor first, so validation state, window, document, Portrait
    ''' orientation and default font are all in place before the input is stored.
    ''' </summary>
    Public Sub New(ByVal ValorEntradaString As String)
        Me.New()
        'Valor de entrada pasado por parámetro
        Me.ValorEntradaString = ValorEntradaString
    End Sub



    ''' <summary>
    ''' System.Text.Json uses this constructor when deserializing, matching each parameter to the
    ''' property of the same name. The orientation and font go through their property setters, so an
    ''' Unknown orientation arrives as Portrait.
    ''' </summary>
    <System.Text.Json.Serialization.JsonConstructor>
    Public Sub New(ByVal ValorEntradaString As String,
                   ByVal OrientacionDeLaPagina As PageOrientation,
                   ByVal FuenteParaImpresion As String)
        Me.New()
        'Valor de entrada pasado por parámetro
        Me.ValorEntradaString = ValorEntradaString
        'Valor de la configuración del impresor - Horizontal | Vertical
        Me.OrientacionDeLaPagina = OrientacionDeLaPagina
        'Nombre de la fuente para el documento
        Me.FuenteParaImpresion = FuenteParaImpresion

    End Sub

#End Region

#Region "CanExecute"

    ''' <summary>
    ''' Se produce cuando puede cambiar el valor de [CanExecute]
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' En esta función se produce la validación
    ''' El código que hay entre el cuerpo o llaves indicará si se permite ejecutar
    ''' dependiendo de los datos entrantes
    ''' </summary>
    ''' <returns>
    ''' True (Puede realizarse una ejecución)
    ''' False (no puede realizarce al menos una ejecución)
    ''' </returns>
    ''' <remarks>Variable de respuesta vía return: [CanExec]
    ''' <br></br></remarks>
    Public Function CanExecute() As Boolean
        'preparar controles de salida
        Dim respuestaCanExec As Boolean = False


        '(Se llama al método para comparar [CanExecute]
        'solo clasifica valores y usa validaciones
        If String.IsNullOrWhiteSpace(ValorEntradaString) Then
            ' Null, empty or whitespace-only input, for example "   ", fails.
            ' AuxGenerarMensajeDeError is called only for its side effect of storing a not-valid
            ' ResultadoValidacion with the full message; its returned text is discarded here.
            respuestaCanExec = False
            AuxGenerarMensajeDeError()
        Else
            respuestaCanExec = True
            ' Any text with at least one visible character passes and replaces the stored result
            ' with a valid one.
            SetResultadoValidacion = New Controls.ValidationResult(True, "El valor de entrada OK")
        End If


        'Comprobar si el método [CanExec - CanExecute] ha dado respuesta diferente
        If Object.Equals(Me.campoCanExecuteAnterior, respuestaCanExec) = False Then
            'La variable es Boolean [True - False] el valor a cambiar es distinto a su valor anterior
            'Reescribir el valor de [CanExecAnterior = CanExec] enviado
            campoCanExecuteAnterior = respuestaCanExec
            'Lanzar el evento
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        'No se ha cambiado el valor de [CanExecute]
        'No se lanza el evento. El valor no ha cambiado de True-False o False-True
        Return respuestaCanExec
    End Function

    ''' <summary>
    ''' Previous CanExecute answer, compared on every call so CanExecuteChanged is raised only on a
    ''' change. It starts True, so the first call with empty input raises the event (True to False)
    ''' and the first call with valid text does not. A second valid call also raises nothing,
    ''' because True equals True.
    ''' </summary>
    Private campoCanExecuteAnterior As Boolean = True


#End Region

#Region "Execute"
    ''' <summary>
    ''' Ejecución que usa la clase (método)
    ''' </summary>
    Public Sub Execute()
        ' CanExecute runs here and again inside ShowDialog. The second call returns the same
        ' answer, so CanExecuteChanged is not raised twice.
        If CanExecute() = True Then
            'Pasar valor de entrada al de salida
            campoValorSalidaString = campoValorEntradaString
            ' ShowDialog blocks until the window closes. Dispose then clears the fields, so an
            ' instance is used by Execute only once.
            ShowDialog()
            'Terminado el proyecto - Limpiar
            ' The output value is kept across the cleanup so the caller can read it after Execute.
            Dim valorSalida As String = campoValorSalidaString
            Dispose()
            campoValorSalidaString = valorSalida
        Else
            ' CanExecute already built this message once; calling the helper again rebuilds the
            ' same text, rewrites ResultadoValidacion and hands the text to the box.
            System.Windows.MessageBox.Show(AuxGenerarMensajeDeError(), "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub

    ''' <summary>
    ''' Builds the missing-input message and stores it as a not-valid ResultadoValidacion before
    ''' returning it, so callers can either show the returned text or read ErrorContent later.
    ''' </summary>
    Private Function AuxGenerarMensajeDeError() As String
        Dim sSalida As String
' ReSharper disable LocalizableElement
        Using sWriter As StringWriter = New StringWriter()
            sWriter.WriteLine("PROBLEMA")
            'Identificación de la clase y métodos
            If Reflection.MethodBase.GetCurrentMethod() IsNot Nothing Then
                ' GetCurrentMethod is evaluated inside this helper, so the lines name this module,
                ' this class and AuxGenerarMensajeDeError itself, not the method that called it.
                sWriter.WriteLine("Nombre del ensamblado [{0}]", Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sWriter.WriteLine("Nombre de la clase ...[{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sWriter.WriteLine("Nombre de la función .[{0}]", Reflection.MethodBase.GetCurrentMethod().Name)
            End If
            ' Fixed explanation added after the identification lines, whether or not reflection
            ' supplied them.
            sWriter.WriteLine("Problema, Falta el texto del valor de entrada")
            sWriter.WriteLine("El proceso no puede ejecutarse")
            sWriter.Flush()
            ' ToString is taken inside the Using block, before the writer is disposed, so the
            ' whole text is captured.
            sSalida = sWriter.ToString()
        End Using
' ReSharper restore LocalizableElement
        SetResultadoValidacion = New Controls.ValidationResult(False, sSalida)
        ' Returned text and stored ErrorContent are the same string.
        Return sSalida
    End Function

    ''' <summary>
    ''' Public entry that can also be called without Execute. In that case ValorSalidaString stays
    ''' empty and Dispose is not called. On success it builds the window content from the input,
    ''' shows it modally, and drops the window reference afterwards.
    ''' </summary>
    Public Sub ShowDialog()
        If CanExecute() = True Then
            GenerarCargarVentana(Me.ValorEntradaString)
            ' Blocks until the window is closed by the Close command, the close button or the
            ' title bar.
            localVentanaWin.ShowDialog()
            localVentanaWin.Close()
            ' After this the instance holds no main window.
            localVentanaWin = Nothing
        Else
            ' Shown only when the input fails CanExecute, which has already stored the not-valid
            ' ResultadoValidacion.
            Dim sSalida As String
' ReSharper disable LocalizableElement
            Using sWriter As StringWriter = New StringWriter()
                sWriter.WriteLine("Visor de texto (formateado) generado por código")
                sWriter.WriteLine("Problema, Falta el texto que se quiere mostrar]")
                sWriter.WriteLine("La Ventana no se muestra")
                sWriter.Flush()
                sSalida = sWriter.ToString()
            End Using
' ReSharper restore LocalizableElement
            System.Windows.MessageBox.Show(sSalida, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub

#End Region

#Region "Generar - Cargar - Ventana"

    ''' <summary>
    ''' Generar - Cargar - Visor texto XAML
    ''' </summary>
    ''' <param name="paramTextoFormateado"></param>
    Private Sub GenerarCargarVentana(ByVal paramTextoFormateado As String)

        ' Sets up the window created in the constructor. Resources.Add throws on a key that
        ' already exists, so this must run once per window. It must also run before ShowDialog,
        ' because AuxCrearMenu installs the command and key bindings on this same window.
        localVentanaWin.Title = "Visor de texto"
        localVentanaWin.Width = 800
        localVentanaWin.Height = 600
        localVentanaWin.WindowStartupLocation = WindowStartupLocation.CenterScreen
        localVentanaWin.ResizeMode = ResizeMode.CanResizeWithGrip

        ' 3 filas con la tercera altura automática: Borde superior - visor - botón aceptar
        Dim gridVentana As New Grid
        ' Three rows: menu (Auto), viewer (Star, taking all remaining height) and close button
        ' (Auto). Resizing the window only changes the viewer's row.
        gridVentana.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
        gridVentana.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Star)})
        gridVentana.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})


        'Primera fila - borde superior
        Dim dockCabecera As New DockPanel

        'Menu para la cabecera
        Dim menuCabecera As New Menu
        ' The Menu created on the line above is discarded and replaced by the built one.
        ' AuxCrearMenu also calls CrearComandos, which needs localVentanaWin to exist.
        menuCabecera = AuxCrearMenu()

        ' Docks the menu to the top of the header panel, where it is the only child.
        DockPanel.SetDock(menuCabecera, Dock.Top)

        'Añadir menú a la parte superior
        dockCabecera.Children.Add(menuCabecera)

        ' CREAR LOS RECURSOS PARA OTRAS PROPIEDADES
        'Crear iconos 
        localVentanaWin.Resources.Add("IconoSave", CrearIconoSave)
        ' Icons stored in the window resources under these keys. The menu items and the close
        ' button do not look them up; they call the same Crear functions again for their own
        ' copies.
        localVentanaWin.Resources.Add("IconoPrint", CrearIconoPrint)
        localVentanaWin.Resources.Add("IconoExit", CrearIconoExit)
        localVentanaWin.Resources.Add("IconoCopy", CrearIconoCopy)
        localVentanaWin.Resources.Add("IconoAyuda", CrearIconoAyuda)

        'Crear visor FlowDocument
        localVisorFDSV = GenerarFlowDocument(paramTextoFormateado)

        'Botón para cerrar
        Dim buttonExit As Button = CrearBotonCerrar()


        ' Asignar filas
        Grid.SetRow(dockCabecera, 0) 'Menu par ala cabecera
        ' The viewer assigned here is the new one returned by GenerarFlowDocument, not the one
        ' created in the constructor.
        Grid.SetRow(localVisorFDSV, 1) 'Visor
        ' Row 2 is the Auto row, so the button keeps its 30-unit height plus the 10-unit margins
        ' above and below.
        Grid.SetRow(buttonExit, 2) 'Botón


        ' Añadir controles a la cuadrícula
        gridVentana.Children.Add(dockCabecera) 'Menu de la cabecera con botones
        ' Added after the header and before the button; each control's row is set by Grid.SetRow,
        ' not by the order they are added.
        gridVentana.Children.Add(localVisorFDSV) 'visor
        'Añadir boto
        gridVentana.Children.Add(buttonExit) 'botón para aceptar - cerrar ventana


        '#############################
        localVentanaWin.Content = gridVentana

    End Sub


    ''' <summary>
    ''' Generar - Cargar - Visor texto XAML
    ''' </summary>
    ''' <param name="paramTextoFormateado"></param>
    Private Function GenerarFlowDocument(ByVal paramTextoFormateado As String) As FlowDocumentScrollViewer

        ' FuenteParaImpresion
        localDocFD.FontFamily = AuxCrearFortFamilyImpresion(Me.FuenteParaImpresion)

        ' Rellenamos el contenido del documento
        localDocFD.FontSize = 12
        ' Text style for the whole document: 12 units, medium weight, black, inherited by every
        ' block added below.
        localDocFD.FontWeight = FontWeights.Medium
        localDocFD.Foreground = Brushes.Black

        ' Page size in WPF units of 1/96 inch: A4 is 210 x 297 mm, and 210 / 25.4 * 96 ≈ 793.7
        ' while 297 / 25.4 * 96 ≈ 1122.5. Landscape swaps the two. Case Else is reached only by a
        ' value other than Portrait or Landscape, such as the Unknown that Dispose writes
        ' directly, and falls back to portrait.
        Select Case OrientacionDeLaPagina
            Case PageOrientation.Portrait
                ' Tamaño carta (Carta = Letter) vertical A4 720 x 1080
                ' 1080 px = 1122.5 y 720 px = 793.7 
                ' aplicado solo en vertical
                localDocFD.PageWidth = 793.7
                localDocFD.PageHeight = 1122.5
            Case PageOrientation.Landscape
                ' Tamaño A4 en horizontal
                localDocFD.PageWidth = 1122.5
                localDocFD.PageHeight = 793.7
            Case Else
                localDocFD.PageWidth = 793.7
                localDocFD.PageHeight = 1122.5

        End Select

        'Margen de 20px en todos los lados
        localDocFD.PagePadding = New Thickness(20)

        ' Asegura que el texto ocupe todo el ancho
        localDocFD.ColumnGap = 0
        ' An infinite column width with no gap gives a single column across the page. In portrait
        ' that column is 793.7 - 2 × 20 = 753.7 units wide after the padding.
        localDocFD.ColumnWidth = Double.PositiveInfinity

        ' Creamos un párrafo para el documento
        Dim parrafoUnico As New Paragraph()
        ' The whole input becomes one Run in one Paragraph. The paragraph is added to the shared
        ' localDocFD, so building the window again on the same instance would append a second copy
        ' of the text.
        parrafoUnico.Inlines.Add(New Run(paramTextoFormateado))
        localDocFD.Blocks.Add(parrafoUnico)

        ' Creamos el visor de documento y prepara los datos
        Dim visorFDSV As New FlowDocumentScrollViewer() With {.Document = localDocFD, .IsToolBarVisible = True}

        ' Devolvemos el documento preparado
        Return visorFDSV

    End Function

    ''' <summary>
    ''' Builds the three top menus with their items bound to ApplicationCommands. The commands
    ''' travel up the element tree to the bindings that CrearComandos adds to the window, so
    ''' selecting an item and pressing its key run the same handler.
    ''' </summary>
    Private Function AuxCrearMenu() As Menu
        Dim menuPrincipal As New Menu

        'Primer nivel ARCHIVO
        Dim menuArchivo As New MenuItem With {.Header = "_Archivo"}

        'Segundo Nivel
        Dim menuItemGuardar As New MenuItem With {.Header = "_Guardar"}
        ' InputGestureText is display text only; the working Ctrl+S key comes from the KeyBinding
        ' added in CrearComandos.
        menuItemGuardar.InputGestureText = "Ctrl+S"
        menuItemGuardar.Command = ApplicationCommands.Save
        menuItemGuardar.Icon = New Controls.Image With {.Source = CrearIconoSave(), .Width = 16, .Height = 16}

        Dim menuItemPrint As New MenuItem With {.Header = "_Print"}
        menuItemPrint.InputGestureText = "Ctrl+P"
        ' Print is handled by EjecutarPrintCmd, which opens a preview window rather than sending
        ' the document to a printer.
        menuItemPrint.Command = ApplicationCommands.Print
        menuItemPrint.Icon = New Controls.Image With {.Source = CrearIconoPrint(), .Width = 16, .Height = 16}

        Dim menuItemSalir As New MenuItem With {.Header = "_Salir"}
        ' Shows Ctrl+Shift+Q; CrearComandos also binds Escape and Alt+F4 to the same Close
        ' command.
        menuItemSalir.InputGestureText = "Ctrl+Shift+Q"
        menuItemSalir.Command = ApplicationCommands.Close
        menuItemSalir.Icon = New Controls.Image With {.Source = CrearIconoExit(), .Width = 16, .Height = 16}

        'Añadir comandos de menú - menú archivo
        menuArchivo.Items.Add(menuItemGuardar)
        menuArchivo.Items.Add(menuItemPrint)
        ' The separator keeps Salir apart from Guardar and Print.
        menuArchivo.Items.Add(New Separator())
        menuArchivo.Items.Add(menuItemSalir)


        '***************************************
        'Primer nivel EDITAR
        Dim menuEditar As New MenuItem With {.Header = "_Editar"}
        'Añadir comando de menú - menú editar -> copiar
        Dim menuItemCopiar As New MenuItem With {.Header = "_Copiar"}
        menuItemCopiar.InputGestureText = "Ctrl + C"
        ' Copy is caught by the window binding, which copies the whole document text through
        ' EjecutarCopyCmd.
        menuItemCopiar.Command = ApplicationCommands.Copy
        menuItemCopiar.Icon = New Controls.Image With {.Source = CrearIconoCopy(), .Width = 16, .Height = 16}
        menuEditar.Items.Add(menuItemCopiar)

        '***************************************
        'Primer nivel AYUDA
        Dim menuAyuda As New MenuItem With {.Header = "A_yuda"}
        'Añadir comando de menú - menú ayuda -> acerca de
        Dim menuAyudaAbout As New MenuItem With {.Header = "_Acerca de..."}
        ' F1 is bound to Help with no modifier in CrearComandos.
        menuAyudaAbout.InputGestureText = "F1"
        menuAyudaAbout.Command = ApplicationCommands.Help
        menuAyudaAbout.Icon = New Controls.Image With {.Source = CrearIconoAyuda(), .Width = 16, .Height = 16}
        menuAyuda.Items.Add(menuAyudaAbout)
        '######################################################################
        ' Añadimos los menús al menú principal
        menuPrincipal.Items.Add(menuArchivo)
        ' Menus appear left to right in the order added: Archivo, Editar, Ayuda.
        menuPrincipal.Items.Add(menuEditar)
        menuPrincipal.Items.Add(menuAyuda)

        'Los menús están creados
        'Añadir el comando + acelerador vía teclado para los dos xD
        '###################################################################
        CrearComandos()

        ' Returned after CrearComandos, so the bindings exist on the window before the menu is
        ' placed in it.
        Return menuPrincipal

    End Function

    ''' <summary>
    ''' Adds one CommandBinding per command to the main window, each linking the command to its
    ''' Ejecutar handler, and adds the KeyBindings that give the shortcuts their effect. Because the
    ''' bindings sit on the window, commands raised from the menu, the close button or the keyboard
    ''' anywhere inside it all reach them.
    ''' </summary>
    Private Sub CrearComandos()

        'Crear los comandos con el tipo [RoutedCommand] andando por la VISUAL
        'del modo que se traen de fuera [ApplicationCommands]
        '.Save
        '.Print
        '.Close
        '.Copy
        '.Help
        '(Se pueden ver los tipos y los accesos por teclado en:)
        ' Documento https://learn.microsoft.com/es-es/dotnet/desktop/wpf/app-development/application-commands-sample?redirectedfrom=MSDN
        '+++++++++++++++++++++++++++++++++++++++++++++
        'Además hay que LIGAR los tipos [RoutedCommand] con las funciones
        'que realizan. Hay dos tipos: 
        ' -Las que ejecutan [ExecutedRoutedEventHandler]
        ' -Y las que validan [CanExecuteRoutedEventHandler]

        'Los métodos que hay que crear tienen Navegación en los siguientes:
        ' - [EjecutarSaveCmd]
        ' - [EjecutarPrintCmd]
        ' - [EjecutarCloseCmd]
        ' - [EjecutarCopyCmd]
        ' - [EjecutarHelpCmd]
        'Copiar estos métodos y modificarlos para que realizen las tareas necesarias


        '.Save
        '##################################################################
        localVentanaWin.CommandBindings.Add(New CommandBinding(ApplicationCommands.Save,
                                                      AddressOf EjecutarSaveCmd,
                                                      Sub(s, e)
                                                          ' The range runs from ContentStart to ContentEnd, so
                                                          ' its Text is the plain text of every block in the
                                                          ' shared document.
                                                          Dim textoCopia As New TextRange(localDocFD.ContentStart, localDocFD.ContentEnd)
                                                          If String.IsNullOrWhiteSpace(textoCopia.Text) = True Then
                                                              e.CanExecute = False
                                                          Else
                                                              e.CanExecute = True
                                                          End If
                                                          ' Por ahora la condición solo dice TRUE o cambia a TRUE en cualquier otro caso
                                                          e.CanExecute = True
                                                      End Sub))


        '.Print
        '##################################################################
        localVentanaWin.CommandBindings.Add(New CommandBinding(ApplicationCommands.Print,
                                                      AddressOf EjecutarPrintCmd,
                                                      Sub(s, e)
                                                          ' Same whole-document range as the Save binding,
                                                          ' read when WPF asks whether Print can run.
                                                          Dim textoCopia As New TextRange(localDocFD.ContentStart, localDocFD.ContentEnd)
                                                          If String.IsNullOrWhiteSpace(textoCopia.Text) = True Then
                                                              e.CanExecute = False
                                                          Else
                                                              e.CanExecute = True
                                                          End If
                                                          ' Por ahora la condición solo dice TRUE o cambia a TRUE en cualquier otro caso
                                                          e.CanExecute = True
                                                      End Sub))

        '.Close
        '##################################################################
        localVentanaWin.CommandBindings.Add(New CommandBinding(ApplicationCommands.Close,
                                                      AddressOf EjecutarCloseCmd))


        '.Copy
        '##################################################################
        localVentanaWin.CommandBindings.Add(New CommandBinding(ApplicationCommands.Copy,
                                                      AddressOf EjecutarCopyCmd,
                                                      Sub(s, e)
                                                          ' Same whole-document range, read when WPF asks
                                                          ' whether Copy can run.
                                                          Dim textoCopia As New TextRange(localDocFD.ContentStart, localDocFD.ContentEnd)
                                                          If String.IsNullOrWhiteSpace(textoCopia.Text) = True Then
                                                              e.CanExecute = False
                                                          Else
                                                              e.CanExecute = True
                                                          End If
                                                          ' Por ahora la condición solo dice TRUE o cambia a TRUE en cualquier otro caso
                                                          e.CanExecute = True
                                                      End Sub))

        '.Help
        '##################################################################
        localVentanaWin.CommandBindings.Add(New CommandBinding(ApplicationCommands.Help,
                                                      AddressOf EjecutarHelpCmd))

        '#####################################################################
        '#####################################################################
        '#####################################################################
        '.InputBindings

        'La teclaAP de acceso rápido si se quiere añadir para dar el formato a todo
        '.Save
        '##################################################################
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Save, New KeyGesture(Key.S, ModifierKeys.Control)))


        '.Print
        '##################################################################
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Print, New KeyGesture(Key.P, ModifierKeys.Control)))

        '.Close
        '##################################################################
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Q, ModifierKeys.Control Or ModifierKeys.Shift)))
        ' Escape closes the window through the same Close command and so through CerrarVentana.
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Escape)))
        ' Alt+F4 is also routed to the Close command, so it closes through CerrarVentana like the
        ' other keys.
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.F4, ModifierKeys.Alt)))

        '.Copy
        '##################################################################
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Copy, New KeyGesture(Key.C, ModifierKeys.Control)))


        '.Help
        '##################################################################
        localVentanaWin.InputBindings.Add(New KeyBinding(ApplicationCommands.Help, New KeyGesture(Key.F1, ModifierKeys.None)))

    End Sub


    ''' <summary>
    ''' Botón para cerrar la ventana
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function CrearBotonCerrar() As Button

        ' Shared, and builds a new button on every call, so the main window and each preview get
        ' their own. Its Close command routes to the binding of whichever window holds it:
        ' CerrarVentana in the main window, VentanaVistaPreviaClose in the preview.
        Dim buttonExit As New Button() With {.Name = "ButtonExit", .Width = 100, .Height = 30, .Margin = New Thickness(10), .HorizontalAlignment = HorizontalAlignment.Right}
        ' Asignar el comando para cerrar la ventana
        buttonExit.Command = ApplicationCommands.Close

        'Icono del botón
        buttonExit.Content = New Controls.Image With {.Source = CrearIconoExit(), .Width = 16, .Height = 16}

        'Preparar el contenido del Tooptip
        Dim ContenidoDelTooltip As New StackPanel()
        ' Each TextBlock is one tooltip line, stacked vertically by the StackPanel.
        ContenidoDelTooltip.Children.Add(New TextBlock() With {.Text = "--"})
        ContenidoDelTooltip.Children.Add(New TextBlock() With {.Text = "Cerrar esta ventana de ayuda"})
        ContenidoDelTooltip.Children.Add(New TextBlock() With {.Text = "Atajos de teclado:"})
        ContenidoDelTooltip.Children.Add(New TextBlock() With {.Text = " - [Alt+F4]."})
        ' The tooltip lists Alt+F4 and Ctrl+Shift+Q; Escape is bound to Close as well.
        ContenidoDelTooltip.Children.Add(New TextBlock() With {.Text = " - [Ctrl+Shift+Q]."})

        'Preparar el Tooltip
        buttonExit.ToolTip = ContenidoDelTooltip

        ' The button carries only an icon, so the tooltip is its only text.
        Return buttonExit

    End Function

    ''' <summary>
    ''' Each icon is a DrawingGroup of filled geometries parsed from path mini-language strings,
    ''' with a brush from a hex colour and no pen. BrushConverter.ConvertFrom returns Object, and
    ''' the conversion to Brush relies on implicit narrowing.
    ''' </summary>
    Private Shared Function CrearIconoExit() As DrawingImage
        ' Crear un dibujo complejo con DrawingGroup
        Dim grupoDibujo As New DrawingGroup()

        ' Añadir un relleno circular (usando GeometryDrawing)
        Dim backgroundCircle As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, Geometry.Parse("M13.3369 10.7445C12.3407 12.6779 10.3247 14 8 14C4.68629 14 2 11.3137 2 8C2 4.68629 4.68629 2 8 2C9.77706 2 11.3737 2.77255 12.4723 4.00012C12.2892 4.00241 12.1081 4.03919 11.9385 4.10864C11.7675 4.17862 11.6116 4.28044 11.4788 4.40859C10.5788 3.53666 9.35206 3 8 3C5.23858 3 3 5.23858 3 8C3 10.7614 5.23858 13 8 13C9.6664 13 11.1424 12.1848 12.051 10.9314C12.1959 10.9773 12.3473 11.0006 12.5 11C12.6971 11.0025 12.8927 10.9644 13.0745 10.8882C13.167 10.8495 13.2549 10.8013 13.3369 10.7445Z"))
        ' Children are drawn in the order added, so later drawings paint over earlier ones where
        ' they overlap.
        grupoDibujo.Children.Add(backgroundCircle)

        ' Añadir una flecha de salida (usando GeometryDrawing)
        Dim arrowDrawing As New GeometryDrawing(New BrushConverter().ConvertFrom("#006CBF"), Nothing, Geometry.Parse("M14.85 7.84998L12.85 9.84998C12.8049 9.89742 12.7506 9.93519 12.6904 9.96101C12.6303 9.98682 12.5655 10.0001 12.5 10.0001C12.4345 10.0001 12.3697 9.98682 12.3096 9.96101C12.2494 9.9352 12.1951 9.89742 12.15 9.84998C12.1026 9.80486 12.0648 9.75057 12.039 9.6904C12.0132 9.63024 11.9998 9.56545 11.9998 9.49998C11.9998 9.43451 12.0132 9.36972 12.039 9.30955C12.0648 9.24939 12.1026 9.1951 12.15 9.14998L13.29 7.99998L8.5 7.99998C8.36739 7.99998 8.24021 7.9473 8.14645 7.85353C8.05268 7.75976 8 7.63259 8 7.49998C8 7.36737 8.05268 7.24019 8.14645 7.14643C8.24021 7.05266 8.36739 6.99998 8.5 6.99998L13.29 6.99998L12.15 5.84998C12.0587 5.75683 12.0079 5.63143 12.0085 5.50101C12.0092 5.3706 12.0613 5.24571 12.1535 5.1535C12.2457 5.06128 12.3706 5.00918 12.501 5.00852C12.6315 5.00786 12.7569 5.0587 12.85 5.14998L14.85 7.14998C14.8974 7.1951 14.9352 7.24939 14.961 7.30955C14.9868 7.36972 15.0001 7.43451 15.0001 7.49998C15.0001 7.56545 14.9868 7.63024 14.961 7.6904C14.9352 7.75057 14.8974 7.80486 14.85 7.84998Z"))
        ' Second child of the group, drawn over the first where the two overlap.
        grupoDibujo.Children.Add(arrowDrawing)

        ' Crear el DrawingImage a partir del DrawingGroup
        Dim imagenDibujo As New DrawingImage(grupoDibujo)

        ' Congelar para optimización (opcional)
        If imagenDibujo.CanFreeze Then imagenDibujo.Freeze()

        ' Devuelve el DrawingImage
        Return imagenDibujo
    End Function

    ''' <summary>
    ''' Builds a one-geometry icon the same way as CrearIconoExit. Each call returns a new frozen
    ''' DrawingImage.
    ''' </summary>
    Private Shared Function CrearIconoSave() As DrawingImage
        ' Crear un DrawingGroup para añadir el dibujo del icono de "Save"
        Dim grupoDibujo As New DrawingGroup()

        ' Añadir el contorno de la tarjeta de memoria (disco)
        Dim savePath As Geometry = Geometry.Parse("M4.00018 2.99995C3.4479 2.99995 3.00018 3.44767 3.00018 3.99995V12C3.00018 12.5522 3.4479 13 4.00018 13V9.49995C4.00018 8.67152 4.67176 7.99995 5.50018 7.99995H10.5002C11.3286 7.99995 12.0002 8.67152 12.0002 9.49995V13C12.5525 13 13.0002 12.5522 13.0002 12V5.62127C13.0002 5.35605 12.8948 5.1017 12.7073 4.91416L11.086 3.29284C10.8984 3.10531 10.6441 2.99995 10.3789 2.99995H10.0002V4.49995C10.0002 5.32838 9.32861 5.99995 8.50018 5.99995H6.50018C5.67176 5.99995 5.00018 5.32838 5.00018 4.49995V2.99995H4.00018ZM6.00018 2.99995V4.49995C6.00018 4.77609 6.22404 4.99995 6.50018 4.99995H8.50018C8.77633 4.99995 9.00018 4.77609 9.00018 4.49995V2.99995H6.00018ZM11.0002 13V9.49995C11.0002 9.22381 10.7763 8.99995 10.5002 8.99995H5.50018C5.22404 8.99995 5.00018 9.22381 5.00018 9.49995V13H11.0002ZM2.00018 3.99995C2.00018 2.89538 2.89561 1.99995 4.00018 1.99995H10.3789C10.9093 1.99995 11.418 2.21066 11.7931 2.58574L13.4144 4.20706C13.7895 4.58213 14.0002 5.09084 14.0002 5.62127V12C14.0002 13.1045 13.1048 14 12.0002 14H4.00018C2.89561 14 2.00018 13.1045 2.00018 12V3.99995Z")
        ' The brush fills the parsed geometry; passing Nothing as the pen means no outline is
        ' drawn.
        Dim saveIcon As New GeometryDrawing(New BrushConverter().ConvertFrom("#006CBF"), Nothing, savePath)

        ' Añadir al DrawingGroup
        grupoDibujo.Children.Add(saveIcon)

        ' Crear el DrawingImage a partir del DrawingGroup
        Dim imagenDibujo As New DrawingImage(grupoDibujo)

        ' Congelar para optimización (opcional)
        If imagenDibujo.CanFreeze Then imagenDibujo.Freeze()

        ' Devuelve el DrawingImage
        Return imagenDibujo
    End Function

    ''' <summary>
    ''' Same pattern as the other icons, with a single geometry and a dark brush.
    ''' </summary>
    Private Shared Function CrearIconoPrint() As DrawingImage
        ' Crear un DrawingGroup para añadir el dibujo del icono de "Print"
        Dim grupoDibujo As New DrawingGroup()

        ' Añadir el contorno de la impresora
        Dim contornoPrint As Geometry = Geometry.Parse("M4 3.5C4 2.67157 4.67157 2 5.5 2H10.5C11.3284 2 12 2.67157 12 3.5V4H13C14.1046 4 15 4.89543 15 6V10.5C15 11.3284 14.3284 12 13.5 12H12V12.5C12 13.3284 11.3284 14 10.5 14H5.5C4.67157 14 4 13.3284 4 12.5V12H2.5C1.67157 12 1 11.3284 1 10.5V6C1 4.89543 1.89543 4 3 4H4V3.5ZM4 11V10.5C4 9.67157 4.67157 9 5.5 9H10.5C11.3284 9 12 9.67157 12 10.5V11H13.5C13.7761 11 14 10.7761 14 10.5V6C14 5.44772 13.5523 5 13 5H3C2.44772 5 2 5.44772 2 6V10.5C2 10.7761 2.22386 11 2.5 11H4ZM5 4H11V3.5C11 3.22386 10.7761 3 10.5 3H5.5C5.22386 3 5 3.22386 5 3.5V4ZM5 10.5V12.5C5 12.7761 5.22386 13 5.5 13H10.5C10.7761 13 11 12.7761 11 12.5V10.5C11 10.2239 10.7761 10 10.5 10H5.5C5.22386 10 5 10.2239 5 10.5Z")
        ' Same fill and no-outline scheme as the other icons.
        Dim printIcon As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, contornoPrint)

        ' Añadir al DrawingGroup
        grupoDibujo.Children.Add(printIcon)

        ' Crear el DrawingImage a partir del DrawingGroup
        Dim imagenDibujo As New DrawingImage(grupoDibujo)

        ' Congelar para optimización (opcional)
        If imagenDibujo.CanFreeze Then imagenDibujo.Freeze()

        ' Devuelve el DrawingImage
        Return imagenDibujo
    End Function

    ''' <summary>
    ''' Single-geometry icon built like the others; the caller sets it to 16 × 16 in the menu.
    ''' </summary>
    Private Shared Function CrearIconoCopy() As DrawingImage
        ' Crear un DrawingGroup para añadir el dibujo del icono de "Copy"
        Dim grupoDibujo As New DrawingGroup()

        ' Añadir el contorno de las dos hojas
        Dim forma As Geometry = Geometry.Parse("M4.00029 4.08525L4 10.5C4 11.8255 5.03154 12.91 6.33562 12.9947L6.5 13L10.9144 13.0007C10.7083 13.5829 10.1528 14 9.5 14H6C4.34315 14 3 12.6569 3 11V5.5C3 4.84678 3.41754 4.29109 4.00029 4.08525ZM11.5 2C12.3284 2 13 2.67157 13 3.5V10.5C13 11.3284 12.3284 12 11.5 12H6.5C5.67157 12 5 11.3284 5 10.5V3.5C5 2.67157 5.67157 2 6.5 2H11.5ZM11.5 3H6.5C6.22386 3 6 3.22386 6 3.5V10.5C6 10.7761 6.22386 11 6.5 11H11.5C11.7761 11 12 10.7761 12 10.5V3.5C12 3.22386 11.7761 3 11.5 3Z")
        ' Filled with the same dark colour as the print and help icons.
        Dim icon As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, forma)

        ' Añadir al DrawingGroup
        grupoDibujo.Children.Add(icon)

        ' Crear el DrawingImage a partir del DrawingGroup
        Dim imagenDibujo As New DrawingImage(grupoDibujo)

        ' Congelar para optimización (opcional)
        If imagenDibujo.CanFreeze Then imagenDibujo.Freeze()

        ' Devuelve el DrawingImage
        Return imagenDibujo
    End Function

    ''' <summary>
    ''' Combines three geometries of the same colour into one image, so their drawing order does not
    ''' change how the icon looks.
    ''' </summary>
    Private Shared Function CrearIconoAyuda() As DrawingImage
        ' Crear un DrawingGroup para añadir el dibujo del icono de "Ayuda"
        Dim grupoDibujo As New DrawingGroup()


        ' Añadir el punto inferior con el signo de exclamación
        Dim dotPath As Geometry = Geometry.Parse("M8.75 11.25C8.75 10.8358 8.41421 10.5 8 10.5C7.58579 10.5 7.25 10.8358 7.25 11.25C7.25 11.6642 7.58579 12 8 12C8.41421 12 8.75 11.6642 8.75 11.25Z")
        ' Each GeometryDrawing pairs one parsed geometry with its brush.
        Dim dotIcon As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, dotPath)

        ' Añadir el signo de exclamación
        Dim exclamationPath As Geometry = Geometry.Parse("M10 6.5C10 5.39543 9.10457 4.5 8 4.5C6.89543 4.5 6 5.39543 6 6.5C6 6.77614 6.22386 7 6.5 7C6.77614 7 7 6.77614 7 6.5C7 5.94772 7.44772 5.5 8 5.5C8.55228 5.5 9 5.94772 9 6.5C9 6.9169 8.89549 7.12898 8.51804 7.52255L8.25395 7.79209C7.71178 8.36031 7.5 8.76947 7.5 9.5C7.5 9.77614 7.72386 10 8 10C8.27614 10 8.5 9.77614 8.5 9.5C8.5 9.0831 8.60451 8.87102 8.98196 8.47745L9.24605 8.20791C9.78822 7.63969 10 7.23053 10 6.5Z")
        Dim exclamationIcon As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, exclamationPath)


        ' Añadir el rectángulo como borde
        Dim rectanglePath As Geometry = Geometry.Parse("M4.5 2C3.11929 2 2 3.11929 2 4.5V11.5C2 12.8807 3.11929 14 4.5 14H11.5C12.8807 14 14 12.8807 14 11.5V4.5C14 3.11929 12.8807 2 11.5 2H4.5ZM3 4.5C3 3.67157 3.67157 3 4.5 3H11.5C12.3284 3 13 3.67157 13 4.5V11.5C13 12.3284 12.3284 13 11.5 13H4.5C3.67157 13 3 12.3284 3 11.5V4.5Z")
        ' Third geometry of the help icon, filled with the same colour.
        Dim rectangleIcon As New GeometryDrawing(New BrushConverter().ConvertFrom("#202020"), Nothing, rectanglePath)

        ' Añadir al DrawingGroup
        grupoDibujo.Children.Add(dotIcon)
        grupoDibujo.Children.Add(exclamationIcon)
        ' Once frozen after this, the image cannot be changed and can be shared between elements.
        grupoDibujo.Children.Add(rectangleIcon)

        ' Crear el DrawingImage a partir del DrawingGroup
        Dim imagenDibujo As New DrawingImage(grupoDibujo)

        ' Congelar para optimización (opcional)
        If imagenDibujo.CanFreeze Then imagenDibujo.Freeze()

        ' Devuelve el DrawingImage
        Return imagenDibujo
    End Function

#End Region

#Region "Ejecutar - Commands "
    'Cada uno de estos métodos corresponde a cada 
    'comando de la class principal
    'Si no son necesarios hay que borrarlos
    Private Sub EjecutarSaveCmd(sender As Object, e As ExecutedRoutedEventArgs)
        ' Saves the shared document shown in the viewer, not a copy taken when the window opened.
        SaveElFlowDocument(localDocFD)
    End Sub

    Private Sub EjecutarPrintCmd(sender As Object, e As ExecutedRoutedEventArgs)
        ' Opens a modal preview of the shared document; the main window waits until the preview
        ' closes.
        PrintFlowDocumentoConVistaPrevia(localDocFD)
    End Sub


    Private Sub EjecutarCopyCmd(sender As Object, e As ExecutedRoutedEventArgs)
        ' Copies the plain text of the whole document, whatever is selected in the viewer.
        Clipboard.SetText(New TextRange(localDocFD.ContentStart, localDocFD.ContentEnd).Text)
    End Sub


    Private Sub EjecutarHelpCmd(sender As Object, e As ExecutedRoutedEventArgs)
        ' Shows the about box; no other state changes.
        AyudaAcercaDe()
    End Sub

#End Region


#Region "Save - Print - Ayuda - Ventana"


    ''' <summary>
    ''' Reached from the menu, the close button, Ctrl+Shift+Q, Escape and Alt+F4 while focus is in
    ''' the main window.
    ''' </summary>
    Private Sub EjecutarCloseCmd(sender As Object, e As ExecutedRoutedEventArgs)
        CerrarVentana()
    End Sub

#Region "PrintFlowDocument "
    ''' <summary>
    ''' Función que ejecuta la impresión
    ''' </summary>
    ''' <param name="paramFlowDocument">FlowDocument</param>
    Private Sub PrintFlowDocumentoConVistaPrevia(ByVal paramFlowDocument As FlowDocument)

        ' Declared before Try so Finally can release whichever objects were created before any
        ' exception.
        Dim docClonacionFD As FlowDocument = Nothing
        Dim xdocClonacionXPS As XpsDocument = Nothing
        Dim xdocWriterClonacionXPS As XpsDocumentWriter = Nothing
        Dim ticketImpresion As PrintTicket = Nothing
        Dim visorDocumento As DocumentViewer = Nothing

        Try
            docClonacionFD = AuxClonacionProfundaFlowDocument(paramFlowDocument)
            ' Converts the parameter, not the local clone. The helper clones again internally, so
            ' the document shown in the main viewer is never paginated or moved into the XPS
            ' package.
            xdocClonacionXPS = AuxConvertirFlowDocumentToXPS(paramFlowDocument)

            'Convertir a XPS
            xdocWriterClonacionXPS = XpsDocument.CreateXpsDocumentWriter(xdocClonacionXPS)

            'Crear una VISTA XPS en el visor
            visorDocumento = New DocumentViewer()
            ' Naming the viewer has no effect on layout; the preview is displayed through the grid
            ' below.
            visorDocumento.Name = "VisorDocumento"
            ' The 10-unit margin keeps the viewer off the window edges and off the button row.
            visorDocumento.Margin = New Thickness(10)
            'Asignar el visor al documento
            visorDocumento.Document = xdocClonacionXPS.GetFixedDocumentSequence()

            'Ventana para mostrar la vista previa
            localVentanaVistaPrevia = New Window()
            ' Stored in a field, not a local, so VentanaVistaPreviaClose can reach the same window
            ' when the Close command runs.
            localVentanaVistaPrevia.Title = "Ventana Vista Previa de impresión"
            localVentanaVistaPrevia.Width = 800
            localVentanaVistaPrevia.Height = 600
            localVentanaVistaPrevia.WindowStartupLocation = WindowStartupLocation.CenterScreen
            localVentanaVistaPrevia.ResizeMode = ResizeMode.CanResizeWithGrip

            'Ligar Ctrl+Shift+Q con el comando de cerrar la ventana [Ctrl+Shift+Q] Cerrar 
            localVentanaVistaPrevia.CommandBindings.Add(New CommandBinding(ApplicationCommands.Close, AddressOf VentanaVistaPreviaClose))

            ' Configurar el comando de cierre, asignando correctamente el CommandBinding al KeyBinding
            ' asignar el atajo Alt+F4 al evento de cierre
            localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Q, ModifierKeys.Control Or ModifierKeys.Shift)))
            ' Escape closes the preview through VentanaVistaPreviaClose, not the main window,
            ' because the nearest binding is on the preview.
            localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Escape)))
            ' Alt+F4 is routed through the preview's Close binding like the other keys.
            localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.F4, ModifierKeys.Alt)))


            ' 2 filas con la segunda altura automática: visor - botón aceptar
            Dim GridVentanaVistaPrevia As New Grid
            ' Two rows: the viewer takes all remaining height and the button row sizes to its
            ' content.
            GridVentanaVistaPrevia.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Star)})
            GridVentanaVistaPrevia.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})

            'Botón para cerrar
            Dim buttonExit As Button = CrearBotonCerrar()

            ' Asignar filas
            Grid.SetRow(visorDocumento, 0) 'Visor
            ' The close button gets the Auto row under the viewer.
            Grid.SetRow(buttonExit, 1) 'Botón

            'Añados controles a la cuadrícula
            'visor
            GridVentanaVistaPrevia.Children.Add(visorDocumento)
            'botón
            GridVentanaVistaPrevia.Children.Add(buttonExit)

            'Asignar a la ventana
            localVentanaVistaPrevia.Content = GridVentanaVistaPrevia

            'Mostrar la ventana
            localVentanaVistaPrevia.ShowDialog()

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack; Finally still
            ' runs first.
            Throw
        Finally
            ' Runs after the modal preview has returned or after an exception. Of these steps,
            ' only closing the XpsDocument and releasing its package free resources; the others
            ' just clear local variables.
            If ticketImpresion IsNot Nothing Then
                ticketImpresion = Nothing
            End If
            If xdocWriterClonacionXPS IsNot Nothing Then
                xdocWriterClonacionXPS = Nothing
            End If
            If xdocClonacionXPS IsNot Nothing Then
                ' Closed only now, after the preview window has already stopped showing the
                ' document.
                xdocClonacionXPS.Close()
                AuxLiberarPaqueteXps(xdocClonacionXPS)
                xdocClonacionXPS = Nothing
            End If
            If docClonacionFD IsNot Nothing Then
                docClonacionFD = Nothing
            End If
            If visorDocumento IsNot Nothing Then
                visorDocumento = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Nothing while no preview is open; VentanaVistaPreviaClose sets it back to Nothing after
    ''' closing it.
    ''' </summary>
    Private localVentanaVistaPrevia As Window = Nothing

    ''' <summary>
    ''' Proceso que cierra la ventana de vista previa
    ''' </summary>
    Private Sub VentanaVistaPreviaClose(sender As Object, e As ExecutedRoutedEventArgs)
        ' After this, the ShowDialog call in PrintFlowDocumentoConVistaPrevia returns and its
        ' Finally closes the XPS document.
        localVentanaVistaPrevia.Close()
        localVentanaVistaPrevia = Nothing
    End Sub

    ' Clonación profunda del FlowDocument
    Private Shared Function AuxClonacionProfundaFlowDocument(ByVal paramFlowDocument As FlowDocument) As FlowDocument
        ' Deep copy by serializing the document to a XAML string and parsing it back. Only what
        ' XamlWriter can serialize is copied, and the result shares no elements with the source.
        Return CType(XamlReader.Parse(XamlWriter.Save(paramFlowDocument)), FlowDocument)
    End Function

    ''' <summary>
    ''' Genera el objeto del tipo [System.Windows.Xps.Packaging.XpsDocument]
    ''' </summary>
    ''' <param name="paramFlowDocument"></param>
    ''' <returns></returns>
    Private Shared Function AuxConvertirFlowDocumentToXPS(paramFlowDocument As FlowDocument) As XpsDocument
        ' Builds an XPS document in memory: clone, package on a MemoryStream, pack URI,
        ' XpsDocument, writer, paginator. The caller owns the returned document and must close it.
        Dim flowDocumentClone As FlowDocument = Nothing
        Dim XpsPackage As Package = Nothing
        ' Guid.NewGuid().ToString("N") gives 32 hex digits without hyphens, making each URI
        ' unique. Each call can therefore register its own package in PackageStore, which rejects
        ' a URI it already holds.
        Dim uriXpsPackage As Uri = Nothing

        'Clonar el documento FlowDocument para crear el XPS
        flowDocumentClone = AuxClonacionProfundaFlowDocument(paramFlowDocument)

        ' Crear un paquete XPS en memoria
        XpsPackage = Package.Open(New MemoryStream(), FileMode.Create, FileAccess.ReadWrite)

        ' Establecer la URI del paquete XPS (única para cada paquete)
        uriXpsPackage = New Uri("pack://temporal" & Guid.NewGuid().ToString("N") & ".xps")

        ' Crear un ticket de impresión con orientación predeterminada
        'Preparado por si hay que indicar y cambiar la orientración de impresión
        Dim ticketImpresion As New PrintTicket()
        ticketImpresion.PageOrientation = PageOrientation.Portrait

        ' Añadir el paquete al PackageStore
        PackageStore.AddPackage(uriXpsPackage, XpsPackage)

        ' Crear un XpsDocument a partir del paquete
        Dim documentoXps As New XpsDocument(XpsPackage, CompressionOption.NotCompressed, uriXpsPackage.AbsoluteUri)

        ' Crear un XpsDocumentWriter para escribir el documento
        Dim writerConvertirXPS As XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(documentoXps)

        ' Convertir el FlowDocument a XPS
        writerConvertirXPS.Write(CType(flowDocumentClone, IDocumentPaginatorSource).DocumentPaginator)

        'El valor de la respuesta - xpsDocument - puede ser liberado
        ' enviarse a la impresora con el writer
        ' O generar un XPS (cualquier formato) con el mismo contenido que 
        ' el flowDocument original
        Return documentoXps

    End Function

    ''' <summary>
    ''' Removes the in-memory package of a converted document from PackageStore and closes it.
    ''' </summary>
    Private Shared Sub AuxLiberarPaqueteXps(ByVal paramDocumentoXps As XpsDocument)
        Dim paqueteXps As Package = PackageStore.GetPackage(paramDocumentoXps.Uri)
        PackageStore.RemovePackage(paramDocumentoXps.Uri)
        If paqueteXps IsNot Nothing Then
            paqueteXps.Close()
        End If
    End Sub

#End Region


#Region "GuardarFlowD ocument"
    ''' <summary>
    ''' Shared, so it works only on the document passed in. FilterIndex is 1-based and follows the
    ''' pairs in the filter string: 1 saves plain text, 2 saves RTF and 3 saves XPS. Cancelling the
    ''' dialog returns without doing anything.
    ''' </summary>
    Private Shared Sub SaveElFlowDocument(paramFlowDocument As FlowDocument)

        'Guardar documentos
        'Diálogo para guardar un archivo con tres formatos
        'TXT
        'Rtf
        'Solo disponible vía código: XPS              <<-----<<
        Dim MydialogSave = New Microsoft.Win32.SaveFileDialog()
        ' Three description|pattern pairs; picking the second pair, for example, gives FilterIndex
        ' 2, which saves as DataFormats.Rtf.
        MydialogSave.Filter = "Txt Files | *.txt | " & "Rich Text Format (*.rtf) | *.rtf | Xps Format (*.Xps) | *.Xps "
        ' ShowDialog returns a nullable Boolean, and the comparison is True only when the user
        ' confirms a file name.
        If MydialogSave.ShowDialog() = True Then

            'Controlar cual de los formatos se selecciona txt, rtf o Xps
            Select Case MydialogSave.FilterIndex
                ' Text and RTF share one path. FileMode.Create overwrites an existing file, and
                ' TextRange.Save writes the whole document in the chosen format.
                Case 1, 2
                    ' Grabar con cualquier formato TXT o RTF
                    'Preparar el formato para grabar
                    Dim doc As TextRange

                    'abrir el archivo (using)
                    'convertir el flowdocument.Contenido al tipo de archivo elegido
                    'grabar el resultado
                    Using fs As New FileStream(MydialogSave.FileName, FileMode.Create)
                        'Cargar el documento
                        doc = New TextRange(paramFlowDocument.ContentStart, paramFlowDocument.ContentEnd)

                        'grabar
                        If MydialogSave.FilterIndex = 1 Then
                            'Formato TXT
                            doc.Save(fs, DataFormats.Text)
                        Else
                            'Formato RTF
                            doc.Save(fs, DataFormats.Rtf)
                        End If
                    End Using
                ' XPS goes through the in-memory conversion and is then copied into a file
                ' package.
                Case 3
                    ' Grabar con formatos XPS es directo con /System.Windows.Xps.Packaging.
#Region "Guardar con XPS los flowdocuments"
                    ' Declared before Try so Finally can release them; only documentoXps is
                    ' assigned in this branch.
                    Dim flowDocumentClone As FlowDocument = Nothing
                    Dim documentoXps As XpsDocument = Nothing
                    Dim xpsWriter As XpsDocumentWriter = Nothing

                    Try
                        ' Builds a paginated in-memory XPS from a clone of the document, leaving
                        ' the shown document untouched.
                        documentoXps = AuxConvertirFlowDocumentToXPS(paramFlowDocument)

                        ' Guardar el documento XPS
                        Using xpsDoc As New XpsDocument(MydialogSave.FileName, FileAccess.Write)
                            ' The writer targets the file package opened above with write access.
                            Dim writer As XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(xpsDoc)
                            Dim paginator As DocumentPaginator = documentoXps.GetFixedDocumentSequence().DocumentPaginator
                            ' Copies the fixed pages of the in-memory document into the file; the
                            ' Using block then closes the file.
                            writer.Write(paginator)
                        End Using

                    Catch ex As Exception
                        ' Rethrows unchanged after Finally has closed the in-memory document.
                        Throw
                    Finally
                        If xpsWriter IsNot Nothing Then
                            xpsWriter = Nothing
                        End If
                        If documentoXps IsNot Nothing Then
                            ' The in-memory document is closed whether the file write succeeded or
                            ' failed.
                            documentoXps.Close()
                            AuxLiberarPaqueteXps(documentoXps)
                            documentoXps = Nothing
                        End If
                        If flowDocumentClone IsNot Nothing Then
                            flowDocumentClone = Nothing
                        End If
                    End Try

#End Region

                ' Reached only if FilterIndex falls outside 1 to 3. It shows an informational box,
                ' and no file is written.
                Case Else
                    'Mensaje a mostrar en la ventana
                    Dim sSalida As String
                    '############################################################
                    'Proceso para presentar errores 
                    'Crea un mensaje y lo muestra en pantalla 
' ReSharper disable LocalizableElement
                    Using sWriter As StringWriter = New StringWriter()
                        sWriter.WriteLine("Visor de texto (formateado) generado por código")
                        sWriter.WriteLine("Usa un [FlowDocument] y un [FlowDocumentScrollViewer]")
                        sWriter.WriteLine("Proceso de grabación del documento")
                        sWriter.WriteLine("El valor del filtro ha tomado un valor fuera del rango (1-3)")
                        sWriter.Flush()
                        sSalida = sWriter.ToString()
                    End Using
' ReSharper restore LocalizableElement
                    MessageBox.Show(sSalida, "Acerca de", MessageBoxButton.OK, MessageBoxImage.Information)
            End Select
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Función que ejecuta la opción de [Acerca de] del menú
    ''' </summary>
    Private Sub AyudaAcercaDe()

        'Mensaje a mostrar en la ventana
        Dim sSalida As String
        '############################################################
        'Proceso para presentar errores 
        'Crea un mensaje y lo muestra en pantalla 
' ReSharper disable LocalizableElement
        Using sWriter As StringWriter = New StringWriter()
            ' WriteLine ends each line with a line break, so the box shows one line per call.
            sWriter.WriteLine("Visor de texto (formateado) generado por código")
            sWriter.WriteLine("Usa un [FlowDocument] y un [FlowDocumentScrollViewer]")
            sWriter.WriteLine("para mostrar el texto")
            sWriter.WriteLine("Versión 1.0 - 2026/11/17")
            sWriter.WriteLine("Andrés Villar Ocaña")
            sWriter.Flush()
            sSalida = sWriter.ToString()
        End Using
' ReSharper restore LocalizableElement
        MessageBox.Show(sSalida, "Acerca de", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub


    ''' <summary>
    ''' Closes the main window, so the modal ShowDialog call in ShowDialog returns and Execute goes
    ''' on to Dispose.
    ''' </summary>
    Private Sub CerrarVentana()
        Me.localVentanaWin.Close()
    End Sub


#End Region


#Region "VARIABLES - PROPIEDADES - CAMPOS - Ventana - Visores"
    ''' <summary>
    ''' The one document shared by the viewer and the save, print and copy handlers. The protected
    ''' constructor creates it, and GenerarFlowDocument fills it.
    ''' </summary>
    Private localDocFD As FlowDocument
    ''' <summary>
    ''' The field initializer runs before the constructor body, which replaces this viewer;
    ''' GenerarCargarVentana replaces it again with the one showing the document.
    ''' </summary>
    Private localVisorFDSV As New FlowDocumentScrollViewer()

    ''' <summary>
    ''' Ventana de información
    ''' </summary>
    ''' <remarks>Un objeto del tipo Window</remarks>
    Private localVentanaWin As New Window()
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Clase liberada
    ''' </summary>
    Private campoDisposedValue As Boolean   'Empieza siendo False

    ''' <summary>
    ''' True only after Dispose(True) has run once.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' Only a call with True clears anything. The flag is set first, so a second Dispose call skips
    ''' the whole block. After disposal the input is Nothing, so CanExecute returns False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        'Si no ha sido liberada previamente
        If campoDisposedValue = False Then
            'Si la llamada disparada es del usuario - desarrollador de la clase 
            If paramQuienMeLLama Then
                'Liberar campos
                campoDisposedValue = True 'Cambiar el estado de Flag -disposedValue- para asegurarse que se ha liberado
                ' The property getter reads the same field that is cleared on the next line.
                If (ResultadoValidacion IsNot Nothing) Then
                    _ResultadoValidacion = Nothing
                End If
                campoValorEntradaString = Nothing
                campoValorSalidaString = Nothing
                campoFuenteParaImpresion = Nothing
                ' Written to the field directly, bypassing the property setter that would turn
                ' Unknown into Portrait.
                campoOrientacionDeLaPagina = PageOrientation.Unknown
                localVentanaVistaPrevia = Nothing
                ' With the previous answer now False, a CanExecute call after disposal returns
                ' False without raising CanExecuteChanged.
                campoCanExecuteAnterior = False


                'no ha gestionado liberar el FlowDocument y elWriter
                ' y el XPS si se ha trabajado con él
            End If

            'Liberar campos no gestionados (si los hay) y sobrescribir Finalize()
            'Hacer que campos grandes se igualen a null
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' NO cambiar este código. Poner el código de limpieza en la parte superior dentro de Dispose(boolean liberandoDesdeCodigoPropio)
        Dispose(True)
        ' Called after Dispose(True), so it runs only once the fields have been cleared.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
