Namespace Util.Ensamblado

''' <summary>
''' Disposable. FabricaRutas picks the path by GeneradorRutaTipoDeRutaE, whose default value None is
''' 0.
''' </summary>
Public Interface IGeneradorRutaFichero2024
  Inherits IDisposable

  ''' <summary>
  ''' Carpeta de instalación de la aplicación
  ''' </summary>
  '''  <value>C:\Program Files (x86)\VelveNo\Efcore Base 2023\Version 1.0</value>
  ReadOnly Property GetRutaEnCarpetaAplicacion() As String

  ''' <summary>
  ''' Carpeta de instalación de la aplicación
  ''' </summary>
  '''  <value>C:\Program Files (x86)\VelveNo\Efcore Base 2023\Version 1.0\DatosPrograma</value>
  ReadOnly Property GetRutaEnCarpetaAplicacionDatosPrograma() As String

  ''' <summary>
  ''' Carpeta de datos del programa para la versión
  ''' </summary>
  ReadOnly Property GetRutaEnCarpetaAplicacionDatosProgramaVersion() As String

  ''' <summary>
  ''' Carpeta temporal para los ficheros listaCsv
  ''' </summary>
  ReadOnly Property GetRutaEnCaretaTemporal() As String

  Function FabricaRutas(paramTipoDeRutaE As GeneradorRutaTipoDeRutaE) As String
  Function PonerSeparadorFinalRuta(paramRuta As String) As String

End Interface
End Namespace
