Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Globalization


Namespace Util.IO.Generadores

    ''' <summary>
    ''' Self-test for GeneradorNombreFicheroParaCopias that creates real files under
    ''' F:\Borrar\Pruebas and asks the generator for successive copy names. It returns a text log in
    ''' which every "Problema" block marks a name that differed from the expected one.
    ''' </summary>
    Public Class GeneradorNombreFicheroParaCopiasTest

        ''' <summary>
        ''' Returns the log instead of throwing on a mismatch, so a caller must search the text for
        ''' "Problema" to detect failure. An exception from any file step propagates out before the
        ''' deletion loop runs, leaving the files created so far on disk.
        ''' </summary>
        Shared Function Test() As String

            ' Dejar un tiempo minimo de algunos milisegundos para dar tiempo a
            ' actualizar las cosas del FileInfo.FullName

            Dim milisegundos As Integer = 100

            ' One generator instance serves every step, and each result is read back through
            ' NombreCompletoFicheroGeneradoFileInfo straight after the call that produced it.
            Using generador As New GeneradorNombreFicheroParaCopias

                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    ' Collects every file the test creates so the loop at the end can delete them.
                    ' A seed file that already existed is never added, so it survives the run.
                    Dim listaParaBorrar As New List(Of System.IO.FileInfo)

                    ' The class name comes from the running method's declaring type, so it always
                    ' reads GeneradorNombreFicheroParaCopiasTest.
                    sw.WriteLine("Iniciando el test de la clase {0}", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    sw.WriteLine("Fecha y hora                  {0}", DateTime.Now.ToString("u", CultureInfo.CurrentCulture))
                    sw.WriteLine("--------------------------------------------------")

                    ' borrar.jms is the seed; the expected names below assume no earlier copies of
                    ' it remain in this folder.
                    Dim fi As New FileInfo("F:\Borrar\Pruebas\borrar.jms")
                    ' fi.Directory is the folder part of the seed path; it is the folder that may
                    ' be created and later removed.
                    Dim miDirectorio As System.IO.DirectoryInfo = fi.Directory
                    ' Records whether this run created the folder, so only a folder it created is
                    ' removed at the end.
                    Dim borradoDirectorioAlFinal As Boolean = False         ' Control

                    ' The seed is written only when missing, and the folder is created first when
                    ' it too is missing.
                    If Not fi.Exists Then
                        If Not miDirectorio.Exists Then
                            miDirectorio.Create()
                            sw.WriteLine("Creando el directorio {0}", miDirectorio.FullName)
                            borradoDirectorioAlFinal = True
                        End If
                        ' The True argument opens in append mode, so a leftover file is extended
                        ' instead of replaced.
                        Using escritorrr = New System.IO.StreamWriter(fi.FullName, True)
                            escritorrr.Write("Hola caracola")
                        End Using

                        listaParaBorrar.Add(fi)
                    End If

                    ' El primero de todos
                    generador.GenerarNombreFicheroParaCopia(fi)
                    ' The first copy name is expected to be the seed's base name plus " - copia",
                    ' with the extension kept.
                    Dim nombrecomp As FileInfo = generador.NombreCompletoFicheroGeneradoFileInfo
                    Thread.Sleep(milisegundos)

                    ' Each generated name is written to disk before the next request, because the
                    ' expected sequence counts on the previous copy already existing: copia, then
                    ' copia (2), then (3) and so on.
                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)

                    ' Compares Name only, so the folder part of the generated path is not checked.
                    If nombrecomp.Name <> "borrar - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If
                    ' With "borrar - copia.jms" now on disk, the same seed is expected to yield
                    ' "(2)" rather than repeat the first name.
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo


                    ' Counting restarts at (2) for the second name; no "(1)" form is expected
                    ' anywhere.
                    If nombrecomp.Name <> "borrar - copia (2).jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (2).jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)
                    ' Repeats the write-then-request cycle for (3), (4) and (5); each written name
                    ' joins the deletion list.
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    ' From here each check runs before the file for that name is written, so a
                    ' wrong name is still written and listed for deletion.
                    If nombrecomp.Name <> "borrar - copia (3).jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (3).jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (4).jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (4).jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (5).jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (5).jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)

                    ' Usar uno con números en el nombre

                    fi = New FileInfo("F:\Borrar\Pruebas\borrar - copia (3).jms")
                    ' The source is now a name that already holds a number, "borrar - copia
                    ' (3).jms", created earlier in this run; the test expects " - copia" appended
                    ' after the existing number.
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (3) - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (3) - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)
                    ' Once "borrar - copia (3) - copia.jms" exists, the number inside the name is
                    ' expected to rise to (4) instead of a new counter being added at the end.
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo


                    If nombrecomp.Name <> "borrar - copia (4) - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (4) - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (5) - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)

                    ' From here the source is the latest copy itself, so each step expects one
                    ' more " - copia" suffix: "(5) - copia" becomes "(5) - copia - copia", then
                    ' "(5) - copia - copia - copia".
                    fi = nombrecomp
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (5) - copia - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)

                    fi = nombrecomp
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (5) - copia - copia - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (5) - copia - copia - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)

                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    listaParaBorrar.Add(nombrecomp)

                    ' fi still names "borrar - copia (5) - copia - copia.jms". Since its copy with
                    ' three suffixes already exists, the expected result keeps the suffixes and
                    ' raises the number from (5) to (6).
                    generador.GenerarNombreFicheroParaCopia(fi)
                    nombrecomp = generador.NombreCompletoFicheroGeneradoFileInfo

                    If nombrecomp.Name <> "borrar - copia (6) - copia - copia - copia.jms" Then
                        sw.WriteLine("-------- Problema --------")
                        sw.WriteLine("Nombre Inicial        {0}", fi.Name)
                        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (6) - copia - copia - copia.jms")
                        sw.WriteLine("Nombre Generado       {0}", nombrecomp.Name)
                    End If

                    Thread.Sleep(milisegundos)


                    Using escritorrr = New System.IO.StreamWriter(nombrecomp.FullName, True)
                        escritorrr.Write("Hola caracola")
                    End Using

                    ' The last generated file is listed too, so every name produced in the run is
                    ' covered by the cleanup.
                    listaParaBorrar.Add(nombrecomp)

                    ' Antes de acabar borrar los ficheros generados
                    For Each f As System.IO.FileInfo In listaParaBorrar
                        ' File.Exists queries the disk afresh, whereas FileInfo.Exists can return
                        ' a value cached when the object was first checked.
                        If System.IO.File.Exists(f.FullName) Then
                            System.IO.File.Delete(f.FullName)
                            Thread.Sleep(milisegundos)
                        End If
                    Next
                    ' DirectoryInfo.Delete without arguments removes only an empty folder and
                    ' throws IOException otherwise, so it relies on every created file having been
                    ' deleted above.
                    If borradoDirectorioAlFinal Then
                        sw.WriteLine("Eliminado directorio  {0}", miDirectorio.FullName)
                        miDirectorio.Delete()
                    End If

                    sw.WriteLine("Terminado")
                    sw.Flush()
                    ' Returns inside both Using blocks; the writer and the generator are disposed
                    ' as the method exits.
                    Return sw.ToString()
                End Using

            End Using

        End Function


    End Class
End Namespace
