Imports System.Windows

Namespace Util.Interfaces

    ''' <summary>
    ''' Parameterless CanExecute and Execute pair. Unlike the WPF ICommand it has no parameter and
    ''' no change event, and other contracts in this library inherit it.
    ''' </summary>
    Public Interface ICommandSencilla
        Function CanExecute() As Boolean
        Sub Execute()
    End Interface

    ''' <summary>
    ''' Edit-menu actions that a user control carries out; only Undo and Redo report a Boolean.
    ''' </summary>
    Public Interface IMisUCMenuEdicion
        Function ZMenuEdicionUndo() As Boolean
        Function ZMenuEdicionRedo() As Boolean
        Sub ZMenuEdicionCut()
        Sub ZMenuEdicionCopy()
        Sub ZMenuEdicionCopyAll()
        Sub ZMenuEdicionSelectAll()
        Sub ZMenuEdicionQuitarSeleccion()
        Sub ZMenuEdicionPaste()
        Sub ZMenuEdicionDelete()
        Sub ZMenuEdicionBuscarEnGoogle()
    End Interface

    Public Interface IMisUCMenuFichero
        Sub ZAccionMenuFicheroNew()
        Sub ZAccionMenuFicheroPrint()
        Sub ZAccionMenuFicheroClose()
    End Interface

    Public Interface IMisUC_MenuAyuda
        Sub ZAccionMenuAyudaHelp()
    End Interface

    ''' <summary>
    ''' Three button events, plus a Z-prefixed and a plain action method for each button.
    ''' </summary>
    Public Interface IMisUC_TresBotonesAceptarCancelarTerminar
        Event ZBotonAceptarPulsadoEvent As RoutedEventHandler
        Event ZBotonCancelarPulsadoEvent As RoutedEventHandler
        Event ZBotonTerminarPulsadoEvent As RoutedEventHandler
        Sub ZAccionBotonAceptar()
        Sub ZAccionBotonCancelar()
        Sub ZAccionBotonTerminar()
        Sub AccionAceptar()
        Sub AccionCancelar()
        Sub AccionTerminar()
    End Interface

End Namespace
