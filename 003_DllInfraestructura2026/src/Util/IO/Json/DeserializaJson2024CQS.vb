Namespace Util.IO.Json

  ''' <summary>
  ''' Lee el fichero json ValorEntradaNombreFicheroFI y lo convierte (System.Text.Json) en un objeto
  ''' del tipo ValorEntradaTypeObjetoQueSeDeserializa, que deja en ValorSalidaObjetoQueSeDeserializa.
  ''' </summary>
  Public Class DeserializaJson2024CQS
    Implements IDisposable

    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
    Public Property ValorEntradaTypeObjetoQueSeDeserializa As Type
    Public Property ValorSalidaObjetoQueSeDeserializa As Object

    ''' <summary>
    ''' Lanza ArgumentNullException si falta el fichero o el tipo, FileNotFoundException si el
    ''' fichero no existe y JsonException si su contenido no es json del tipo pedido.
    ''' </summary>
    Public Sub ExecuteTrabajo()
      If ValorEntradaNombreFicheroFI Is Nothing Then Throw New ArgumentNullException(NameOf(ValorEntradaNombreFicheroFI))
      If ValorEntradaTypeObjetoQueSeDeserializa Is Nothing Then Throw New ArgumentNullException(NameOf(ValorEntradaTypeObjetoQueSeDeserializa))
      Dim texto As String = System.IO.File.ReadAllText(ValorEntradaNombreFicheroFI.FullName, System.Text.Encoding.UTF8)
      ValorSalidaObjetoQueSeDeserializa = System.Text.Json.JsonSerializer.Deserialize(texto, ValorEntradaTypeObjetoQueSeDeserializa)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ValorEntradaNombreFicheroFI = Nothing
      ValorEntradaTypeObjetoQueSeDeserializa = Nothing
      ValorSalidaObjetoQueSeDeserializa = Nothing
      GC.SuppressFinalize(Me)
    End Sub

  End Class

End Namespace
