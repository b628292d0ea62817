' Measures the peak level of a decoded WAV file in the decoder temp folder by running ffmpeg's
' astats filter and reading its error stream. GetMaxPeakVolumeAsync resets the shared peak field
' to -100. It then has RunExeBGAndGetOutput run RunExe on a background task. RunExe starts the
' process with stderr redirected, and OnErrorReceived parses each "Peak level dB:" line into that
' field, which is returned afterwards. Failures to start the program show a message box instead of
' throwing.
Imports DevExpress.XtraEditors

Public Class clsMPEGHFileDecoder
    Private _InputFileName As String = ""
    Private _DecodedOutputWavFileName As String = ""
    Private _TempFolder As String = ""
    Private _CurrentFileMaxVolume As Decimal = -100
    Private _ChannelGain As Decimal = 0
    Private _SideChannelsBeforeRears As Boolean = False
    Private _ApplyAutoGain As Boolean = False

    Public Sub New()
        _TempFolder = GetDecoderTempFolder()
    End Sub

    Private Sub RunExe(pFileName As String, pArguments As String)
        Dim pFilenameWithPath As String
        ' A name containing a backslash is used as given; a bare name such as "ffmpeg.exe"
        ' resolves to the application's base directory.
        If pFileName.Contains("\") Then
            pFilenameWithPath = pFileName
        Else
            pFilenameWithPath = IO.Path.Combine(AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using cProcess As New Process
                cProcess.StartInfo.CreateNoWindow = True
                cProcess.StartInfo.UseShellExecute = False
                cProcess.StartInfo.RedirectStandardOutput = True
                cProcess.EnableRaisingEvents = True
                cProcess.StartInfo.RedirectStandardError = True
                AddHandler cProcess.ErrorDataReceived, AddressOf OnErrorReceived
                cProcess.StartInfo.WorkingDirectory = _TempFolder
                cProcess.StartInfo.FileName = pFilenameWithPath
                cProcess.StartInfo.Arguments = pArguments
                cProcess.Start()
                ' Async reading must begin after Start; the parameterless WaitForExit then also
                ' waits for the redirected stream to drain, so the peak field is set before RunExe
                ' returns.
                cProcess.BeginErrorReadLine()
                cProcess.WaitForExit()
                If pFileName.Contains("python") = False And pFileName.Contains("gst-launch") = False Then
                    RemoveHandler cProcess.ErrorDataReceived, AddressOf OnErrorReceived
                End If
                cProcess.Close()
                cProcess.Dispose()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " + pFileName + " " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        If e.Data IsNot Nothing Then
            Dim pValue As String
            Try
                pValue = e.Data.Trim()
            Catch ex As Exception
                Exit Sub
            End Try

            Try
                ' Example: "Peak level dB: -3.27" splits on ':' into " -3.27", which parses as
                ' -3.27 and rounds to -3.3. Unparseable text becomes 0 through GetDecimal.
                If pValue.Contains("Peak level dB: ") Then
                    Dim pSplit() = pValue.Split(":")
                    _CurrentFileMaxVolume = Decimal.Round(GetDecimal(pSplit(1).Trim()), 1, MidpointRounding.ToEven)
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 for Nothing, DBNull or any value that fails conversion. It parses with en-US so
    ''' '.' is the decimal separator on every machine culture.
    ''' </summary>
    Private Function GetDecimal(ByVal value As Object) As Decimal
        GetDecimal = 0

        Try
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return 0
            End If

            Dim cultureEn As New Globalization.CultureInfo("en-US")
            GetDecimal = Convert.ToDecimal(value, cultureEn)
        Catch

        End Try
    End Function

    Public Async Function GetMaxPeakVolumeAsync(ByVal pInputFile As String) As Task(Of Decimal)
        Dim cFile As New IO.FileInfo(pInputFile)
        ' Example: input "song.mp4" maps to "song.wav" in the temp folder. If that decoded file is
        ' absent, -100 is returned without running ffmpeg.
        _DecodedOutputWavFileName = IO.Path.Combine(_TempFolder, IO.Path.GetFileNameWithoutExtension(cFile.Name) + ".wav")

        If IO.File.Exists(_DecodedOutputWavFileName) = False Then
            Return -100
        End If

        ' Resetting keeps a run with no peak line from returning the previous file's value.
        _CurrentFileMaxVolume = -100
        Await RunExeBGAndGetOutput("ffmpeg.exe", "-hide_banner -i """ + _DecodedOutputWavFileName + """ -af astats=measure_overall=Peak_level:measure_perchannel=0 -f null -")

        Return _CurrentFileMaxVolume
    End Function

    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)
        Try
            ' LongRunning keeps the blocking WaitForExit off a thread-pool worker.
            Dim pTask As New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            pTask.Start()
            Await pTask
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " + pFileName + vbNewLine + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Class
