Imports System.IO
Imports System.Globalization
Imports System.Reflection

Namespace Util.Log

    ''' <summary>
    ''' Error al escribir en un LOG sencillo (LogSencillo2020 y sus clases hijas). El mensaje es un
    ''' texto de varias líneas con los valores de trabajo del LOG; la excepción original queda como
    ''' InnerException.
    ''' </summary>
    <Serializable()>
    Public Class LogSencillo2020Exception
        Inherits System.Exception

        ''' <summary>
        ''' Todos los argumentos pueden ser Nothing o estar vacíos; cada apartado escribe entonces una línea de aviso.
        ''' </summary>
        Private Shared Function ComponerMensajeERROR(paramNombreFicheroLogFI As FileInfo,
                                                     paramObjetoEscritor As Object,
                                                     paramCabecerasEscritas As Boolean,
                                                     paramExtension As String,
                                                     paramLineaLog As Object,
                                                     paramTextoAñadido As String,
                                                     paramExcepcion As System.Exception) As String
            ' The message is built in a StringWriter with the current culture, so the date and the
            ' Boolean below follow the user's locale; sections are separated by "----" lines and
            ' the text ends with "/ Eof" as an end marker.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine("----")
                ' GetCurrentMethod runs inside this Shared function, so DeclaringType is
                ' LogSencillo2020Exception itself and not the class whose write failed; that class
                ' has to be described through the arguments.
                sw.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' "F" is the full date and long time pattern; "{0,-16}" left-aligns the label in
                ' 16 characters, so the 12-character "Fecha local " gets 4 trailing spaces before
                ' the bracket.
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("Se ha producido un error al realizarse una operación de escritura en un fichero LOG")
                sw.WriteLine("----")
                sw.WriteLine("Valores de trabajo de la clase")
                ' Each work value is written either as its value or as a placeholder text, so a
                ' Nothing argument does not raise NullReferenceException while the message is
                ' being composed.
                If paramNombreFicheroLogFI Is Nothing Then
                    sw.WriteLine("Fichero LOG [{0}]", "tiene un valor NULL")
                Else
                    sw.WriteLine("Fichero LOG [{0}]", paramNombreFicheroLogFI.FullName)
                End If
                If paramObjetoEscritor Is Nothing Then
                    sw.WriteLine("Objeto escritor [{0}]", "tiene un valor NULL")
                Else
                    ' The writer is typed Object, so whatever its ToString returns is written; for
                    ' a StreamWriter that is only its type name, not the file or its position.
                    sw.WriteLine("Objeto escritor [{0}]", paramObjetoEscritor.ToString)
                End If
                sw.WriteLine("Cabeceras escritas [{0}]", paramCabecerasEscritas)
                ' The extension is tested with IsNullOrWhiteSpace, unlike the Nothing checks
                ' around it, so "   " also gets the warning line instead of blank brackets.
                If String.IsNullOrWhiteSpace(paramExtension) Then
                    sw.WriteLine("Extensión [{0}]", "tiene un valor NULL, Empty o WhiteSpace")
                Else
                    sw.WriteLine("Extensión [{0}]", paramExtension)
                End If
                If paramLineaLog Is Nothing Then
                    sw.WriteLine("Línea de LOG [{0}]", "tiene un valor NULL")
                Else
                    sw.WriteLine("Línea de LOG [{0}]", paramLineaLog.ToString)
                End If
                sw.WriteLine("----")
                ' The user's text is written on its own line after a header line, so a multi-line
                ' text keeps its line breaks.
                If String.IsNullOrWhiteSpace(paramTextoAñadido) Then
                    sw.WriteLine("Sin mensaje de error del usuario")
                Else
                    sw.WriteLine("Mensaje de error:")
                    sw.WriteLine(paramTextoAñadido)
                End If
                sw.WriteLine("----")
                ' Only the inner exception's type and Message go into the text; its stack trace is
                ' still reachable through InnerException.
                If paramExcepcion Is Nothing Then
                    sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
                Else
                    sw.WriteLine("Mensaje de error del sistema (InnerException):")
                    sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    sw.WriteLine("Message del sistema:")
                    sw.WriteLine("{0}", paramExcepcion.Message)
                End If
                sw.WriteLine("/ Eof")
                ' ToString is read inside the Using block, before the writer is disposed.
                sw.Flush()
                Return sw.ToString
            End Using
        End Function

        Public Sub New(paramNombreFicheroLogFI As FileInfo,
                       paramObjetoEscritor As Object,
                       paramCabecerasEscritas As Boolean,
                       paramExtension As String,
                       paramLineaLog As Object,
                       paramTextoAñadido As String,
                       paramExcepcion As System.Exception)
            ' ComponerMensajeERROR is Shared because it runs inside the MyBase.New argument list,
            ' before the instance exists; the same exception is both summarised in the message and
            ' kept as InnerException.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroLogFI, paramObjetoEscritor, paramCabecerasEscritas, paramExtension, paramLineaLog, paramTextoAñadido, paramExcepcion), paramExcepcion)
        End Sub

    End Class
End Namespace
