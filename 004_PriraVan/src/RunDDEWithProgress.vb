Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Runs dee.exe from a given folder with the caller's arguments and reports its process id and
''' percent progress through events.
''' </summary>
Public Class RunDDEWithProgress
    '=========================================
    'Run an EXTERNAL Dolby DEE command line
    'DEE command line is passed by function caller, so can be used for all Dolby Encoder functions
    '=========================================
    Public Event ProgressChanged(pProgress As Integer)
    ''' <summary>
    ''' Raised once, on the calling thread, right after the process starts and before the wait.
    ''' </summary>
    Public Event ProcessID(pProcessID As Integer)
    Private _CancelProcess As Boolean = False

    ''' <summary>
    ''' Blocks until dee.exe exits. Returns True whenever the process started and exited, whatever
    ''' its exit code. Any exception shows a message box and returns False.
    ''' </summary>
    Public Function RunDDEandGetProgress(pDolbyEncoderFolder As String, pCommandLineArgs As String) As Boolean
        '=================================================================================
        'Run an external Dolby DEE command
        '=================================================================================

        _CancelProcess = False

        Try

            Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(Path.Combine(pDolbyEncoderFolder, "dee.exe"), pCommandLineArgs)
            psi.CreateNoWindow = True
            ' Redirecting standard output and error requires UseShellExecute to be False.
            psi.UseShellExecute = False
            psi.RedirectStandardError = True
            psi.RedirectStandardOutput = True

            Using oExtProcess As New Process()
                oExtProcess.EnableRaisingEvents = True
                AddHandler oExtProcess.OutputDataReceived, AddressOf OnDataReceived
                AddHandler oExtProcess.ErrorDataReceived, AddressOf OnErrorReceived
                oExtProcess.StartInfo = psi
                oExtProcess.Start()
                ' Asynchronous reading can only begin after Start. From then on, OnDataReceived
                ' runs on a thread-pool thread, so ProgressChanged handlers that touch controls
                ' must marshal back to the UI thread.
                oExtProcess.BeginOutputReadLine()
                oExtProcess.BeginErrorReadLine()

                RaiseEvent ProcessID(oExtProcess.Id)
                ' The parameterless WaitForExit also waits for the redirected output to finish
                ' draining, so later progress lines are not lost.
                oExtProcess.WaitForExit()
                '======================================================
                'Cleanup
                '======================================================
                RemoveHandler oExtProcess.OutputDataReceived, AddressOf OnDataReceived
                RemoveHandler oExtProcess.ErrorDataReceived, AddressOf OnErrorReceived
                oExtProcess.Close()
                oExtProcess.Dispose()
            End Using


            RunDDEandGetProgress = True

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: FFmpeg: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RunDDEandGetProgress = False
        End Try

    End Function

    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        'WARNING: Events triggered by this function execute asynchronously on a separate thread,
        'Call the BeginOutputReadLine method to receive the redirected output stream asynchronously.
        Dim lProgress As String
        ' Any failure on a line is swallowed, so a malformed line is simply dropped.
        Try
            'This (rather weird) line of code is needed to get the Dolby Encoder to show intermediate results in the c hannel 
            'e.g. where it is busy demuxing the the audiofile, it is dumped to the console window, not sent via this event 
            'this code forces the entire file to always be dumped/sent after every line 
            'but ONLY when the Dolby Encoder is run via diagnostics.process
            Try
                sender.BeginOutputReadLine()
            Catch
            End Try
            If e.Data IsNot Nothing Then
                Dim OutLine As String = e.Data
                ' InStr is 1-based, hence the -1. Four characters are taken after the label, so
                ' "Overall progress: 42.7" yields "42.7". If fewer than four characters follow,
                ' Substring throws and the line is skipped.
                If OutLine.Contains("Overall progress:") Then
                    'chop the line down to the part with progress
                    lProgress = OutLine.Substring(InStr(OutLine, "Overall progress: ") - 1 + "Overall progress: ".Length, 4)
                    ' The text is converted to Integer implicitly, with rounding, so "42.7"
                    ' becomes 43.
                    RaiseEvent ProgressChanged(lProgress)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        'WARNING: Events triggered by this function execute asynchronously on a separate thread,
        'Call the BeginOutputReadLine method to receive the redirected output stream asynchronously.
        Dim lProgress As String
        Try
            'This (rather weird) line of code is needed to get the Dolby Encoder to show intermediate results in the c hannel 
            'e.g. where it is busy demuxing the the audiofile, it is dumped to the console window, not sent via this event 
            'this code forces the entire file to always be dumped/sent after every line 
            'but ONLY when the Dolby Encoder is run via diagnostics.process
            Try
                sender.BeginOutputReadLine()
            Catch
            End Try
            If e.Data IsNot Nothing Then
                Dim OutLine As String = e.Data
                If OutLine.Contains("Overall progress:") Then
                    'chop the line down to the part with progress
                    lProgress = OutLine.Substring(InStr(OutLine, "Overall progress: ") - 1 + "Overall progress: ".Length, 4)
                    ' Spaces and a trailing dot are trimmed first, so "100." becomes 100.
                    RaiseEvent ProgressChanged(CInt(lProgress.Trim.TrimEnd("."c)))
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the flag that RunDDEandGetProgress clears at the start of each run.
    ''' </summary>
    Public Sub CancelProcess()
        _CancelProcess = True
    End Sub

End Class
