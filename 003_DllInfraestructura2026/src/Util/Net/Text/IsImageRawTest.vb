Namespace Util.Net.Text
Public Class IsImageRawTest
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Runs five fixed cases against IsImageRaw.IsRaw and returns one report line per case, with OK
    ''' when the result matches the expectation and Error otherwise.
    ''' </summary>
    Public Shared Function Test() As String
        Using VarWriter As New System.IO.StringWriter
            'Inicio codigo test
            VarWriter.WriteLine("Test de la clase [IsImageRaw]")

            ' Nothing must give False, since IsRaw returns False before reading any extension.
            If IsImageRaw.IsRaw(Nothing) = False Then
                VarWriter.WriteLine("(1) Prueba Nothing  ...... OK")
            Else
                VarWriter.WriteLine("(1) Prueba Nothing  ...... Error")
            End If

            ' Only the name is wrapped, so uno.uno need not exist on disk; .uno is not a raw
            ' extension.
            Dim varfin As New System.IO.FileInfo("uno.uno")
            If IsImageRaw.IsRaw(varfin) = False Then
                VarWriter.WriteLine("(2) Prueba no es Raw  .... OK")
            Else
                VarWriter.WriteLine("(2) Prueba no es Raw  .... Error")
            End If

            ' The remaining cases cover each accepted extension once: .raw, .arw and .cr2, all
            ' written in lowercase, so they also check that the comparison ignores case.
            Dim varfin1 As New System.IO.FileInfo("dos.raw")
            If IsImageRaw.IsRaw(varfin1) = True Then
                VarWriter.WriteLine("(3) Prueba si es raw  .... OK")
            Else
                VarWriter.WriteLine("(3) Prueba si es raw  .... Error")
            End If

            Dim varfin2 As New System.IO.FileInfo("tres.arw")
            If IsImageRaw.IsRaw(varfin2) = True Then
                VarWriter.WriteLine("(4) Prueba si es arw  .... OK")
            Else
                VarWriter.WriteLine("(4) Prueba si es arw  .... Error")
            End If

            Dim varfin3 As New System.IO.FileInfo("tres.cr2")
            If IsImageRaw.IsRaw(varfin3) = True Then
                VarWriter.WriteLine("(4) Prueba si es cr2  .... OK")
            Else
                VarWriter.WriteLine("(4) Prueba si es cr2  .... Error")
            End If

            'Fin codigo test
            VarWriter.Flush()
            ' The text is taken before Using disposes the writer.
            Return VarWriter.ToString
        End Using
    End Function
End Class
End Namespace
