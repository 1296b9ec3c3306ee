Imports System.Windows

Namespace Util.Interfaces
''' <summary>
''' Clase mínima. Grid y dos botones
''' </summary>
Public Interface IMisUC_TresBotornesAceptarCancelarTerminar

  ''' <summary>
  ''' Each event pairs with one of the Z action methods below: Aceptar, Cancelar and Terminar.
  ''' </summary>
  Event ZBotonAceptarPulsadoEvent As RoutedEventHandler
  Event ZBotonCancelarPulsadoEvent As RoutedEventHandler
  Event ZBotonTerminarPulsadoEvent As RoutedEventHandler


  ''' <summary>
  ''' El evento no tiene accion
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZAccionBotonAceptar()


  ''' <summary>
  ''' El evento no  tiene accion
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZAccionBotonCancelar()

  ''' <summary>
  ''' El evento es de click
  ''' Es recomendable dar opción a salir con escape y Aceptar con Enter
  ''' </summary>
  ''' <remarks></remarks>
  Sub ZAccionBotonTerminar()


End Interface
End Namespace
