Namespace Util.IO.Json

  ''' <summary>
  ''' Graba en formato json (System.Text.Json, con sangría) el objeto ValorEntradaObjetoQueSeSerializa
  ''' en el fichero ValorEntradaNombreFicheroFI. Un fichero que ya existe se sobrescribe.
  ''' </summary>
  Public Class SerializaJson2024CQS
    Implements IDisposable

    Public Property ValorEntradaNombreFicheroFI As System.IO.FileInfo
    Public Property ValorEntradaObjetoQueSeSerializa As Object

    ''' <summary>
    ''' Serializa con el tipo real del objeto, así una colección de objetos graba los miembros de
    ''' cada elemento. Lanza ArgumentNullException si falta el fichero o el objeto.
    ''' </summary>
    Public Sub ExecuteTrabajo()
      If ValorEntradaNombreFicheroFI Is Nothing Then Throw New ArgumentNullException(NameOf(ValorEntradaNombreFicheroFI))
      If ValorEntradaObjetoQueSeSerializa Is Nothing Then Throw New ArgumentNullException(NameOf(ValorEntradaObjetoQueSeSerializa))
      Dim opciones As New System.Text.Json.JsonSerializerOptions With {.WriteIndented = True}
      Dim texto As String = System.Text.Json.JsonSerializer.Serialize(ValorEntradaObjetoQueSeSerializa, ValorEntradaObjetoQueSeSerializa.GetType(), opciones)
      System.IO.File.WriteAllText(ValorEntradaNombreFicheroFI.FullName, texto, System.Text.Encoding.UTF8)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ValorEntradaNombreFicheroFI = Nothing
      ValorEntradaObjetoQueSeSerializa = Nothing
      GC.SuppressFinalize(Me)
    End Sub

  End Class

End Namespace
