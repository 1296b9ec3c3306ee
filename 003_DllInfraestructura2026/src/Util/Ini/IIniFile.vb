Imports System.IO

Namespace Util.Ini
''' <summary>
''' Tengo un interface que me convierte un fichero xml de configuración . ini en un diccionario de configraciones.IniFile
''' Este interface extqrae [Section]  [Nombre de la clave] = [Valor]
''' [Section Uno]
''' UnoA=NNummero del 1 al 9
''' UnoB=PPPppppppp  <=== Atención
''' 2024/03/04 Señalo el problema que tengo al guardar datos en el fichero .ini
''' No me da problemas 
''' </summary>
Public Interface IIniFile
  Inherits IDisposable

  Property ValorEntradaNombreFicheroFI() As FileInfo
  Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String

  ''' <summary>
  ''' As the GetInt32 documentation says, defaultValue is returned when the key is not found, and
  ''' the options window relies on this on a first run.
  ''' </summary>
  Function GetDouble(sectionName As String, keyName As String, defaultValue As Double) As Double
  Function GetInt16(sectionName As String, keyName As String, defaultValue As Short) As Int16

  ''' <summary>
  ''' Devuelve un numero entero de 32 bit
  ''' </summary>
  ''' <param name="sectionName">Nombre de la sección que quiero buscar</param>
  ''' <param name="keyName">Nombre de la clave que quiero buscar</param>
  ''' <param name="defaultValue">Si no lo encuentro que valor tomo como válido</param>
  ''' <returns></returns>
  ''' <remarks>
  ''' Puedo cambiar de entero a Int64, o a Int128
  ''' https://learn.microsoft.com/en-us/dotnet/csharp/language-reference/builtin-types/integral-numeric-types
  ''' </remarks>
  Function GetInt32(sectionName As String, keyName As String, defaultValue As Integer) As Integer
  ''' <summary>
  ''' The options window reads Topmost with a False default, so a missing key leaves the window in
  ''' normal z-order.
  ''' </summary>
  Function GetBoolean(sectionName As String, keyName As String, defaultValue As Boolean) As Boolean
  Function GetString(sectionName As String, keyName As String, defaultValue As String) As String
  Function GetSectionNames() As String()
  Function GetKeyNames(sectionName As String) As String()
  Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String)
  Function GetSectionValuesToList(sectionName As String) As List(Of KeyValuePair(Of String, String))

  Sub WriteValue(sectionName As String, keyName As String, value As String)
  Sub WriteValue(sectionName As String, keyName As String, value As Double)
  Sub WriteValue(sectionName As String, keyName As String, value As Short)
  Sub WriteValue(sectionName As String, keyName As String, value As Integer)
  Sub WriteValue(sectionName As String, keyName As String, value As Single) ' Ver: https://en.wikipedia.org/wiki/Single-precision_floating-point_format
  Sub WriteValue(sectionName As String, keyName As String, value As Boolean)

  Sub DeleteKey(sectionName As String, claveABorrar As String)
  Sub DeleteSection(sectionName As String)

  ''' <summary>
  ''' The options window calls Flush after its writes and before the Using block ends.
  ''' </summary>
  Sub Flush()

End Interface
End Namespace
