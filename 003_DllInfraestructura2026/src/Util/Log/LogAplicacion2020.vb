Namespace Util.Log

    ''' <summary>
    ''' Clase usada exclusivamente para almacenar el registro de la aplicación
    ''' </summary>
    Public Class LogAplicacion2020
        Inherits LogSencillo2020

        ''' <summary>
        ''' Extendemos la clase 
        ''' Extensión que se vá a usar para el LOG de la aplicación
        ''' </summary>
        Protected Const EXTENSION_POR_DEFECTO As String = "AppLandavelLog"

        ''' <summary>
        ''' Almacen de las lineas que queremos escribir 
        ''' </summary>
        Private ReadOnly campoAlmacenLineasPendientesEscribir As List(Of LineaLog2020)

        ''' <summary>
        ''' Campo estático que almacena si ya se han escrito las cabeceras en el fichero
        ''' </summary>
        Private Shared campoCabecerasEscritas As Boolean = False

        ''' <summary>
        ''' 102400 bytes. HacerCopiaSeguridad backs up only files strictly larger than this, so a
        ''' file of exactly 102400 bytes is kept and one of 102401 is backed up.
        ''' </summary>
        Private Const TAMAÑO_MAXIMO_EN_BYTES As Integer = 1024 * 100 '/// 100 Kbytes

        ''' <summary>
        ''' Each constructor creates the pending-lines buffer after the base constructor has run.
        ''' The list is ReadOnly, so it is never replaced, only emptied.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
            '/// No hacemos nada mas que llamar a la clase padre
            MyBase.New(paramNombreFicheroFileInfo)
            Me.campoAlmacenLineasPendientesEscribir = New List(Of LineaLog2020)
        End Sub

        ''' <summary>
        ''' Constructor usado por la rutina LogSencillo2020 para determinar la extensión con la que se va a grabar
        ''' </summary>
        ''' <param name="paramNombreFicheroSinExtension"></param>
        Public Sub New(paramNombreFicheroSinExtension As String)
            ' Uses the default extension constant, so a bare name becomes a file with that
            ' extension.
            Me.New(paramNombreFicheroSinExtension, EXTENSION_POR_DEFECTO)
        End Sub

        Public Sub New(paramNombreFicheroSinExtension As String, paramExtensionConPunto As String)
            '/// No hacemos nada mas que llamar a la clase padre
            MyBase.New(paramNombreFicheroSinExtension, paramExtensionConPunto)
            Me.campoAlmacenLineasPendientesEscribir = New List(Of LineaLog2020)
        End Sub


        ''' <summary>
        ''' Solo hace una copia de seguridad si el fichero supera un tamaño determinado y ya está creado
        ''' </summary>
        Protected Overrides Sub HacerCopiaSeguridad()
            '/// Actualizamos el contador de tamaño 
            MyBase.NombreDeFicheroLogUsadoFI.Refresh()
            ' FileInfo caches Exists and Length, so the Refresh above is needed to see the file's
            ' current size, and a missing file is never backed up. After the base backup the
            ' object is refreshed again so later checks see the file's new state.
            If MyBase.NombreDeFicheroLogUsadoFI.Exists = False Then
                '/// No existe el fichero, podemos salir de la rutina y no hacer la copia de seguridad
                Exit Sub
            Else
                '/// ¿ Tiene un tamaño superior ?
                If MyBase.NombreDeFicheroLogUsadoFI.Length > TAMAÑO_MAXIMO_EN_BYTES Then
                    '/// Hacemos copia de seguridad
                    MyBase.HacerCopiaSeguridad()
                    '/// Actualizamos el contador de tamaño 
                    MyBase.NombreDeFicheroLogUsadoFI.Refresh()
                Else
                    '/// No supera el tamaño definido, no hacemos nada 
                End If
            End If
        End Sub

        ''' <summary>
        ''' Creacion y apertura del fichero LOG con el objeto FileStream
        ''' </summary>
        Friend Overrides Sub Open()
            '/// Cerramos el causeLog si está instanciado
            If MyBase.campoObjEscritor Is Nothing Then
                '/// No hacemos nada
            Else
                ' An existing writer is flushed and closed before a new one is made, so its
                ' buffered text reaches the file and the file handle is released.
                MyBase.campoObjEscritor.Flush()
                MyBase.campoObjEscritor.Close()
            End If
            ' A missing directory is created first, because opening the StreamWriter below in a
            ' missing folder fails.
            If System.IO.Directory.Exists(MyBase.NombreDeFicheroLogUsadoFI.Directory.FullName) Then
                '/// Ya existe el directorio
                '/// Hacemos nada    
            Else
                '/// No existe el directorio, tenemos que crearlo nosotros previamente
                System.IO.Directory.CreateDirectory(MyBase.NombreDeFicheroLogUsadoFI.Directory.FullName)
            End If
            '/// Si el fichero [NombreDeFicheroLog] no existe lo creamos con las cabeceras
            Dim ExisteFichero As Boolean = MyBase.NombreDeFicheroLogUsadoFI.Exists
            ' ExisteFichero was read just above because this append-mode StreamWriter creates a
            ' missing file. After that point, the check could no longer tell whether the file is
            ' new.
            MyBase.campoObjEscritor = New System.IO.StreamWriter(MyBase.NombreDeFicheroLogUsadoFI.FullName, True)
            '/// Ahora hay que comprobar si se han escrito las cabeceras
            If ExisteFichero = False Then
                ' Every new file needs its headers, including one started after a backup or by
                ' another instance, so the Shared flag is cleared before it is checked.
                campoCabecerasEscritas = False
                If campoCabecerasEscritas Then
                    '/// No hacemos nada
                Else
                    ' A throwaway LineaLog2020 supplies the header text, since it holds the column
                    ' widths.
                    Using e As New LineaLog2020
                        MyBase.campoObjEscritor.WriteLine(e.WriteCabeceras)
                    End Using
                    campoCabecerasEscritas = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Cierra los canales de escritura 
        ''' </summary>
        Public Overrides Sub Close()
            '/// [1] - En primer lugar aseguramos que no hay ninguna otra operación pendiente de escritura en los buffers
            If campoAlmacenLineasPendientesEscribir Is Nothing Then
                '/// No hacemos nada si es NULL
            Else
                ' Pending lines are written first. EscibeTodoElAlmacen opens the file and then
                ' calls Close again; that nested call finds the buffer empty and only releases the
                ' writer.
                If campoAlmacenLineasPendientesEscribir.Count > 0 Then
                    '/// Hay lineas pendientes de escribir
                    EscibeTodoElAlmacen()
                End If
            End If
            '/// [2] - Eliminamos lo que queda de la estructura de escritura de log
            If MyBase.campoObjEscritor Is Nothing Then
                '/// No hacemos nada
            Else
                ' The writer is set to Nothing so that Open and any later Close find no writer to
                ' close.
                MyBase.campoObjEscritor.Flush()
                MyBase.campoObjEscritor.Close()
                MyBase.campoObjEscritor.Dispose()
                MyBase.campoObjEscritor = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Escribe todo el buffer que tenemos almacenado en el causeLog en disco
        ''' </summary>
        Private Sub EscibeTodoElAlmacen()
            If campoAlmacenLineasPendientesEscribir Is Nothing Then
                '/// No hacemos nada
            Else
                If campoAlmacenLineasPendientesEscribir.Count > 0 Then
                    Try
                        ' Open prepares a fresh writer and adds headers to a new file.
                        Open()
                        '/// Doble barrido, eliminamos el ejemplo que me había ofrecido Visual Studio que me dejaba con el ALT+ENTER y funciona bien
                        '/// sin la doble lista
                        For Each LineaLog As LineaLog2020 In campoAlmacenLineasPendientesEscribir
                            ' Lines are written in the order WriteEntry received them, each as the
                            ' text returned by WriteLineaLog.
                            MyBase.campoObjEscritor.WriteLine(LineaLog.WriteLineaLog)
                        Next
                        '/// vaciamos la lista
                        campoAlmacenLineasPendientesEscribir.Clear()
                        ' The buffer is emptied before this Close, so the nested Close does not
                        ' call back into this method. If writing fails earlier, the lines stay
                        ' buffered.
                        Close()
                    Catch ex As Exception
                        ' The failure is wrapped in a LogSencillo2020Exception together with the
                        ' size limit and the count of pending lines, and the original exception is
                        ' passed along.
                        Dim AniadidoAlError As String
                        Using SwInner As New System.IO.StringWriter
                            SwInner.WriteLine("Función EscibeTodoElAlmacen(")
                            SwInner.WriteLine("{0,-30} - [{1}] ", "TAMAÑO_MAXIMO_EN_BYTES   ", TAMAÑO_MAXIMO_EN_BYTES)
                            If campoAlmacenLineasPendientesEscribir Is Nothing Then
                                SwInner.WriteLine("{0,-30} - [{1}] ", "Almacén lineas pendientes escribir El Objeto   ", " TIENE UN VALOR null")
                            Else
                                SwInner.WriteLine("{0,-30} - [{1}] ", "Almacén lineas pendientes escribir Contador: ", campoAlmacenLineasPendientesEscribir.Count)
                            End If
                            SwInner.WriteLine("---")
                            SwInner.WriteLine("Escribe las lineas pendientes de escribir en el LOG de la aplicación")
                            SwInner.WriteLine("Error indeterminado del tipo del tipo [System.Exception]")
                            SwInner.Flush()
                            AniadidoAlError = SwInner.ToString
                        End Using
                        Throw New LogSencillo2020Exception(MyBase.NombreDeFicheroLogUsadoFI, Nothing, False, EXTENSION_POR_DEFECTO, Nothing, AniadidoAlError, ex)
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Obliga a vaciar el buffer de escrituras en disco de log
        ''' </summary>
        Public Overrides Sub Flush()
            ' Writes every buffered line now and releases the file; it does nothing when the
            ' buffer is empty.
            EscibeTodoElAlmacen()
        End Sub


        ''' <summary>
        ''' Graba una linea en la copia de seguridad de forma sincrona
        ''' </summary>
        ''' <param name="paramLineaLog">La linea que queremos grabar en la copia de seguridad</param>
        Public Overrides Sub WriteEntry(paramLineaLog As LineaLog2020)
            ' A Nothing line is ignored without error.
            If paramLineaLog Is Nothing Then Exit Sub
            '/// Sincrono y si el almacen de operaciones pendientes está lleno, lo vaciamos
            campoAlmacenLineasPendientesEscribir.Add(paramLineaLog)
            ' Lines gather in memory until there are 10. The tenth call writes all 10 and empties
            ' the buffer; later lines wait for the next tenth entry, Flush or Close.
            If campoAlmacenLineasPendientesEscribir.Count > 9 Then
                EscibeTodoElAlmacen()
            End If
        End Sub

    End Class
End Namespace
