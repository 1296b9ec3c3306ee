Imports System.IO
Imports Dll_Infraestructura2026.Util.NomFic

Namespace Util.IO.Varios

Public Class FileCopy2024Cqs_Bak :
    Inherits UnaParejaFicherosFI

    ''' <summary>
    ''' Always returns "FileCopy2024Cqs_Bak", because the name comes from the class that declares
    ''' the getter.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name
        End Get
    End Property
    ''' <summary>
    ''' The constructor does nothing of its own, so the inherited file pair stays as the base
    ''' class's parameterless constructor leaves it; callers reach it only through CreateNew.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' The instance it returns has no files passed in, so ExecuteTrabajo on it works with whatever
    ''' pair the base class holds.
    ''' </summary>
    Public Shared Function CreateNew() As FileCopy2024Cqs_Bak
        Return New FileCopy2024Cqs_Bak
    End Function

    ''' <summary>
    ''' Both FileInfo objects go straight to the base class, and ExecuteTrabajo reads them back
    ''' through FicheroViejoFI and FicheroNuevoFI.
    ''' </summary>
    Public Sub New(paramValorEntradaNombreFicheroViejoFI As FileInfo, paramValorEntradaNombreFicheroNuevoFI As FileInfo)
        MyBase.New(paramValorEntradaNombreFicheroViejoFI, paramValorEntradaNombreFicheroNuevoFI)
    End Sub

    ''' <summary>
    ''' No progress reporting and no cancellation: the only way out of the retry loop is success, a
    ''' non-IO exception, or the two-minute deadline.
    ''' </summary>
    Public Sub ExecuteTrabajo()
        ' The copy itself is stateless and shared; this instance only supplies the pair and the
        ' Key that tags the report, and it stores the returned result through the inherited
        ' SetResultadoValidacion.
        Me.SetResultadoValidacion = FileCopy2024Cqs_Bak.ProcesoCopyTres(Me.FicheroViejoFI,
                                                           Me.FicheroNuevoFI, Me.Key)
    End Sub

    ''' <summary>
    ''' Unlike FileCopy2024Cqs, a target equal to the source is not rejected up front. That case
    ''' reaches File.Copy, and its outcome depends on which exception File.Copy raises.
    ''' </summary>
    Private Shared Function ProcesoCopyTres(paramNombreFicheroViejoFI As FileInfo,
                                  paramNombreFicheroNuevoFI As FileInfo,
                                  paramKey As String) As ValidationResult2026
        ' This one value drives both the retry deadline and the minute counts printed in the lock
        ' reports, so changing it changes both together.
        Dim lc_minutosMaximoBloqueoDelFichero As Integer = 2
        Dim campoResultadoDelProceso As String
        Dim lc_validacion As Boolean
        Dim lc_FicheroYaCopiado As Boolean
        Dim lc_hayQueLiberarElFichero As Boolean
        ' Starts as False, so the lock warning below is written only on the first IOException.
        Dim lc_hayQueAlertarSobreElBloqueoDelFichero As Boolean

        ' With either file missing, nothing on disk is touched: the method returns an invalid
        ' result whose text says which side was null.
        If paramNombreFicheroViejoFI Is Nothing OrElse
                paramNombreFicheroNuevoFI Is Nothing Then

            Using lc_salida As New StringWriter
                lc_salida.WriteLine("ERROR")
                ' Inside this shared function, DeclaringType.Name yields the class name and the
                ' method Name yields ProcesoCopyTres, so the report identifies itself without
                ' hard-coded text.
                lc_salida.WriteLine("Clase.. [{0}]", System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name)
                lc_salida.WriteLine("Función [{0}]", Reflection.MethodInfo.GetCurrentMethod().Name)
                lc_salida.WriteLine("Proceso de copia de ficheros")
                If paramNombreFicheroViejoFI Is Nothing Then
                    lc_salida.WriteLine("El fichero VIEJO tiene un valor null")
                Else
                    lc_salida.WriteLine("Fichero viejo.. [{0}]",
                                 paramNombreFicheroViejoFI.FullName)
                End If
                If paramNombreFicheroNuevoFI Is Nothing Then
                    lc_salida.WriteLine("El fichero NUEVO tiene un valor null")
                Else
                    lc_salida.WriteLine("Fichero nuevo.. [{0}]",
                                 paramNombreFicheroNuevoFI.FullName)
                End If
                lc_salida.WriteLine("/Eof")
                lc_salida.Flush()
                campoResultadoDelProceso = lc_salida.ToString
            End Using
            Return New ValidationResult2026(False,
                                campoResultadoDelProceso)
        End If
        ' New FileInfo objects are built from the paths, so a later reassignment of
        ' name_FicheroCopia, for a generated name, never changes the caller's objects.
        Dim name_FicheroOriginal As New FileInfo(paramNombreFicheroViejoFI.FullName)
        Dim name_FicheroCopia As New FileInfo(paramNombreFicheroNuevoFI.FullName)
        Dim lc_nuevoNombreDeFichero As String = String.Empty

        ' A single writer collects the report for every path below, including the outer catch, so
        ' the returned text always covers the steps that ran.
        Using lc_salida As New StringWriter
            ' Catches failures outside the copy loop, such as the unique-name step, so a report
            ' and an invalid result are still returned.
            Try
                Dim lc_System_Stopwatch As New Stopwatch()
                Call lc_System_Stopwatch.Start()
                Dim StatusCopiado As Boolean = False
                lc_hayQueLiberarElFichero = False

                Dim ExcepcionTypeOnly As Boolean = False
                Dim ExcepcionMsg As String = String.Empty
                campoResultadoDelProceso = String.Empty

                lc_FicheroYaCopiado = False
                ' The deadline includes the time spent generating a unique name.
                Dim lc_At As DateTime = DateTime.Now.AddMinutes(lc_minutosMaximoBloqueoDelFichero)
                ' This starts out True, and only the checks after the loop set the final value.
                lc_validacion = True

                lc_salida.WriteLine("* Proceso Copy")

                lc_salida.WriteLine("a) Control del nombre (nuevo)")
                ' When the target already exists, it is handed to the unique-name helper, and the
                ' helper's generated name becomes the copy target from here on; the report records
                ' both names.
                If name_FicheroCopia.Exists Then
                    Using vc_dll As FileGenerarNombreUnicoCqs2025 = FileGenerarNombreUnicoCqs2025.CreateNew
                        lc_salida.WriteLine("Problema con el nombre")
                        lc_salida.WriteLine(" Colisión   - Nombre (nuevo) ya existe en el disco")
                        lc_salida.WriteLine(" Colisión   - Para evitar colisiones se ha generado un nuevo nombre de fichero")
                        lc_salida.WriteLine(" Colisión   - Nombre que existe ... [{0}] ", name_FicheroCopia.Name)
                        vc_dll.EntradaNombreOriginalFI = name_FicheroCopia
                        vc_dll.Execute()
                        name_FicheroCopia = New FileInfo(vc_dll.SalidaNombreFicheroGeneradoFI.FullName)
                        lc_salida.WriteLine(" Colisión   - Nombre nuevo generado [{0}] ", name_FicheroCopia.Name)
                    End Using
                Else
                    lc_salida.WriteLine("Nombre (nuevo) OK")
                End If
                lc_salida.WriteLine("b) Proceso Copy iniciado")
                ' Each pass tries the copy once. The loop ends on success, on an exception outside
                ' the filtered IOException case, or at the deadline check. With a 200 ms pause
                ' after each locked attempt, two minutes allow at most about 600 attempts.
                Do
                    Try
                        ' overwrite:=False means an existing target is never replaced.
                        System.IO.File.Copy(name_FicheroOriginal.FullName, name_FicheroCopia.FullName, overwrite:=False)
                        ' On success these flags mark the outcome for the branches after the loop:
                        ' the final branch reads lc_hayQueLiberarElFichero as OK, and
                        ' ExcepcionTypeOnly is cleared.
                        StatusCopiado = True
                        lc_hayQueLiberarElFichero = True
                        lc_FicheroYaCopiado = False
                        ExcepcionTypeOnly = False
                    Catch ex As IOException When Not (TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException)
                        Threading.Thread.Sleep(200)
                        StatusCopiado = False
                        lc_hayQueLiberarElFichero = False
                        ' The flag records that the latest attempt hit an IOException. A later
                        ' success clears it, so the blocking report below appears only when the
                        ' last attempt failed.
                        lc_FicheroYaCopiado = True
                        ExcepcionTypeOnly = False
                        If lc_hayQueAlertarSobreElBloqueoDelFichero = False Then
                            lc_hayQueAlertarSobreElBloqueoDelFichero = True
                            ' The message is written only once per call, however many retries
                            ' follow.
                            lc_salida.WriteLine("PROBLEMA - Fichero [{0} Bloqueado [{1}] - Intentarlo borrarlo otra vez ", name_FicheroCopia.Name, ex.Message)
                        End If
                    Catch ex As Exception
                        ' Leaving the loop here sets ExcepcionTypeOnly and clears
                        ' lc_hayQueLiberarElFichero. Both the error block and the else branch of
                        ' the final check then write text, and the result is False.
                        ExcepcionMsg = ex.Message
                        StatusCopiado = True
                        lc_hayQueLiberarElFichero = False
                        ExcepcionTypeOnly = True
                    End Try

                    ' Checked after every failed attempt. Past the deadline it
                    ' clears lc_hayQueLiberarElFichero, and the final branch below reads that as a
                    ' failure.
                    If StatusCopiado = False AndAlso lc_At < DateTime.Now Then
                        ' Setting StatusCopiado to True only ends the loop; the cleared
                        ' lc_hayQueLiberarElFichero is what marks this exit as a failure.
                        StatusCopiado = True
                        lc_hayQueLiberarElFichero = False
                    End If
                Loop While StatusCopiado = False

                ' FileInfo caches Exists. Without Refresh, a copy made after the object was
                ' created would still read as missing.
                name_FicheroCopia.Refresh()
                lc_salida.WriteLine("Proceso Copy Finalizado")

                Call lc_System_Stopwatch.Stop()
                Dim lc_Recorrido As TimeSpan = lc_System_Stopwatch.Elapsed
                ' Worked example: an elapsed time of 75.4 s gives Minutes 1, Seconds 15 and
                ' Milliseconds 400, and 400 \ 10 = 40, so the text is 01:15.40.
                Dim lc_Tiempo As String = String.Format("{0:00}:{1:00}.{2:00}", lc_Recorrido.Minutes, lc_Recorrido.Seconds, lc_Recorrido.Milliseconds \ 10)
                If lc_FicheroYaCopiado Then
                    lc_salida.WriteLine("PROBLEMA - El fichero ha estado bloqueado por otro proceso")
                    lc_salida.WriteLine(" Tiempo máximo que se permite el bloqueo [{0}] minutos", lc_minutosMaximoBloqueoDelFichero)
                    lc_salida.WriteLine(" Tiempo que ha durado el bloqueo........ [{0}]", lc_Tiempo)
                End If


                ' This block is written only when the loop ended on an exception that was not a
                ' filtered IOException; its message is the one kept from that catch.
                If ExcepcionTypeOnly Then
                    lc_salida.WriteLine(" * Copiado ERROR ***")
                    lc_salida.WriteLine("[{0}] - Proceso de copia y borrado de ficheros", paramKey)
                    lc_salida.WriteLine(" Proceso Copy SI, si ha registrado errores")
                    lc_salida.WriteLine(" El error reportado es: [{0}] ", ExcepcionMsg)
                    lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                    lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                    lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                    lc_salida.WriteLine(" /Eof")
                    lc_validacion = False
                End If

                ' This relies on the Refresh above. It reports a failure whenever the target is
                ' absent, including after a timeout or a non-IO exception, so more than one error
                ' block can appear in the same report.
                If name_FicheroCopia.Exists = False Then
                    lc_salida.WriteLine(" * Copiado ERROR ***")
                    lc_salida.WriteLine("[{0}] - Proceso de copia y borrado de ficheros", paramKey)
                    lc_salida.WriteLine(" Proceso Copy No ha registrado errores")
                    lc_salida.WriteLine(" Problema, el fichero ha debido copiarse pero el fichero copia no figura en el disco")
                    lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                    lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                    lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                    lc_salida.WriteLine(" /Eof ")
                    lc_validacion = False
                End If

                ' This branch runs last and sets lc_validacion either way, so it decides the
                ' returned flag over the two checks above.
                If lc_hayQueLiberarElFichero Then
                    'Operaciones terminadas en OK
                    lc_salida.WriteLine("Copiado OK")
                    ' DirectoryName is the source folder; the target may sit in another folder,
                    ' and only its name is printed.
                    lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                    lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                    lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                    lc_validacion = True
                Else
                    ' The report text refers to a lock that outlasted the deadline, but this
                    ' branch also runs after a non-IO exception, since both leave
                    ' lc_hayQueLiberarElFichero False.
                    lc_salida.WriteLine("ERROR en el copiado ERROR")
                    lc_salida.WriteLine(" El bloqueo del fichero continua después de [{0}] minutos", lc_minutosMaximoBloqueoDelFichero)
                    lc_salida.WriteLine(" Fichero bloqueado... [{0}]", name_FicheroCopia.FullName)
                    lc_salida.WriteLine(" Tiempo que ha durado el bloqueo... [{0}]", lc_Tiempo)
                    lc_salida.WriteLine(" Fichero NO ha sido borrado por seguir bloqueado")
                    lc_validacion = False
                End If
            Catch ex As Exception
                ' Reached, for example, when the unique-name step throws. name_FicheroCopia still
                ' holds the original target unless the generated name had already been assigned.
                lc_salida.WriteLine(" * Copiado ERROR ***")
                lc_salida.WriteLine("[{0}] - Proceso de copia y borrado de ficheros", paramKey)
                lc_salida.WriteLine(" Ha habido un error inesperado")
                lc_salida.WriteLine(" El error reportado es: [{0}] ", ex.Message)
                lc_salida.WriteLine(" Ruta.... [{0}\]", name_FicheroOriginal.DirectoryName)
                lc_salida.WriteLine(" Viejo... [{0}]", name_FicheroOriginal.Name)
                lc_salida.WriteLine(" To Nuevo [{0}]", name_FicheroCopia.Name)
                lc_salida.WriteLine(" /Eof")
                lc_validacion = False
            End Try

            ' The writer is flushed and read inside the Using block, because its text is no longer
            ' available once it is disposed.
            lc_salida.Flush()
            campoResultadoDelProceso = lc_salida.ToString
        End Using
        ' The flag comes from whichever path ran last: the final branch on normal completion, or
        ' the outer catch.
        Return New ValidationResult2026(lc_validacion,
                                campoResultadoDelProceso)
    End Function
End Class
End Namespace
