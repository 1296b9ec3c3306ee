Imports System.CodeDom
Imports System.Reflection
Imports System.Windows.Media
Imports Wpf_Dll_Infraestructura2026.Util.Ficheros.Generales
Imports Wpf_Dll_Libreria_2026.LayerModelo

Namespace Util.Ficheros.Busquedas
''' <summary>
''' Clase que sa usa para validar nombres de ficheros de los que se pasa una cadena de entrada
''' </summary>
Public Class NombreFicheroStringValidationRule
	Implements IDisposable


#Region "Campos"

	Private _ResultadoValidacion As ResultadoValidacionPersonalizada

#End Region

#Region "Propiedades"

	Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
		Get
			Return Me._ResultadoValidacion
		End Get
	End Property

	''' <summary>
	''' Only valid before Dispose, which sets the result to Nothing.
	''' </summary>
	Public ReadOnly Property IsValid As Boolean
		Get
			Return Me.ResultadoValidacion.IsValid
		End Get
	End Property

	Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO


	Private _NombreFicheroQueSeAnalizaFI As IO.FileInfo

	''' <summary>
	''' Set only when the last Validate accepted the file. It is Nothing before any call, after a
	''' rejection and after an exception.
	''' </summary>
	Public ReadOnly Property NombreFicheroQueSeAnalizaFI As IO.FileInfo
		Get
			Return Me._NombreFicheroQueSeAnalizaFI
		End Get
	End Property

	Public Property NombreCompletoFicheroQueSeAnalizaString As String

#End Region

#Region "Metodos generador"

	Public Sub New()
		Me._ResultadoValidacion = New ResultadoValidacionPersonalizada()
	End Sub

	Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramNombreCompletoFicheroQueSeAnalizaString As String)
		Me.New()
		Me.OpcionesDeBusqueda = paramOpcionesBusqueda
		Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreCompletoFicheroQueSeAnalizaString
	End Sub

	''' <summary>
	''' The name is String.Empty, so calling Validate() without arguments returns an
	''' ArgumentException result.
	''' </summary>
	Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
		Me.New(paramOpcionesBusqueda, String.Empty)
	End Sub

#End Region


#Region "Metodos"

	''' <summary>
	''' Compone el mensaje que se introduce en la propiedad Error.Content, de esta forma
	''' está estandarizada la forma de presentar los errores de validación
	''' </summary>
	''' <param name="paramIsValid"></param>
	''' <param name="paramNombreCompletoDelFicheroString"></param>
	''' <param name="paramTipoProblema"></param>
	''' <param name="paramDescripcionDelProblema"></param>
	''' <returns>String</returns>
	Private Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
											paramNombreCompletoDelFicheroString As String,
											paramTipoProblema As TipoProblemaValidacionE,
											paramDescripcionDelProblema As String) As String
		'
		Dim strCadena As String = String.Empty
		'
		Using textWriter = New IO.StringWriter()
			'
			'
			textWriter.Write(" ** Fichero IsValid {0,-5} |", System.Convert.ToString(paramIsValid))
			'
			If paramTipoProblema <> TipoProblemaValidacionE.None Then
				'
				textWriter.Write(" {0} |", paramTipoProblema.ToString)
				'
			Else
				'
				If String.IsNullOrWhiteSpace(paramNombreCompletoDelFicheroString) = False Then
					' The file name is printed only when the problem type is None. Every other
					' call passes a type, so the method name it passes is not shown. Example:
					' True, "C:\x.txt", None, Nothing gives " ** Fichero IsValid True  | C:\x.txt
					' | ". {0,-5} pads "True" to five characters so it lines up with "False".
					textWriter.Write(" {0} |", paramNombreCompletoDelFicheroString)
				End If

			End If
			'
			If String.IsNullOrWhiteSpace(paramDescripcionDelProblema) = False Then
				textWriter.Write(" {0} ", paramDescripcionDelProblema)
			End If
			'
			textWriter.Write(" ")
			'
			textWriter.Flush()
			'
			strCadena = textWriter.ToString
			'
		End Using
		'
		Return strCadena
		'
	End Function


	''' <summary>
	''' Comprueba si el nombre del fichero de entrada es correcto, accesible, su longitud es mayor de 0
	''' </summary>
	''' <param name="paramNombreFicheroFileInfo"></param>
	''' <returns>Retorna un objeto de la clase ResultadoValidacionPersonalizada que nos indica
	''' si se ha validado o no y la excepción o mensaje de error de la misma
	''' </returns>
	Public Function Validate(paramNombreFicheroFileInfo As IO.FileInfo) As ResultadoValidacionPersonalizada
		'
		Return Me.Validate(paramNombreFicheroFileInfo.FullName)
		'
	End Function

	''' <summary>
	''' Comprueba si el nombre del fichero de entrada es correcto, accesible, su longitud es mayor de 0
	''' </summary>
	''' <param name="paramNombreFicheroString"></param>
	''' <returns>Retorna un objeto de la clase ResultadoValidacionPersonalizada que nos indica
	''' si se ha validado o no y la excepción o mensaje de error de la misma
	''' </returns>
	Public Function Validate(paramNombreFicheroString As String) As ResultadoValidacionPersonalizada
		'
		Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreFicheroString
		'
		Return Me.Validate()
		'
	End Function

	''' <summary>
	''' Comprueba si el nombre del fichero de es correcto, accesible, su longitud es mayor de 0,
	''' si hay errores, genera un objeto de la clase ResultadoValidacionPersonalizada que nos indica
	''' si se ha validado o no y la excepción o mensaje de error de la misma
	''' </summary>
	''' <returns></returns>
	Public Function Validate() As ResultadoValidacionPersonalizada
		'
		Me._ResultadoValidacion = ResultadoValidacionPersonalizada.CreateNew()
		'
		Dim resultadoCodigo As Boolean = True
		' This holds the last condition met. A rejected file keeps the condition that stopped it.
		' An accepted file ends as None even if observations were recorded.
		Dim tipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.None
		Dim mensaje As String
		'
		Dim lstProblemas As List(Of String) = New List(Of String)
		'
		Me._NombreFicheroQueSeAnalizaFI = Nothing
		'
		'Comprobamos que existe la cadena de entrada: Nombre de fichero
		'
		If String.IsNullOrWhiteSpace(Me.NombreCompletoFicheroQueSeAnalizaString) = True Then
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.ArgumentException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
			'
			Me._ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoCodigo,
												tipoProblema,
												mensaje)
			'
			Return Me._ResultadoValidacion
			'
		End If
		'
		Dim DirectorioAnalizado As String = IO.Path.GetDirectoryName(Me.NombreCompletoFicheroQueSeAnalizaString)
		'
		If DirectorioAnalizado IsNot Nothing AndAlso DirectorioAnalizado.Length > 3 Then
			'
			Try
				'
				Dim directoryInfo As New IO.DirectoryInfo(DirectorioAnalizado)
				'
				If directoryInfo.Exists = False Then
					' Reached only when the directory part is longer than three characters. For
					' "C:\a.txt" the directory is "C:\", length 3, so drive roots skip this test.
					resultadoCodigo = False
					tipoProblema = TipoProblemaValidacionE.DirectoryNotFoundException
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"ERROR - La ruta de acceso especificada no es válida [{DirectorioAnalizado}]")
					'
					Me._ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoCodigo,
												tipoProblema,
												mensaje)
					'
					Return Me._ResultadoValidacion
					'
				End If
				' Obtiene un objeto DirectoryInfo que actúa como contenedor de información para el método Exists()
				'
			Catch ex As Exception
				'
				resultadoCodigo = False
				tipoProblema = TipoProblemaValidacionE.Exception
				mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(False,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"ERROR - La ruta de acceso especificada no es válida [{DirectorioAnalizado}] - [{ex.Message}]")
				'
				Me._ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoCodigo,
												tipoProblema,
												mensaje)
				'
				Return Me._ResultadoValidacion
				'
			End Try
			'
		End If

		' Options are checked after the name and the directory, so those problems are still
		' reported without options. This check must stay before the Try, which reads the options
		' with no null test.
		If (_OpcionesDeBusqueda Is Nothing) Then
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.ArgumentNullException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
			'
			Me._ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoCodigo,
												tipoProblema,
												mensaje)
			'
			Return Me._ResultadoValidacion
			'
		End If
		'
		Dim strm As IO.FileStream = Nothing
		Dim filaux As IO.FileInfo
		'
		Try
			'
			filaux = New IO.FileInfo(Me.NombreCompletoFicheroQueSeAnalizaString)
			'
			'Verificamos el acceso al fichero
			' Grab a file stream to make sure we can access the file
			' This checks that if it is in use, we know it here
			'
			If filaux.Exists = True Then
				strm = IO.File.Open(filaux.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
				' File.Open with FileMode.Open asks for read access with no sharing, so a file
				' held by another process throws IOException here. It is only tried when the file
				' exists, so missing files are handled by the check below. The stream is closed at
				' once because it only probes access.
				strm.Close()
				strm = Nothing
			End If
			'
			'Comprobamos si existe
			If filaux.Exists = False Then
				' Exit Try runs in both branches, because reading Length of a missing file would
				' throw.
				tipoProblema = TipoProblemaValidacionE.FileNotFoundException
				If Me.OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco = False Then
					resultadoCodigo = False
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - El fichero no existe en el disco [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
				Else
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(True,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"Observación - Se permiten usar ficheros que no existen en el disco [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
				End If
				Exit Try
			End If

			' Each check below either rejects the file and leaves with Exit Try, or adds an
			' observation and goes on when the search options allow it. The Finally joins every
			' collected message in both cases.
			If filaux.Length = 0 Then
				tipoProblema = TipoProblemaValidacionE.FileEmpty
				If Me.OpcionesDeBusqueda.PermitirFicherosVacios = False Then
					resultadoCodigo = False
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR -  El fichero esta vacío (Empty) [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
					Exit Try
				Else
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(True,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"Observación -  El fichero esta vacío (Empty) pero se permite su uso [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
				End If
			End If

			'
			'Comprobamos si es ReadOnly
			If (filaux.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
				tipoProblema = TipoProblemaValidacionE.FileReadOnly
				If Me.OpcionesDeBusqueda.PermitirFicherosReadOnly = False Then
					resultadoCodigo = False
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - El fichero es ReadOnly [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
					Exit Try
				Else
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(True,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"Observación - El fichero es ReadOnly pero se permite su uso [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
				End If
			End If

			'Comprobamos si es de sistema
			If (filaux.Attributes And IO.FileAttributes.System) = IO.FileAttributes.System Then
				' System files are rejected whatever the search options say.
				resultadoCodigo = False
				tipoProblema = TipoProblemaValidacionE.FileSystem
				mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - El fichero es de sistema (System) [{filaux.FullName}] ")
				lstProblemas.Add(mensaje)
				Exit Try
			End If

			'Comprobamos si está oculto
			If (filaux.Attributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
				tipoProblema = TipoProblemaValidacionE.FileHidden
				If Me.OpcionesDeBusqueda.PermitirFicherosOcultos = False Then
					resultadoCodigo = False
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - El fichero es oculto (Hidden) [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
					Exit Try
				Else
					mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(True,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"Observación - El fichero es oculto (Hidden) pero se permite su uso [{filaux.FullName}] ")
					lstProblemas.Add(mensaje)
				End If
				'
			End If

			'Si los pasos anteriores están bien, aquí llegamos vivo
			If resultadoCodigo = True Then
				' Only reached when every check passed or was allowed. The summary line is
				' appended after any observations.
				Me._NombreFicheroQueSeAnalizaFI = filaux
				'
				resultadoCodigo = True
				tipoProblema = TipoProblemaValidacionE.None
				mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							Nothing)
				lstProblemas.Add(mensaje)

			End If

		Catch excepcion As ArgumentNullException
			'
			resultadoCodigo = False
			' ArgumentNullException must be caught before ArgumentException, and
			' PathTooLongException before IOException, because each derives from the later one.
			tipoProblema = TipoProblemaValidacionE.ArgumentNullException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"ERROR - La cadena de entrada tiene un valor [Nothing] -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As ArgumentException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.ArgumentException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							MethodBase.GetCurrentMethod().Name,
							tipoProblema,
							$"ERROR -  La cadena de entrada tiene un valor [Empty] o [WhiteSpace] -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As UnauthorizedAccessException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.UnauthorizedAccessException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR -  Acceso a FileName denegado -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As Security.SecurityException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.SecurityException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR -  El llamador no dispone del permiso requerido  -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As IO.PathTooLongException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.PathTooLongException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR -  Ruta demasiado larga  -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As IO.IOException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.IOException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR -  Error no determinado de entrada / salida   -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As NotSupportedException
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.NotSupportedException
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - FileName con cráteres extraños  -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Catch excepcion As Exception
			'
			resultadoCodigo = False
			tipoProblema = TipoProblemaValidacionE.Exception
			mensaje = NombreFicheroStringValidationRule.ComponerMensajeParaErrorContent(resultadoCodigo,
							Me.NombreCompletoFicheroQueSeAnalizaString,
							tipoProblema,
							$"ERROR - Error no previsto  -  {excepcion.Message} ")
			lstProblemas.Add(mensaje)
			'
		Finally
			'
			mensaje = String.Empty
			'
			Dim indice = 0
			'
			Using textWriter = New IO.StringWriter()
				'
				For Each linea In lstProblemas
					'
					If indice > 0 Then
						' Messages are joined one per line with no leading separator. The Finally
						' also runs after Exit Try, so every path through the Try builds its
						' result here.
						textWriter.WriteLine()
					End If
					'
					textWriter.Write(linea)
					indice += 1
					'
				Next
				'
				textWriter.Flush()
				'
				mensaje = textWriter.ToString
				'
			End Using
			'
			If mensaje.EndsWith(System.Environment.NewLine) = True Then
				' Environment.NewLine is two characters on Windows, so this drops exactly one
				' trailing line break.
				mensaje = mensaje.Remove(mensaje.Length - 2)
			End If
			'
			Me._ResultadoValidacion = New ResultadoValidacionPersonalizada(resultadoCodigo,
												tipoProblema,
												mensaje)
			'
			If strm IsNot Nothing Then
				' Make sure our stream gets closed.
				strm.Close()
			End If
			'
		End Try
		'
		Return Me._ResultadoValidacion
		'
	End Function

#End Region

#Region "Dispose"

	Private campoDisposedValue As Boolean
	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
		' Revisar para detectar llamadas redundantes
		If Not campoDisposedValue Then
			' Set first so that repeated Dispose calls do nothing.
			campoDisposedValue = True
			If paramQuienMeLLama Then
				' Liberar propiedades
				If Me.ResultadoValidacion IsNot Nothing Then
					Me._ResultadoValidacion = Nothing
				End If

				If Me.OpcionesDeBusqueda IsNot Nothing Then
					' The options object is disposed with this rule, so one passed in must not
					' still be in use elsewhere.
					Me.OpcionesDeBusqueda.Dispose()
					Me.OpcionesDeBusqueda = Nothing
				End If

				If NombreFicheroQueSeAnalizaFI IsNot Nothing Then
					Me._NombreFicheroQueSeAnalizaFI = Nothing
				End If

			End If
			Me.NombreCompletoFicheroQueSeAnalizaString = Nothing
		End If
	End Sub

	' Visual Basic agregó este código para implementar correctamente el modelo descartable.
	Public Sub Dispose() Implements IDisposable.Dispose
		' No cambie este código. Coloque el código de limpieza en el método "Dispose(paramQuienMeLLama As Boolean)".
		Dispose(paramQuienMeLLama:=True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class
End Namespace
