Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Infraestructura2026.Util.Exif

''' <summary>
''' Checks an ExifMetadatosModelo for a photo being edited. A WPF binding calls Validate, which
''' type-checks the value and then runs Validate2026. All errors are stored in the base-class
''' dictionary.
''' </summary>
Public NotInheritable Class PruebaValidatioRule
    Inherits ValidationRuleBase2026
    Sub New()
        MyBase.New
    End Sub
    ''' <summary>
    ''' Errors go into the base-class dictionary, which this method never clears; Validate clears
    ''' it first, so a binding's later run does not keep the errors of an earlier one.
    ''' </summary>
    Public Function Validate2026(paramFechaTomaExif As ExifMetadatosModelo) As ValidationResult2026
        If paramFechaTomaExif.RutaEntradaFI Is Nothing Then
            AddUnError("RutaEntradaFI", "Regla de negocio: La ruta de la [Imagen original] no puede ser NULL, Empty o WhiteSpace, debe existir")
        Else
            ' The source photo must already exist on disk.
            If Not paramFechaTomaExif.RutaEntradaFI.Exists Then
                AddUnError("RutaEntradaFI", "Regla de negocio: la [Imagen original] SI debe existir en disco, PROBEMA. NO EXISTE")
            End If

        End If

        ' RutaSalidaFI
        If paramFechaTomaExif.RutaSalidaFI Is Nothing Then
            ' With no output path and no input path there is nothing to derive the output
            ' from, so only an error is recorded.
            If paramFechaTomaExif.RutaEntradaFI Is Nothing Then
                AddUnError("RutaSalidaFI", "Regla de negocio: La ruta de la [Imagen modificada], no puede ser NULL, Empty o WhiteSpace, debe existir")
            Else
                Dim localRutaDestino As String
                ' Otherwise an output path is derived next to the input. For C:\fotos\img.jpg
                ' the directory is C:\fotos, which becomes C:\fotos\ plus img_modificada plus
                ' .jpg, giving C:\fotos\img_modificada.jpg.
                localRutaDestino = paramFechaTomaExif.RutaEntradaFI.DirectoryName
                ' Check if directory ends with a slash     
                If Not (localRutaDestino.EndsWith(Path.DirectorySeparatorChar)) Then
                    ' Appending the separator keeps the directory and the file name from
                    ' running together when DirectoryName has no trailing separator.
                    localRutaDestino = localRutaDestino & Path.DirectorySeparatorChar
                End If
                Dim localnombreDeFicheroSinExtension As String = Path.GetFileNameWithoutExtension(paramFechaTomaExif.RutaEntradaFI.FullName)
                Dim localExtension As String = Path.GetExtension(paramFechaTomaExif.RutaEntradaFI.FullName)
                Dim localNuevoNombreconExtension As String = String.Format("{0}_modificada", localnombreDeFicheroSinExtension)
                Dim localNombreTotal As String = String.Format("{0}{1}{2}", localRutaDestino, localNuevoNombreconExtension, localExtension)

                ' The derived path is written back into the model, so this validation changes
                ' the object it checks.
                paramFechaTomaExif.RutaSalidaFI = New Global.System.IO.FileInfo(localNombreTotal)
            End If
            ' This existence check runs only when the output path was missing and has just
            ' been derived. An RutaSalidaFI supplied by the caller is not tested for
            ' existence.
            If paramFechaTomaExif.RutaSalidaFI IsNot Nothing AndAlso paramFechaTomaExif.RutaSalidaFI.Exists Then
                AddUnError("RutaSalidaFI", "Regla de negocio: la [Imagen modificada] NO debe existir en disco pero SI EXISTE")
            End If
        End If
        ' The comparison runs only when both paths are known. The empty Then branch skips it
        ' otherwise.
        If paramFechaTomaExif.RutaEntradaFI Is Nothing OrElse
            paramFechaTomaExif.RutaSalidaFI Is Nothing Then
        Else
            ' Full paths are compared ignoring case under the current culture. A clash is
            ' recorded under both property keys, so both keys carry the same message.
            If String.Equals(paramFechaTomaExif.RutaEntradaFI.FullName, paramFechaTomaExif.RutaSalidaFI.FullName, StringComparison.CurrentCultureIgnoreCase) Then
                AddUnError("RutaEntradaFI", "Regla de negocio: los nombres de los ficheros de [Imagen original]  y de la [Imagen modificada] deben ser diferentes")
                AddUnError("RutaSalidaFI", "Regla de negocio: los nombres de los ficheros de [Imagen original]  y de la [Imagen modificada] deben ser diferentes")
            End If
        End If

        ' decoder
        If paramFechaTomaExif.decoderLectura Is Nothing Then
            ' The decoder, frame and metadata objects are each checked only for null.
            AddUnError("decoderLectura", "Regla de negocio: El objeto [BitmapDecoder] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir")
        End If
        'frame
        If paramFechaTomaExif.frameLectura Is Nothing Then
            AddUnError("frameLectura", "Regla de negocio: El objeto [BitmapFrame] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir")
        End If
        'metadata
        If paramFechaTomaExif.metadataLectura Is Nothing Then
            AddUnError("metadataLectura", "Regla de negocio: El objeto [BitmapMetadata] de la imagen, no puede ser NULL, Empty o WhiteSpace, debe existir")
        End If


        'Comprovar el valor que hija de la funció
        Dim localResultado As ValidationResult2026 = ValidationResult2026.ValidResult
        ' Any stored error makes the result invalid, with every message from
        ' GetListaErroresToString as its content. Otherwise a fresh ValidResult is returned.
        If MyBase.HasErrors Then
            Dim localListaErrores As String = MyBase.GetListaErroresToString
            localResultado = New ValidationResult2026(False, localListaErrores)
        End If
        Return localResultado
    End Function
    ''' <summary>
    ''' Funció que interceptada e reg0la que s'ha publicat en el Binding.ValidationRules
    ''' </summary>
    ''' <param name="paramValue">Un Objecte que s'ha de validar</param>
    ''' <param name="paramCultureInfo">Información sobre la cultura</param>
    ''' <returns></returns>
    Public Overrides Function Validate(ByVal paramValue As Object, ByVal paramCultureInfo As CultureInfo) As ValidationResult

        ' This is WPF's ValidationResult, distinct from ValidationResult2026. It stays
        ' ValidResult unless errors are found.
        Dim localResultado As ValidationResult = ValidationResult.ValidResult
        ' The binding reuses this instance, so the errors of its last run are dropped first.
        MyBase.Clear()
        ' Starts as an empty model and is replaced by the cast value when the cast succeeds.
        Dim localObjAvalidar = New ExifMetadatosModelo
        ' A null culture falls back to the current culture for the message writers.
        If paramCultureInfo Is Nothing Then
            paramCultureInfo = CultureInfo.CurrentCulture
        End If
        ' A null value is recorded as an error. Both the cast and Validate2026 require
        ' HasErrors to be False, so this error skips them.
        If paramValue Is Nothing Then
            Dim localMsg As String
            Using swMensajesError As New StringWriter(paramCultureInfo)
                swMensajesError.WriteLine("ERROR - Regla de negocio, El objeto a validar No puede tener un valor [NULL]")
                swMensajesError.WriteLine("Regla de negocio: El objeto [paramValue] debe contener un objeto [ExifCargaDatosDeMetadatos]")
                swMensajesError.WriteLine("Problema: En realidad contiene un valor [Nothing] ")
                swMensajesError.Flush()
                localMsg = swMensajesError.ToString
            End Using
            MyBase.AddUnError("paramValue", localMsg)

        End If

        'Continuem
        If Not (MyBase.HasErrors) Then
            If Not (MyBase.HasErrors) Then
                Try
                    ' CType throws InvalidCastException when paramValue is not an
                    ' ExifMetadatosModelo. The error is recorded and validation goes no
                    ' further.
                    localObjAvalidar = CType(paramValue, ExifMetadatosModelo)
                Catch ex As Exception
                    Dim localMsg As String
                    Using swMensajesError As New StringWriter(paramCultureInfo)
                        swMensajesError.WriteLine("Problemas de conversión")
                        swMensajesError.WriteLine("ERROR - Regla de negocio, El objeto a validar Debe ser sel tipo [ExifCargaDatosDeMetadatos]")
                        swMensajesError.WriteLine("Regla de negocio: El objeto [paramValue] debe contener un objeto [ExifCargaDatosDeMetadatos]")
                        swMensajesError.WriteLine("Problema: En realidad contiene un objeto del tipo : {0}", paramValue.GetType())
                        swMensajesError.WriteLine("Problema: {0}", ex.Message)
                        swMensajesError.Flush()
                        localMsg = swMensajesError.ToString
                    End Using
                    MyBase.AddUnError("objAvalidar", localMsg)
                End Try
            End If
        End If
        ' Si la propietat es tipus correcto, possar aki les regles de negoci que calgossin
        ' Si va bé que hagi comprovacions de la propietat
        If Not (MyBase.HasErrors) Then
            ' Validate2026 has already recorded its individual errors on this instance. Its
            ' combined text, added under objAvalidar, therefore appears in the report
            ' alongside them.
            Dim localValidationResult2026 As ValidationResult2026 = Validate2026(localObjAvalidar)
            If Not localValidationResult2026.IsValid Then
                MyBase.AddUnError("objAvalidar", localValidationResult2026.ErrorContent.ToString)
            End If
        End If
        If HasErrors Then
            Dim localTextoDeErrores As String
            Using swMensajesError As New StringWriter(CultureInfo.CurrentCulture)
                swMensajesError.WriteLine("----")
                swMensajesError.WriteLine("{0,-11} [{1}]", "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                swMensajesError.WriteLine("{0,-11} [{1}]", "Función", System.Reflection.MethodBase.GetCurrentMethod().Name)
                ' Date.Now.ToString("F") uses the current culture's long date and time format.
                swMensajesError.WriteLine("{0,-11} [{1}]", "Fecha local", Date.Now.ToString("F"))
                swMensajesError.WriteLine("----")
                swMensajesError.WriteLine("PROBLEMAS DE VALIDACION ")
                ' Count is the number of property keys, not of messages. Errors under
                ' RutaEntradaFI and RutaSalidaFI give Count 2 and the line "Encontrados 2
                ' problemas", however many messages each key holds.
                If (MyBase.Count > 1) Then
                    swMensajesError.WriteLine("Encontrados  {0} problemas", MyBase.Count)
                End If
                If (MyBase.HasErrors) Then
                    swMensajesError.WriteLine(MyBase.GetListaErroresToString())
                End If
                swMensajesError.Flush()
                localTextoDeErrores = swMensajesError.ToString
            End Using

            'Aquesta és la Regla
            localResultado = New ValidationResult(False, localTextoDeErrores)


        End If
        ' The returned report becomes the ErrorContent that WPF attaches to the binding's
        ' validation error.
        Return localResultado
    End Function
#Region "IDisposable Support"

    ''' <summary>
    ''' Función de IDisposable -bandera para detectar llamadas redundantes a dispose
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' Checks the base flag, then lets the base class clear the dictionary and dispose the
        ' lock. This class holds no extra state.
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                MyBase.Dispose(True)
            Else
                ' (paramQuienMeLLama )=> false, es que se , desde una llamada en el destruccto de la clase , Finalice()

            End If

        End If

    End Sub

#End Region


End Class
