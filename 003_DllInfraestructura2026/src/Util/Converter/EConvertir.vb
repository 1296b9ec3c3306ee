Namespace Util.Converter
''' <summary>
''' Cuales son los elementos que en el WinFrom se deben convertir en HTML
''' </summary>
<Flags>
Public Enum EConvertir
  ''' <summary>
  ''' Flags values combine with Or, for example SoloAmpersand Or SoloAngulitos gives 3.
  ''' </summary>
  None = 0
  SoloAmpersand = 1
  SoloAngulitos = 2
  SoloComilasDobles = 4
  SoloComilasSencillas = 8
  SoloCaracteres = 16
  SoloVocalesAcentuadas = 32
  Todo = 64
  Ninguno = None
  Ampersand = SoloAmpersand
  MenorQueMayorQue = SoloAngulitos
  ComillasDobles = SoloComilasDobles
  ComillasSencillas = SoloComilasSencillas
End Enum
End Namespace
