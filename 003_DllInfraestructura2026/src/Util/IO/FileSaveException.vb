Imports System.IO
Imports System.Globalization
Imports System.Reflection


Namespace Util.IO
  ''' <summary>
  ''' The only state is Message and InnerException. Every detail lives in the composed message text.
  ''' </summary>
  <Serializable()> _
  Public Class FileSaveException
    Inherits Exception

    ''' <summary>
    ''' Compone la salida del mensaje de error en una excepción de grabar ficheros
    ''' </summary>
    ''' <param name="paramNombreFicheroOriginal">Nombre del fichero original del que se leyó</param>
    ''' <param name="paramTextoQueSeGrabaEnDisco">Texto que se pretende grabar en el disco</param>
    ''' <param name="paramCodificacion">Codificación usada para grabarlo en disco</param>
    ''' <param name="paramMessageDeError">Message de error mandado por el componente BetaMaxLogWriteCqs2012</param>
    ''' <param name="paramExcepcion">Objeto Exception adicional generado por el sistema. 
    ''' Si no existe, este parámetro se manda como "Nothing"</param>
    ''' <returns>Cadena multilínea con el error que va al InnerException de la excepción</returns>
    Private Shared Function ComponerMensajeERROR( _
            ByVal paramNombreFicheroOriginal As FileInfo, _
            ByVal paramTextoQueSeGrabaEnDisco As String, _
            ByVal paramCodificacion As System.Text.Encoding, _
            ByVal paramMessageDeError As String, _
            ByVal paramExcepcion As Exception _
        ) As String
      ' Builds the multi-line text used as Message. The date uses the current culture.
      Using sw As New StringWriter(CultureInfo.CurrentCulture)
        sw.WriteLine("----")
        ' Always names FileSaveException, the class declaring this method.
        sw.WriteLine("Error [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
        sw.WriteLine("Se ha producido un error al realizarse una operación SAVE de ficheros")
        sw.WriteLine("----")
        sw.WriteLine("Valores de trabajo de la clase")
        If paramNombreFicheroOriginal Is Nothing Then
          sw.WriteLine("Nombre original [{0}]", "Nombre original tiene un valor NULL")
        Else
          sw.WriteLine("Nombre original [{0}]", paramNombreFicheroOriginal.FullName)
        End If
        If Not String.IsNullOrWhiteSpace(paramTextoQueSeGrabaEnDisco) Then
          ' At most 120 characters of the text are copied. A 500-character text shows 120 and a
          ' 30-character one shows 30, so Substring stays in range.
          Dim auxNumeroCaracteresMaximoSoporte As Integer = 120 ' Número a recortar, es lo que voy a sacar en el mensaje
          If paramTextoQueSeGrabaEnDisco.Length < 120 Then
            auxNumeroCaracteresMaximoSoporte = paramTextoQueSeGrabaEnDisco.Length
          End If
          sw.WriteLine("Recorte del texto que se graba en disco:")
          sw.WriteLine("El texto tiene un tamaño de [{0}] caracteres", paramTextoQueSeGrabaEnDisco.Length)
          sw.WriteLine("Se muestran únicamente [{0}]", auxNumeroCaracteresMaximoSoporte)
          sw.WriteLine("{0}", paramTextoQueSeGrabaEnDisco.Substring(0, auxNumeroCaracteresMaximoSoporte))
          sw.WriteLine("/ Eof recorte")
        Else
          sw.WriteLine("El texto que se va a grabar en disco tiene un valor [Null], [Empty ] o [WhiteSpace].")
        End If
        If paramCodificacion Is Nothing Then
          sw.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
        Else
          sw.WriteLine("Codificación : [{0}] ", paramCodificacion.ToString)
        End If


        sw.WriteLine("----")
        ' Null, empty or whitespace messages print a fixed placeholder instead.
        If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
          sw.WriteLine("Mensaje de error:")
          sw.WriteLine(paramMessageDeError)
        Else
          sw.WriteLine("Sin mensaje de error del usuario")
        End If
        sw.WriteLine("----")
        If paramExcepcion IsNot Nothing Then
          sw.WriteLine("Mensaje de error del sistema (InnerException):")
          If paramExcepcion.GetType Is Nothing Then
            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
          Else
            sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
          End If
          sw.WriteLine("Message del sistema:")
          ' Only the immediate inner message is written, not that exception's own InnerException
          ' chain.
          sw.WriteLine("{0}", paramExcepcion.Message)
        Else
          sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
        End If

        sw.WriteLine("/ Eof")
        sw.Flush()
        Return sw.ToString
      End Using
    End Function


    ''' <summary>
    ''' Protected empty ctor for serialization.
    ''' </summary>
    Protected Sub New()
      ' MUY RARO AL RECUPERAR UNA CLASE SERIALIZADA EN EL FICHERO PROYECTO, NO ME LA ENCUENTRA... MESES DESPUÉS (SEPT 2014)
      MyBase.New("Se ha producido un error al realizarse una operación SAVE de ficheros")
    End Sub

    ''' <summary>
    ''' Entrada completa de la clase
    ''' </summary>
    ''' <param name="paramNombreFicheroOriginal">Nombre del fichero original del que se leyó</param>
    ''' <param name="paramTextoQueSeGrabaEnDisco">Texto que se pretende grabar en el disco</param>
    ''' <param name="paramCodificacion">Codificación usada para grabarlo en disco</param>
    ''' <param name="paramMessageDeError">Message de error mandado por el componente BetaMaxLogWriteCqs2012</param>
    ''' <param name="paramExcepcion">Objeto Exception adicional generado por el sistema que produjo el error.</param>
    Public Sub New( _
          ByVal paramNombreFicheroOriginal As FileInfo, _
          ByVal paramTextoQueSeGrabaEnDisco As String, _
          ByVal paramCodificacion As System.Text.Encoding, _
          ByVal paramMessageDeError As String, _
          ByVal paramExcepcion As Exception _
      )
      ' ComponerMensajeERROR runs before the base constructor because its result is the argument.
      ' It must be Shared since no instance members can be used before MyBase.New.
      MyBase.New( _
        ComponerMensajeERROR(paramNombreFicheroOriginal, paramTextoQueSeGrabaEnDisco, paramCodificacion, paramMessageDeError, paramExcepcion), paramExcepcion)
    End Sub
    ''' <summary>
    ''' Entrada a la clase cuando sólo me mandan un error
    ''' </summary>
    ''' <param name="paramInnerException">Excepción con el mensaje principal.</param>
    Public Sub New(ByVal paramInnerException As Exception)
      ' paramInnerException must not be Nothing. Its Message is read before the base constructor
      ' runs, so a null argument throws NullReferenceException.
      MyBase.New(ComponerMensajeERROR(Nothing, Nothing, Nothing, paramInnerException.Message, paramInnerException), paramInnerException)
    End Sub

  End Class

End Namespace
