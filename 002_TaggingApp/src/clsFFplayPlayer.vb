' Plays media by launching ffplay.exe, or a batch file, as a hidden child process and reports
' playback time to listeners. Play first stops any process whose ID is held in _PlayProcessID,
' then starts the new one on a background task. Both run methods share OnFFmegErrorReceived, which
' turns ffplay status lines on standard error into FileProgress events. Each run method raises
' PlayStopped when its process exits, and StopPlayer raises it after a kill.
Imports System.IO
Imports VelsaVo
Imports DevExpress.XtraEditors

Public Class clsFfplayPlayer

    Private _ProgramToPlay As String = Path.Combine(AppContext.BaseDirectory, "ffplay.exe")
    Private _FFmpeg As String = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
    Private _PlayProcessID As Integer


    Public Event FileProgress(pTime As String)
    Public Event PlayStopped()

    ''' <summary>
    ''' Counts matching status lines across both markers. FileProgress fires on every fifth one: the
    ''' counter reaches 5 and then resets to 0.
    ''' </summary>
    Private _DelayCounter As Integer = 0

    Public Sub Play(pArguments As String)

        ' .Result blocks until the earlier process has been killed and awaited, so two players do
        ' not run at once.
        Dim vTask = Task.Run(Function() StopPlayer()).Result
        ' A path ending in ".bat" is run directly as the program. Anything else is passed as
        ' command-line arguments to ffplay.exe.
        If pArguments.EndsWith(".bat") Then
            Task.Run(Sub() RunFfmpegAndFFplayCommand(pArguments).ConfigureAwait(False))
        Else
            Task.Run(Sub() RunFFPlayAndGetOutput(pArguments).ConfigureAwait(False))
        End If

    End Sub

    Private Sub OnFFmegErrorReceived(sender As Object, e As DataReceivedEventArgs)
        Dim vData As String
        Try
            ' A line whose conversion throws is skipped.
            vData = modUtils.GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            If vData.Contains("A-V:") Then
                _DelayCounter += 1
                If _DelayCounter > 4 Then
                    ' The time is the text before " A-V:". For "12.34 A-V: 0.001", InStr gives 6
                    ' and Substring(0, 6) gives "12.34 ", which trims to "12.34". If the marker
                    ' starts the line, InStr gives 0 and an empty string is raised.
                    RaiseEvent FileProgress(vData.Substring(0, InStr(vData, " A-V:")).Trim)
                    _DelayCounter = 0
                End If
            ElseIf vData.Contains("M-A:") Then
                _DelayCounter += 1
                If _DelayCounter > 4 Then
                    RaiseEvent FileProgress(vData.Substring(0, InStr(vData, " M-A:")).Trim)
                    _DelayCounter = 0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Async Function StopPlayer() As Task(Of Boolean)
        Try
            ' Zero means no process has been started yet.
            If _PlayProcessID = 0 Then Return True
            ' GetProcessById throws if the remembered process has already exited, so the Catch
            ' returns False. The ID is not cleared after exit.
            Dim p As Process = System.Diagnostics.Process.GetProcessById(_PlayProcessID)
            If p Is Nothing Then Return True
            p.Kill()
            Await p.WaitForExitAsync()
            p.Close()
            ' The run method awaiting this process also raises PlayStopped when it sees the exit.
            RaiseEvent PlayStopped()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Async Function RunFFPlayAndGetOutput(pArguments As String) As Task(Of Boolean)
        Try

            Dim vProcessThreadHasStarted As Boolean
            Using vProcess As New Process

                vProcess.StartInfo.CreateNoWindow = True
                vProcess.StartInfo.UseShellExecute = False
                vProcess.StartInfo.RedirectStandardOutput = True

                vProcess.EnableRaisingEvents = True
                vProcess.StartInfo.RedirectStandardError = True
                AddHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived


                vProcess.StartInfo.FileName = _ProgramToPlay
                vProcess.StartInfo.Arguments = pArguments

                vProcessThreadHasStarted = vProcess.Start()
                _PlayProcessID = vProcess.Id
                ' Standard error is read asynchronously into the handler while ReadToEnd blocks on
                ' standard output until the process closes it, so both redirected pipes are
                ' drained.
                vProcess.BeginErrorReadLine()
                Dim pOutput = vProcess.StandardOutput.ReadToEnd()

                Await vProcess.WaitForExitAsync()
                RemoveHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived
                RaiseEvent PlayStopped()
                vProcess.Close()

            End Using
            Return True
        Catch ex As Exception
            ' Failures such as a missing ffplay.exe are shown in a message box and return False.
            XtraMessageBox.Show("Error running external program: ffplay.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    Private Async Function RunFfmpegAndFFplayCommand(pBatFileName As String) As Task(Of Boolean)

        Try
            Dim vProcessThreadHasStarted As Boolean
            Using vProcess As New Process
                vProcess.StartInfo.CreateNoWindow = True
                vProcess.StartInfo.UseShellExecute = False
                vProcess.StartInfo.RedirectStandardOutput = True
                vProcess.EnableRaisingEvents = True
                vProcess.StartInfo.RedirectStandardError = True
                ' Relative paths inside the batch file resolve against the application folder.
                vProcess.StartInfo.WorkingDirectory = AppContext.BaseDirectory
                AddHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived


                vProcess.StartInfo.FileName = pBatFileName
                vProcess.StartInfo.Arguments = ""

                vProcessThreadHasStarted = vProcess.Start
                _PlayProcessID = vProcess.Id
                vProcess.BeginErrorReadLine()
                Dim pOutput = vProcess.StandardOutput.ReadToEnd()

                Await vProcess.WaitForExitAsync()
                RemoveHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived
                RaiseEvent PlayStopped()
                vProcess.Close()

            End Using
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
End Class
