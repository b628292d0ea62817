' Measures an audio file with sox's stats effect and reports which channels have a zero RMS level.
' GetAudioFileStats runs sox.exe from the application folder on a long-running task.
' OnErrorReceived keeps the RMS line from the tool's error stream in a field.
' GetSilentChannelsFromSox then splits that line into per-channel values, and SilentChannels ends
' up holding space-separated 1-based channel numbers. The fields are reset on each run, so
' concurrent runs on one instance share them.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.XtraEditors
Imports System.IO


Public Class SilentChannelChecker
    Private _sPeak As String = ""
    Private _sRMS As String = ""
    Private _SilentChannels As String = ""


    ''' <summary>
    ''' Empty until GetAudioFileStats completes; " 2" means channel two is silent.
    ''' </summary>
    Public ReadOnly Property SilentChannels As String
        Get
            Return _SilentChannels
        End Get
    End Property

    Private Sub RunExeAndGetOutput(pFileName As String)
        _sPeak = ""
        _sRMS = ""
        Try
            Using mProcess As New System.Diagnostics.Process()
                With mProcess
                    With .StartInfo
                        .CreateNoWindow = True
                        .UseShellExecute = False
                        .RedirectStandardOutput = True

                    End With

                    .EnableRaisingEvents = True
                    .StartInfo.RedirectStandardError = True
                    AddHandler .ErrorDataReceived, AddressOf OnErrorReceived

                    .StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "sox.exe")
                    .StartInfo.ArgumentList.Add("-S")
                    .StartInfo.ArgumentList.Add(pFileName)
                    .StartInfo.ArgumentList.Add("-n")
                    .StartInfo.ArgumentList.Add("stats")
                    .StartInfo = .StartInfo.ForMono()
                    .Start()
                    .BeginErrorReadLine()
                    ' Draining standard output keeps the tool from blocking on a full pipe while
                    ' its statistics arrive on the error stream.
                    .StandardOutput.ReadToEnd()

                    ' Parameterless WaitForExit also waits for the asynchronous error reads to
                    ' finish, so the fields are complete when it returns.
                    .WaitForExit()
                    RemoveHandler .ErrorDataReceived, AddressOf OnErrorReceived
                End With
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  Sox.exe " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each matching line overwrites its field, so the last peak and RMS lines win; lines starting
    ''' "In:" are skipped.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, xout As System.Diagnostics.DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) AndAlso Not xout.Data.StartsWith("In:") Then
            If xout.Data.StartsWith("Pk lev dB") Then
                _sPeak = xout.Data.Trim
            ElseIf xout.Data.StartsWith("RMS lev dB") Then
                _sRMS = xout.Data.Trim
            End If
        End If
    End Sub

    Private Sub GetSilentChannelsFromSox()

        Dim iChannels As Integer
        Dim sa() As String
        Dim ix As Integer
        Dim sOutput As String

        _SilentChannels = ""

        Try
            ' Runs of four, then three spaces become '|': "RMS lev dB    -20.5    -19.8    -inf"
            ' splits into four parts, so iChannels is 2; sa(1) is skipped, channel 1 reads sa(2)
            ' and channel 2 reads sa(3). An empty line gives one part and no loop.
            sOutput = _sRMS.Replace("    ", "|").Replace("   ", "|")
            sa = sOutput.Split("|")
            iChannels = sa.Count - 2

            For ix = 1 To iChannels
                ' Unparsable values such as -inf, and anything below -100, convert to 0 and count
                ' as silent.
                If GetDecimal(sa(ix + 1).Trim) = 0 Then
                    'channel ix is silent
                    _SilentChannels &= " " & CStr(ix)
                End If
                Application.DoEvents()
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Function GetDecimal(ByVal value As Object) As Decimal

        Dim myDecimal As Decimal = 0

        Try

            If value Is Nothing OrElse value Is DBNull.Value Then
                Return 0
            End If

            ' Force the .NET object to a decimal.
            ' Or zero if that fails.
            Dim culture As New CultureInfo("en-US")   'Need this if comma in value

            ' en-US fixes '.' as the decimal separator; a failed conversion leaves myDecimal at 0.
            myDecimal = Convert.ToDecimal(value, culture)
            If myDecimal < -100 Then myDecimal = 0

        Catch ex As Exception

        End Try

        Return myDecimal
    End Function

    Public Async Function GetAudioFileStats(pFileName As String) As Task(Of Boolean)

        Try
            ' A constructed task does not run until Start; LongRunning hints at a dedicated thread
            ' for the blocking process wait.
            Dim tRunExe As New Task(Sub() RunExeAndGetOutput(pFileName), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            tRunExe.Start()
            Await tRunExe
            ' RunExeAndGetOutput handles its own errors, so a failed sox run still returns True
            ' with SilentChannels empty.
            GetSilentChannelsFromSox()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
