' Selects which entity set to use: none, HTML or XML.
Namespace Util.Converter
' https://es.wikipedia.org/wiki/Anexo:Entidades_HTML
Public Enum EEntidades
  None = 0
  Html = 1
  Xml = 2
End Enum
End Namespace
