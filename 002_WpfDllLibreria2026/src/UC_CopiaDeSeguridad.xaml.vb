' Provides a backup-settings control with a checkbox that turns backups on or off and a text box
' that holds the directory where the copy is made. Both values are exposed as dependency
' properties and kept in step with the inner controls in both directions. A change made in the UI
' first updates the property, then raises ZValueChanged, and for the checkbox also ZChecked or
' ZUnChecked. The inner text box's clear and browse buttons are re-raised as this control's own
' bubbling events. A memento snapshot of both values can be written to and read from an XML INI
' file, using the module name as the file and the class name as the section.
Imports System.Globalization
Imports System.IO
Imports System.Media
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Dll_Infraestructura2026.Util.Ini

Partial Public Class UC_CopiaDeSeguridad
    Inherits UserControl


    ''' <summary>
    ''' Handlers go into the element's routed-event store under the shared RoutedEvent, not into a
    ''' delegate field. The RaiseEvent block is empty, so a VB RaiseEvent statement on this event
    ''' delivers nothing; the event only fires through OnZBotonBorrarPulsado.
    ''' </summary>
    Public Custom Event ZBotonBorrarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonBorrarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonBorrarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonBorrarPulsado()
        ' UIElement.RaiseEvent starts at this control and bubbles the event up the element tree,
        ' with this control as Source.
        [RaiseEvent](New RoutedEventArgs(ZBotonBorrarPulsadoEventArgs))
    End Sub

    ''' <summary>
    ''' Registered once per type when the class is first initialised. Registering the same name
    ''' twice for this owner type throws, so every routed event here needs its own name.
    ''' </summary>
    Private Shared ReadOnly ZBotonBorrarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonBorrarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))

    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Custom Event ZBotonExaminarDiscoPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZBotonExaminarDiscoPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnZBotonExaminarDiscoPulsado()
        ' Raised only after the inner text box reports its browse button. The parent, not this
        ' control, decides what browsing does.
        [RaiseEvent](New RoutedEventArgs(ZBotonExaminarDiscoPulsadoEventArgs))
    End Sub

    Private Shared ReadOnly ZBotonExaminarDiscoPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonExaminarDiscoPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))

    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnValueChanged()
        ' Fires after a UI change has already been stored in the matching dependency property, so
        ' handlers can read ZDirectorioDondeSeHaceLaCopia or ZCheckBoxHacerCopiasDeSeguridad and
        ' get the new value.
        [RaiseEvent](New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))

    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Shared ReadOnly ZDirectorioDondeSeHaceLaCopiaProperty As DependencyProperty = DependencyProperty.Register(name:="ZDirectorioSeleccionado", propertyType:=GetType(String), ownerType:=GetType(UC_CopiaDeSeguridad), typeMetadata:=New PropertyMetadata(defaultValue:=String.Empty, propertyChangedCallback:=AddressOf OnZDirectorioDondeSeHaceLaCopiaPropertyChanged))

    ''' <summary>
    ''' The backing property is registered under the name ZDirectorioSeleccionado, so anything that
    ''' looks it up by registered name must use that string, not this wrapper's name.
    ''' </summary>
    Public Property ZDirectorioDondeSeHaceLaCopia As String
        Get
            ' Convert.ToString maps a stored Nothing to an empty string, so readers get "" rather
            ' than Nothing.
            Return Convert.ToString(GetValue(ZDirectorioDondeSeHaceLaCopiaProperty))
        End Get
        Set
            SetValue(ZDirectorioDondeSeHaceLaCopiaProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Runs when code, a binding or the memento changes the path, and pushes the new value into the
    ''' inner text box. WPF calls it only when the stored value really differs, so writing back text
    ''' that just came from the text box does not loop.
    ''' </summary>
    Private Shared Sub OnZDirectorioDondeSeHaceLaCopiaPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim control As UC_CopiaDeSeguridad = TryCast(target, UC_CopiaDeSeguridad)
        control.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZText = e.NewValue.ToString()
    End Sub

    ''' <summary>
    ''' Handles the UI-to-property direction. The edited text is stored first, which re-enters the
    ''' callback above only if it differs, and only then is ZValueChanged raised.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioCopia_ZValueChanged(sender As Object, e As RoutedEventArgs) Handles TextBoxNombreDirectorioDondeSeHaceLaCopia.ZValueChanged
        ZDirectorioDondeSeHaceLaCopia = TextBoxNombreDirectorioDondeSeHaceLaCopia.ZText
        OnValueChanged()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Shared ReadOnly ZCheckBoxHacerCopiasDeSeguridadProperty As DependencyProperty = DependencyProperty.Register(name:="ZCheckBoxBusquedasRecursivas", propertyType:=GetType(Nullable(Of Boolean)), ownerType:=GetType(UC_CopiaDeSeguridad), typeMetadata:=New PropertyMetadata(defaultValue:=False, propertyChangedCallback:=AddressOf OnZcheckBoxCopiarNombreChanged))

    ''' <summary>
    ''' Declared nullable, but the getter passes the stored value through Convert.ToBoolean, which
    ''' turns Nothing into False. Setting Nothing and reading it back therefore gives False, so the
    ''' .Value call in Memento always finds a value. The backing property is registered as
    ''' ZCheckBoxBusquedasRecursivas.
    ''' </summary>
    Public Property ZCheckBoxHacerCopiasDeSeguridad As Nullable(Of Boolean)
        Get
            Return Convert.ToBoolean(GetValue(ZCheckBoxHacerCopiasDeSeguridadProperty))
        End Get
        Set
            SetValue(ZCheckBoxHacerCopiasDeSeguridadProperty, Value)
        End Set
    End Property

    ''' <summary>Visibility of the backup checkbox.</summary>
    Public Property ZCheckBoxHacerCopiasDeSeguridadVisibility As Visibility
        Get
            Return CheckBoxHacerCopiasDeSeguridad.Visibility
        End Get
        Set(value As Visibility)
            CheckBoxHacerCopiasDeSeguridad.Visibility = value
        End Set
    End Property

    Private Shared Sub OnZcheckBoxCopiarNombreChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim control As UC_CopiaDeSeguridad = TryCast(target, UC_CopiaDeSeguridad)
        ' Setting IsChecked raises the checkbox's Checked or Unchecked event whenever the state
        ' actually changes. Code and memento changes therefore also raise ZValueChanged and
        ' ZChecked or ZUnChecked. The handler then stores the same value again, so this callback
        ' is not re-entered.
        control.CheckBoxHacerCopiasDeSeguridad.IsChecked = e.NewValue
    End Sub

    ''' <summary>
    ''' Order is to store True, then raise ZValueChanged, then ZChecked. Marking the event handled
    ''' stops the inner checkbox's Checked event from bubbling further, so ancestors only see this
    ''' control's own events.
    ''' </summary>
    Private Sub CheckBoxCopiarNombre_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxHacerCopiasDeSeguridad.Checked
        ZCheckBoxHacerCopiasDeSeguridad = True
        OnValueChanged()
        OnChecked()
        e.Handled = True
    End Sub

    Private Sub CheckBoxCopiarNombre_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxHacerCopiasDeSeguridad.Unchecked
        ' Mirrors the checked case: store False, raise ZValueChanged, then ZUnChecked.
        ZCheckBoxHacerCopiasDeSeguridad = False
        OnValueChanged()
        OnUnChecked()
        e.Handled = True
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------------

    Public Custom Event ZChecked As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZCheckedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZCheckedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnChecked()
        ' Raised only from the checkbox's Checked handler, always after ZValueChanged.
        [RaiseEvent](New RoutedEventArgs(ZCheckedEventArgs))
    End Sub

    Private Shared ReadOnly ZCheckedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZChecked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))

    '------------------------------------------------------------------------------------------------------------------------------

    Public Custom Event ZUnChecked As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            MyBase.AddHandler(ZUnCheckedEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            MyBase.RemoveHandler(ZUnCheckedEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnUnChecked()
        ' Raised only from the checkbox's Unchecked handler, always after ZValueChanged.
        [RaiseEvent](New RoutedEventArgs(ZUnCheckedEventArgs))
    End Sub

    Private Shared ReadOnly ZUnCheckedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZUnChecked", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_CopiaDeSeguridad))

#Region "Memento"

    Public Property Memento As CopiaDeSeguridadMemento
        Get
            ' Builds a new snapshot on every read. ClaveMemento is the declaring type's name,
            ' "UC_CopiaDeSeguridad", and it becomes the INI section when the snapshot is saved.
            Return New CopiaDeSeguridadMemento() With {
                    .ClaveMemento = MethodBase.GetCurrentMethod().DeclaringType.Name,
                    .CheckBoxHacerCopiasDeSeguridad = ZCheckBoxHacerCopiasDeSeguridad.Value,
                    .DirectorioDondeSeHaceLaCopia = ZDirectorioDondeSeHaceLaCopia
                   }
        End Get
        Set(ByVal value As CopiaDeSeguridadMemento)
            ' A Nothing memento is ignored. Otherwise both properties are set, and through their
            ' callbacks the checkbox and text box update, which may raise ZValueChanged, ZChecked
            ' or ZUnChecked.
            If (value IsNot Nothing) Then
                ZCheckBoxHacerCopiasDeSeguridad = value.CheckBoxHacerCopiasDeSeguridad
                ZDirectorioDondeSeHaceLaCopia = value.DirectorioDondeSeHaceLaCopia
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works on the persisted copy, not the live state. Each get reads the INI file anew and each
    ''' set writes it, so either can throw the wrapped exceptions built below.
    ''' </summary>
    Public Property CaretakerMemento As CopiaDeSeguridadMemento
        Get
            Return AuxKaretakerRecuperarMemento()
        End Get
        Set(ByVal value As CopiaDeSeguridadMemento)
            AuxKaretakerGuardarMemento(value)
        End Set
    End Property

    Public Sub CaretakerGuardarMemento()
        ' Snapshots the current checkbox and directory and writes them to the INI file.
        CaretakerMemento = Me.Memento
    End Sub

    Public Sub CaretakerRestaurarMemento()
        ' Reads the INI file and applies the result to the controls. Before anything has been
        ' saved, the values come from what the INI reader returns for missing keys.
        Me.Memento = CaretakerMemento
    End Sub

    Private Shared Sub AuxKaretakerGuardarMemento(ByVal paramAjustesDeFormatoMemento As CopiaDeSeguridadMemento)
        If (paramAjustesDeFormatoMemento IsNot Nothing) Then
            Try
                ' The file name comes from the module that holds this code, so "Lib.dll" gives
                ' "Lib". Every control in that module shares one file and is kept apart by
                ' section.
                Dim file As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
                ' Writing uses the memento's ClaveMemento, while reading always uses the class
                ' name. The two match only for snapshots taken from the Memento getter.
                Dim section As String = paramAjustesDeFormatoMemento.ClaveMemento
                Using f_ini As IIniFile = New IniFileXml(file)
                    ' These key names must match the ones read in AuxKaretakerRecuperarMemento, or
                    ' restore will not find the saved values.
                    f_ini.WriteValue(section, "CheckBoxCopiarNombre", paramAjustesDeFormatoMemento.CheckBoxHacerCopiasDeSeguridad)
                    f_ini.WriteValue(section, "DirectorioDondeSeHaceLaCopia", paramAjustesDeFormatoMemento.DirectorioDondeSeHaceLaCopia)
                    ' Flushes inside the Using block so the values are written before the file
                    ' object is disposed.
                    f_ini.Flush()
                End Using
            Catch ex As Exception

                ' Builds a multi-line report with local time, module > class > method, a
                ' description of the save failure, and the exception type and message.
                ' GetCurrentMethod here refers to this method, not to its caller.
                Dim stackMessage = ""
                Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
                    stringWriter.WriteLine("----")
                    stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                    stringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    stringWriter.WriteLine("Problema en la GRABACION de los datos guardados en INI.")
                    stringWriter.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                    stringWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                    stringWriter.WriteLine("Error no previsto.")
                    stringWriter.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.[GetType]() Is Nothing Then
                            stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            stringWriter.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                        End If
                        stringWriter.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    stringWriter.WriteLine("/ Eof")
                    stringWriter.Flush()
                    stackMessage = stringWriter.ToString()
                End Using

                ' The original exception becomes the InnerException, so its stack trace is kept.
                ' Callers of CaretakerGuardarMemento or the CaretakerMemento setter receive this
                ' exception.
                Throw New Exception(stackMessage, ex)

            End Try
        End If
    End Sub

    Private Shared Function AuxKaretakerRecuperarMemento() As CopiaDeSeguridadMemento

        Try
            Dim file As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the class name, the same value the Memento getter puts in
            ' ClaveMemento, so a save followed by a restore uses the same section.
            Dim section As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Dim resultado As New CopiaDeSeguridadMemento
            Using f_ini As IIniFile = New IniFileXml(file)
                resultado.ClaveMemento = section
                resultado.CheckBoxHacerCopiasDeSeguridad = f_ini.GetBoolean(section, "CheckBoxCopiarNombre", False)
                resultado.DirectorioDondeSeHaceLaCopia = f_ini.GetString(section, "DirectorioDondeSeHaceLaCopia", String.Empty)
            End Using
            ' Always returns a fresh object whose ClaveMemento is set to the section it was read
            ' from.
            Return resultado
        Catch ex As Exception

            ' Builds the same report as the save path, marked as a reading (LECTURA) failure.
            Dim stackMessage = ""
            Using stringWriter As New StringWriter(CultureInfo.CurrentCulture)
                stringWriter.WriteLine("----")
                stringWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                stringWriter.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                stringWriter.WriteLine("Problema en la LECTURA de los datos guardados en INI.")
                stringWriter.WriteLine("El nombre de la clase: [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                stringWriter.WriteLine("es un combo personalizado que necesita guardar y recuperar el estos que tenia al cerrar la ventana que lo contiene")
                stringWriter.WriteLine("Error no previsto.")
                stringWriter.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    stringWriter.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.[GetType]() Is Nothing Then
                        stringWriter.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        stringWriter.WriteLine("GetType: [{0}]", ex.[GetType]().ToString())
                    End If
                    stringWriter.WriteLine("Message: [{0}]", ex.Message)
                End If

                stringWriter.WriteLine("/ Eof")
                stringWriter.Flush()
                stackMessage = stringWriter.ToString()
            End Using

            ' Rethrows instead of returning a default memento, so a file that cannot be read makes
            ' CaretakerRestaurarMemento fail.
            Throw New Exception(stackMessage, ex)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Unchecks backups first. If the box was checked, this raises ZValueChanged and ZUnChecked
    ''' before ZBotonBorrarPulsado, so a parent handling the clear already sees backups disabled.
    ''' The directory property is not touched here.
    ''' </summary>
    Private Sub TextBoxNombreDirectorioDondeSeHaceLaCopia_ZBotonBorrarPulsado(sender As Object, e As RoutedEventArgs) Handles TextBoxNombreDirectorioDondeSeHaceLaCopia.ZBotonBorrarPulsado
        CheckBoxHacerCopiasDeSeguridad.IsChecked = False
        OnZBotonBorrarPulsado()
        e.Handled = True
    End Sub

    Private Sub TextBoxNombreDirectorioDondeSeHaceLaCopia_ZBotonExaminarDiscoPulsado(sender As Object, e As RoutedEventArgs) Handles TextBoxNombreDirectorioDondeSeHaceLaCopia.ZBotonExaminarDiscoPulsado
        ' Re-raises the browse request as this control's own event. Marking the original handled
        ' keeps ancestors from also receiving the inner text box's event.
        OnZBotonExaminarDiscoPulsado()
        e.Handled = True
    End Sub

    Public Sub ZClear()
        ' Unchecking raises the same events as a user uncheck. The directory property follows the
        ' cleared text only if the text box raises its ZValueChanged.
        CheckBoxHacerCopiasDeSeguridad.IsChecked = False
        TextBoxNombreDirectorioDondeSeHaceLaCopia.ZClear()
    End Sub

    Public Sub ZAccionMenuFicheroNew()
        ' The File > New action resets the control through ZClear.
        Me.ZClear()
    End Sub

    Public Sub ZAccionMenuFicheroPrint()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

    Public Sub ZMenuEdicionUndo()
        ' Every edit-menu command acts only on the directory text box; the checkbox has no edit
        ' actions.
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionUndo()
    End Sub

    Public Sub ZMenuEdicionRedo()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionRedo()
    End Sub

    Public Sub ZMenuEdicionCut()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionCut()
    End Sub

    Public Sub ZMenuEdicionCopy()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionCopy()
    End Sub

    Public Sub ZMenuEdicionCopyAll()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionCopyAll()
    End Sub

    Public Sub ZMenuEdicionSelectAll()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionSelectAll()
    End Sub

    Public Sub ZMenuEdicionQuitarSeleccion()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionQuitarSeleccion()
    End Sub

    Public Sub ZMenuEdicionPaste()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionPaste()
    End Sub

    Public Sub ZMenuEdicionDelete()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionDelete()
    End Sub

    Public Sub ZMenuEdicionBuscarEnGoogle()
        Me.TextBoxNombreDirectorioDondeSeHaceLaCopia.ZMenuEdicionBuscarEnGoogle()
    End Sub

    Private Sub ZAccionBotonAceptar()
        SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

    Private Sub ZAccionBotonCancelar()
        SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

    Private Sub ZAccionBotonTerminar()
        SystemSounds.Asterisk.Play()
        Throw New NotImplementedException($"[{MethodBase.GetCurrentMethod().DeclaringType.Name}/{MethodBase.GetCurrentMethod().Name}]")
    End Sub

End Class
