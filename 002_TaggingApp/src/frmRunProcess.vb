Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Runs one external program in a small modal window with a progress bar (from ffmpeg's "time="
''' status against the expected duration) and a Cancel button, and closes when it ends.
''' </summary>
Public Class frmRunProcess
    Private _ExeFile As String = ""
    Private _Arguments As String = ""
    Private _DurationMs As Long = 0
    Private _KeepOpenWhenDone As Boolean = False
    Private _StartDelayMs As Integer = 0
    Private _CloseDelayMs As Integer = 0
    Private _Process As Process
    Private _Cancelled As Boolean = False

    ''' <summary>
    ''' Shows the window (on the program's UI thread, so it may be called from a task) and returns
    ''' when the program has ended and the window has closed. Returns the program's exit code, or
    ''' -1 when it could not start or was cancelled.
    ''' </summary>
    ''' <param name="pDurationMs">Expected length of the output in milliseconds (0: no progress).</param>
    ''' <param name="pShowOutput">Show the program's messages in the window.</param>
    ''' <param name="pKeepOpenWhenDone">Leave the window open, with a Close button, at the end.</param>
    ''' <param name="pStartDelayMs">Wait before starting the program.</param>
    ''' <param name="pCloseDelayMs">Keep the finished window up this long before it closes.</param>
    ''' <param name="pTopMost">Keep the window above other windows.</param>
    Public Shared Function ShowDialogBox(pTitle As String, pExeFile As String, pArguments As String, pDurationMs As Long,
                                         pShowOutput As Boolean, pKeepOpenWhenDone As Boolean,
                                         pStartDelayMs As Integer, pCloseDelayMs As Integer, pTopMost As Boolean) As Integer
        Dim lResult As Integer = -1
        Dim lShow As Action = Sub()
                                  Using lForm As New frmRunProcess
                                      lForm.Text = pTitle
                                      lForm.lblInfo.Text = pTitle & "..."
                                      lForm._ExeFile = pExeFile.Trim.Trim(""""c)
                                      lForm._Arguments = pArguments
                                      lForm._DurationMs = pDurationMs
                                      lForm._KeepOpenWhenDone = pKeepOpenWhenDone
                                      lForm._StartDelayMs = pStartDelayMs
                                      lForm._CloseDelayMs = pCloseDelayMs
                                      lForm.TopMost = pTopMost
                                      lForm.MemoEditOutput.Visible = pShowOutput
                                      If Not pShowOutput Then lForm.ClientSize = New Size(lForm.ClientSize.Width, 95)
                                      lForm.btnCancel.Top = lForm.ClientSize.Height - lForm.btnCancel.Height - 8
                                      lForm.ShowDialog()
                                      If Not lForm._Cancelled AndAlso lForm._Process IsNot Nothing Then lResult = lForm._ExitCode
                                  End Using
                              End Sub
        Dim lOwner As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
        If lOwner IsNot Nothing AndAlso lOwner.InvokeRequired Then
            lOwner.Invoke(lShow)
        Else
            lShow()
        End If
        Return lResult
    End Function

    Private _ExitCode As Integer = -1

    Private Async Sub frmRunProcess_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _StartDelayMs > 0 Then Await Task.Delay(_StartDelayMs)
        ProgressBarControl1.Properties.Maximum = 100
        Try
            _Process = New Process()
            _Process.StartInfo.FileName = _ExeFile
            _Process.StartInfo.Arguments = _Arguments
            _Process.StartInfo.CreateNoWindow = True
            _Process.StartInfo.UseShellExecute = False
            _Process.StartInfo.RedirectStandardOutput = True
            _Process.StartInfo.RedirectStandardError = True
            AddHandler _Process.ErrorDataReceived, AddressOf OnOutputReceived
            AddHandler _Process.OutputDataReceived, AddressOf OnOutputReceived
            _Process.Start()
            _Process.BeginErrorReadLine()
            _Process.BeginOutputReadLine()
            Await Task.Run(Sub() _Process.WaitForExit())
            _ExitCode = _Process.ExitCode
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: " & _ExeFile & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End Try

        ProgressBarControl1.Position = 100
        lblInfo.Text = If(_Cancelled, "Cancelled", If(_ExitCode = 0, "Completed", "Ended with error " & _ExitCode))
        If _KeepOpenWhenDone Then
            btnCancel.Text = "Close"
        Else
            If _CloseDelayMs > 0 Then Await Task.Delay(_CloseDelayMs)
            Me.Close()
        End If
    End Sub

    Private Sub OnOutputReceived(sender As Object, e As DataReceivedEventArgs)
        If e.Data Is Nothing Then Exit Sub
        Dim lLine As String = e.Data
        Try
            Me.BeginInvoke(Sub()
                               If MemoEditOutput.Visible Then MemoEditOutput.Text &= lLine & vbCrLf
                               Dim lMatch As Match = Regex.Match(lLine, "time=(\d+):(\d+):(\d+(\.\d+)?)")
                               If lMatch.Success AndAlso _DurationMs > 0 Then
                                   Dim lMs As Double = (CInt(lMatch.Groups(1).Value) * 3600 + CInt(lMatch.Groups(2).Value) * 60 +
                                                        Double.Parse(lMatch.Groups(3).Value, CultureInfo.InvariantCulture)) * 1000
                                   ProgressBarControl1.Position = CInt(Math.Min(100, lMs * 100 / _DurationMs))
                               End If
                           End Sub)
        Catch ex As Exception
            ' The window may already be closing.
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If _Process IsNot Nothing AndAlso btnCancel.Text = "Cancel" Then
            Try
                If Not _Process.HasExited Then
                    _Cancelled = True
                    _Process.Kill()
                    Return
                End If
            Catch ex As Exception
            End Try
        End If
        Me.Close()
    End Sub

    Private Sub frmRunProcess_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If _Process IsNot Nothing Then _Process.Dispose()
    End Sub
End Class
