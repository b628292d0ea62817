Imports System.Globalization
Imports DevExpress.XtraEditors
Imports VelsaVo

Public Class clsFileStats
    Private mDR As String
    Dim _NoMoreChanneldata As Boolean = False
    ''' <summary>
    ''' Peak and RMS text is kept in channel order as astats prints it, so index i means the same
    ''' channel in both lists and in DRList. Both lists are cleared at the start of each run.
    ''' </summary>
    Private _PeakList As New System.Collections.Generic.List(Of String)
    Private _RMSList As New System.Collections.Generic.List(Of String)
    Private _DRList As New System.Collections.Generic.List(Of Single)

    Private _NoOfChannels As Integer = 0
    Private _BitDepth As Integer = 0
    Private _SampleRate As Integer = 0
    Private _BiteRate As Integer = 0
    Private _OverallPeak As Double = 0
    Private _OverallRMS As Double = 0

    Dim _cult As New System.Globalization.CultureInfo("en-US")


    Private _FileName As String

    Private _FileNameOnlyNoPath As String
    Private _Duration As String

    Public ReadOnly Property PeakList() As System.Collections.Generic.List(Of String)   'read only
        Get
            Return _PeakList
        End Get
    End Property

    Public ReadOnly Property RMSList() As System.Collections.Generic.List(Of String) 'read only
        Get
            Return _RMSList
        End Get
    End Property

    ''' <summary>
    ''' Fill PeakList before setting this, because the calculation looks up each channel's peak at
    ''' the same index.
    ''' </summary>
    Public Property DRList() As System.Collections.Generic.List(Of Single) 'read and WRITE
        Get
            Return _DRList
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of Single))

            ' The setter passes no argument, so DR set here is always a whole number.
            _DRList = Value
            'Once the DR list is set we can Call this CalculateCorrectedDR to get our song DR value
            CalculateCorrectedDR()
        End Set
    End Property


    Public Property FileName() As String   'read and WRITE
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    Public ReadOnly Property FileNameOnlyNoPath() As String   'read only
        Get
            Return _FileNameOnlyNoPath
        End Get
    End Property

    Public ReadOnly Property Duration() As String   'read only 
        Get
            Return _Duration
        End Get
    End Property

    Public ReadOnly Property NumberOfChannels() As Integer   'read only 
        Get
            ' The channel count comes from the Peak lines FFmpeg printed, not from MediaInfo.
            Return _PeakList.Count
        End Get
    End Property
    Public ReadOnly Property Samplerate() As Integer    'read only 
        Get
            Return _SampleRate
        End Get
    End Property
    Public ReadOnly Property BitDepth() As Integer        'read only 
        Get
            Return _BitDepth
        End Get
    End Property

    Public ReadOnly Property BitRate() As Integer    'read only 
        Get
            Return _BiteRate
        End Get
    End Property

    Public Property OverAllPeak() As Decimal      'read and WRITE
        Get
            Return Convert.ToDecimal(_OverallPeak)
        End Get
        Set(ByVal Value As Decimal)
            _OverallPeak = Convert.ToDouble(Value)
        End Set
    End Property
    Public Property OverAllRMS() As Decimal      'read and WRITE
        Get
            Return Convert.ToDecimal(_OverallRMS)
        End Get
        Set(ByVal Value As Decimal)
            _OverallRMS = Convert.ToDouble(Value)
        End Set
    End Property

    Public ReadOnly Property DR() As String   'read only value already set by .DRList() property
        Get
            Return mDR
        End Get
    End Property


    Private Function CalculateCorrectedDR(Optional pShowDecimalValues As Boolean = False) As String
        Dim mLimit As Double = 1
        Dim mTotalOfAllDNR As Single = 0
        Dim mCount As Integer = 0
        Dim lAddToTotalPeak As Boolean
        Dim i As Integer = 0

        Try

            For Each DrPeakValue As Single In _DRList
                lAddToTotalPeak = False
                ' A channel counts only if its DR is above 0 and below 30 and its peak is above
                ' -30 dB, so channels whose DR text failed to parse (0) are left out.
                If DrPeakValue > 0 And DrPeakValue < 30 And GetInt(_PeakList.Item(i)) > -30 Then lAddToTotalPeak = True

                If lAddToTotalPeak Then
                    mTotalOfAllDNR = mTotalOfAllDNR + DrPeakValue
                    mCount += 1
                End If
                i += 1
            Next
        Catch ex As Exception
        End Try

        Try
            If mCount > 0 Then
                If pShowDecimalValues Then
                    ' With channel DRs of 10 and 11 the mean is 10.5, which gives "10.5" here and
                    ' "11" below, since midpoints round away from zero. ToString uses the current
                    ' culture, so the decimal separator follows the user's locale.
                    mDR = Math.Round((mTotalOfAllDNR / mCount), 1, MidpointRounding.AwayFromZero).ToString '1 decimal place
                    Return mDR
                Else
                    mDR = Math.Round((mTotalOfAllDNR / mCount), MidpointRounding.AwayFromZero).ToString '0  1 or more digit no decimal
                    Return mDR
                End If
            Else
                ' No channel passed the filter, so the result is "0" rather than a division by
                ' zero.
                mDR = "0"
                Return mDR
            End If
        Catch ex As Exception
            mDR = "0"
            Return mDR
        End Try
    End Function
    Private Sub GetMediaInfo(ByVal pMusicFileName As String)
        'This gets mediainfo data for the audio File using the mediainfo.DLL managed DLL (I have used the .DLL here not exe)
        _Duration = ""

        Try
            Using mMedia As New MediaInfo(pMusicFileName)
                _SampleRate = GetInt(mMedia.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name))
                _BitDepth = GetInt(mMedia.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name))
                _Duration = mMedia.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name)
                ' Bits per second to kbps, for example 320000 becomes 320.
                _BiteRate = CInt(GetInt(mMedia.Get_(StreamKind.Audio, 0, "BitRate", InfoKind.Text, InfoKind.Name)) / 1000) 'div by 1000 to kbps

                ' The raw Duration text is read as milliseconds. Only Hours, Minutes and Seconds
                ' are used, so the text covers spans under 24 hours. For example, 245000 gives
                ' "4:05" and 4000000 gives "66:40", with hours folded into minutes.
                Dim tmpSpan As TimeSpan = TimeSpan.FromMilliseconds(GetInt(Me.Duration))
                Select Case tmpSpan.Hours
                    Case > 0
                        'we have hour mins and seconds: 
                        _Duration = ((tmpSpan.Hours * 60) + tmpSpan.Minutes).ToString.PadLeft(2, "0") & ":" & tmpSpan.Seconds.ToString.PadLeft(2, "0")
                    Case Else
                        'we have mins and seconds only
                        _Duration = tmpSpan.Minutes.ToString & ":" & tmpSpan.Seconds.ToString.PadLeft(2, "0")
                End Select
            End Using

        Catch ex As Exception
            ' _Duration was cleared first, and any fields set before the failure keep their new
            ' values.
            XtraMessageBox.Show("Error getting media file codec data: " & pMusicFileName & vbNewLine & ex.Message)
        End Try
        Exit Sub
    End Sub

    Public Sub RunFFmpegAndGetAudioStats(pFileName As String)
        ' The flag is reset and PeakList and RMSList are cleared of earlier entries.
        _NoMoreChanneldata = False
        _PeakList.Clear()
        _RMSList.Clear()
        _FileName = pFileName
        _FileNameOnlyNoPath = New System.IO.FileInfo(pFileName).Name  'strip the file path and get just the filename and ext

        ' "0:a:0" picks the first audio stream, and "-f null -" discards the decoded audio, so
        ' only the astats report on stderr is used.
        Dim pCon As String = ("-hide_banner -i """ + pFileName) + """ -af astats -map 0:a:0 -f null -"  'use astats -  new better filter than volume detect filter

        '\FFmpeg\bin\ffmpeg -hide_banner -i "D:\Music\Sintel - The Angry Shephard.flac" -af astats  -map 0:a:0  -f null  -
        'need the minus - at the end cause ffmpeg expects a valid filename or parameter but the filters -af xxxxx  dont produce a file just writes its data to the standard error output stream

        'MKV file as input   select audio stream to send to ffmpeg for analysis using a filter
        'Latest files use the -map 0 to select the first audio stream of the file instead of -i  note all streams are mapped in ffmpeg not just audio

        Dim DefaultAudioStream As Integer = 0
        ' This matches ".mkv" anywhere in the path, not only at the end.
        If pFileName.ToLower.Contains(".mkv") Then
            DefaultAudioStream = modUtils.GetDefaultAudioStream(pFileName)  'select the default audio stream from an MKV file
            pCon = ("-hide_banner -i """ + pFileName) + """ -af astats -map 0:a:" + DefaultAudioStream.ToString + " -f null -"
        End If
        Try
            Using process = New Process()
                process.StartInfo.CreateNoWindow = True
                process.StartInfo.UseShellExecute = False
                process.StartInfo.RedirectStandardOutput = True
                process.EnableRaisingEvents = True
                process.StartInfo.RedirectStandardError = True

                AddHandler process.ErrorDataReceived, AddressOf OnFFmegErrorReceived
                process.StartInfo.FileName = System.IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.4.4.exe")
                process.StartInfo.Arguments = pCon
                process.Start()

                'Normally for ffmpeg it is necessary to begin reading output for ffmpeg but not in this case
                process.BeginErrorReadLine()
                ' Standard output is redirected, so it has to be drained or FFmpeg can stall on a
                ' full pipe; stderr is read separately through events.
                process.StandardOutput.ReadToEnd()
                ' This also waits for the asynchronous stderr reading to finish, so the lists and
                ' overall values are complete when this method returns.
                process.WaitForExit()

                'See Below Called when data is written to the error channel.
                ' This reads the Peak and RMS level data from the astats command
                RemoveHandler process.ErrorDataReceived, AddressOf OnFFmegErrorReceived
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  ffmpeg.exe " & ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' astats prints one block per channel and then an "Overall" block. Peak and RMS lines before
    ''' the "Overall" line go into the lists, and the ones after it set the overall values. The
    ''' switch is one-way for each run.
    ''' </summary>
    Private Sub OnFFmegErrorReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        'To parse the MSDOS string ffmpeg produces for each channel we look for lines containing the text "Peak level dB" and "RMS level dB"
        'then after the "Overall" line, the summary values

        'Catch the channel values and Summary values for each file
        Dim mMSDosString As String
        Dim mValue As String
        Dim MValueAsSingleDelScrap As Single
        Try
            mMSDosString = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        'Summary section after the "Overall" line
        If _NoMoreChanneldata Then
            'The older ffmpeg 1.4.exe doesnt produce these lines on any file  ie single or stereo or multi
            If mMSDosString.Contains("Peak level dB") Then  ' Then Continue on to the summary value
                Dim _cult As New CultureInfo("en-US")
                ' Same 1-based InStr arithmetic as below: "+ 3" skips "dB:" and the following
                ' space.
                mValue = mMSDosString.Substring(InStr(mMSDosString, "dB:") + 3).Trim()
                If Single.TryParse(mValue, NumberStyles.Float, _cult, MValueAsSingleDelScrap) Then Me._OverallPeak = MValueAsSingleDelScrap
                Exit Sub
            ElseIf mMSDosString.Contains("RMS level dB") Then  ' Then Continue on to the summary value
                Dim _cult As New CultureInfo("en-US")
                mValue = mMSDosString.Substring(InStr(mMSDosString, "dB:") + 3).Trim()
                If Single.TryParse(mValue, NumberStyles.Float, _cult, MValueAsSingleDelScrap) Then Me._OverallRMS = MValueAsSingleDelScrap
                Exit Sub
            Else
                Exit Sub
            End If
        End If

        Try
            ' THIS IS THE MAIN SECTION FOR LEFT RIGHT AND CENTER CHANNEL STATS PROCESSING
            'now to read anything after the last "dB: " 

            If mMSDosString.Contains("Peak level dB") Then
                mValue = mMSDosString.Substring(InStr(mMSDosString, "dB:") + 3).Trim()
                _PeakList.Add(mValue)
            ElseIf mMSDosString.Contains("RMS level dB") Then
                mValue = mMSDosString.Substring(InStr(mMSDosString, "dB:") + 3).Trim()
                _RMSList.Add(mValue)
            ElseIf mMSDosString.Contains("Overall") Then
                _NoMoreChanneldata = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' MediaInfo runs on the caller's thread before FFmpeg starts. Both steps catch their own
    ''' errors, so True comes back even when a message box was shown.
    ''' </summary>
    Public Async Function GetAudioStatsFromFile(pFileName As String) As Task(Of Boolean)
        Try
            Me.GetMediaInfo(pFileName) 'get mediainfo
            ' Run FFmpeg asynchronously
            Await Task.Run(Sub() Me.RunFFmpegAndGetAudioStats(pFileName))
            'We cant use RunFFmpegExeBGAndGetOutput because we need to handle the error output data

            Await Task.Delay(10)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

End Class
