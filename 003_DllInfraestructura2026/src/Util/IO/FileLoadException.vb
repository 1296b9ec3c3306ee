Namespace Util.IO

  ''' <summary>
  ''' Error de una operación LOAD de ficheros de texto (FileLoadTxtCqs2024); gemela de
  ''' <see cref="FileSaveException"/>. Todo el detalle va en el texto del mensaje.
  ''' </summary>
  <Serializable()>
  Public Class FileLoadException
    Inherits Exception

    ''' <summary>
    ''' Compone el mensaje: fichero, hasta 120 caracteres del texto leído, codificación, mensaje de
    ''' error y mensaje de la excepción interior.
    ''' </summary>
    Private Shared Function ComponerMensajeERROR(paramNombreFichero As System.IO.FileInfo,
                                                 paramTextoLeido As String,
                                                 paramCodificacion As System.Text.Encoding,
                                                 paramMessageDeError As String,
                                                 paramExcepcion As Exception) As String
      Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
        sw.WriteLine("----")
        sw.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", Globalization.CultureInfo.CurrentCulture))
        sw.WriteLine("Se ha producido un error al realizarse una operación LOAD de ficheros")
        sw.WriteLine("----")
        sw.WriteLine("Valores de trabajo de la clase")
        If paramNombreFichero Is Nothing Then
          sw.WriteLine("Nombre fichero [{0}]", "Nombre de fichero tiene un valor NULL")
        Else
          sw.WriteLine("Nombre fichero [{0}]", paramNombreFichero.FullName)
        End If
        If Not String.IsNullOrWhiteSpace(paramTextoLeido) Then
          Dim auxNumeroCaracteresMaximoSoporte As Integer = Math.Min(120, paramTextoLeido.Length)
          sw.WriteLine("Recorte del texto leído del disco:")
          sw.WriteLine("El texto tiene un tamaño de [{0}] caracteres", paramTextoLeido.Length)
          sw.WriteLine("Se muestran únicamente [{0}]", auxNumeroCaracteresMaximoSoporte)
          sw.WriteLine("{0}", paramTextoLeido.Substring(0, auxNumeroCaracteresMaximoSoporte))
          sw.WriteLine("/ Eof recorte")
        Else
          sw.WriteLine("El texto leído del disco tiene un valor [Null], [Empty ] o [WhiteSpace].")
        End If
        If paramCodificacion Is Nothing Then
          sw.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
        Else
          sw.WriteLine("Codificación : [{0}] ", paramCodificacion.WebName)
        End If
        sw.WriteLine("----")
        If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
          sw.WriteLine("Mensaje de error:")
          sw.WriteLine(paramMessageDeError)
        Else
          sw.WriteLine("Sin mensaje de error del usuario")
        End If
        sw.WriteLine("----")
        If paramExcepcion IsNot Nothing Then
          sw.WriteLine("Mensaje de error del sistema (InnerException):")
          sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
          sw.WriteLine("Message del sistema:")
          sw.WriteLine("{0}", paramExcepcion.Message)
        Else
          sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
        End If
        sw.WriteLine("/ Eof")
        sw.Flush()
        Return sw.ToString
      End Using
    End Function

    ''' <param name="paramNombreFichero">Fichero que se quería leer</param>
    ''' <param name="paramTextoLeido">Texto leído hasta el error (puede ser Nothing)</param>
    ''' <param name="paramCodificacion">Codificación con la que se leía</param>
    ''' <param name="paramMessageDeError">Mensaje de error de la clase que lee</param>
    ''' <param name="paramExcepcion">Excepción que produjo el error; queda como InnerException</param>
    Public Sub New(paramNombreFichero As System.IO.FileInfo,
                   paramTextoLeido As String,
                   paramCodificacion As System.Text.Encoding,
                   paramMessageDeError As String,
                   paramExcepcion As Exception)
      MyBase.New(ComponerMensajeERROR(paramNombreFichero, paramTextoLeido, paramCodificacion, paramMessageDeError, paramExcepcion), paramExcepcion)
    End Sub

  End Class

End Namespace
