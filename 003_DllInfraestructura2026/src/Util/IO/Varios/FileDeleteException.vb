' Defines the exception thrown when a file deletion cannot start. Its message is built from a
' header, the local date and time, the file name, the caller's text, and the inner exception's
' type and message. ComponerMensajeERROR builds that text, and each public constructor passes it
' to Exception together with the inner exception. In the shown code, both deletion classes throw
' it when the name has no FileInfo, passing Nothing for the name and for the inner exception.
Imports System.Globalization

Namespace Util.IO.Varios

    <Serializable>
    Public Class FileDeleteException
        Inherits Exception


        ''' <summary>
        ''' Creo el mensaje de error y le añado el encabezamiento
        ''' </summary>
        ''' <param name="paramNombreFicheroOriginal"></param>
        ''' <param name="paramMessageDeError">Mensaje de error a añadir por el Application</param>
        ''' <param name="paramExcepcion">InnerException tratada por el Developer</param>
        ''' <returns>Encabezamiento a añadir</returns>
        Private Shared Function ComponerMensajeERROR(
            paramNombreFicheroOriginal As NomFic.UnFicheroFI,
            paramMessageDeError As String,
            paramExcepcion As Exception) As String

            Dim mensajeDeError As String
            Using strWrite As New System.IO.StringWriter(CultureInfo.CurrentCulture)
                strWrite.WriteLine("----")
                ' The declaring type of this method is FileDeleteException, so the header always
                ' names this class.
                strWrite.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' "F" is the current culture's full date and long time pattern, so the text
                ' depends on the machine's locale. The label is left-aligned in 16 characters.
                strWrite.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                strWrite.WriteLine("ERROR al BORRAR un fichero del disco.")
                strWrite.WriteLine("----")

                strWrite.WriteLine("Valores de trabajo de la clase")

                ' Three cases are written: Nothing, an empty name whose FileInfo is Nothing, or
                ' the full path.
                If paramNombreFicheroOriginal Is Nothing Then
                    strWrite.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
                Else
                    If paramNombreFicheroOriginal.IsEmpty Then
                        strWrite.WriteLine("Nombre original [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                    Else
                        strWrite.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
                    End If
                End If


                strWrite.WriteLine("----")


                ' Blank or whitespace-only text counts as having no caller message.
                If String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    strWrite.WriteLine("Sin mensaje de error del usuario")
                Else
                    strWrite.WriteLine("Mensaje de error:")
                    strWrite.WriteLine(paramMessageDeError)
                End If

                strWrite.WriteLine("----")
                ' Without an inner exception only a note is written. With one, its runtime type
                ' name and Message follow.
                If paramExcepcion Is Nothing Then
                    strWrite.WriteLine("Sin mensaje de error del sistema (InnerException)")
                Else
                    strWrite.WriteLine("Mensaje de error del sistema (InnerException):")

                    If paramExcepcion.GetType Is Nothing Then
                        strWrite.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        strWrite.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    strWrite.WriteLine("Message del sistema:")
                    strWrite.WriteLine("{0}", paramExcepcion.Message)
                End If

                strWrite.WriteLine("/ Eof")

                strWrite.Flush()
                mensajeDeError = strWrite.ToString
            End Using
            Return mensajeDeError
        End Function


        ''' <summary>
        ''' Fixed message with no details, available only to derived classes.
        ''' </summary>
        Protected Sub New()
            MyBase.New("Se ha producido un error al borrar un fichero del disco")
        End Sub


        Public Sub New(
            paramNombreFicheroOriginal As NomFic.UnFicheroFI,
            paramMessageDeError As String,
            paramExcepcion As Exception)

            ' The same exception becomes both part of the text and the InnerException, so its
            ' message appears twice when both are shown.
            MyBase.New(ComponerMensajeERROR(
                       paramNombreFicheroOriginal,
                       paramMessageDeError,
                       paramExcepcion),
                       paramExcepcion)
        End Sub


        ''' <summary>
        ''' Uses the inner exception's Message as the caller text and passes no file name, so the
        ''' name section reports a null value.
        ''' </summary>
        Public Sub New(paramInnerException As Exception)
            MyBase.New(ComponerMensajeERROR(Nothing, paramInnerException.Message, paramInnerException),
                       paramInnerException)
        End Sub

    End Class

End Namespace
