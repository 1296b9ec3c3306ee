Namespace Util.Net.Text
Public Class IsImageJpgTest
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Runs four fixed cases against IsImageJpg.IsJpg and returns the report as text, one line per
    ''' case, each ending in OK when the result matches the expected value and Error otherwise.
    ''' </summary>
    Public Shared Function Test() As String
        Using VarWriter As New System.IO.StringWriter
            'Inicio codigo test
            VarWriter.WriteLine("Test de la clase [IsImageJpg]")

            If IsImageJpg.IsJpg(Nothing) = False Then
                VarWriter.WriteLine("(1) Prueba Nothing  ...... OK")
            Else
                VarWriter.WriteLine("(1) Prueba Nothing  ...... Error")
            End If

            ' FileInfo only wraps the name, so no file named uno.uno needs to exist; its extension
            ' .uno must be rejected.
            Dim varfin As New System.IO.FileInfo("uno.uno")
            If IsImageJpg.IsJpg(varfin) = False Then
                VarWriter.WriteLine("(2) Prueba no es Jpg  .... OK")
            Else
                VarWriter.WriteLine("(2) Prueba no es Jpg  .... Error")
            End If

            Dim varfin1 As New System.IO.FileInfo("dos.jpg")
            If IsImageJpg.IsJpg(varfin1) = True Then
                VarWriter.WriteLine("(3) Prueba si es Jpg  .... OK")
            Else
                VarWriter.WriteLine("(3) Prueba si es Jpg  .... Error")
            End If

            ' Both accepted spellings are covered: dos.jpg gives .jpg and tres.jpeg gives .jpeg.
            Dim varfin2 As New System.IO.FileInfo("tres.jpeg")
            If IsImageJpg.IsJpg(varfin2) = True Then
                VarWriter.WriteLine("(4) Prueba si es Jpeg  ... OK")
            Else
                VarWriter.WriteLine("(4) Prueba si es Jpeg  ... Error")
            End If

            'Fin codigo test
            VarWriter.Flush()
            ' Flush comes before the read, and the text is taken before Using disposes the writer.
            Return VarWriter.ToString
        End Using
    End Function
End Class
End Namespace
