''' <summary>
''' Hides the form, calls gp_GetUpdates(False), and then closes and disposes the form when Download
''' is clicked; Close just closes it. Clicking the link label starts a process from the label's Tag
''' value. The help handler calls gp_ShowHelp(10, Me) and discards any exception it raises.
''' </summary>
Public Class frmUpdate

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Call gp_ShowHelp(10, Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownload.Click
        Me.Visible = False
        Call gp_GetUpdates(False)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim pInfo As New ProcessStartInfo(sender.Tag)
        Process.Start(pInfo)
    End Sub
End Class
