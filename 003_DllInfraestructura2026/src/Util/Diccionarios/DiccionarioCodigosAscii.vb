Namespace Util.Diccionarios

End Namespace
