''' <summary>
''' Diálogo para elegir un directorio (Microsoft.Win32.OpenFolderDialog). ZSelectedPath es el
''' directorio desde el que se parte; tras un ShowDialog aceptado, ZText tiene el elegido.
''' </summary>
Public Class UC_OpenFolderDialog2024

    Public Property ZSelectedPath As String = String.Empty

    Public Property ZText As String = String.Empty

    ''' <summary>True cuando el usuario acepta un directorio.</summary>
    Public Function ShowDialog() As Boolean
        Dim dialogo As New Microsoft.Win32.OpenFolderDialog() With {.Multiselect = False}
        If Not String.IsNullOrWhiteSpace(ZSelectedPath) Then dialogo.InitialDirectory = ZSelectedPath
        If dialogo.ShowDialog() = True Then
            ZText = dialogo.FolderName
            Return True
        End If
        Return False
    End Function

End Class
