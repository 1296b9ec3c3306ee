Imports System.IO
Imports System.Reflection

Namespace Util.Ficheros.Busquedas
#Region "2026 - Clase NombreFicheroStringValidationRule - "
''' <summary>
''' Checks a file path against the rules in OpcionesDeBusqueda and keeps the outcome in
''' ResultadoValidacion. The outcome holds a valid flag, the type of the last problem found, and a
''' message text. An instance can be reused: each Validate call replaces the previous result and
''' file.
''' </summary>
Public Class NombreFicheroStringValidationRule
    Implements IDisposable

    ''' <summary>
    ''' Makes sure Dispose does its cleanup only once. IsDisposed exposes it.
    ''' </summary>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Holds the result of the latest Validate call only. Dispose sets it to Nothing, so read it,
    ''' or IsValid, before disposing.
    ''' </summary>
    Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada

    Public ReadOnly Property IsValid As Boolean
        Get
            Return ResultadoValidacion.IsValid
        End Get

    End Property

    ''' <summary>
    ''' Required by Validate. When it is Nothing, Validate returns an ArgumentNullException-type
    ''' result and checks nothing else. Dispose also disposes it, so this instance owns the options
    ''' it is given.
    ''' </summary>
    Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO

    ''' <summary>
    ''' Set only when every check passes. Validate sets it to Nothing at the start of each run, so a
    ''' failed run never keeps a file from an earlier run.
    ''' </summary>
    Public ReadOnly Property NombreFicheroQueSeAnalizaFI As FileInfo

    ''' <summary>
    ''' The path that the parameterless Validate reads. The Validate overloads overwrite it before
    ''' they check.
    ''' </summary>
    Public Property NombreCompletoFicheroQueSeAnalizaString As String


#Region "2026 - constructor"

    Public Sub New()
        ' A fresh result is created here, so ResultadoValidacion is not Nothing before the first
        ' Validate call.
        _ResultadoValidacion = New ResultadoValidacionPersonalizada()
    End Sub

    ''' <summary>
    ''' The other constructors all lead here. The options and path are stored as given, without
    ''' checks.
    ''' </summary>
    Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO, ByVal paramNombreCompletoFicheroQueSeAnalizaString As String)
        Me.New()
        Me.OpcionesDeBusqueda = paramOpcionesBusqueda
        Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreCompletoFicheroQueSeAnalizaString
    End Sub

    Public Sub New(ByVal paramOpcionesBusqueda As OpcionesDeBusquedaVO)
        ' Starts with an empty path, so the parameterless Validate fails with ArgumentException
        ' until a path is assigned.
        Me.New(paramOpcionesBusqueda, [String].Empty)
    End Sub

#End Region


    ''' <summary>
    ''' Builds one line for a result message, for example (False, "x.txt", FileEmpty, "D") gives "
    ''' ** Fichero IsValid False | FileEmpty | D  ". Callers pass either the path or the current
    ''' method name as the second argument.
    ''' </summary>
    Private Shared Function ComponerMensajeParaErrorContent(ByVal paramIsValid As Boolean, ByVal paramNombreCompletoDelFicheroString As String, ByVal paramTipoProblema As TipoProblemaValidacionE, ByVal paramDescripcionDelProblema As String) As String

        Using sw As New StringWriter()

            ' The format {0,-5} left-aligns the flag in five characters, so "True " and "False"
            ' fill the same width.
            sw.Write(" ** Fichero IsValid {0,-5} |", Convert.ToString(paramIsValid))
            ' The problem type takes priority. The file name is written only when the problem type
            ' is None.
            If paramTipoProblema <> TipoProblemaValidacionE.None Then
                sw.Write(" {0} |", paramTipoProblema.ToString())
            ElseIf Not [String].IsNullOrWhiteSpace(paramNombreCompletoDelFicheroString) Then
                sw.Write(" {0} |", paramNombreCompletoDelFicheroString)
            End If

            If Not [String].IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
                sw.Write(" {0} ", paramDescripcionDelProblema)
            End If

            sw.Write(" ")

            sw.Flush()
            Return sw.ToString()
        End Using

    End Function

    Public Function Validate(ByVal paramNombreFicheroFileInfo As FileInfo) As ResultadoValidacionPersonalizada
        ' Works on FullName, so a Nothing argument raises NullReferenceException here, before any
        ' check runs.
        Return Me.Validate(paramNombreFicheroFileInfo.FullName)
    End Function

    Public Function Validate(ByVal paramNombreFicheroString As String) As ResultadoValidacionPersonalizada
        ' Keeps the path, so a later call with no arguments checks the same file again.
        Me.NombreCompletoFicheroQueSeAnalizaString = paramNombreFicheroString
        Return Me.Validate()
    End Function

    ''' <summary>
    ''' Checks are made in this order: blank path, parent directory, options, an open probe,
    ''' existence, length, read-only, system, hidden. The first three return at once. The rest add
    ''' messages to a list. A rejection uses Exit Try to stop the later checks, and Finally still
    ''' builds the result.
    ''' </summary>
    Public Function Validate() As ResultadoValidacionPersonalizada

        _ResultadoValidacion = ResultadoValidacionPersonalizada.CreateNew()
        ' Starts True and is only ever set to False. An allowed condition keeps it True but still
        ' records its problem type.
        Dim vResultadoLocalBool As Boolean = True
        Dim vTipoProblemaLocalValidacionE As TipoProblemaValidacionE = TipoProblemaValidacionE.None
        Dim vResultadoLocalString As String
        ' Collects one line per check that reported something. Finally joins the lines into the
        ' result text.
        Dim vListMensajesLocalList As New List(Of String)

        _NombreFicheroQueSeAnalizaFI = Nothing


        ' A blank or whitespace path is rejected before any file system call. The message names
        ' this method, not the path.
        If [String].IsNullOrWhiteSpace(Me.NombreCompletoFicheroQueSeAnalizaString) Then

            ' Usar que el parámetro CadenaNombreFicheroQueSeAnalizaString tenga contenido
            vResultadoLocalBool = False
            vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.ArgumentException
            vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(vResultadoLocalBool, vTipoProblemaLocalValidacionE, vResultadoLocalString)
            Return Me.ResultadoValidacion

        End If

        ' Nota - El siguiente chequeo puede que falle y no de buen resultado
        ' Es mejor no haberlo hecho
        Dim vDirectorioDelFichero = System.IO.Path.GetDirectoryName(Me.NombreCompletoFicheroQueSeAnalizaString)
        ' Length > 3 skips short directory strings such as a drive root. For "C:\a.txt" the
        ' directory "C:\" has length 3 and is not checked. For "C:\Datos\a.txt" the directory
        ' "C:\Datos" has length 8 and must exist. A bare "a.txt" gives an empty directory and is
        ' skipped.
        If vDirectorioDelFichero IsNot Nothing AndAlso vDirectorioDelFichero.Length > 3 Then
            Try
                Dim vDirectorioDirectoryInfo = New System.IO.DirectoryInfo(vDirectorioDelFichero)
                If Not vDirectorioDirectoryInfo.Exists Then
                    vResultadoLocalBool = False
                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.DirectoryNotFoundException
                    vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, [String].Format("ERROR - La ruta de acceso especificada no es válida [{0}]", vDirectorioDelFichero))
                    _ResultadoValidacion = New ResultadoValidacionPersonalizada(vResultadoLocalBool, vTipoProblemaLocalValidacionE, vResultadoLocalString)
                    Return Me.ResultadoValidacion
                End If
            Catch ex As Exception
                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.Exception
                vResultadoLocalString = ComponerMensajeParaErrorContent(False, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, [String].Format("ERROR - La ruta de acceso especificada no es válida [{0}] - [{1}]", vDirectorioDelFichero, ex.Message))
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(vResultadoLocalBool, vTipoProblemaLocalValidacionE, vResultadoLocalString)
                Return Me.ResultadoValidacion
            End Try
        End If

        ' This branch does not return early. The result built here is returned at the end of the
        ' method.
        If Me.OpcionesDeBusqueda Is Nothing Then

            ' Usar que el parámetro Opciones no sea NULO - Son imprescindibles
            vResultadoLocalBool = False
            vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.ArgumentNullException
            vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(vResultadoLocalBool, vTipoProblemaLocalValidacionE, vResultadoLocalString)

        Else

            ' Declared outside the Try, so Finally can still close it if an exception comes after
            ' the open.
            Dim vFileStream As FileStream = Nothing

            Try

                Dim vNombreFicheroFileInfo As New FileInfo(Me.NombreCompletoFicheroQueSeAnalizaString)

                ' Opens the file and closes it at once as an access probe. Any exception thrown
                ' while opening is sorted by type in the Catch blocks below.
                If vNombreFicheroFileInfo.Exists Then
                    vFileStream = File.Open(vNombreFicheroFileInfo.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    vFileStream.Close()
                    vFileStream = Nothing
                End If

                ' For a missing file, the checks stop here whether or not such files are allowed.
                ' The allowed case keeps the flag True with problem type FileNotFoundException,
                ' and the file is not stored.
                If Not vNombreFicheroFileInfo.Exists Then

                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.FileNotFoundException
                    If Not OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco Then

                        vResultadoLocalBool = False
                        vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - El fichero no existe en el disco [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                        Exit Try

                    Else
                        vResultadoLocalString = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("Observación - Se permiten usar ficheros que no existen en el disco [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                    End If
                    Exit Try

                End If

                ' An empty file that is allowed lets the remaining attribute checks run. The
                ' observation line is kept in the messages.
                If vNombreFicheroFileInfo.Length = 0 Then

                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.FileEmpty
                    If Not OpcionesDeBusqueda.PermitirFicherosVacios Then

                        vResultadoLocalBool = False
                        vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  El fichero esta vacío (Empty) [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                        Exit Try

                    Else
                        vResultadoLocalString = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("Observación -  El fichero esta vacío (Empty) pero se permite su uso [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                    End If

                End If

                ' Attributes is a bit mask, so each flag is tested by And-ing it and comparing the
                ' result with the flag.
                If (vNombreFicheroFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then

                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.FileReadOnly
                    If Not OpcionesDeBusqueda.PermitirFicherosReadOnly Then

                        vResultadoLocalBool = False
                        vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - El fichero es ReadOnly [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                        Exit Try

                    Else
                        vResultadoLocalString = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("Observación - El fichero es ReadOnly pero se permite su uso [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                    End If

                End If

                ' System files are always rejected. No option can allow them.
                If (vNombreFicheroFileInfo.Attributes And FileAttributes.System) = FileAttributes.System Then

                    vResultadoLocalBool = False
                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.FileSystem
                    vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - El fichero es de sistema (System) [{0}] ", vNombreFicheroFileInfo.FullName))
                    vListMensajesLocalList.Add(vResultadoLocalString)
                    Exit Try

                End If

                If (vNombreFicheroFileInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then

                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.FileHidden
                    If Not OpcionesDeBusqueda.PermitirFicherosOcultos Then

                        vResultadoLocalBool = False
                        vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - El fichero es oculto (Hidden) [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                        Exit Try

                    Else
                        vResultadoLocalString = ComponerMensajeParaErrorContent(True, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("Observación - El fichero es oculto (Hidden) pero se permite su uso [{0}] ", vNombreFicheroFileInfo.FullName))
                        vListMensajesLocalList.Add(vResultadoLocalString)
                    End If

                End If

                ' Reached only if no check rejected the file. The problem type is reset to None,
                ' so allowed conditions show only in the message lines. For example, an allowed
                ' empty file that has no other flags gives IsValid True, type None, and two
                ' message lines.
                If vResultadoLocalBool Then

                    _NombreFicheroQueSeAnalizaFI = vNombreFicheroFileInfo
                    vResultadoLocalBool = True
                    vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.None
                    vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, Nothing)
                    vListMensajesLocalList.Add(vResultadoLocalString)

                End If

            Catch ex As ArgumentNullException

                ' VB runs the first Catch whose type matches. ArgumentNullException must stay
                ' above ArgumentException, which it derives from.
                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.ArgumentNullException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, [String].Format("ERROR - La cadena de entrada tiene un valor [Nothing] -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As ArgumentException

                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.ArgumentException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, MethodBase.GetCurrentMethod().Name, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  La cadena de entrada tiene un valor [Empty] o [WhiteSpace] -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As UnauthorizedAccessException

                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.UnauthorizedAccessException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  Acceso a FileName denegado -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As Security.SecurityException

                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.SecurityException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  El llamador no dispone del permiso requerido  -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As PathTooLongException

                ' PathTooLongException derives from IOException, so this Catch must stay above the
                ' IOException one.
                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.PathTooLongException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  Ruta demasiado larga  -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As IOException

                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.IOException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR -  Error no determinado de entrada / salida   -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As NotSupportedException

                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.NotSupportedException
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - FileName con cráteres extraños  -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Catch ex As Exception

                ' The general handler comes last, so that any exception not matched above still
                ' gives a failed result instead of escaping.
                vResultadoLocalBool = False
                vTipoProblemaLocalValidacionE = TipoProblemaValidacionE.Exception
                vResultadoLocalString = ComponerMensajeParaErrorContent(vResultadoLocalBool, Me.NombreCompletoFicheroQueSeAnalizaString, vTipoProblemaLocalValidacionE, [String].Format("ERROR - Error no previsto  -  {0} ", ex.Message))
                vListMensajesLocalList.Add(vResultadoLocalString)

            Finally

                ' Runs on every path: normal end, Exit Try and every Catch. The result is always
                ' rebuilt here from the flag, the last problem type and the joined messages.
                vResultadoLocalString = [String].Empty

                Dim vIndex As Integer = 0
                Using swriter As New StringWriter()

                    For Each vElem As String In vListMensajesLocalList

                        ' Puts a line break only between messages, so N messages produce N−1
                        ' breaks.
                        If vIndex > 0 Then swriter.WriteLine()
                        swriter.Write(vElem)
                        vIndex += 1

                    Next vElem
                    swriter.Flush()
                    vResultadoLocalString = swriter.ToString()

                End Using

                If vResultadoLocalString.EndsWith(Environment.NewLine) Then
                    vResultadoLocalString = vResultadoLocalString.Remove(vResultadoLocalString.Length - 2)
                End If

                _ResultadoValidacion = New ResultadoValidacionPersonalizada(vResultadoLocalBool, vTipoProblemaLocalValidacionE, vResultadoLocalString)

                ' Not Nothing only when an exception happened after the open succeeded but before
                ' the variable was cleared.
                If vFileStream IsNot Nothing Then vFileStream.Close()

            End Try

        End If

        Return Me.ResultadoValidacion

    End Function

#Region "Dispose"


    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' Managed members are released only when paramQuienMeLLama is True, as it is from the public
    ''' Dispose. The path is cleared in both cases.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not campoDisposedValue Then
            ' The flag is set before any cleanup, so a second call does nothing.
            campoDisposedValue = True

            If paramQuienMeLLama Then

                If ResultadoValidacion IsNot Nothing Then
                    _ResultadoValidacion = Nothing
                End If

                If Me.OpcionesDeBusqueda IsNot Nothing Then
                    ' The options object is disposed along with this instance. An options object
                    ' shared with other users must not be passed in if those users still need it.
                    Me.OpcionesDeBusqueda.Dispose()
                    Me.OpcionesDeBusqueda = Nothing
                End If

                If Me.NombreFicheroQueSeAnalizaFI IsNot Nothing Then
                    _NombreFicheroQueSeAnalizaFI = Nothing
                End If

            End If

            Me.NombreCompletoFicheroQueSeAnalizaString = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el método Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        ' Cleanup has already run, so finalization is skipped.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

#End Region

End Namespace
