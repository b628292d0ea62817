Imports VelsaVo

''' <summary>
''' Runs FFmpeg and reports progress as the "time=" position over the file duration, both in
''' milliseconds.
''' </summary>
Public Class RunFFMpegWithProgress
    Public Event ProgressChanged(pProgress As Integer)
    Public Event ProcessID(pProcessID As Integer)

    Private _CancelProcess As Boolean = False
    Private _DurationOfFile As Int64 = 0
    Public Function RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String, Optional pDuration As Int64 = 0) As Boolean
        'deprecated and awaiting retest

        _CancelProcess = False
        ' pDuration is in milliseconds. 0 means take the duration from FFmpeg's first "Duration"
        ' line.
        _DurationOfFile = pDuration

        Try
            ' Create the process start info.
            Dim processStartInfo As New Diagnostics.ProcessStartInfo(pExePathAndName, pCommandLineArgs)

            'There is no output from ffmpeg See -v option
            processStartInfo.CreateNoWindow = True
            processStartInfo.UseShellExecute = False

            ' Redirect StandardOutput so you can process your output from the worker process.
            processStartInfo.RedirectStandardError = True
            processStartInfo.RedirectStandardOutput = True
            processStartInfo.StandardErrorEncoding = System.Text.Encoding.Unicode
            processStartInfo.StandardOutputEncoding = System.Text.Encoding.Unicode

            Dim ffmpegProcess As New Diagnostics.Process
            ' Hook up "OutputDataReceived" to "does something marvellous".
            'RUN_FFMPEG

            ' Exit code and Event handlers
            Using ffmpegProcess
                ' Output handlers run on thread-pool threads, so ProgressChanged is raised off the
                ' calling thread.
                ffmpegProcess.EnableRaisingEvents = True
                AddHandler ffmpegProcess.OutputDataReceived, AddressOf OnDataReceived
                AddHandler ffmpegProcess.ErrorDataReceived, AddressOf OnErrorReceived

                ffmpegProcess.StartInfo = processStartInfo
                ffmpegProcess.Start()

                'Wait until ffmpeg has completed before removing the process
                ffmpegProcess.BeginOutputReadLine()
                ' Blocks the caller until FFmpeg exits. With asynchronous reading, this also waits
                ' for redirected output to be fully read. The result is True whatever the exit
                ' code.
                ffmpegProcess.WaitForExit()

                RemoveHandler ffmpegProcess.OutputDataReceived, AddressOf OnDataReceived
                RemoveHandler ffmpegProcess.ErrorDataReceived, AddressOf OnErrorReceived
            End Using

            RunExeBGAndGetOutput = True

        Catch ex As Exception
            Dim sMessage As String = "Error running external program: FFmpeg: " & ex.Message
            DevExpress.XtraEditors.XtraMessageBox.Show(sMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            RunExeBGAndGetOutput = False

        End Try

    End Function

    Private Sub UpdateProgress(pMessage As String)
        Dim newProgress As String
        Dim sMessage As String = GetString(pMessage)

        Try
            If sMessage.Contains("time=") Then
                'time=00:12:39.11 start: 0.000000 bitrate= 752.6kbits/s speed= 758x    
                'time= 00:11: 42.06 bitrate= 706.6 kbits/s speed:1154x
                Dim iIndex = InStr(sMessage, "time=")
                ' InStr is 1-based and Substring 0-based, so InStr + 4 starts right after "time=".
                ' Example: "time=00:12:39.11 ..." gives "00:12:39.11". A line too short for 11
                ' characters throws and is ignored.
                newProgress = sMessage.Substring(InStr(sMessage, "time=") + 4, 11)
                ' Example: 759,000 of 1,518,000 ms raises 50. While the duration is still 0, the
                ' division gives infinity or NaN, the conversion to Integer throws, and no
                ' progress is raised.
                RaiseEvent ProgressChanged(GetMilliSecondsFromHHMMSSmsm(newProgress) / _DurationOfFile * 100)
            Else
                ' Read only while unknown, so a duration passed in is kept and later "Duration"
                ' lines are ignored.
                If _DurationOfFile = 0 Then
                    If sMessage.Contains("Duration") Then
                        ' Example: "Duration: 00:25:18.00, start: 0.000000" gives "00:25:18.00",
                        ' which is 1,518,000 ms.
                        newProgress = sMessage.Replace("Duration:", "").Trim.Substring(0, 11)
                        _DurationOfFile = GetMilliSecondsFromHHMMSSmsm(newProgress)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnDataReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        Dim newProgress As String

        Try
            'When waiting for input the last line is missed and error events are not used 
            'so subsequent progress events will have the latest data starting those events that 'appear to be lagging behind.

            ' Nothing marks the end of the stream.
            If Not e.Data Is Nothing Then
                Dim sMessage As String = e.Data

                ' Same parsing as UpdateProgress; see the examples there.
                If sMessage.Contains("time=") Then
                    'time=00:12:39.11 start: 0.000000 bitrate= 752.6kbits/s speed= 758x    
                    'time= 00:11: 42.06 bitrate= 706.6 kbits/s speed:1154x
                    newProgress = sMessage.Substring(InStr(sMessage, "time=") + 4, 11)
                    RaiseEvent ProgressChanged(GetMilliSecondsFromHHMMSSmsm(newProgress) / _DurationOfFile * 100)
                Else
                    If _DurationOfFile = 0 Then
                        If sMessage.Contains("Duration") Then
                            newProgress = sMessage.Replace("Duration:", "").Trim.Substring(0, 11)
                            _DurationOfFile = GetMilliSecondsFromHHMMSSmsm(newProgress)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnErrorReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        Dim newProgress As String

        Try
            'When waiting for input the last line is missed and error events are not used 
            'so subsequent progress events will have the latest data starting those events that 'appear to be lagging behind.
            sender.BeginOutputReadLine()

            ' Nothing marks the end of the stream.
            If Not e.Data Is Nothing Then
                Dim sMessage As String = e.Data

                ' Same parsing as UpdateProgress, for lines from standard error.
                If sMessage.Contains("time=") Then
                    'time=00:12:39.11 start: 0.000000 bitrate= 752.6kbits/s speed= 758x    
                    'time= 00:11: 42.06 bitrate= 706.6 kbits/s speed:1154x
                    newProgress = sMessage.Substring(InStr(sMessage, "time=") + 4, 11)
                    RaiseEvent ProgressChanged(GetMilliSecondsFromHHMMSSmsm(newProgress) / _DurationOfFile * 100)
                Else
                    If _DurationOfFile = 0 Then
                        If sMessage.Contains("Duration") Then
                            newProgress = sMessage.Replace("Duration:", "").Trim.Substring(0, 11)
                            _DurationOfFile = GetMilliSecondsFromHHMMSSmsm(newProgress)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Get the milliseconds that total the input time string; -1 on error
    ''' </summary>
    ''' <param name="pTimeString">A time String must be 00:00:00, e.g 01:11:09.59 </param>
    ''' <returns>Int64 Milliseconds</returns>
    ''' <remarks></remarks>
    Friend Function GetMilliSecondsFromHHMMSSmsm(pTimeString As String) As Int64

        'Validate the time
        Try

            Dim ArrayTime As String()
            Dim iHours As Integer
            Dim iMins As Integer
            Dim dSecs As Double
            'Split the string based on the Header Info
            ArrayTime = pTimeString.Split(":", System.StringSplitOptions.None)
            ' Needs exactly three parts. Any other count falls through and returns 0, not -1.
            If UBound(ArrayTime) = 2 Then
                iHours = ArrayTime(0)
                iMins = ArrayTime(1)
                dSecs = ArrayTime(2)
                '00:99:81.28 
                GetMilliSecondsFromHHMMSSmsm = CLng((iHours * 3600 + iMins * 60 + dSecs) * 1000)
            End If
        Catch ex As Exception
            ' Reached when a part cannot be converted to a number.
            GetMilliSecondsFromHHMMSSmsm = -1
        End Try

    End Function


    Public Sub CancelProcess()
        _CancelProcess = True
    End Sub


End Class
