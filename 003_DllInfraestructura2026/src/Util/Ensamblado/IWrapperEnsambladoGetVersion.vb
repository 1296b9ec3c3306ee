' Disposable contract exposing a Version plus three string forms, one meant for file paths.
Namespace Util.Ensamblado
Public Interface IWrapperEnsambladoGetVersion
	Inherits IDisposable

	Function ToStringVersionCuatroCifras() As String
	Function ToStringVersionDosCifras() As String
	Function ToStringVersionParaRutaFicherosCuatroCifras() As String

	ReadOnly Property Version As Version

End Interface
End Namespace
