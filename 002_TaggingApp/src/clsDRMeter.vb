Public Class clsDRMeter
    Private mDR As String
    Dim _cult As New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' Values are only ever appended; nothing in this class clears the list, so a second
    ''' GetDRFromFile on the same instance adds that file's channels after the first file's.
    ''' </summary>
    Private _ChannelDRList As New System.Collections.Generic.List(Of Single) 'A List of Single values  :  each item being the Dynamic range value of each left or right channel

    Public Property ChannelDRList() As System.Collections.Generic.List(Of Single)
        Get
            Return _ChannelDRList
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of Single))
            _ChannelDRList = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns True once FFmpeg has exited, whatever its exit code; False only when starting or
    ''' waiting throws, after the message box.
    ''' </summary>
    Private Function RunFFMpegExeBGAndGetOutput(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String) As Boolean
        'pExePathAndName   includes the filename and extension ending with .exe
        'pCommandLineArgs is an alphanumeric string containing any parameters to pass to the executable, if no parameters pass ""
        'this handles the output stdout (standard output stream) returned from console window used in some commandline apps.
        'if the commandline app needs you to enter a value on a later line, this will not work.
        'you may have to modify this sub and use a writer and stream to send a value at the end of this sub if you need to do that. 
        'e.g. use writer.Write(pSendConsole) and writer.Flush()
        'check if the commandline app you are using returns output to the standard output stream (stdout)

        Try
            Dim lpstartinfo As New System.Diagnostics.ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            lpstartinfo.CreateNoWindow = True
            lpstartinfo.UseShellExecute = False
            lpstartinfo.RedirectStandardError = True
            lpstartinfo.RedirectStandardOutput = True

            Using process As New Process
                process.EnableRaisingEvents = True
                AddHandler process.OutputDataReceived, AddressOf OnDataReceived
                AddHandler process.ErrorDataReceived, AddressOf OnErrorReceived

                process.StartInfo = lpstartinfo
                process.Start()
                process.BeginOutputReadLine()
                process.BeginErrorReadLine()

                ' With no timeout, WaitForExit also waits for the redirected streams to reach end
                ' of file, so every output and error line has been handled before the handlers are
                ' removed.
                process.WaitForExit()

                RemoveHandler process.OutputDataReceived, AddressOf OnDataReceived
                RemoveHandler process.ErrorDataReceived, AddressOf OnErrorReceived
            End Using
            Return True
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: FFmpeg: " & ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub OnDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        'Reads the standard output lines - not needed in this situation
        Dim msg As String
        Try
            msg = GetString(e.Data)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnErrorReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        'Reads the Error output lines, where ffmpeg writes the drmeter results

        Dim msg As String
        Try
            msg = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            'Catch the Left or Right percentile DR values each value is held in a ChannelDRList item. Just add them to the final ChannelDRList and work out the average later

            If msg.StartsWith("[Parsed_drmeter") And msg.Contains("Channel") Then
                ' InStr is 1-based and Substring is 0-based, so "+ 3" skips "DR:" and the one
                ' character after it. For "...Channel 1 DR: 12.5", "DR:" starts at index 15, InStr
                ' gives 16, and Substring(19) gives "12.5".
                Dim mDRAsString As String = msg.Substring(InStr(msg, "DR:") + 3).Trim()
                Me.ChannelDRList.Add(Me.GetDR(mDRAsString))
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Function GetDR(ByVal pValue As String) As Single
        Try
            ' en-US makes "." the decimal separator whatever the user's locale is; text that won't
            ' parse becomes 0.
            Return Convert.ToSingle(pValue, _cult)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Always returns True; whether FFmpeg ran shows only in the message box and in what
    ''' ChannelDRList holds.
    ''' </summary>
    Public Async Function GetDRFromFile(pFileName As String, Optional pShowDecimalValues As Boolean = False) As Task(Of Boolean)
        'need the minus - at the end cause ffmpeg expects a valid filename or parameter but the -af drmeter does not produce a file just writes its data to the standard error output stream
        Dim pCon As String = "-hide_banner -i """ + pFileName + """ -af drmeter -map 0:a:0 -f null -"

        Await Task.Run(Sub()
                           RunFFMpegExeBGAndGetOutput(
                System.IO.Path.Combine(System.AppContext.BaseDirectory, "ffmpeg.4.4.exe"), pCon)
                       End Sub)

        Return True
    End Function


End Class
