' Checks that a value names a usable file and returns a ValidationResult2026. The value may be an
' UnFicheroFI, a FileInfo or a String, and each is turned into a FileInfo before the checks.
' AuxFuncionValidadora works in stages, each guarded by an empty error list. Once a FileInfo
' exists, the length, device-name and character checks all add to one list, so a single call can
' report many problems. The outcome is either a valid result carrying the full name or an invalid
' one whose text shows the decomposed name and every problem. Both Validate overloads go through
' that function and keep a copy in ResultadoValidacion for IsValid.
Imports System.IO
Imports System.Globalization
Imports System.Linq
Imports System.Collections.Generic

Imports Dll_Infraestructura2026.Util.Extension

Namespace Util.NomFic
''' <summary>
''' Holds only the last result and the disposed flag, so an instance can be reused, but each
''' Validate call replaces ResultadoValidacion.
''' </summary>
<Serializable()> Public Class UnFicheroFileInfoValidationRule
    Implements IDisposable

    ''' <summary>
    ''' Nothing until the first Validate call, so IsValid is False before then.
    ''' </summary>
    Private _ResultadoValidacion As ValidationResult2026

    Private campoDisposedValue As Boolean

    Public ReadOnly Property ResultadoValidacion() As ValidationResult2026
        Get
            Return Me._ResultadoValidacion
        End Get
    End Property

    ''' <summary>
    ''' Always stores a new ValidationResult2026 copied from IsValid and ErrorContent; Nothing
    ''' becomes a failed "not executed" result.
    ''' </summary>
    Friend WriteOnly Property SetResutadoValidacion() As ValidationResult2026
        Set(ByVal value As ValidationResult2026)
            If value Is Nothing Then
                Me._ResultadoValidacion = New ValidationResult2026(False, "Proceso [Validate] de la clase [UnFicheroFileInfoValidationRule] no ha sido ejecutado")
            Else
                Me._ResultadoValidacion = New ValidationResult2026(value.IsValid, value.ErrorContent)
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Shared Function CreateNew() As UnFicheroFileInfoValidationRule
        Return New UnFicheroFileInfoValidationRule
    End Function

#Region "SobreCarga Validate"
    ''' <summary>
    ''' Validación de un nombre de fichero
    ''' Validación opcional aplicada en las clases [UnFicheroFI].
    ''' </summary>
    ''' <param name="paramNombreFileInfo">Nombre del fichero</param>
    ''' <returns>Devuelve el resultado de la validación en un objeto [ValidationResult2026]</returns>
    ''' <remarks>Devuelve un objeto [ValidationResult2026]</remarks>
    Public Function Validate(ByVal paramNombreFileInfo As FileInfo) As ValidationResult2026

        ' Named arguments pick the Object overload with the current culture; the FileInfo then
        ' takes the FileInfo branch of AuxFuncionValidadora.
        Return Me.Validate(paramValue:=paramNombreFileInfo, paramCultureInfo:=CultureInfo.CurrentCulture)

    End Function
#End Region

    ''' <summary>
    ''' Reports the last stored result only; it does not validate.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.ResultadoValidacion Is Nothing Then
                Return False
            Else
                Return Me.ResultadoValidacion.IsValid
            End If
        End Get
    End Property

    ''' <summary>
    ''' The returned object is the stored copy, not the one AuxFuncionValidadora built.
    ''' </summary>
    Public Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult2026
        Me.SetResutadoValidacion = Me.AuxFuncionValidadora(paramValue, paramCultureInfo)
        Return Me.ResultadoValidacion
    End Function

    ''' <summary>
    ''' A null or unconvertible value stops before the name checks, because every stage after the
    ''' conversion runs only while listaErrores is still empty.
    ''' </summary>
    Private Function AuxFuncionValidadora(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult2026

        Const NombreValidador As String = "Validador Nombre de Fichero"

        ' Starts valid; it is replaced by a named valid result once a FileInfo exists, and by an
        ' invalid one whenever the list is not empty.
        Dim resultado As ValidationResult2026 = ValidationResult2026.ValidResult
        Dim listaErrores As List(Of String) = New List(Of String)
        ' These parts stay empty unless the decomposition is reached, and the failure report
        ' prints them either way.
        Dim unidad As String = String.Empty
        Dim ruta As String = String.Empty
        Dim nombre As String = String.Empty
        Dim extension As String = String.Empty

        ' A null culture falls back to the current culture for the StringWriter messages below.
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If

        ' The error recorded here skips every later stage, which also keeps the GetType calls
        ' below from running on Nothing.
        If paramValue Is Nothing Then
            listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: El nombre del fichero NO PUEDE tener un valor [NULL]"))
        End If

        Dim nombreFichero As FileInfo = Nothing

        'Objeto del tipo [UnFicheroFI]
        If listaErrores.Count = 0 Then
            Dim objFichero As UnFicheroFI = UnFicheroFI.CreateNew()
            ' Type tests are exact, so a derived class such as UtilFichero matches none of the
            ' three branches and ends with the type error below. An UnFicheroFI without a name
            ' leaves nombreFichero as Nothing and falls through to the same error.
            If paramValue.GetType() = GetType(UnFicheroFI) Then
                Try
                    objFichero = CType(paramValue, UnFicheroFI)
                    nombreFichero = objFichero.NombreFicheroFI
                Catch ex As Exception
                    Dim mensaje As String
                    Using sw As StringWriter = New StringWriter(paramCultureInfo)
                        sw.WriteLine(NombreValidador)
                        sw.WriteLine("Problemas de conversión")
                        sw.WriteLine("ERROR - Regla de negocio")
                        sw.WriteLine("En teoría... el objeto [paramValue] debe contener  un objeto [UnFicheroFI]")
                        sw.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                        sw.WriteLine("Problema: {0}", ex.Message)
                        sw.Flush()
                        mensaje = sw.ToString()
                    End Using
                    listaErrores.Add(mensaje)
                End Try
            End If
        End If

        'Objeto del tipo [System.IO.FileInfo]
        If listaErrores.Count = 0 Then
            If nombreFichero Is Nothing Then
                ' Reached only when no FileInfo came from an UnFicheroFI branch.
                If paramValue.GetType() = GetType(FileInfo) Then
                    Try
                        nombreFichero = CType(paramValue, FileInfo)
                    Catch ex As Exception
                        Dim mensaje As String
                        Using sw As StringWriter = New StringWriter(paramCultureInfo)
                            sw.WriteLine(NombreValidador)
                            sw.WriteLine("Problemas de conversión")
                            sw.WriteLine("ERROR - Regla de negocio")
                            sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.IO.FileInfo]")
                            sw.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                            sw.WriteLine("Problema: {0}", ex.Message)
                            sw.Flush()
                            mensaje = sw.ToString()
                        End Using
                        listaErrores.Add(mensaje)
                    End Try
                End If
            End If
        End If

        'Objeto del tipo [System.String]
        If listaErrores.Count = 0 Then
            If nombreFichero Is Nothing Then
                If paramValue.GetType() = GetType(String) Then
                    Try
                        ' The FileInfo constructor throws on malformed strings, e.g. an empty
                        ' string; the exception message goes into the error list instead of
                        ' propagating.
                        nombreFichero = New FileInfo(CStr(paramValue))
                    Catch ex As Exception
                        Dim mensaje As String
                        Using sw As StringWriter = New StringWriter(paramCultureInfo)
                            sw.WriteLine(NombreValidador)
                            sw.WriteLine("Problemas de conversión")
                            sw.WriteLine("ERROR - Regla de negocio")
                            sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [System.String]")
                            sw.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                            sw.WriteLine("Problema: {0}", ex.Message)
                            sw.Flush()
                            mensaje = sw.ToString()
                        End Using
                        listaErrores.Add(mensaje)
                    End Try
                End If
            End If
        End If

        ' Catches every non-null value that produced no FileInfo: other types, derived types and
        ' nameless UnFicheroFI instances. It runs outside the Count guard, so it adds a second
        ' error after a failed conversion.
        If nombreFichero Is Nothing AndAlso paramValue IsNot Nothing Then
            Dim mensaje As String
            Using sw As StringWriter = New StringWriter(paramCultureInfo)
                sw.WriteLine("Problemas de conversión")
                sw.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [UnFicheroFI] o del tipo [System.IO.FileInfo] o del tipo [System.String] ")
                sw.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                sw.Flush()
                mensaje = sw.ToString()
            End Using
            listaErrores.Add(mensaje)
        End If

        If listaErrores.Count = 0 Then

            If nombreFichero Is Nothing Then
                listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: Parámetro Nombre fichero (FileInfo) con valor [NULL]"))
            End If

            If listaErrores.Count = 0 Then
                If nombreFichero.FullName.Length < 1 Then
                    listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: Nombre de fichero es una cadena vacía [EMPTY] [ArgumentException]"))
                End If
            End If

            If listaErrores.Count = 0 Then
                If String.IsNullOrWhiteSpace(nombreFichero.FullName) Then
                    listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: Nombre de fichero es una cadena de espacios [PathTooLongException]"))
                End If
            End If

            If listaErrores.Count = 0 Then

                ' The full name must be shorter than 260 characters: 259 passes, 260 fails. This
                ' test does not stop the decomposition, so the other checks still run and add
                ' their own errors.
                If Not (nombreFichero.FullName.Length < 260) Then
                    listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: Nombre de fichero es una cadena que tiene mas de 260 caracteres [NotSupportedException]"))
                End If

                'Desglose del nombre completo
                unidad = Path.GetPathRoot(nombreFichero.FullName)
                ' Example: for C:\Datos\informe.txt, GetPathRoot gives C:\ and DirectoryName
                ' C:\Datos, so ruta becomes Datos, nombre informe and extension .txt. Dropping the
                ' root keeps the drive colon out of the ':' check on ruta. DirectoryName is
                ' Nothing for a root, hence the empty-string fallback.
                ruta = If(nombreFichero.DirectoryName, String.Empty)
                ' The length test guards Remove, which throws if ruta is shorter than the root.
                If Not String.IsNullOrWhiteSpace(unidad) AndAlso ruta.Length >= unidad.Length Then
                    ruta = ruta.Remove(0, unidad.Length)
                End If
                nombre = Path.GetFileNameWithoutExtension(nombreFichero.FullName)
                extension = Path.GetExtension(nombreFichero.FullName)

                'Nombres de dispositivo
                If ruta.Equals("AUX", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("CON", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("COM1", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("COM2", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("LPT1", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("LPT2", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("LPT3", StringComparison.CurrentCultureIgnoreCase) OrElse
                   ruta.Equals("LPT4", StringComparison.CurrentCultureIgnoreCase) Then
                    ' Matches only when the whole remaining ruta equals a device name, e.g. ruta
                    ' AUX from C:\AUX\x.txt; a deeper path such as Datos\AUX does not match.
                    listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: No se pueden usar nombres de dispositivo en la RUTA del fichero [ArgumentException]"))
                End If

                ' The name without extension is tested the same way, so CON.txt (nombre CON) fails
                ' while CONSOLA.txt passes.
                If nombre.Equals("AUX", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("CON", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("COM1", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("COM2", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("LPT1", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("LPT2", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("LPT3", StringComparison.CurrentCultureIgnoreCase) OrElse
                   nombre.Equals("LPT4", StringComparison.CurrentCultureIgnoreCase) Then
                    listaErrores.Add(String.Format("{0} -- {1}", NombreValidador, "ERROR - Regla de negocio: No se pueden usar nombres de dispositivo en el NOMBRE del fichero [ArgumentException]"))
                End If

                'Caracteres no validos
                Dim caracteresRutaNoValidos As Char() = New Char() {">"c, "<"c, ":"c, "'"c, """"c, "?"c, "*"c, "~"c, "#"c, "%"c, "&"c, "¿"c, "¡"c, "!"c}
                ' The name list adds the separators and the dot. A dot in nombre means the file
                ' had more than one dot, as in mi.informe.txt, whose nombre is mi.informe.
                Dim caracteresNombreNoValidos As Char() = New Char() {"'"c, """"c, "/"c, "\"c, "."c, "~"c, "#"c, "%"c, "&"c, "¿"c, "¡"c, "!"c}
                ' The system lists come from the platform and differ between Windows and other
                ' systems, so results can depend on where the code runs.
                Dim invalidosRutaSistema As Char() = Path.GetInvalidPathChars()

                ' Backslash separators in ruta pass because neither list contains them. Each
                ' occurrence of each invalid character adds its own entry, so two # characters
                ' give two errors; each entry shows the character and its code in four hex digits,
                ' e.g. # as 0023.
                For Each caracter As Char In ruta
                    For Each invalido As Char In invalidosRutaSistema
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: RUTA..... (a), carácter no valido encontrado", invalido, AscW(invalido)}))
                        End If
                    Next
                    For Each invalido As Char In caracteresRutaNoValidos
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: RUTA..... (b), carácter no valido encontrado", invalido, AscW(invalido)}))
                        End If
                    Next
                Next

                Dim invalidosNombreSistema As Char() = Path.GetInvalidFileNameChars()

                ' A dot matches the custom list and then adds the extra (c) entry, so every dot
                ' yields two errors: mi.informe.txt gets two, a.b.c.txt four.
                For Each caracter As Char In nombre
                    For Each invalido As Char In invalidosNombreSistema
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: NOMBRE de fichero (a), carácter no valido encontrado", invalido, AscW(invalido)}))
                        End If
                    Next
                    For Each invalido As Char In caracteresNombreNoValidos
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: NOMBRE de fichero (b), carácter no valido encontrado", invalido, AscW(invalido)}))
                            If invalido = "."c Then
                                listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: NOMBRE de fichero (c), Tiene un punto.", invalido, AscW(invalido)}))
                            End If
                        End If
                    Next
                Next

                ' GetExtension returns the extension with its leading dot, which would otherwise
                ' match the '.' rule; after removal, .txt is checked as txt.
                If extension.StartsWith("."c) Then
                    extension = extension.Remove(0, 1)
                End If

                ' An empty extension skips this loop.
                For Each caracter As Char In extension
                    For Each invalido As Char In invalidosNombreSistema
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: EXTENSION (a), carácter no valido encontrado", invalido, AscW(invalido)}))
                        End If
                    Next
                    For Each invalido As Char In caracteresNombreNoValidos
                        If Object.Equals(caracter, invalido) Then
                            listaErrores.Add(String.Format("{0} -- {1}  [ ({2:c}) -- ({3:X4}) ]", New Object() {NombreValidador, "ERROR - Regla de negocio: EXTENSION (b), carácter no valido encontrado", invalido, AscW(invalido)}))
                        End If
                    Next
                Next

            End If
        End If

        ' The valid result set here is overwritten below whenever any error was recorded,
        ' including errors from a value that did yield a FileInfo.
        If nombreFichero IsNot Nothing Then
            resultado = New ValidationResult2026(True, String.Format("IsValid [True] , Fichero [{0}]", nombreFichero.FullName))
        End If

        ' The report lists the full name or a NULL marker, the four decomposed parts (empty when
        ' decomposition was not reached) and every error in the order found.
        If listaErrores.Count > 0 Then
            Dim mensaje As String
            Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                sw.WriteLine("Validación de un NOMBRE DE FICHERO ")
                If nombreFichero Is Nothing Then
                    sw.WriteLine("{0,-15} [{1}]", "Nombre Completo", "Tiene un valor NULL")
                Else
                    sw.WriteLine("{0,-15} [{1}]", "Nombre Completo", nombreFichero.FullName)
                End If
                sw.WriteLine("Desglose")
                sw.WriteLine("{0,-15} [{1}]", "Unidad ......... ", unidad)
                sw.WriteLine("{0,-15} [{1}]", "Ruta ........... ", ruta)
                sw.WriteLine("{0,-15} [{1}]", "Nombre (Sin Ext) ", nombre)
                sw.WriteLine("{0,-15} [{1}]", "Extensión....... ", extension)
                If listaErrores.Count = 1 Then
                    sw.WriteLine("Problema encontrado")
                Else
                    sw.WriteLine("Problemas encontrados")
                End If
                For Each textoError As String In listaErrores
                    sw.WriteLine(textoError)
                Next
                sw.Flush()
                mensaje = sw.ToString()
            End Using
            resultado = New ValidationResult2026(False, mensaje)
        End If

        Return resultado

    End Function

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Suppresses finalization after cleanup, as in the standard dispose pattern.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Cleanup runs once, on the first call with True: it sets IsDisposed and drops the stored
    ''' result, so IsValid then returns False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            If paramQuienMeLLama Then
                Me.campoDisposedValue = True

                If Me.ResultadoValidacion IsNot Nothing Then
                    Me._ResultadoValidacion = Nothing
                End If

                MyBase.Finalize()
            End If
        End If
    End Sub

End Class
End Namespace
