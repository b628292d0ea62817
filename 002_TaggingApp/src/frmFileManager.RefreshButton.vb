' Runs the Refresh button: it stops with a warning when the folder table is empty or unreadable,
' otherwise awaits the folder refresh and shows a short completion message.
Imports DevExpress.XtraEditors

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub IncrementProgressBar()
        ProgressBar1.Increment(1)
    End Sub

    Private Async Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim intCount As Integer = 0
        ' Any exception while reading the row count leaves intCount at 0, so the warning path
        ' runs.
        Try
            intCount = _mdtFolders.Rows.Count
        Catch ex As Exception
        End Try
        If intCount = 0 Then
            XtraMessageBox.Show("'Refresh' cannot be used unless " &
                                "the grid contains media folder data", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Await RefreshMediFolders()
        Me.lblProgressInfo.Text = "Refresh complete"
        ' The awaited delay keeps the form responsive while the message stays visible for two
        ' seconds.
        Await Task.Delay(2000)
        Me.lblProgressInfo.Text = ""
    End Sub
End Class
