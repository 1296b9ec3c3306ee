Imports System.IO
Imports System.Globalization
Namespace Util.Lanzar
    Public NotInheritable Class WpfLanzarNotepad

#Region "Constructor"
        Private Sub New()
        End Sub
#End Region
        ''' <summary>
        ''' An empty text produces a zero-byte temp file, which the overload rejects. Notepad then
        ''' opens without a file, and the returned result is invalid.
        ''' </summary>
        Public Shared Function TryLanzarNotepad() As ValidationResult2026
            Return MostarTextoToNotePad(String.Empty)
        End Function

        ''' <summary>
        ''' A null, missing or zero-byte file gives an invalid result, yet Notepad is still opened
        ''' without a file. Only unexpected errors are thrown, wrapped in InvalidOperationException.
        ''' </summary>
        Public Shared Function TryLanzarNotepad(ByVal NombreFicheroTextoFI As FileInfo) As ValidationResult2026

            ' Acts as a constant True for the comparison below.
            Dim siExiste As Boolean = True

            '-- Localizo el programa de Notepad 
            Dim miFIcalculadora = New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "notepad.exe"))

            '-- Evaluo si existe el fichero.
            If miFIcalculadora.Exists = False Then
                Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine("No encuentro El fichero [NotePad.exe]")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", miFIcalculadora.FullName)
                    sw.Flush()
                    Return New ValidationResult2026(False, sw.ToString)
                End Using
            End If

            '----- Por seguridad inicializo la variable
            Dim mRDO = New ValidationResult2026(True, Nothing)
            Try
                '----- El parámetro de entrada es correcto
                If NombreFicheroTextoFI Is Nothing Then
                    ' A null argument is reported in the result, not thrown.
                    mRDO = New ValidationResult2026(False, "Problema - Parámetro 'NombreFicheroTextoFI' con valor Nothing")
                Else
                    '------ Evalúo si existe 

                    Dim mExiste As Boolean
                    mExiste = NombreFicheroTextoFI.Exists
                    '--- Evaluo si existe 
                    If mExiste = False Then
                        Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                            sw.WriteLine("El fichero NO existe en el disco")
                            sw.WriteLine("Nombre completo del fichero:")
                            sw.WriteLine(" [{0}] ", NombreFicheroTextoFI.FullName)
                            sw.Flush()
                            mRDO = New ValidationResult2026(False, sw.ToString)
                        End Using
                    Else
                        If (mExiste = siExiste) Then
                            ' A file that exists but has zero bytes is treated as invalid input.
                            If (NombreFicheroTextoFI.Length = 0) Then
                                Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                                    sw.WriteLine("El fichero SI existe en el disco pero esta vacío")
                                    sw.WriteLine("Nombre completo del fichero:")
                                    sw.WriteLine(" [{0}] ", NombreFicheroTextoFI.FullName)
                                    sw.Flush()
                                    mRDO = New ValidationResult2026(False, sw.ToString)
                                End Using
                            End If
                        End If
                    End If
                End If

                '----- Se puede o no Lanzar el fichero

                If mRDO.IsValid = True Then
                    ' Reached only when the file exists and is not empty, so NombreFicheroTextoFI
                    ' is not Nothing when its FullName is read below.
                    Using proceso = New Process()
                        With proceso
                            '----- Intento abrir el fichero con el Notepad 
                            .StartInfo.FileName = miFIcalculadora.FullName
                            .StartInfo.Arguments = NombreFicheroTextoFI.FullName
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With
                    End Using
                Else
                    ' Invalid input still opens Notepad, just without a file; mRDO stays invalid
                    ' and is returned.
                    Using TareaCQS = New Util.Command.InternetProcessStartUrlCommnad()
                        TareaCQS.Execute(miFIcalculadora.FullName)
                    End Using
                End If

            Catch ex As Exception
                Using sw = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                    sw.WriteLine($"ERROR EN: >{Reflection.MethodBase.GetCurrentMethod().Module.Name}>{Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}>{Reflection.MethodBase.GetCurrentMethod().Name}")
                    sw.WriteLine("FECHA (UTC)  : " & DateTime.Now.ToUniversalTime().ToString(CultureInfo.CurrentCulture))
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("Ni idea ")
                    sw.WriteLine("MENSAJE DEL SISTEMA : ")
                    sw.WriteLine(ex.Message)
                    sw.Flush()
                    ' Throwing inside the Using still disposes the writer, because the message has
                    ' already been taken with ToString.
                    Throw New InvalidOperationException(sw.ToString, ex)
                End Using
            End Try

            Return mRDO

        End Function
        ''' <summary>
        ''' Lanza un texto en el Notepad
        ''' </summary>
        ''' <param name="unTexto"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' La idea consiste en crear un fichero temporal, grabar en el 
        ''' el texto y lanzarlo con el NotePad
        ''' 
        ''' El tema del borrado del fichero - creo que no deja tiempo
        ''' para el lanzamietno del Notepad.
        '''  Car fuerza una espera antes de borrar el fichero
        ''' </remarks>
        Public Shared Function MostarTextoToNotePad(ByVal unTexto As String) As ValidationResult2026
            '---- Nombre del fichero temporal

            Dim ficheroTemporal = New FileInfo(Path.GetTempFileName())
            ' Path.GetTempFileName already creates a zero-byte file in the temp folder, so the
            ' directory check below normally finds it existing.
            Dim mRDO As ValidationResult2026

            '---- Compruebo si el directorio existe y en caso negativo lo creo.
            Dim laCreacionDelDirectorio = False

            '---- Evalúo si el directorio temporal ya existe 
            If ficheroTemporal.Directory.Exists = False Then
                '---- No existe. Suscribo la creación
                ficheroTemporal.Directory.Create()
                ' Remembered so that only a directory created here is removed afterwards.
                laCreacionDelDirectorio = True
            End If
            '--- Grabo el fichero
            Using TareaCQS = New StreamWriter(ficheroTemporal.FullName, False)
                ' A Nothing text writes nothing, leaving the file empty, and TryLanzarNotepad will
                ' then report it as invalid.
                TareaCQS.Write(unTexto)
                TareaCQS.Flush()
            End Using
            '----- Me aseguro de que sale a delante el Lanzamiento del Notepad 

            '--- Lanzamiento del Notepad
            mRDO = TryLanzarNotepad(ficheroTemporal)
            ' Busy-waits three seconds before deleting the file, giving Notepad time to open it.
            ' The calling thread is blocked for the whole wait.
            Dim LasTres = Date.Now.AddSeconds(3)
            Do
            Loop While DateTime.Compare(Date.Now, LasTres) < 0
            '---- Borro el fichero temporal para no dejar basura
            ficheroTemporal.Delete()
            ' Delete(False) throws if the directory is not empty.
            If laCreacionDelDirectorio = True Then
                ficheroTemporal.Directory.Delete(False)
            End If
            ' The result is TryLanzarNotepad's; the wait and cleanup do not change it.
            Return mRDO
        End Function
    End Class
End Namespace
