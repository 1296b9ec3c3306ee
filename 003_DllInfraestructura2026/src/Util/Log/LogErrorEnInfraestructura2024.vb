' Records an infrastructure error in a fixed log file under the user's local application data,
' then tells the user in a message box. WriteError builds the file path and hands the text to
' LogAplicacion2020 for writing. It then copies the path to the clipboard and composes the box
' text in a StringWriter. The box is shown from the Finally block, so it appears whether logging
' succeeded or threw.
Imports System.IO
Imports System.Windows
Namespace Util.Log
Public Class LogErrorEnInfraestructura2024


    ''' <summary>
    ''' Protected, so the class is not created directly; its work is done through the shared
    ''' WriteError.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Shared Sub WriteError(paramTextoDelError As String)

        Dim errorText As String
        Using loggerError As New StringWriter

            Try
                ' The Create option makes the local application data folder itself if it is
                ' absent; the two subfolders below it are only joined into the path here.
                Dim localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create)
                Dim dirWork = Path.Combine(localAppData, "landavel32")
                dirWork = Path.Combine(dirWork, "ErroresEnInfraestructura")

                Dim extensoinFinalDeFichero As String = "LandavelLog"   '"landavel" para los log de usuario,
                '"Log" para los usuario.
                Dim nombreCompletoFicheroString = Path.Combine(dirWork, "ErroresEnInfraestructura" & "." & extensoinFinalDeFichero)

                ' The path ends in
                ' landavel32\ErroresEnInfraestructura\ErroresEnInfraestructura.LandavelLog, the
                ' extension coming from the variable above.
                Dim nombreCompletoFicheroFileInfo = New FileInfo(nombreCompletoFicheroString)

                '! WRITE
                Using logAp As New LogAplicacion2020(nombreCompletoFicheroFileInfo)
                    logAp.WriteEntryError(paramTextoDelError)

                End Using


                If (String.IsNullOrWhiteSpace(nombreCompletoFicheroString)) Then
                    'Pass
                Else
                    System.Windows.Clipboard.SetText(nombreCompletoFicheroString, TextDataFormat.Text)
                End If

                loggerError.WriteLine()
                loggerError.WriteLine("Ha ocurrido un error en una.")
                loggerError.WriteLine("clase de infraestructura (2024).")
                loggerError.WriteLine("Se ha copiado en el portapapeles el nombre de fichero.")
                loggerError.WriteLine("Se ha grabado un log con el problema.")
                If (String.IsNullOrWhiteSpace(nombreCompletoFicheroString)) Then
                    loggerError.WriteLine("El nombreCompletoFicheroString, tiene un valor Null, Empty o WhiteSpace")
                Else
                    loggerError.WriteLine("[{0}]", nombreCompletoFicheroString)
                End If
                loggerError.WriteLine("/Eof")
                loggerError.WriteLine()

            Catch ex As Exception
                ' A failure while writing the log or setting the clipboard skips every summary
                ' line, so the box shows only ERROR and the exception message.
                loggerError.WriteLine("ERROR")
                loggerError.WriteLine(ex.Message)
            Finally
                ' Flushed before ToString so the text given to the message box holds every line
                ' written so far.
                loggerError.Flush()
                errorText = loggerError.ToString
                System.Windows.MessageBox.Show(errorText, "Error", MessageBoxButton.OK, MessageBoxImage.Error, System.Windows.MessageBoxResult.OK, MessageBoxOptions.DefaultDesktopOnly)


            End Try

        End Using

    End Sub

End Class
End Namespace
