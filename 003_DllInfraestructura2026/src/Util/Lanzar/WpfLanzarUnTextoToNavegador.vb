Imports System.IO
Imports System.Threading

Namespace Util.Lanzar
    Public NotInheritable Class WpfLanzarUnTextoToNavegador

        ''' <summary>
        ''' Private constructor: only shared members are used.
        ''' </summary>
        Private Sub New()
            '---- La clase es meramente estática. 
            '--- En Vb en las clases estáticas NO se accede por
            '   el constructor
            '   Pero lo ponemos por si acaso 
        End Sub

        ''' <summary>
        ''' Presenta la página por defecto tal y como está
        ''' definida en el disco. 
        ''' 
        ''' Lanza el navegador sin crear ningún fichero Temporal.
        ''' </summary>
        Public Shared Sub TryLanzarNavegadorPorDefecto()
            Try
                ' Exceptions from the delegate are rethrown unchanged.
                Lanzar.WpfLanzarNavegadorPorDefecto.TryLanzarNavegadorPorDefecto()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Crea un fichero temporal en el disco duro ,
        ''' crea un fichero HTML con la plantilla para mostrar
        ''' el texto que nos entra 
        ''' Lo graba en el fichero temporal.
        ''' lo lanza en el navegador por defecto 
        ''' con lo que el usuario puede ver el texto 
        ''' que le queremos presentar en el navegador 
        ''' por defecto que tenga en su sistema.
        ''' 
        ''' Y por eso se construye un HTML simple. 
        ''' </summary>
        ''' <param name="paramTexto"></param>
        ''' <returns></returns>
        Public Shared Function MostarTextoToNavegador(ByVal paramTexto As String) As ValidationResult2026
            '------ Creamos un fichero temporal con la extensión .html 
            Dim fiFichero As FileInfo = Nothing

            '----- Guardo en una variable el nombre del fichero 
            Dim fiFicheroNombre As String = Nothing
            Dim fiFicheroNombreSinExtension As String = Nothing

            Dim siCreoElDirectorio = False
            Dim diDirectorio As DirectoryInfo = Nothing

            Dim seHaProducidoError As Boolean = False

            ' This writer doubles as a step log: each step is written before it runs, so after a
            ' failure the text shows the last step reached. It becomes the logged entry and the
            ' result's ErrorContent.
            Using TareaCQS = New StringWriter(Globalization.CultureInfo.CurrentCulture)
                TareaCQS.WriteLine()
                TareaCQS.WriteLine("Clase : [{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                TareaCQS.WriteLine("Se encarga de mostrar un texto txt en el navegador por defecto")
                TareaCQS.WriteLine()
                Try
                    '---- Creamos el objeto  
                    TareaCQS.WriteLine("Fichero Temporal - Obtención del nombre")

                    ' Only the name is reused, with a .html extension; e.g. "tmpA1B2.tmp" leads to
                    ' "tmpA1B2.html" in the same folder.
                    fiFicheroNombre = Path.GetTempFileName()
                    File.Delete(fiFicheroNombre)
                    '--- Obtengo la ruta de la aplicacion
                    TareaCQS.WriteLine("Fichero Temporal - Obtengo la ruta de la aplicacion")

                    Dim rutaAplicacion As String

                    ' Despite the variable name, this is the temp folder, not the application
                    ' folder.
                    rutaAplicacion = Path.GetDirectoryName(fiFicheroNombre)

                    '---- Obtengo el directorio y el nombre del fichero 
                    TareaCQS.WriteLine("Fichero Temporal - Obtención del nombre (sin extension)")
                    fiFicheroNombreSinExtension = Path.GetFileNameWithoutExtension(fiFicheroNombre)

                    '----- Montando el nombre completo del fichero temporal 
                    TareaCQS.WriteLine("Fichero Temporal - Montando nombre completo")

                    fiFichero = New FileInfo(Path.Combine(rutaAplicacion, $"{fiFicheroNombreSinExtension}.html"))
                    '----- Parte II
                    TareaCQS.WriteLine("Fichero Temporal - [{0}] ", fiFichero.FullName)

                    '----- Evalúo si el directorio Existe
                    TareaCQS.WriteLine("Fichero Temporal - Comprobación de existencia de la ruta")
                    fiFichero.Refresh()
                    diDirectorio = fiFichero.Directory
                    ' Normally it already exists, because GetTempFileName created a file there.
                    If diDirectorio.Exists = False Then
                        diDirectorio.Create()
                        siCreoElDirectorio = True
                    End If

                    '------ Capturamos cada nombre para que no hubiera fichero
                    '------ tipo .Net .htmlname.html
                    TareaCQS.WriteLine("Fichero Temporal - Si el fichero existe borrarlo")
                    ' Removes a leftover .html with the same name before writing.
                    If fiFichero.Exists = True Then
                        fiFichero.Delete()
                    End If


                    '----------------------------------------
                    '--- Creando el Fichero HTML 
                    '----------------------------------------
                    TareaCQS.WriteLine("Montar una pagina HTML y escribir en ella el texto")
                    ' Code point 34 is the double quote, used to quote the HTML attribute values
                    ' below.
                    Dim Apostrofo As String = CChar(Char.ConvertFromUtf32(34))

                    Dim ContenidoHtml As String
                    '---- Fin de la definición del HTML
                    Using sw = New StringWriter()
                        sw.WriteLine()
                        sw.WriteLine("<!DOCTYPE html> ")

                        sw.WriteLine("<html lang = {0}spa{0} xml:lang = {0}spa{0}>", Apostrofo)
                        sw.WriteLine("<head>")
                        sw.WriteLine("<meta  charset = {0}utf-8{0} />", Apostrofo)
                        sw.WriteLine("<title> Muestra un texto en una pagina web </title> ")
                        sw.WriteLine("<meta name = {0}viewport{0} content = {0}width=device-width, initial-scale=1.0{0} />", Apostrofo)
                        sw.WriteLine("<meta name = {0}description{0} content={0}Muestra un texto en una pagina web{0}>", Apostrofo)

                        '---- Damos algún color al Fondo

                        sw.WriteLine(" <style> ")
                        sw.WriteLine("     html { ")
                        sw.WriteLine("         min-height:100%; ")
                        sw.WriteLine("         position:relative; ")
                        sw.WriteLine("     } ")
                        sw.WriteLine()
                        sw.WriteLine("     body {margin:0; ")
                        sw.WriteLine("          background-Color:White; ")
                        sw.WriteLine("     } ")
                        sw.WriteLine()
                        sw.WriteLine("     footer { ")
                        sw.WriteLine("            background-Color:lightblue; ")
                        sw.WriteLine("            position:absolute; ")
                        sw.WriteLine("            bottom:0; ")
                        sw.WriteLine("            width:100%; ")
                        sw.WriteLine("            height:40px; ")
                        sw.WriteLine("            color:black; ")
                        sw.WriteLine("     } ")
                        sw.WriteLine(" ")
                        sw.WriteLine("     .text-center { ")
                        sw.WriteLine("         Text-align:center; ")
                        sw.WriteLine("     } ")
                        sw.WriteLine("    </style> ")

                        sw.WriteLine("</head>")
                        sw.WriteLine("<body>")
                        sw.WriteLine()
                        sw.WriteLine("<hr />")
                        sw.WriteLine(" <!-- Inicio etiqueta PRE (C&#243;digo Coloreado con etiquetas span) --> ")
                        sw.WriteLine("<pre Class={0}Pre_Class{0}>", Apostrofo)
                        sw.WriteLine()
                        ' A Nothing text shows a placeholder line. Other text is HTML-encoded, so
                        ' any "<" or "&" in it is shown as text.
                        If paramTexto Is Nothing Then
                            sw.WriteLine("Texto con valor Nothing")
                        Else
                            '----- Monto el cuerpo
                            sw.WriteLine(System.Net.WebUtility.HtmlEncode(paramTexto))
                        End If
                        sw.WriteLine()
                        sw.WriteLine("</pre>")
                        sw.WriteLine("  <!-- /Eof etiqueta PRE --> ")
                        sw.WriteLine()
                        sw.WriteLine("<hr />")
                        sw.WriteLine()

                        sw.WriteLine()
                        sw.WriteLine("<footer>")
                        ' The footer year is taken from the clock when the page is built.
                        sw.WriteLine("  <p Class={0}text-center{0}>  &#169; 1997 - {1} - Sitio Ejemplo</p> ", Apostrofo, Date.Now.Year)
                        sw.WriteLine("</footer>")

                        sw.WriteLine("</body>")
                        sw.WriteLine("</html>")
                        sw.Flush()
                        ContenidoHtml = sw.ToString
                    End Using

                    TareaCQS.WriteLine("Montar una pagina HTML y escribir en ella el texto - Terminado")

                    '-----------------------------------------------
                    '-- Grabando el fichero a disco                                 --
                    '---- idea: Crear un triger con el resultafo .. 
                    '----- recogemnos el Resultado de la Operación 
                    '-----------------------------------------------
                    TareaCQS.WriteLine("Grabar pagina HTML en el fichero temporal")

                    Using TareaCQS2 = New Util.IO.FileSaveTxtCqs2024()
                        '---- Grabo el fichero 
                        TareaCQS2.ValorEntradaNombreFicheroFI = fiFichero
                        TareaCQS2.ValorEntradaTextoQueSeGraba = ContenidoHtml
                        TareaCQS2.ExecuteTrabajo()
                    End Using
                    TareaCQS.WriteLine("Grabar pagina HTML en el fichero temporal - Terminado")

                    '---------------------------------------------------
                    '---- Damos la tarea por terminada al poder usar el navegador
                    '---- Osea , el fichero está en el disco. 
                    '----------------------------------------------------

                    TareaCQS.WriteLine("Lanzar el navegador con la pagina Web")

                    ' Refresh so the FileInfo reflects the file just written.
                    fiFichero.Refresh()

                    '------- Lanzo el proceso 
                    Using lc = New LanzarLinkProcessStartCqs(fiFichero.FullName)
                        TareaCQS.WriteLine("Lanzar el navegador con la pagina Web - CanExecute [{0}]", lc.CanExecute())
                        If lc.CanExecute() Then
                            lc.Execute()
                            seHaProducidoError = False
                            TareaCQS.WriteLine("Lanzar el navegador con la pagina Web - Hecho")
                        Else
                            '-------- Algo ha hecho NO PERMITA LANZAR EL NAVEGADOR.
                            TareaCQS.WriteLine("Lanzar el navegador con la pagina Web - PROBLEMA - No se ha hecho")
                            Throw New InvalidOperationException("No se ha podido lanzar el navegador")
                        End If
                    End Using
                    ' Waits one second after the launch. The page is not deleted on this path, since
                    ' a browser that starts slowly reads it later. Together with the wait in Finally,
                    ' the success path blocks about two seconds.
                    Thread.Sleep(1000)
                    ' The success path returns here, with a valid result and empty content. The
                    ' code after the Try block runs only after a caught exception.
                    Return New ValidationResult2026(True, String.Empty)

                Catch ex As Exception
                    '-------- Algo ha hecho NO PERMITA LANZAR EL NAVEGADOR.
                    TareaCQS.WriteLine($"ERROR EN: >{Reflection.MethodBase.GetCurrentMethod().Module.Name}>{Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name}>{Reflection.MethodBase.GetCurrentMethod().Name}")
                    TareaCQS.WriteLine("FECHA (UTC)  : " & DateTime.Now.ToUniversalTime().ToString(Globalization.CultureInfo.CurrentCulture))
                    TareaCQS.WriteLine("DESCRIPCION  : ")
                    TareaCQS.WriteLine("Proceso de lanzar un texto en el navegador por defecto")
                    TareaCQS.WriteLine("Problemas al cargar la página [{0}] ", fiFichero?.FullName)
                    TareaCQS.WriteLine("MENSAJE DEL SISTEMA : ")
                    TareaCQS.WriteLine(ex.Message)
                    TareaCQS.Flush()
                    seHaProducidoError = True
                Finally
                    '--- Me aseguro de borrar el fichero temporal (solo si no se lanzó el navegador)
                    TareaCQS.WriteLine("Entrando en Finally ")
                    ' This wait also runs on the error path, before deletion.
                    Thread.Sleep(1000)
                    TareaCQS.WriteLine("Borrando fichero temporal del disco ")
                    If seHaProducidoError AndAlso fiFichero IsNot Nothing Then
                        fiFichero.Refresh()
                        If fiFichero.Exists = True Then
                            fiFichero.Delete()
                            fiFichero = Nothing
                        End If
                    End If
                    '--- Borro el directorio temporal 
                    TareaCQS.WriteLine("Borrando directorio (solo) si fue creado")

                    ' Only a directory created here is removed, and only when it holds no files,
                    ' because Delete(False) throws on a non-empty directory.
                    If siCreoElDirectorio = True Then
                        diDirectorio.Refresh()
                        If diDirectorio IsNot Nothing Then
                            If diDirectorio.Exists Then
                                '----- Evaluamos si está vacío 
                                If diDirectorio.GetFiles.Length = 0 Then
                                    diDirectorio.Delete(False)
                                Else
                                    ' Aquí no hago nada.. 
                                End If
                            End If
                        End If
                    End If
                End Try
                TareaCQS.WriteLine("/Eof")
                TareaCQS.Flush()
                '----
                If seHaProducidoError = True Then
                    ' Logging is reached only after a caught exception.
                    Using log = New Util.Log.LogAplicacion2020(Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                        log.WriteEntryError(TareaCQS.ToString, "D:\NET\Definitivos2026\Wpf_Dll_Infraestructura2026\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_08_Opciones\WpfLanzarUnTextoToNavegador.vb")
                    End Using
                End If
                ' Returns an invalid result whose content is the full step log.
                Return New ValidationResult2026(Not seHaProducidoError, TareaCQS.ToString)
            End Using


        End Function
    End Class
End Namespace
