Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs a whole ffmpeg command line (the program path, quoted when it holds spaces, then its
    ''' arguments) and waits for it to end. A failure to start is shown; ffmpeg's own errors leave
    ''' no output file, which the callers check.
    ''' </summary>
    Private Sub ExecuteFFMpegCommand(pCommandLine As String)
        Dim lCommand As String = pCommandLine.Trim
        Dim lExe As String
        Dim lArguments As String
        If lCommand.StartsWith("""") Then
            Dim lEnd As Integer = lCommand.IndexOf(""""c, 1)
            lExe = lCommand.Substring(1, lEnd - 1)
            lArguments = lCommand.Substring(lEnd + 1).Trim
        Else
            Dim lSpace As Integer = lCommand.IndexOf(" "c)
            lExe = If(lSpace < 0, lCommand, lCommand.Substring(0, lSpace))
            lArguments = If(lSpace < 0, "", lCommand.Substring(lSpace + 1).Trim)
        End If
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.FileName = lExe
                ' -y: the callers delete an existing output first, so ffmpeg never needs to ask.
                lProcess.StartInfo.Arguments = "-y " & lArguments
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: " & lExe & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
