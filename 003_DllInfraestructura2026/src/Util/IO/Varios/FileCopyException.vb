' Builds an exception for a failed file copy that keeps the source and destination names and turns
' them into a multi-line message. The message also holds a user message and an inner exception.
' The shared ComponerMensajeERROR composes the text before the base Exception constructor runs, so
' it reads only its parameters. Each constructor then assigns both name properties, and their
' setters turn Nothing into an empty NombreDeFichero2020.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_Infraestructura2026.Util.NomFic
Namespace Util.IO.Varios
<Serializable()>
Public Class FileCopyException :
    Inherits Exception

    ''' <summary>
    ''' Backing fields, read and written only through the two properties below.
    ''' </summary>
    Private campoNombreFicheroOriginal As NombreDeFichero2020
    Private campoNombreFicheroDestino As NombreDeFichero2020

    ''' <summary>
    ''' The getter returns Clone of the stored name. The setter stores an empty instance for
    ''' Nothing, keeps the current instance when NombreDeFichero2020.Equals finds the values equal,
    ''' and otherwise stores Clone of the new value.
    ''' </summary>
    Public Property NombreFicheroOriginal As NombreDeFichero2020
        Get
            Return campoNombreFicheroOriginal.Clone
        End Get
        Set(value As NombreDeFichero2020)
            If value Is Nothing Then
                campoNombreFicheroOriginal = NombreDeFichero2020.CreateNew
            Else
                If Not (NombreDeFichero2020.Equals(campoNombreFicheroOriginal, value)) Then
                    campoNombreFicheroOriginal = value.Clone
                End If
            End If
        End Set
    End Property
    Public Property NombreFicheroDestino As NombreDeFichero2020
        Get
            Return campoNombreFicheroDestino.Clone
        End Get
        Set(value As NombreDeFichero2020)
            If value Is Nothing Then
                campoNombreFicheroDestino = NombreDeFichero2020.CreateNew
            Else
                If Not (NombreDeFichero2020.Equals(campoNombreFicheroDestino, value)) Then
                    campoNombreFicheroDestino = value.Clone
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shared so that it can run inside the MyBase.New argument list, before any field is set. A
    ''' name that is Nothing or IsEmpty, and a message that is null or whitespace, each print a
    ''' fixed placeholder line instead of a value.
    ''' </summary>
    Private Shared Function ComponerMensajeERROR(
                            paramNombreFicheroOriginal As NombreDeFichero2020,
                            paramNuevoNombreDeFichero As NombreDeFichero2020,
                            paramMessage As String, paramExcepcion As Exception) As String
        Using lc_salida As New StringWriter(CultureInfo.CurrentCulture)
            lc_salida.WriteLine("----")
            lc_salida.WriteLine("Error [{0}]", MethodInfo.GetCurrentMethod.DeclaringType.Name)
            ' Prints local time in the current culture's full date and time pattern, with the
            ' label padded to 16 characters.
            lc_salida.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
            lc_salida.WriteLine("ERROR al realizarse una COPIA de ficheros.")
            lc_salida.WriteLine("FileCopyCqs2021.Copy(Original, Nuevo)")
            lc_salida.WriteLine("----")
            lc_salida.WriteLine("Valores de trabajo de la clase")
            If paramNombreFicheroOriginal Is Nothing OrElse
                 paramNombreFicheroOriginal.IsEmpty Then
                lc_salida.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
            Else
                lc_salida.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
            End If
            If paramNuevoNombreDeFichero Is Nothing OrElse
                 paramNuevoNombreDeFichero.IsEmpty Then
                lc_salida.WriteLine("Nombre nuevo [{0}]", "Nombre Copia tiene un valor NULL")
            Else
                lc_salida.WriteLine("Nombre nuevo [{0}]", paramNuevoNombreDeFichero.FullName)
            End If

            lc_salida.WriteLine("----")
            If Not (String.IsNullOrWhiteSpace(paramMessage)) Then
                lc_salida.WriteLine("Mensaje de error:")
                lc_salida.WriteLine(paramMessage)
            Else
                lc_salida.WriteLine("Sin mensaje de error del usuario")
            End If
            lc_salida.WriteLine("----")
            ' For an inner exception, its type name and Message follow. With the one-argument
            ' constructor, that Message also appears above as the user message.
            If paramExcepcion IsNot Nothing Then
                lc_salida.WriteLine("Mensaje de error del sistema (InnerException):")
                If (paramExcepcion.GetType Is Nothing) Then
                    lc_salida.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                Else
                    lc_salida.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                End If
                lc_salida.WriteLine("Message del sistema:")
                lc_salida.WriteLine("{0}", paramExcepcion.Message)
            Else
                lc_salida.WriteLine("Sin mensaje de error del sistema (InnerException)")
            End If
            lc_salida.WriteLine("/ Eof")
            lc_salida.Flush()
            Return lc_salida.ToString
        End Using
    End Function

    Protected Sub New()
        MyBase.New("Se ha producido un error al cambiar de nombre un fichero")
        NombreFicheroOriginal = NombreDeFichero2020.CreateNew
        NombreFicheroDestino = NombreDeFichero2020.CreateNew
    End Sub

    Public Sub New(paramNombreFicheroOriginal As NombreDeFichero2020,
                       paramNuevoNombreDeFichero As NombreDeFichero2020,
                                    paramMessage As String, paramExcepcion As Exception)
        ' The inner exception goes into the text and also to the base as InnerException. Names
        ' that are Nothing are logged as placeholders and then stored as empty instances by the
        ' setters.
        MyBase.New(ComponerMensajeERROR(paramNombreFicheroOriginal,
                       paramNuevoNombreDeFichero, paramMessage, paramExcepcion), paramExcepcion)
        NombreFicheroOriginal = paramNombreFicheroOriginal
        NombreFicheroDestino = paramNuevoNombreDeFichero
    End Sub
    ''' <summary>
    ''' paramInnerException must not be Nothing, because its Message is read while the text is
    ''' composed. Both names become empty instances.
    ''' </summary>
    Public Sub New(ByVal paramInnerException As Exception)
        MyBase.New(ComponerMensajeERROR(Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
        NombreFicheroOriginal = NombreDeFichero2020.CreateNew
        NombreFicheroDestino = NombreDeFichero2020.CreateNew
    End Sub

End Class
End Namespace
