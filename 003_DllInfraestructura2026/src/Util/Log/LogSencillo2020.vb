Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.Log

    ''' <summary>
    ''' LOG sencillo en un fichero de texto.
    ''' Cada entrada se compone con <see cref="LineaLog2020"/> y todos los métodos WriteEntry* terminan
    ''' en el método sobreescribible <see cref="WriteEntry(LineaLog2020)"/>; Dispose pasa por
    ''' <see cref="Close"/>. Así una clase hija (LogAplicacion2020) puede almacenar las líneas y
    ''' decidir cuándo se hace la copia de seguridad.
    ''' </summary>
    Public Class LogSencillo2020
        Implements ILogSencillo2020

        ''' <summary>
        ''' Extensión usada cuando el cliente sólo da el nombre del fichero
        ''' </summary>
        Private Const EXTENSION_POR_DEFECTO_CON_PUNTO As String = ".LandavelLog"

        ''' <summary>
        ''' Escritor del fichero LOG. Es Nothing mientras el fichero no está abierto.
        ''' </summary>
        Protected Friend campoObjEscritor As StreamWriter

        Private ReadOnly campoNombreDeFicheroLogUsadoFI As FileInfo

        ''' <summary>
        ''' Fichero LOG en uso
        ''' </summary>
        Public ReadOnly Property NombreDeFicheroLogUsadoFI As FileInfo Implements ILogSencillo2020.NombreDeFicheroLogUsadoFI
            Get
                Return campoNombreDeFicheroLogUsadoFI
            End Get
        End Property

        ''' <summary>
        ''' Cliente que usa este LOG; si tiene valor es la localización de las entradas que no la traen
        ''' </summary>
        Public Property ZClienteQueEjecutaEsteLog As String Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog

#Region "Constructores"

        ''' <summary>
        ''' El LOG se escribe en el fichero indicado. Antes de la primera escritura se llama a
        ''' <see cref="HacerCopiaSeguridad"/> con el fichero que ya hubiera.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo)
            campoNombreDeFicheroLogUsadoFI = paramNombreFicheroFileInfo
            ' Virtual call: the subclass decides whether the existing file is backed up.
            HacerCopiaSeguridad()
        End Sub

        ''' <summary>
        ''' El LOG se escribe con la extensión por defecto en la carpeta de datos locales del usuario
        ''' (LocalApplicationData\landavel32).
        ''' </summary>
        Public Sub New(paramNombreFicheroSinExtension As String)
            Me.New(paramNombreFicheroSinExtension, EXTENSION_POR_DEFECTO_CON_PUNTO)
        End Sub

        ''' <summary>
        ''' El LOG se escribe en LocalApplicationData\landavel32. Como en GeneradorNombreCompletoFichero2024,
        ''' del nombre sólo se toma el nombre sin ruta ni extensión ("Modulo.dll" da "Modulo") y a la
        ''' extensión se le añade el punto si no lo trae ("AppLandavelLog" da ".AppLandavelLog").
        ''' </summary>
        Public Sub New(paramNombreFicheroSinExtension As String, paramExtensionConPunto As String)
            Me.New(ComponerNombreFicheroFI(paramNombreFicheroSinExtension, paramExtensionConPunto))
        End Sub

        Private Shared Function ComponerNombreFicheroFI(paramNombreFicheroSinExtension As String, paramExtensionConPunto As String) As FileInfo
            If String.IsNullOrWhiteSpace(paramNombreFicheroSinExtension) Then
                Throw New ArgumentNullException(NameOf(paramNombreFicheroSinExtension), "El nombre de fichero no puede ser Null, Empty o WhiteSpace")
            End If
            Dim extension As String = If(paramExtensionConPunto, String.Empty).Trim()
            If Not extension.StartsWith("."c) Then
                extension = "." & extension
            End If
            Dim nombre As String = Path.GetFileNameWithoutExtension(Path.GetFileName(paramNombreFicheroSinExtension))
            Dim localAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create)
            Return New FileInfo(Path.Combine(localAppData, "landavel32", nombre & extension))
        End Function

#End Region

#Region "Gestión del fichero"

        ''' <summary>
        ''' Copia de seguridad del fichero LOG: el fichero existente pasa a llamarse
        ''' {nombre}_Back{extensión} (sustituyendo una copia anterior), para que el LOG empiece limpio.
        ''' </summary>
        Protected Overridable Sub HacerCopiaSeguridad()
            NombreDeFicheroLogUsadoFI.Refresh()
            If NombreDeFicheroLogUsadoFI.Exists Then
                Dim nombreBack As String = Path.Combine(NombreDeFicheroLogUsadoFI.DirectoryName,
                                                        Path.GetFileNameWithoutExtension(NombreDeFicheroLogUsadoFI.Name) & "_Back" & NombreDeFicheroLogUsadoFI.Extension)
                File.Move(NombreDeFicheroLogUsadoFI.FullName, nombreBack, overwrite:=True)
                NombreDeFicheroLogUsadoFI.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Abre el fichero en modo añadir (creando la carpeta si falta); un fichero nuevo empieza con las cabeceras
        ''' </summary>
        Friend Overridable Sub Open()
            If campoObjEscritor IsNot Nothing Then
                campoObjEscritor.Flush()
                campoObjEscritor.Close()
            End If
            Directory.CreateDirectory(NombreDeFicheroLogUsadoFI.DirectoryName)
            NombreDeFicheroLogUsadoFI.Refresh()
            Dim existeFichero As Boolean = NombreDeFicheroLogUsadoFI.Exists
            campoObjEscritor = New StreamWriter(NombreDeFicheroLogUsadoFI.FullName, True)
            If Not existeFichero Then
                Using cabecera As New LineaLog2020
                    campoObjEscritor.WriteLine(cabecera.WriteCabeceras)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Vuelca al disco lo pendiente y libera el fichero
        ''' </summary>
        Public Overridable Sub Close() Implements ILogSencillo2020.Close
            If campoObjEscritor IsNot Nothing Then
                campoObjEscritor.Flush()
                campoObjEscritor.Close()
                campoObjEscritor.Dispose()
                campoObjEscritor = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Vuelca al disco lo escrito hasta ahora sin cerrar el fichero
        ''' </summary>
        Public Overridable Sub Flush() Implements ILogSencillo2020.Flush
            campoObjEscritor?.Flush()
        End Sub

#End Region

#Region "Escribir en el LOG"

        ''' <summary>
        ''' Punto final de todas las escrituras: graba la línea en el fichero, abriéndolo si hace falta.
        ''' La línea no se libera aquí, porque una clase hija puede guardarla para escribirla después.
        ''' </summary>
        Public Overridable Sub WriteEntry(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry
            If paramLineaLog Is Nothing Then Exit Sub
            If campoObjEscritor Is Nothing Then
                Open()
            End If
            campoObjEscritor.WriteLine(paramLineaLog.WriteLineaLog)
        End Sub

        Public Sub WriteEntry(paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
            WriteEntry(New LineaLog2020(paramTextoDelEvento) With {.LocalizacionDelEvento = ZClienteQueEjecutaEsteLog})
        End Sub

        Public Sub WriteEntry(paramFormato As String, ByVal ParamArray ParamArgs As Object()) Implements ILogSencillo2020.WriteEntry
            WriteEntry(String.Format(CultureInfo.CurrentCulture, paramFormato, ParamArgs))
        End Sub

        Public Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramFormato As String, ByVal ParamArray ParamArgs As Object()) Implements ILogSencillo2020.WriteEntry
            WriteEntry(paramEntryType, ZClienteQueEjecutaEsteLog, String.Format(CultureInfo.CurrentCulture, paramFormato, ParamArgs))
        End Sub

        Public Sub WriteEntry(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
            WriteEntry(New LineaLog2020(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento))
        End Sub

        ''' <summary>
        ''' La ruta de la clase llamadora (la pone el compilador si no se indica) es la localización del evento
        ''' </summary>
        Public Sub WriteEntryInfo(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo
            WriteEntry(MyEventLogEntryType.Information, paramRutaCompletaClaseLlamadora, paramTextoDelEvento)
        End Sub

        Public Sub WriteEntryError(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError
            WriteEntry(MyEventLogEntryType.Error, paramRutaCompletaClaseLlamadora, paramTextoDelEvento)
        End Sub

        Public Sub WriteEntryWarning(paramTextoDelEvento As String, <CallerFilePath> Optional paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning
            WriteEntry(MyEventLogEntryType.Warning, paramRutaCompletaClaseLlamadora, paramTextoDelEvento)
        End Sub

        Public Async Sub WriteEntryAsyncrono(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntryAsyncrono
            Await System.Threading.Tasks.Task.Run(Sub() WriteEntry(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento))
        End Sub

        Public Async Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntryAsyncrono
            Await System.Threading.Tasks.Task.Run(Sub() WriteEntry(paramLineaLog))
        End Sub

#End Region

#Region "IDisposable Support"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean Implements ILogSencillo2020.IsDisposed
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    ' Close is overridable, so a subclass writes its pending lines here.
                    Close()
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
