Imports System.IO

''' <summary>
''' Padding
''' : ← ESTO ES OBSOLETO
'''     Es CODE BEHIND → Argh
''' 
''' </summary>
''' <remarks></remarks>
Public Class FileCopyToBackFileTest2025

    ''' <summary>
    ''' Writes a fixed file, runs the backup copy, prints whether the copy exists, deletes both
    ''' files and returns text such as [True] - followed by the validation message. The target
    ''' folder must already exist, or WriteAllText throws.
    ''' </summary>
    Public Function Test() As String
        Dim loFichero As String = "E:\Temp\SourceFile.txt"
        System.IO.File.WriteAllText(loFichero, "This is a test file.")
        Dim foFileCopyToBackFile As New Util.IO.Varios.FileCopyToBackFile2025(New System.IO.FileInfo(loFichero))
        foFileCopyToBackFile.Execute()
        Dim loNombreDeFicheroBackFI As System.IO.FileInfo = foFileCopyToBackFile.NombreDeFicheroBackFI
        If loNombreDeFicheroBackFI.Exists Then
            Console.WriteLine("File copied successfully.")
        Else
            Console.WriteLine("File copy failed.")
        End If
        File.Delete(loFichero)
        ' File.Delete does not throw for a missing file, so cleanup still runs when no copy was
        ' made.
        File.Delete(loNombreDeFicheroBackFI.FullName)

        Return String.Format("[{0}] - {1}", foFileCopyToBackFile.ResultadoValidacion.IsValid, foFileCopyToBackFile.ResultadoValidacion.ErrorContent.ToString)
    End Function

End Class
