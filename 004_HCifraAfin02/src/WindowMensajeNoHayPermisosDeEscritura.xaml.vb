' Code-behind for a message window with a close button and hyperlinks that open through shell
' execution.
Option Explicit On
Option Strict On

Public Class WindowMensajeNoHayPermisosDeEscritura

    Private Sub ButtonTerminar_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub HiperlinkMyGueb_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    Private Sub ExecuteHypeLink(ByVal sender As Object)
        ' A sender that is not a Hyperlink, or a process that fails to start, raises an exception
        ' that is caught and discarded here, so nothing visible happens.
        Try
            Dim hp As System.Windows.Documents.Hyperlink

            hp = CType(sender, System.Windows.Documents.Hyperlink)
            If hp IsNot Nothing Then
                Dim myUriNavigateUri As New Uri(hp.NavigateUri.AbsoluteUri)
                Dim miURI As Uri = myUriNavigateUri
                ' A URI that is not well formed disables the link instead of launching it, so it
                ' cannot be clicked again.
                If miURI.IsWellFormedOriginalString() Then
                    Using MyProcess As New Process
                        With MyProcess
                            .StartInfo.FileName = miURI.AbsoluteUri
                            ' UseShellExecute set to True makes the URI open in its registered
                            ' handler, such as the default browser, rather than run as an
                            ' executable.
                            .StartInfo.UseShellExecute = True
                            .StartInfo.CreateNoWindow = True
                            .Start()
                        End With
                    End Using
                Else
                    hp.IsEnabled = False
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Hyperlink_RequestNavigate(ByVal sender As Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        ' This handler has no Try block, so a failure to start the process propagates to the
        ' caller.
        Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri) With {.UseShellExecute = True})
    End Sub

End Class
