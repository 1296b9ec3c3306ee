Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Namespace Util.Exif
    ''' <summary>
    ''' A WPF ValidationRule that checks an ExifMetadatosModelo before the modified image is
    ''' written. It offers a typed Validate for direct calls and the Object-based override that
    ''' bindings call; the override unboxes the value and delegates to the typed Validate.
    ''' </summary>
    Friend Class ExifMetadatosModeloValidationRule
        Inherits ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Holds the stored outcome read by IsValid. The constructor fills it with a failed result
        ''' whose message says Validate has not run, and Dispose sets it to Nothing.
        ''' </summary>
        Public Property ResultadoValidacion As ValidationResult2026

        Public Sub New()
            ' The class name comes from reflection, so the message names this rule, e.g.
            ' "Identificación [ExifMetadatosModeloValidationRule]. Proceso [Validate] no
            ' ejecutado".
            Dim mensaje = $"Identificación [{System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name}]. Proceso [Validate] no ejecutado"
            Me.ResultadoValidacion = New ValidationResult2026(False, mensaje)
        End Sub

        ''' <summary>
        ''' Reports False both while ResultadoValidacion holds the constructor's failed result and
        ''' after Dispose has cleared it to Nothing; otherwise it mirrors the stored result.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If Me.ResultadoValidacion Is Nothing Then
                    Return False
                Else
                    Return Me.ResultadoValidacion.IsValid
                End If
            End Get
        End Property


        ''' <summary>
        ''' Collects every broken rule into problemas instead of stopping at the first one, then
        ''' joins them into one failure message. When RutaSalidaFI is Nothing it also fills that
        ''' path in on the model it receives, so the caller's object is changed even when validation
        ''' fails. Assumes paramFechaTomaExif is not Nothing; the Object overload guards that case.
        ''' </summary>
        Public Overloads Function Validate(paramFechaTomaExif As ExifMetadatosModelo) As ValidationResult2026
            Dim problemas As New Generic.List(Of String)
            '----
            'Críticas
            If paramFechaTomaExif.RutaEntradaFI Is Nothing Then
                problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.RutaEntradaFI)} -- {"Regla de negocio: La ruta de la [Imagen original] no puede ser NULL, Empty o WhiteSpace, debe existir"}")
            Else
                If paramFechaTomaExif.RutaEntradaFI.Exists = True Then
                Else
                    problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.RutaEntradaFI)} -- {"Regla de negocio: la [Imagen original] SI debe existir en disco, PROBEMA. NO EXISTE"}")
                End If
            End If
            ' The output path is derived before it is checked, so a derived path also goes through
            ' the must-not-exist and must-differ checks below. With no input path there is nothing
            ' to derive from, and the Nothing check below reports it.
            If paramFechaTomaExif.RutaSalidaFI Is Nothing Then
                If paramFechaTomaExif.RutaEntradaFI Is Nothing Then
                Else
                    '-----
                    '-----
                    'la situacion es que [...RutaSalidaFI] es Nothing y necesitamos que tenga un valor
                    '-----
                    '-----
                    'Obtener la ruta de la carpeta original de la camara
                    'para guardar la imagen modificada (multi-lenguaje)
                    Dim carpetaOriginal As String = paramFechaTomaExif.RutaEntradaFI.DirectoryName
                    ' Adds the trailing separator only when it is missing, so the file name can be
                    ' appended by plain concatenation.
                    If carpetaOriginal.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
                        carpetaOriginal = $"{carpetaOriginal}{System.IO.Path.DirectorySeparatorChar}"
                    End If

                    'nombre original --> Obtener el nombre sin extensión
                    Dim nombreArchivoSinExtension As String = System.IO.Path.GetFileNameWithoutExtension(paramFechaTomaExif.RutaEntradaFI.FullName)

                    'Extensión del fichero
                    Dim extensionFichero = System.IO.Path.GetExtension(paramFechaTomaExif.RutaEntradaFI.FullName)


                    'Se añade el calificador [modificada]
                    Dim nuevoNombre = $"{nombreArchivoSinExtension}_modificada"
                    'unir con ruta y extension
                    Dim rutaCompletaFichero = $"{carpetaOriginal}{nuevoNombre}{extensionFichero}"
                    '
                    paramFechaTomaExif.RutaSalidaFI = New FileInfo(rutaCompletaFichero)
                End If
            End If

            If paramFechaTomaExif.RutaSalidaFI Is Nothing Then
                problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.RutaSalidaFI)} -- {"Regla de negocio: La ruta de la [RutaSalidaFI] no puede ser NULL, Empty o WhiteSpace, debe existir"}")
            Else
                ' The modified image must be a new file; an existing file at that path is reported
                ' rather than overwritten.
                If paramFechaTomaExif.RutaSalidaFI.Exists = True Then
                    problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.RutaSalidaFI)} -- {"Regla de negocio: la [RutaSalidaFI] NO debe existir en disco pero SI EXISTE"}")
                Else
                    'en realidad no debe existir
                End If
            End If

            If paramFechaTomaExif.RutaEntradaFI Is Nothing OrElse paramFechaTomaExif.RutaSalidaFI Is Nothing Then
            Else
                ' The comparison ignores case, so C:\Fotos\a.JPG and C:\fotos\a.jpg count as the
                ' same file. A derived path always differs from the input because of the
                ' _modificada suffix, so this mainly catches an output path supplied by the
                ' caller.
                If String.Equals(paramFechaTomaExif.RutaEntradaFI.FullName, paramFechaTomaExif.RutaSalidaFI.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                    problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.RutaEntradaFI)} - Parámetro{NameOf(paramFechaTomaExif.RutaSalidaFI)} -- {"Regla de negocio: los nombres de los ficheros de [Imagen original]  y de la [Imagen modificada] deben ser diferentes"}")
                End If
            End If


            ' The decoder, frame and metadata objects are only checked for presence, independently
            ' of the paths, so one record can report path problems and imaging problems together.
            If paramFechaTomaExif.decoderLectura Is Nothing Then
                problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.decoderLectura)} -- {"Regla de negocio: El objeto [BitmapDecoder] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir"}")
            End If

            If paramFechaTomaExif.frameLectura Is Nothing Then
                problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.frameLectura)} -- {"Regla de negocio: El objeto [BitmapFrame] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir"}")
            End If

            If paramFechaTomaExif.metadataLectura Is Nothing Then
                problemas.Add($"Parámetro{NameOf(paramFechaTomaExif.metadataLectura)} -- {"Regla de negocio: El objeto [BitmapMetadata] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir"}")
            End If

            ' With no problems the shared ValidResult instance is returned. Otherwise one message
            ' lists a header followed by one line per problem, in the order the problems were
            ' found.
            Dim resultado = ValidationResult2026.ValidResult
            If problemas.Count > 0 Then
                Dim resultadoError As String
                Using output As New StringWriter(CultureInfo.CurrentCulture)
                    output.WriteLine("----")
                    output.WriteLine("PROBLEMAS DE VALIDACION ")

                    Dim item As String
                    For Each item In problemas
                        output.WriteLine(item)
                    Next

                    output.Flush()
                    resultadoError = output.ToString()
                End Using
                resultado = New ValidationResult2026(False, resultadoError)
            End If
            Me.ResultadoValidacion = resultado
            Return resultado
        End Function

        ''' <summary>
        ''' A null CultureInfo falls back to the current culture. The value then goes through three
        ''' gates in order: it must not be Nothing, it must cast to ExifMetadatosModelo, and it must
        ''' pass the typed Validate. Each gate runs only when the earlier ones found no problem.
        ''' </summary>
        Public Overrides Function Validate(paramValue As Object, paramCultureInfo As CultureInfo) As ValidationResult
            Dim resultado = ValidationResult.ValidResult
            Dim problemas As New Generic.List(Of String)

            If paramCultureInfo Is Nothing Then paramCultureInfo = CultureInfo.CurrentCulture
                '----
                'Críticas
                If paramValue Is Nothing Then
                    Dim resultadoError As String
                    Using output As New StringWriter(paramCultureInfo)
                        output.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
                        output.WriteLine("En teoría... el objeto [paramFechaTomaExif] debe contener un objeto [ExifCargaDatosDeMetadatos]")
                        output.WriteLine("y en realidad contiene un valor [Nothing] ")
                        output.Flush()
                        resultadoError = output.ToString()
                    End Using
                    problemas.Add(resultadoError)
                End If
                ' t starts as a fresh instance only so that it is assigned on every path; the cast
                ' replaces it, and it is used only when the cast succeeded.
                Dim t As New ExifMetadatosModelo
                If problemas.Count = 0 Then
                    'no hay problemas de nulls
                    'Hay que convertir el objeto (paramValue As Object) en sel tipo original (t As paramFechaTomaExif)
                    Try
                        ' A value of another type makes CType throw an InvalidCastException, which
                        ' is turned into a problem message naming the actual type.
                        t = CType(paramValue, ExifMetadatosModelo)
                    Catch ex As Exception
                        Dim resultadoError As String
                    Using output As New StringWriter(paramCultureInfo)
                        output.WriteLine("Problemas de conversión")
                        output.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [ExifMetadatosModelo]")
                        output.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [ExifMetadatosModelo]")
                        output.WriteLine("Pero contiene un objeto del tipo : {0}", paramValue.GetType())
                        output.WriteLine("Problema: {0}", ex.Message)
                        output.Flush()
                        resultadoError = output.ToString()
                    End Using
                    problemas.Add(resultadoError)
                    End Try
                End If
                If problemas.Count = 0 Then
                ' Resolves to the typed overload because t is declared as ExifMetadatosModelo; its
                ' multi-line failure text is added as a single problem entry.
                Dim resultadoValidacion = Me.Validate(t)
                If resultadoValidacion.IsValid = False Then
                    problemas.Add(resultadoValidacion.ErrorContent.ToString())
                End If
                End If
                If problemas.Count > 0 Then
                    Dim resultadoError As String
                    Using output As New StringWriter(CultureInfo.CurrentCulture)
                        output.WriteLine("----")
                    ' The header names this class and this method and gives the local time in the
                    ' current culture's full date/time pattern, so a logged message can be traced
                    ' to its source.
                    output.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    output.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    output.WriteLine("{0,-11} [{1}]", "Fecha local", DateTime.Now.ToString("F"))
                    output.WriteLine("----")
                        output.WriteLine("PROBLEMAS DE VALIDACION ")
                    If problemas.Count > 1 Then
                        output.WriteLine("Encontrados  {0} problemas", problemas.Count)
                    End If

                    Dim item As String
                        For Each item In problemas
                            output.WriteLine(item)
                        Next

                        output.Flush()
                        resultadoError = output.ToString()
                    End Using
                    ' Returns WPF's ValidationResult rather than ValidationResult2026, because the
                    ' override must match the base signature.
                    resultado = New ValidationResult(False, resultadoError)
                End If
            Return resultado
        End Function

#Region "Gestión interna de LIBERACIONES sobre Disposable Pattern"
            'Regiás válodas/recomendadas para llamadas internas SIN necesidad de entrar en el objeto
            'Si ya está liberado NO entra

#Region "Gestión interna de LIBERACIONES - Interface System.IDisposable"
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' paramQuienMeLLama True means an explicit Dispose call. The flag is set first so repeated
        ''' calls do nothing, then the stored result is released, which makes IsValid return False
        ''' afterwards. With False nothing is touched.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                'Quien me llama es un proceso normal y por lo tanto
                ' - Entro en el objeto
                ' - libero recursos administrados administrados (objetos) a los que esté referenciando
                ' - libero otros recursos (bloqueo sobre ficheros, conexiones, ...)

                ' Se marca el valor como liberado. Si ya estaba marcado NO libera recursos administrados
                    Me.campoDisposedValue = True

                'Objetos que... este objeto C/U - USA
                    If Not Me.ResultadoValidacion Is Nothing Then
                        Me.ResultadoValidacion = Nothing
                    End If
                Else
                'Quien me llama es el finalizador (Destructor).
                'No debo entrar en las VARIABLES porque ya han sido eliminadas por el GC
                End If
            End If
        End Sub

        ' NO CAMBIAR ESTE CÓDIGO. COLOCAR EL CÓDIGO DE LIMPIEZA DE RECURSOS EN EL MÉTODO "Dispose(disposing As Boolean)"
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' SuppressFinalize tells the GC that this instance needs no finalization once it has
            ' been disposed explicitly.
            GC.SuppressFinalize(Me)
        End Sub

    ''' <summary>
    ''' Backing flag for IsDisposed; only Dispose(True) sets it.
    ''' </summary>
    Private campoDisposedValue As Boolean
#End Region

#End Region

    End Class

End Namespace
