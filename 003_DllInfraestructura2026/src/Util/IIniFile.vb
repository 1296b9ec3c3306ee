Imports System.IO
Namespace Util
    Namespace Ini
        ''' <summary>
        ''' INI settings contract: the file is set by ValorEntradaNombreFicheroFI or by a name
        ''' without extension, each typed getter takes a fallback value, and WriteValue has one
        ''' overload per type.
        ''' </summary>
        Public Interface IIniFile
            Inherits IDisposable

            Property ValorEntradaNombreFicheroFI As FileInfo
            Property ValorEntradaSoloNombreFicheroWithoutExtensionString As String
            Function GetDouble(sectionName As String, keyName As String, defaultValue As Double) As Double
            Function GetInt16(sectionName As String, keyName As String, defaultValue As Int16) As Int16
            Function GetInt32(sectionName As String, keyName As String, defaultValue As Int32) As Int32
            Function GetBoolean(sectionName As String, keyName As String, defaultValue As Boolean) As Boolean
            Function GetString(sectionName As String, keyName As String, defaultValue As String) As String
            ''' <summary>
            ''' Section and key names come back as arrays for enumeration.
            ''' </summary>
            Function GetSectionNames() As String()
            Function GetKeyNames(sectionName As String) As String()
            ''' <summary>
            ''' A Dictionary cannot hold a key twice, while the list form of the same section can.
            ''' </summary>
            Function GetSectionValuesToDictionary(sectionName As String) As Dictionary(Of String, String)
            Function GetSectionValuesToList(ByVal sectionName As String) As List(Of KeyValuePair(Of String, String))
            Sub WriteValue(sectionName As String, keyName As String, value As String)
            Sub WriteValue(sectionName As String, keyName As String, value As Double)
            Sub WriteValue(sectionName As String, keyName As String, value As Int16)
            Sub WriteValue(sectionName As String, keyName As String, value As Int32)
            Sub WriteValue(sectionName As String, keyName As String, value As Single)
            Sub WriteValue(sectionName As String, keyName As String, value As Boolean)
            ''' <summary>
            ''' DeleteKey removes one key of a section; DeleteSection removes the whole section.
            ''' </summary>
            Sub DeleteKey(sectionName As String, claveABorrar As String)
            Sub DeleteSection(sectionName As String)
            Sub Flush()

        End Interface
    End Namespace
End Namespace
