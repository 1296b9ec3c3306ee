Imports System.IO
Imports System.Reflection

Namespace Util.NomFic
''' <summary>
''' Tiene que devolverme un nombre de fichero
''' </summary>
<Obsolete("Usar [INombreFicheroGeneradorCqs2026]")>
Public Interface INombreFicheroGeneradorCqs2021

  ''' <summary>
  ''' Tengo  que devolverme un nombre de fichero
  ''' </summary>
  WriteOnly Property EntradaSoloNuevoNombreFichero() As String
  ''' <summary>
  ''' Opcional [.ini]
  ''' </summary>
  WriteOnly Property EntradaOpcionalNuevaExtensionConPunto() As String
  ''' <summary>
  ''' Opcional [False] [Reset]
  ''' </summary>
  Property EntradaOpcionalIncluirLaVersionEnLaRuta() As Boolean
  ''' <summary>
  ''' el assembly que está ejecutando todo
  '''Assembly.GetExecutingAssembly
  ''' </summary>
  WriteOnly Property EntradaEnsambaladoEspecificoString() As String

  ''' <summary>
  ''' el assembly que está ejecutando todo. pero en FileInfo 
  '''Assembly.GetExecutingAssembly
  ''' </summary>
  WriteOnly Property EntradaEnsambaladoEspecificoFI As FileInfo

  ''' <summary>
  ''' Resultado de la conversión
  ''' </summary>
  ReadOnly Property SalidaNuevoNombreFicheroGeneradoFI() As FileInfo

  ''' <summary>
  ''' el assembly que está ejecutando todo. pero en FileInfo 
  '''Assembly.GetExecutingAssembly
  ''' </summary>
  ReadOnly Property InfoAssemblyName() As AssemblyName
  'Assembly.GetExecutingAssembly.Location
  ReadOnly Property InfoAssemblyNameFileVersionInfo As FileVersionInfo
  'Assembly.GetExecutingAssembly.Location
  ReadOnly Property InfoAssemblyNameNombreDelEnsambladoFI() As FileInfo

  ''' <summary>
  ''' Reset clears the inputs and the result, so the object can be reused for another name.
  ''' </summary>
  Sub Reset()

  Property ResultadoValidacion() As ValidationResult2026
  ''' <summary>
  ''' Validate returns a ValidationResult2026 and also has ResultadoValidacion and IsValid beside
  ''' it.
  ''' </summary>
  Function Validate() As ValidationResult2026
  ReadOnly Property IsValid() As Boolean

  ''' <summary>
  ''' CanExecute and Execute are declared here directly and not inherited from ICommandSencilla.
  ''' </summary>
  Function CanExecute() As Boolean
  Sub Execute()

  'implements idisposable
  ReadOnly Property IsDisposed() As Boolean
  ''' <summary>
  ''' Dispose is declared without inheriting IDisposable, so the interface type alone cannot be used
  ''' in a Using block.
  ''' </summary>
  Sub Dispose()

End Interface
End Namespace
