Option Strict Off
Option Explicit On
Option Infer On


Imports System.IO
Imports System.IO.Packaging
Imports System.Printing
Imports System.Reflection
Imports System.Text.Json.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging
Imports Microsoft.Win32

Namespace Util.IO.Printer

''' <summary>
''' Turns a plain string into a one-paragraph WPF FlowDocument laid out on an A4 page, then prints
''' it, previews it in a modal window, or saves it as text, RTF or XPS. Every output path starts in
''' ConvertTxtToFlowDocument. Preview and XPS saving copy that document through XAML and render the
''' copy into an in-memory XPS package via ConvertFlowDocumentToXPS. The input text, page
''' orientation and font name live on the instance and are read by Print, PrintVistaPrevia,
''' SaveDialog and Execute. CanExecute and Execute gate the preview on non-blank input, record the
''' outcome in ResultadoValidacion, and raise CanExecuteChanged only when that outcome flips. The
''' preview window is kept in a field so the Close command handlers and Dispose can reach it.
''' </summary>
Public Class Wpf_ImpresionFlowDocumentCQS2027
   Implements IDisposable


#Region "    Propiedades de validación"

   ''' <summary>
   ''' Contendra el resultado de la validación
   ''' <see cref="ValidationResult"/>    
   ''' </summary>
   <JsonIgnore>
   Public ReadOnly Property ResultadoValidacion As System.Windows.Controls.ValidationResult


   ''' <summary>
   ''' Stores a fresh ValidationResult built from the given one's IsValid and ErrorContent, not the
   ''' passed instance itself. The constructor, CanExecute and Execute all write the validation
   ''' state through here.
   ''' </summary>
   <JsonIgnore>
   Public WriteOnly Property SetResultadoValidacion As System.Windows.Controls.ValidationResult
      Set(value As System.Windows.Controls.ValidationResult)
         _ResultadoValidacion = New System.Windows.Controls.ValidationResult(value.IsValid, value.ErrorContent)
      End Set
   End Property

   ''' <summary>
   ''' Asignación de las propiedades del callback <see cref="ValidationResult"/>
   ''' </summary>
   ''' <param name="paramIsValid"></param>
   ''' <param name="paramErrorContent"></param>
   Public Sub SetResultadoValidacionDos(paramIsValid As Boolean, paramErrorContent As String)
      ' Has the same effect as SetResultadoValidacion, but takes the two parts directly, so
      ' callers need not build a ValidationResult first.
      _ResultadoValidacion = New System.Windows.Controls.ValidationResult(paramIsValid, paramErrorContent)
   End Sub

#End Region


#Region "    Datos"

   <JsonIgnore>
   Private campoValorEntradaString As String
   ''' <summary>
   ''' Backed by the field it shares with TextoParaImprimir. Print, the preview, SaveDialog and
   ''' CanExecute all read the text from here.
   ''' </summary>
   Public Property ValorEntradaString As String
      Get
         Return campoValorEntradaString
      End Get
      Set(value As String)
         campoValorEntradaString = value
      End Set
   End Property

   ''' <summary>
   ''' Alias of ValorEntradaString: both read and write campoValorEntradaString, so setting one
   ''' changes the other. JsonIgnore keeps the text from being serialized twice.
   ''' </summary>
   <JsonIgnore>
   Public Property TextoParaImprimir As String
      Get
         Return campoValorEntradaString
      End Get
      Set(value As String)
         campoValorEntradaString = value
      End Set
   End Property

   <JsonIgnore>
   Private campoValorSalidaString As String
   ''' <summary>
   ''' Only Execute fills this, by copying the input once CanExecute passes. Until then it holds the
   ''' empty string set by the constructor.
   ''' </summary>
   <JsonIgnore>
   Public ReadOnly Property ValorSalidaString As String
      Get
         Return campoValorSalidaString
      End Get
   End Property

   ''' <summary>
   ''' ConvertFromUtf32(34) yields a one-character string, and CChar takes its first character.
   ''' </summary>
   Public Shared Function COMILLAS_DOBLES() As Char
      Return CChar(Char.ConvertFromUtf32(34))
   End Function

   <JsonIgnore>
   Private campoOrientacionDeLaPagina As PageOrientation
   Public Property OrientacionDeLaPagina As PageOrientation
      Get
         Return campoOrientacionDeLaPagina
      End Get
      Set(value As PageOrientation)
         ' Comparing an enum with Nothing compares it with 0, which is PageOrientation.Unknown, so
         ' Unknown is stored as Portrait. Every other value, including the reverse orientations,
         ' is kept as given.
         If value = Nothing Then
            value = PageOrientation.Portrait
         End If
         campoOrientacionDeLaPagina = value
      End Set
   End Property

   ''' <summary>
   ''' The constructor assigns this, so a font name is always set until a caller replaces it. If
   ''' that family cannot be built, auxCrearFortFamiliImpresion falls back to Verdana.
   ''' </summary>
   <JsonIgnore>
   Private Const FUENTE_POR_DEFECTO As String = "DejaVu Sans Mono"

   <JsonIgnore>
   Private campoFuenteParaImpresion As String
   ''' <summary>
   ''' Only a name is stored here. It becomes a FontFamily each time ConvertTxtToFlowDocument runs,
   ''' so a bad name is reported at output time, not when it is assigned.
   ''' </summary>
   Public Property FuenteParaImpresion As String
      Get
         Return campoFuenteParaImpresion
      End Get
      Set(value As String)
         campoFuenteParaImpresion = value
      End Set
   End Property

#End Region


#Region "    Constructor-Inicializar"

   ''' <summary>
   ''' Crea una fuente con el nombre proporcionado
   ''' </summary>
   ''' <param name="paramNombreDeLaFuente">Nombre de la fuente a crear</param>
   ''' <returns>Retorna el objeto de la fuente</returns>
   ''' <remarks>
   ''' Si no existe la fuente, lo indica con un MessageBox
   ''' retorna una Verdana por defecto
   ''' </remarks>
   Private Shared Function auxCrearFortFamiliImpresion(paramNombreDeLaFuente As String) As FontFamily
      ' Verdana is the result for a null, empty or whitespace name, which skips the Try entirely.
      ' It is also the result when building the requested family throws.
      Dim miFuente As FontFamily = New FontFamily("Verdana")

      If String.IsNullOrWhiteSpace(paramNombreDeLaFuente) = False Then
         Try
            miFuente = New FontFamily(paramNombreDeLaFuente)

         Catch ex As Exception
            Dim textoMensajeError As String

            Using writer As StringWriter = New StringWriter
               writer.WriteLine("Error al crear la fuente [{0}]", paramNombreDeLaFuente)
               writer.WriteLine("Se usará la fuente por defecto [Verdana]")
               writer.Flush()
               textoMensajeError = writer.ToString
            End Using

            ' The box is modal, so document building waits until the user acknowledges it, then
            ' continues with Verdana.
            MessageBox.Show(textoMensajeError, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)
         End Try
      End If

      Return miFuente
   End Function

   ''' <summary>
   ''' Constructor que inicializa campos y propiedades internas
   ''' </summary>
   Protected Sub New()
      'Primera validación
      Dim cadenaError As String = "Proceso [Validate] no ejecutado"

      'Almaceno el nombre del proceso
      Dim nombreProceso As MethodBase = System.Reflection.MethodBase.GetCurrentMethod

      If Not nombreProceso Is Nothing Then
         ' Inside a constructor, GetCurrentMethod returns the constructor itself, so
         ' DeclaringType.Name is this class's name and the message names this class.
         cadenaError = $"Identificación [{System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name}]. Proceso [Validate] no ejecutado"
      End If

      ' Every new instance starts invalid, so ResultadoValidacion reports a failure until
      ' CanExecute or a setter records a passing result.
      SetResultadoValidacion = New System.Windows.Controls.ValidationResult(False, cadenaError)

      campoValorEntradaString = String.Empty
      campoValorSalidaString = String.Empty

      ' These defaults make CreateNew return a usable object: empty text, Portrait and the default
      ' font.
      campoOrientacionDeLaPagina = PageOrientation.Portrait
      campoFuenteParaImpresion = FUENTE_POR_DEFECTO

   End Sub

   ''' <summary>
   ''' Crea un objeto 'vacío'
   ''' </summary>
   ''' <returns></returns>
   Public Shared Function CreateNew() As Wpf_ImpresionFlowDocumentCQS2027
      ' From outside, the protected constructor is reached only through this factory, Create, or
      ' the public constructors.
      Return New Wpf_ImpresionFlowDocumentCQS2027()
   End Function

   ''' <summary>
   ''' Crea un objecto inicializando propiedades y campos
   ''' </summary>
   ''' <param name="paramValorEntrada"></param>
   ''' <returns></returns>
   Public Shared Function Create(paramValorEntrada As String) As Wpf_ImpresionFlowDocumentCQS2027
      ' The object initializer runs after the parameterless constructor, so the input field is set
      ' on top of the defaults while orientation and font keep theirs.
      Return New Wpf_ImpresionFlowDocumentCQS2027 With {
         .campoValorEntradaString = paramValorEntrada
      }
   End Function

   ''' <summary>
   ''' Constructor que inicializa campos y propiedades internas
   ''' </summary>
   Public Sub New(paramValorEntrada As String)
      'Llamo al constructor inicial
      Me.New

      'Valor de entrada
      ValorEntradaString = paramValorEntrada
   End Sub

   ''' <summary>
   ''' System.Text.Json binds these parameters by name to the ValorEntradaString,
   ''' OrientacionDeLaPagina and FuenteParaImpresion properties, so the names must keep matching.
   ''' Properties marked JsonIgnore are not read back.
   ''' </summary>
   <JsonConstructor()>
   Public Sub New(ValorEntradaString As String, OrientacionDeLaPagina As PageOrientation, FuenteParaImpresion As String)
      'Llamo al constructor inicial
      Me.New()

      ' Assigning through the properties after Me.New() overwrites the defaults. Orientation
      ' passes through its setter, so Unknown in the JSON becomes Portrait.
      Me.ValorEntradaString = ValorEntradaString
      Me.OrientacionDeLaPagina = OrientacionDeLaPagina
      Me.FuenteParaImpresion = FuenteParaImpresion
   End Sub

#End Region


#Region "    Control de salir (matar ventana)"

   ''' <summary>
   ''' Builds a 16-unit vector icon from two filled path geometries, one in #202020 and one in
   ''' #006CBF, with no pen.
   ''' </summary>
   Private Shared Function CrearIconoExit() As DrawingImage
      Dim iconoDrawingGroup As New System.Windows.Media.DrawingGroup

      iconoDrawingGroup.Children.Add(
         New System.Windows.Media.GeometryDrawing(
            CType(New System.Windows.Media.BrushConverter().ConvertFrom("#202020"), Brush),
            Nothing,
            System.Windows.Media.Geometry.Parse("M13.3369 10.7445C12.3407 12.6779 10.3247 14 8 14C4.68629 14 2 11.3137 2 8C2 4.68629 4.68629 2 8 2C9.77706 2 11.3737 2.77255 12.4723 4.00012C12.2892 4.00241 12.1081 4.03919 11.9385 4.10864C11.7675 4.17862 11.6116 4.28044 11.4788 4.40859C10.5788 3.53666 9.35206 3 8 3C5.23858 3 3 5.23858 3 8C3 10.7614 5.23858 13 8 13C9.6664 13 11.1424 12.1848 12.051 10.9314C12.1959 10.9773 12.3473 11.0006 12.5 11C12.6971 11.0025 12.8927 10.9644 13.0745 10.8882C13.167 10.8495 13.2549 10.8013 13.3369 10.7445Z")
            )
         )

      iconoDrawingGroup.Children.Add(
         New System.Windows.Media.GeometryDrawing(
            CType(New System.Windows.Media.BrushConverter().ConvertFrom("#006CBF"), Brush),
            Nothing,
            System.Windows.Media.Geometry.Parse("M14.85 7.84998L12.85 9.84998C12.8049 9.89742 12.7506 9.93519 12.6904 9.96101C12.6303 9.98682 12.5655 10.0001 12.5 10.0001C12.4345 10.0001 12.3697 9.98682 12.3096 9.96101C12.2494 9.9352 12.1951 9.89742 12.15 9.84998C12.1026 9.80486 12.0648 9.75057 12.039 9.6904C12.0132 9.63024 11.9998 9.56545 11.9998 9.49998C11.9998 9.43451 12.0132 9.36972 12.039 9.30955C12.0648 9.24939 12.1026 9.1951 12.15 9.14998L13.29 7.99998L8.5 7.99998C8.36739 7.99998 8.24021 7.9473 8.14645 7.85353C8.05268 7.75976 8 7.63259 8 7.49998C8 7.36737 8.05268 7.24019 8.14645 7.14643C8.24021 7.05266 8.36739 6.99998 8.5 6.99998L13.29 6.99998L12.15 5.84998C12.0587 5.75683 12.0079 5.63143 12.0085 5.50101C12.0092 5.3706 12.0613 5.24571 12.1535 5.1535C12.2457 5.06128 12.3706 5.00918 12.501 5.00852C12.6315 5.00786 12.7569 5.0587 12.85 5.14998L14.85 7.14998C14.8974 7.1951 14.9352 7.24939 14.961 7.30955C14.9868 7.36972 15.0001 7.43451 15.0001 7.49998C15.0001 7.56545 14.9868 7.63024 14.961 7.6904C14.9352 7.75057 14.8974 7.80486 14.85 7.84998Z")
            )
         )

      Dim iconoDrawingImage = New System.Windows.Media.DrawingImage(iconoDrawingGroup)

      ' Freezing makes the image read-only and usable across threads. A new image is built for
      ' every button.
      If iconoDrawingImage.CanFreeze Then
         iconoDrawingImage.Freeze()
      End If

      Return iconoDrawingImage
   End Function

   ''' <summary>
   ''' Crear botón con <see cref="ApplicationCommands.Close"/>
   ''' </summary>
   ''' <returns></returns>
   Private Shared Function CrearBotonCerrar() As Button
      ' The button carries ApplicationCommands.Close instead of a Click handler, so pressing it
      ' routes the command up to the preview window, whose CommandBinding calls EjecutarCloseCmd.
      ' Where no ancestor handles the command, WPF keeps the button disabled.
      Dim botonCerrar As New Button With {
         .Name = "ButtonExit",
         .Width = 100,
         .Height = 30,
         .Margin = New Thickness(10),
         .HorizontalAlignment = HorizontalAlignment.Right,
         .Command = ApplicationCommands.Close
         }
      botonCerrar.Content = New Image With {
         .Source = CrearIconoExit,
         .Width = 16,
         .Height = 16
         }

      ' The tooltip is a stack of TextBlocks rather than one string, so each help line shows on
      ' its own row.
      Dim ayudaBoton As New StackPanel
      With ayudaBoton
         .Children.Add(New TextBlock() With {.Text = "--"})
         .Children.Add(New TextBlock() With {.Text = "Cerrar esta ventana de ayuda"})
         .Children.Add(New TextBlock() With {.Text = "Atajos de teclado:"})
         .Children.Add(New TextBlock() With {.Text = " - [Alt+F4]."})
         .Children.Add(New TextBlock() With {.Text = " - [Ctrl+Shift+Q]."})
      End With

      botonCerrar.ToolTip = ayudaBoton
      Return botonCerrar
   End Function

   ''' <summary>
   ''' Evento que gestiona el comando [Close]  
   ''' <see cref="ApplicationCommands.Close"/>
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Private Sub EjecutarCloseCmd(sender As Object, e As ExecutedRoutedEventArgs)
      ' Bound to ApplicationCommands.Close in PrintVistaPrevia, so the button, Escape,
      ' Ctrl+Shift+Q and Alt+F4 all arrive here.
      CerrarVentana()
   End Sub

   ''' <summary>
   ''' Evento que gestiona el comando [Help]
   ''' <see cref="ApplicationCommands.Help"/>
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   Private Sub EjecutarHelpCmd(sender As Object, e As ExecutedRoutedEventArgs)
      ' Bound to ApplicationCommands.Help on the preview window. That command's default gesture is
      ' F1, so F1 inside the preview opens this box.
      AyudaAcercaDe()
   End Sub

   ''' <summary>
   ''' Mensaje de ayuda que proviene del comando [Help]
   ''' </summary>
   Private Sub AyudaAcercaDe()
      ' The text is built line by line with a StringWriter, so the message box shows one fact per
      ' line.
      Dim textoDeLaAyuda As String

      Using writer As StringWriter = New StringWriter
         writer.WriteLine("Visor de texto (formateado) generado por código")
         writer.WriteLine("Usa un [FlowDocument] y un [FlowDocumentScrollViewer]")
         writer.WriteLine("para mostrar el texto")
         writer.WriteLine("Versión 1.0 - 2026/11/17")
         writer.WriteLine("Pablo Ruiz Ortega")
         writer.Flush()
         textoDeLaAyuda = writer.ToString
      End Using

      MessageBox.Show(textoDeLaAyuda, "Acerca de", MessageBoxButton.OK, MessageBoxImage.Information)
   End Sub

   ''' <summary>
   ''' Holds whichever preview window is current. It starts as Nothing, PrintVistaPrevia sets it
   ''' to the real one, and CerrarVentana, the preview's Finally block and Dispose set
   ''' it back to Nothing.
   ''' </summary>
   Private localVentanaVistaPrevia As Window = Nothing
   ''' <summary>
   ''' Closing the window ends the ShowDialog call in PrintVistaPrevia. That method then runs its
   ''' Finally block and closes the XPS package the viewer was reading.
   ''' </summary>
   Private Sub CerrarVentana()
      'Close y desvinculo el objeto de la ventana
      localVentanaVistaPrevia.Close()
      'Desvinculo
      localVentanaVistaPrevia = Nothing
   End Sub

#End Region


#Region "    Imprimir texto formateado"


   ''' <summary>
   ''' Impresión del documento
   ''' </summary>
   Public Sub Print()
      ' The dialog receives a PrintTicket carrying the chosen orientation, so it opens already set
      ' to it; the user may still change it before confirming.
      Dim printDialog As PrintDialog
      Dim printDocumentVisualizer As FlowDocumentScrollViewer
      Dim printTicket As PrintTicket

      Try
         'Crear el cuadro de diálogo de impresión
         printDialog = New PrintDialog
         ' This viewer is never shown; it only holds the FlowDocument so its paginator can be
         ' taken below.
         printDocumentVisualizer = New FlowDocumentScrollViewer
         printTicket = New PrintTicket

         'Orientación de la página
         printTicket.PageOrientation = OrientacionDeLaPagina

         'Mostrar el cuadro de diálogo de impresión
         printDialog.PrintTicket = printTicket


         ' ShowDialog returns a nullable Boolean, so Cancel or closing the dialog (False or
         ' Nothing) prints nothing and builds no document.
         If printDialog.ShowDialog() = True Then
            'Documento con el texto a imprimir
            printDocumentVisualizer.Document = ConvertTxtToFlowDocument(ValorEntradaString, OrientacionDeLaPagina, FuenteParaImpresion)

            'Torno a imprimir
            Dim idPaginator As IDocumentPaginatorSource = printDocumentVisualizer.Document
            ' The FlowDocument paginates by its own PageWidth and PageHeight, set for A4 in
            ' ConvertTxtToFlowDocument, so printed pages follow that size.
            Dim paginator As DocumentPaginator = idPaginator.DocumentPaginator
            Dim tituloDelDocumento As String = "Impresión del documento"

            'Imprimir todo el documento
            printDialog.PrintDocument(paginator, tituloDelDocumento)
         End If
      Catch ex As Exception
         ' Throw without an argument rethrows with the original stack, so errors from the dialog
         ' or the spooler reach the caller unchanged. The Finally block only drops references.
         Throw
      Finally
         printDialog = Nothing
         printDocumentVisualizer = Nothing
         printTicket = Nothing
      End Try
   End Sub

   ''' <summary>
   ''' Previews the instance's own text, orientation and font; unlike Execute, it does not check for
   ''' blank input first.
   ''' </summary>
   Public Sub PrintVistaPrevia()

      PrintVistaPrevia(ValorEntradaString, OrientacionDeLaPagina, FuenteParaImpresion)

   End Sub

   ''' <summary>
   ''' Genera un documento de texto formateado y abre la ventana de impresión
   ''' </summary>
   ''' <param name="paramTextoFormateado">Texto con formatos propios  
   ''' <see cref="ConvertTxtToFlowDocument(String, PageOrientation, String)"/>
   ''' </param>
   ''' <param name="paramOrientacionDeLaPagina">Orientación del papel</param>
   ''' <param name="paramFuenteParaImpresion">Tipo de fuente a imprimir</param>
   Public Sub PrintVistaPrevia(paramTextoFormateado As String, paramOrientacionDeLaPagina As PageOrientation, paramFuenteParaImpresion As String)

      'Objetos para generar el documento formateado
      Dim documentoFormateado As FlowDocument = Nothing
      ' Three documents exist along the way: the original, this clone, and a second clone made
      ' inside ConvertFlowDocumentToXPS, which is the one actually rendered.
      Dim documentoFormateadoImpresion As FlowDocument = Nothing
      ' The XPS package must stay open while the window is shown, because the viewer reads its
      ' pages. It is closed only in the Finally block, after ShowDialog returns.
      Dim documentoXps As XpsDocument = Nothing
      Dim writerXpsDocument As XpsDocumentWriter = Nothing
      Dim printTicket As PrintTicket = Nothing

      Dim printDocumentVisualizer As DocumentViewer = Nothing

      Try
         documentoFormateado = New FlowDocument

         documentoFormateado = ConvertTxtToFlowDocument(paramTextoFormateado, paramOrientacionDeLaPagina, paramFuenteParaImpresion)

         'Clonar/Copiar el documento para poder preparar el paginator
         documentoFormateadoImpresion = CloneFlowDocument(documentoFormateado)

         'Preparar el XPS haciendo una copia del documento para poder preparar el paginator
         documentoXps = ConvertFlowDocumentToXPS(documentoFormateadoImpresion, paramOrientacionDeLaPagina, paramFuenteParaImpresion)

         'Crear la vista del documento a imprimir
         writerXpsDocument = XpsDocument.CreateXpsDocumentWriter(documentoXps)

         ' A DocumentViewer displays fixed pages, which is what the XPS sequence provides, so the
         ' preview shows the real A4 pagination.
         printDocumentVisualizer = New DocumentViewer()

         printDocumentVisualizer.Name = "VisorDocumento"
         printDocumentVisualizer.Margin = New Thickness(30)

         'Conectar con la ventana FixedDocumentSequence del XPS
         printDocumentVisualizer.Document = documentoXps.GetFixedDocumentSequence()

         'Crear una pequeña ventana de preparación de la impresión
         'Y su botónde cerrar la ventana
         localVentanaVistaPrevia = New Window
         localVentanaVistaPrevia.Title = "Ventana Vista Previa de impresión"
         localVentanaVistaPrevia.Width = 800
         localVentanaVistaPrevia.Height = 600
         localVentanaVistaPrevia.WindowStartupLocation = WindowStartupLocation.CenterScreen
         ' CanResizeWithGrip adds a resize grip in the lower-right corner. The viewer sits in the
         ' star row, so it takes any extra space.
         localVentanaVistaPrevia.ResizeMode = ResizeMode.CanResizeWithGrip

         ' These bindings connect the routed Close and Help commands to this instance's handlers.
         ' The button and the key bindings below depend on them.
         localVentanaVistaPrevia.CommandBindings.Add(New CommandBinding(ApplicationCommands.Close, AddressOf EjecutarCloseCmd))
         localVentanaVistaPrevia.CommandBindings.Add(New CommandBinding(ApplicationCommands.Help, AddressOf EjecutarHelpCmd))

         'Linkar las pulsaciones del teclado
         localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Q, ModifierKeys.Control Or ModifierKeys.Shift)))
         ' Escape, Ctrl+Shift+Q and Alt+F4 all map to the same Close command, so each one goes
         ' through CerrarVentana.
         localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.Escape)))
         localVentanaVistaPrevia.InputBindings.Add(New KeyBinding(ApplicationCommands.Close, New KeyGesture(Key.F4, ModifierKeys.Alt)))

         ' Row 0 is star-sized, so the viewer takes all the space left by row 1. Row 1 sizes to
         ' the 30-pixel button plus its 10-pixel top and bottom margins, which is 50 pixels.
         Dim panelVentana As New Grid

         'Para filas
         panelVentana.RowDefinitions.Add(New RowDefinition With {
             .Height = New GridLength(1, GridUnitType.Star)
             })

         panelVentana.RowDefinitions.Add(New RowDefinition With {
             .Height = GridLength.Auto
             })

         'Botón de cerrar
         Dim botonCerrar = CrearBotonCerrar()

         'Posicionamiento
         Grid.SetRow(printDocumentVisualizer, 0)
         Grid.SetRow(botonCerrar, 1)

         'Creación
         panelVentana.Children.Add(printDocumentVisualizer)
         panelVentana.Children.Add(botonCerrar)

         ' The following ShowDialog blocks until the window closes. Only then does the Finally
         ' block close the XPS package, so the viewer can read its pages the whole time.
         localVentanaVistaPrevia.Content = panelVentana

         'Mostrar la ventana
         localVentanaVistaPrevia.ShowDialog()

      Catch ex As Exception
         Throw
      Finally
         If Not printTicket Is Nothing Then
            printTicket = Nothing
         End If

         If Not writerXpsDocument Is Nothing Then
            writerXpsDocument = Nothing
         End If

         ' Closing the XpsDocument is the only real release in this block; the other branches just
         ' drop references. The package stays registered in PackageStore until the next
         ' ConvertFlowDocumentToXPS call removes it.
         If Not documentoXps Is Nothing Then
            documentoXps.Close()
            documentoXps = Nothing
         End If

         If Not documentoFormateadoImpresion Is Nothing Then
            documentoFormateadoImpresion = Nothing
         End If

         If Not documentoFormateado Is Nothing Then
            documentoFormateado = Nothing
         End If

         If Not printDocumentVisualizer Is Nothing Then
            printDocumentVisualizer = Nothing
         End If

         ' After CerrarVentana this is already Nothing. This line also clears it when the window
         ' is closed another way, such as the title-bar close button, which does not raise the
         ' Close command.
         If Not localVentanaVistaPrevia Is Nothing Then
            localVentanaVistaPrevia = Nothing
         End If

      End Try

   End Sub


   ''' <summary>
   ''' Round-trips the document through a XAML string, giving a new FlowDocument with the same
   ''' blocks, text and page settings that shares no objects with the input. Only what XamlWriter
   ''' can serialize is carried over.
   ''' </summary>
   Private Shared Function CloneFlowDocument(paramFlowDocument As FlowDocument) As FlowDocument
      'Para hacer una copia del documento ya que al imprimir se ve modificado 
      'y no revierte los cambios cuando se cierra

      Dim documentoImpresion As FlowDocument = Nothing

      'Serializar el documento FlowDocument original
      Dim docSave As String = XamlWriter.Save(paramFlowDocument)

      'Deserializar para obtener la copia del FlowDocument
      documentoImpresion = CType(XamlReader.Parse(docSave), FlowDocument)
      Return documentoImpresion
   End Function


   ''' <summary>
   ''' Convierte el texto formateado a un [FlowDocument]
   ''' </summary>
   ''' <param name="paramTextoFormateado">Texto a formatear</param>
   ''' <param name="paramOrientacionDeLaPagina">Orientación del papel</param>
   ''' <param name="paramFuenteParaImpresion">Tipo de fuente a imprimir</param>
   ''' <returns></returns>
   Public Shared Function ConvertTxtToFlowDocument(paramTextoFormateado As String,
                                                   paramOrientacionDeLaPagina As PageOrientation,
                                                   paramFuenteParaImpresion As String) As FlowDocument

      ' The whole string goes into one Run in one Paragraph, so no markup in it is interpreted.
      ' Every character appears as given, in one font at size 12, Medium weight, black.
      Dim documento As FlowDocument = Nothing

      '--DOCUMENTO--
      'Crear un nuevo FlowDocument
      documento = New FlowDocument

      'Configuro el documento
      documento.FontFamily = auxCrearFortFamiliImpresion(paramFuenteParaImpresion)
      documento.FontSize = 12
      documento.FontWeight = FontWeights.Medium
      documento.Foreground = Brushes.Black
      ' The sizes are A4 in device-independent pixels: 210 mm / 25.4 × 96 ≈ 793.7 and 297 mm /
      ' 25.4 × 96 ≈ 1122.5. Landscape swaps them; Unknown and the reverse orientations fall to
      ' Case Else and get Portrait.
      Select Case paramOrientacionDeLaPagina
         Case PageOrientation.Portrait
            'Tamaño del papel con orientación portrait
            'A4 a 96dpi (210 x 297)
            documento.PageWidth = 793.7
            documento.PageHeight = 1122.5
         Case PageOrientation.Landscape
            'Tamaño del papel con orientación landscape
            'A4 a 96dpi (297 x 210)
            documento.PageWidth = 1122.5
            documento.PageHeight = 793.7
         Case Else
            'Tamaño del papel con orientación portrait
            'A4 a 96dpi (210 x 297)
            documento.PageWidth = 793.7
            documento.PageHeight = 1122.5
      End Select
      ' A padding of 50 pixels on every side leaves a text area of 693.7 × 1022.5 in Portrait and
      ' 1022.5 × 693.7 in Landscape.
      documento.PagePadding = New System.Windows.Thickness(50)

      'Opcionales
      documento.ColumnGap = 0
      ' An infinite ColumnWidth with no gap keeps each page as a single column as wide as the text
      ' area. Otherwise WPF may split wide pages into several columns.
      documento.ColumnWidth = Double.PositiveInfinity

      'Crear un párrafo para contener el texto formateado
      Dim bloque As New Paragraph

      'Añadir el texto al párrafo
      bloque.Inlines.Add(New Run(paramTextoFormateado))

      'Añadir el párrafo al documento
      documento.Blocks.Add(bloque)

      'Retornar el documento
      Return documento

   End Function


   ''' <summary>
   ''' Combines the two steps the preview uses. The returned XpsDocument is still open and
   ''' registered in PackageStore, so the caller must Close it when done.
   ''' </summary>
   Public Shared Function ConvertTxtToXPS(paramTextoFormateado As String,
                                          paramOrientacionDeLaPagina As PageOrientation,
                                          paramFuenteParaImpresion As String) As XpsDocument
      'Objetos a usar
      Dim documento As FlowDocument = Nothing

      'Generar el FlowDocument
      documento = ConvertTxtToFlowDocument(paramTextoFormateado, paramOrientacionDeLaPagina, paramFuenteParaImpresion)

      'Convertir el FlowDocument a XPS
      Dim xps As XpsDocument = ConvertFlowDocumentToXPS(documento, paramOrientacionDeLaPagina, paramFuenteParaImpresion)

      'Retornar el documento generado
      Return xps

   End Function


   ''' <summary>
   ''' Renders a clone of the given document into a new XPS package held in a MemoryStream and
   ''' returns it open. Callers read it through GetFixedDocumentSequence and must Close it. The
   ''' input document is never paginated itself, so its layout stays untouched.
   ''' </summary>
   Public Shared Function ConvertFlowDocumentToXPS(paramFlowDocument As FlowDocument,
                                                   paramOrientacionDeLaPagina As PageOrientation,
                                                   paramFuenteParaImpresion As String) As XpsDocument
      Dim documentoImpresion As FlowDocument = Nothing
      Dim stream As MemoryStream = Nothing
      Dim paquete As Package = Nothing
      Dim uriPaquete As Uri = Nothing
      Dim documentoXpsGenerado As XpsDocument = Nothing
      Dim xpsWriter As XpsDocumentWriter = Nothing
      Dim printTicket As PrintTicket = Nothing

      'Hacer una copia del documento para evitar problemas
      'al generar el XPS
      documentoImpresion = CloneFlowDocument(paramFlowDocument)

      'Creación de un stream en memoria para el XpsPackage
      stream = New MemoryStream()

      'Crear el XpsPackage desde el Stream
      paquete = Package.Open(stream, FileMode.Create, FileAccess.ReadWrite)

      'Crear de URI para el Xps.
      'Debe ser un URI absoluto y no debe estar registrado previamente
      uriPaquete = New Uri("pack://temporal.xps")
      'Crear el objeto para la vista preliminar para configurar opciones
      printTicket = New PrintTicket()

      'Asignar a la propiedad Ppaginator la orientación del documento
      printTicket.PageOrientation = paramOrientacionDeLaPagina

      'Registrar el XPSPackage en el PackageStore
      PackageStore.RemovePackage(uriPaquete)
      ' AddPackage fails if the URI is already registered, so any earlier package under the same
      ' fixed URI is removed first. This lets the method run repeatedly, but only the latest
      ' package is reachable under that URI.
      PackageStore.AddPackage(uriPaquete, paquete)

      'Crear el objeto paquete XpsDocument desde el PackageStore
      documentoXpsGenerado = New XpsDocument(paquete, CompressionOption.NotCompressed, uriPaquete.AbsoluteUri)

      'Crear un XpsDocumentWriter para un Xps y Paginator para el documento
      'Para 'escribir' visualmente (rendering) el XpsDocument
      xpsWriter = XpsDocument.CreateXpsDocumentWriter(documentoXpsGenerado)

      'Hacer que el XpsDocumentWriter sea copiado a un paginator
      xpsWriter.Write(CType(documentoImpresion, IDocumentPaginatorSource).DocumentPaginator)

      'Retornar el documento
      Return documentoXpsGenerado
   End Function
#End Region


#Region "Grabar texto formateado"

   ''' <summary>
   ''' Generar el documento de texto formateado y luego la ventana de grabación del documento
   ''' </summary>
   Public Sub SaveDialog()

      'Creación del documento
      Dim documentoFormateado As FlowDocument = Nothing

      ' The document is built from the instance's current text, orientation and font, so the saved
      ' file has the same layout as Print and the preview.
      Try

         documentoFormateado = New FlowDocument

         'Creo el documento de texto Formateado 
         documentoFormateado = ConvertTxtToFlowDocument(ValorEntradaString,
                                                        OrientacionDeLaPagina,
                                                        FuenteParaImpresion
                                                        )

         'Abro el cuadro de diálogo de grabación de ficheros
         SaveDialog(documentoFormateado,
                    OrientacionDeLaPagina,
                    FuenteParaImpresion
                    )
      Catch ex As Exception
         Throw
      Finally
         'Libero los objetos
         documentoFormateado = Nothing
      End Try

   End Sub


   ''' <summary>
   ''' The filter string holds three description/pattern pairs separated by '|', so FilterIndex is 1
   ''' for text, 2 for RTF and 3 for XPS. The chosen filter decides the format, not the extension
   ''' the user types.
   ''' </summary>
   Private Shared Sub SaveDialog(paramFlowDocument As FlowDocument,
                                 paramOrientacionDeLaPagina As PageOrientation,
                                 paramFuenteParaImpresion As String)


      'Creo el objeto de diálogo para guardar ficheros
      Dim FileDialog As New Microsoft.Win32.SaveFileDialog With {.Filter = "Txt Files | *.txt | Rich Text Format (*.rtf) | *.rtf | Xps Format (*.Xps) | *.Xps "}

      'Mostrar el cuadro de diálogo
      If FileDialog.ShowDialog() = True Then
         Select Case FileDialog.FilterIndex
            Case 1, 2
               'Txt - Rtf

               Try
                  ' FileMode.Create truncates an existing file, so saving over a file replaces all
                  ' of its contents.
                  Using fileStream As New FileStream(FileDialog.FileName, FileMode.Create)
                     ' The range spans the whole document. DataFormats.Text saves only the
                     ' characters, while DataFormats.Rtf also keeps font, size and weight.
                     Dim range As New TextRange(paramFlowDocument.ContentStart, paramFlowDocument.ContentEnd)
                     If FileDialog.FilterIndex = 1 Then
                        range.Save(fileStream, DataFormats.Text)
                     Else
                        range.Save(fileStream, DataFormats.Rtf)
                     End If
                  End Using

               Catch ex As Exception
                  Throw
               End Try

            ' XPS saving uses two packages: an in-memory one rendered from a clone, whose fixed
            ' pages are then copied into a new package at the chosen file.
            Case 3
               'Xps 

               Dim documentoFormateado As FlowDocument = Nothing
               Dim documentoXps As XpsDocument = Nothing
               Dim writerXpsDocument As XpsDocumentWriter = Nothing

               Try
                  'Preparar el XPS
                  documentoXps = ConvertFlowDocumentToXPS(paramFlowDocument, paramOrientacionDeLaPagina, paramFuenteParaImpresion)

                  'Escritorio del XPS
                  Using xps As XpsDocument = New XpsDocument(FileDialog.FileName, FileAccess.Write)
                     'Objeto que 'escribe' el XPS
                     Dim escritorXps As XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(xps)
                     'Objeto Paginator del documento
                     Dim paginator As DocumentPaginator = documentoXps.GetFixedDocumentSequence().DocumentPaginator
                     'Escribir el XPS
                     escritorXps.Write(paginator)
                  End Using

               Catch ex As Exception
                  Throw
               Finally
                  If Not writerXpsDocument Is Nothing Then
                     writerXpsDocument = Nothing
                  End If

                  ' The in-memory package is closed whether the copy worked or failed. The file
                  ' package has already been closed by its Using block by the time this runs.
                  If Not documentoXps Is Nothing Then
                     documentoXps.Close()
                     documentoXps = Nothing
                  End If

                  If Not documentoFormateado Is Nothing Then
                     documentoFormateado = Nothing
                  End If
               End Try

            ' Reached only when FilterIndex is outside 1 to 3; nothing is saved, and a message box
            ' explains why.
            Case Else

               'Muestro un mensaje de error
               Dim mensajeErrorString As String
               Using writer As StringWriter = New StringWriter
                  writer.WriteLine("Visor de texto (formateado) generado por código")
                  writer.WriteLine("Usa un [FlowDocument] y un [FlowDocumentScrollViewer]")
                  writer.WriteLine("Proceso de grabación del documento")
                  writer.WriteLine("El valor del filtro ha tomado un valor fuera del rango (1-3)")
                  writer.Flush()
                  mensajeErrorString = writer.ToString
               End Using

               MessageBox.Show(mensajeErrorString, "Acerca de", MessageBoxButton.OK, MessageBoxImage.Information)
         End Select

      End If
   End Sub


#End Region

#Region "    Liberar recursos"

   <JsonIgnore>
   Public ReadOnly Property IsDisposed As Boolean
      Get
         Return campoDisposedValue
      End Get
   End Property

   Private campoDisposedValue As Boolean
   ''' <summary>
   ''' Only the True path does any work, since the class holds no unmanaged resources. It closes a
   ''' still-referenced preview window and clears the stored text, font and validation result.
   ''' </summary>
   Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
      If campoDisposedValue = False Then
         If paramQuienMeLLama = True Then
            'Libera los recursos administrados

            'Datos de entrada y salida
            campoDisposedValue = True
            ' Clears the backing field directly, since ResultadoValidacion has no public setter.
            If Not ResultadoValidacion Is Nothing Then
               _ResultadoValidacion = Nothing
            End If

            If Not localVentanaVistaPrevia Is Nothing Then
               localVentanaVistaPrevia.Close()
               localVentanaVistaPrevia = Nothing
            End If

            campoValorEntradaString = Nothing
            campoValorSalidaString = Nothing

            ' Nothing for an enum is 0, so the orientation field ends at PageOrientation.Unknown.
            campoOrientacionDeLaPagina = Nothing

            campoDisposedValue = True
            campoFuenteParaImpresion = Nothing

            campoCanExecuteAnterior = Nothing
         End If
      End If
   End Sub

   ''' <summary>
   ''' Calls the protected overload with True, then tells the garbage collector not to finalize this
   ''' object.
   ''' </summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      ' No cambie este código. Ponga el código de limpieza en el método 'Eliminar (bool de disposiciónno administrada)'.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub

#End Region

#Region "    Bindings, Botones"


#Region "    Command [OK] o [Execute]"

   ''' <summary>
   ''' CanExecute raises this only when its result differs from the previous result.
   ''' </summary>
   Public Event CanExecuteChanged As EventHandler
   ''' <summary>
   ''' Starts at True, so the first CanExecute call with blank input counts as a change and raises
   ''' the event.
   ''' </summary>
   Dim campoCanExecuteAnterior As Boolean = True
   Public Function CanExecute() As Boolean
      'Resultado del comando
      Dim resultadoCommand As Boolean = False

      ' Null, empty and whitespace-only text all count as missing: "   " gives False, while " a "
      ' passes.
      If String.IsNullOrWhiteSpace(ValorEntradaString) Then
         resultadoCommand = False
         SetResultadoValidacion = New System.Windows.Controls.ValidationResult(False, AuxGenerarMensajeDeError())
      Else
         resultadoCommand = True
         ' A passing check replaces the constructor's initial "not executed" failure with a valid
         ' result.
         SetResultadoValidacion = New System.Windows.Controls.ValidationResult(True, "El valor de entrada OK")
      End If

      ' Object.Equals boxes both Booleans and compares their values. For example, if the previous
      ' value is True and the input is blank, the result is False, so the event fires and False is
      ' stored; a second blank call gives False again and raises nothing.
      If Not Object.Equals(campoCanExecuteAnterior, resultadoCommand) Then
         campoCanExecuteAnterior = resultadoCommand
         RaiseEvent CanExecuteChanged(Me, New EventArgs())
      End If

      Return resultadoCommand
   End Function


   Public Sub Execute()
      ' CanExecute runs again here, so the validation result and the change event reflect the text
      ' at the moment of execution.
      If CanExecute() Then
         ' The output value is copied before the preview opens, so it is already set even if
         ' building the preview throws.
         campoValorSalidaString = campoValorEntradaString

         PrintVistaPrevia(ValorEntradaString, OrientacionDeLaPagina, FuenteParaImpresion)

      Else
         Dim mensajeError As String = AuxGenerarMensajeDeError()

         MessageBox.Show(mensajeError, "PROBLEMA", MessageBoxButton.OK, MessageBoxImage.Error)

         ' This path records a failing ValidationResult with the error text, as CanExecute's
         ' blank branch also does.
         SetResultadoValidacion = New System.Windows.Controls.ValidationResult(False, mensajeError)
      End If
   End Sub

   ''' <summary>
   ''' Shared and parameterless, so it always builds the same message. The reflection lines report
   ''' this helper's own module, class and method name, not the caller's.
   ''' </summary>
   Private Shared Function AuxGenerarMensajeDeError() As String
      Dim mensajeError As String

      Using sw As StringWriter = New StringWriter
         sw.WriteLine("PROBLEMA")

         Dim nombreProceso As MethodBase = System.Reflection.MethodBase.GetCurrentMethod

         If Not nombreProceso Is Nothing Then
            sw.WriteLine("Nombre del ensamblado [{0}]", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            sw.WriteLine("Nombre de la clase ...[{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
            sw.WriteLine("Nombre de la función .[{0}]", System.Reflection.MethodBase.GetCurrentMethod.Name)
         End If

         sw.WriteLine("Problema, Falta el texto del valor de entrada")
         sw.WriteLine("El proceso no puede ejecutarse")
         sw.Flush()
         mensajeError = sw.ToString
      End Using

      Return mensajeError
   End Function

#End Region


#End Region

End Class

End Namespace
