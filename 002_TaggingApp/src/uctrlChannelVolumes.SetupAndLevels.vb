' Reads an audio file's channel count, layout and format details, then sizes the control and
' labels one volume strip per channel. It also collects per-channel peak and RMS levels from
' ffmpeg's astats filter, and pushes calculated gains back into the strips. SetupControl has to
' run first, because every later member indexes _ChannelControls by channel position.
' RunFFmpegAndGetOutput fills _PeakList, _RMSList and the overall values, which
' CalculateCorrectedDR pairs with DR values by list position. After a remix runs, _OutputFileName
' points to the file that now holds the result, and the double-click handler opens that file's
' folder.
Option Explicit On
Imports System.Globalization
Imports System.IO
Imports VelsaVo
Imports DevExpress.XtraEditors

Partial Public Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Builds the whole per-channel view from the file in _FileName. Steps run in a fixed order:
    ''' probe the file, size the control, gather the strips in channel order, label them, then
    ''' enable and wire them. Any exception stops the remaining steps and shows a message.
    ''' </summary>
    Private Sub SetupControl()
        Try
            ' Fills _NoOfChannels and _ChannelLayout from the file's first audio stream. If the
            ' probe fails, both are left as empty text.
            GetMediaInfo(_FileName, _NoOfChannels, _ChannelLayout)

            _ChannelPlayer = New clsChannelPlayer(_NoOfChannels)
            ' Holds channel numbers 1 to N, so channel numbers here start at 1, not 0.
            _AllChannelsPlayingList = New List(Of Integer)
            For i = 1 To _NoOfChannels
                _AllChannelsPlayingList.Add(i)
            Next

            'Fill in channel info /names
            Dim mMP3stereoConfInfo = New List(Of String) From {"FL", "FR", "C", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}
            Dim mMP3_5_5_3_ConfInfo = New List(Of String) From {"FL", "FR", "C", "LFE", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}
            Dim mMP3_5_3_2_ConfInfo = New List(Of String) From {"FL", "FR", "C", "LFE", "SL", "SR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}

            Dim mFlacConfInfo = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "LW", "RW", "TFL", "TFR", "TSL", "TSR", "TBL", "TBR"}

            Dim mWavConfInfo = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "FLC", "FRC", "BC", "LFE2",
                                    "SL", "SR", "TFL", "TFR", "TFC", "TC", "TSL", "TSR", "TBL", "TBR", "TBC", "BFC", "BFL", "BFR"}


            ' Above eight channels, the file's own layout text, split on spaces, replaces the
            ' default MP3 names. Cases 9 and 11 then read their extra labels from it by position.
            If _NoOfChannels > 8 And _ChannelLayout <> "" Then
                mMP3stereoConfInfo = _ChannelLayout.Split(" ").ToList
            End If

            Dim aFileInfo = New IO.FileInfo(_FileName)
            ' Replace removes every occurrence of the extension text. For example, "Song.mp3"
            ' becomes "Song".
            _FileNameOnlyNoPath = aFileInfo.Name.Replace(aFileInfo.Extension, "")

            ' Gain editing is only switched on for listed extensions. Otherwise _EditGainAllowed
            ' keeps its previous value, and that value later enables or disables each strip's
            ' spinGain.
            If mFileTypeSupportingEditingVolume.Contains(aFileInfo.Extension.ToLower(_cult), StringComparison.CurrentCultureIgnoreCase) Then
                _EditGainAllowed = True
            End If


            'Change width to match number of channels
            Dim aWidth = Me.Width
            Dim aControlSpace = UctrlChannelVolume2.Left - UctrlChannelVolume1.Left

            ' The designer holds 24 strips, so the width shrinks by one strip spacing for each
            ' unused slot. With a spacing of 40 and 6 channels, the width drops by 40 × 18 = 720.
            Me.Width = aWidth - (aControlSpace * (24 - _NoOfChannels))

            For i = 1 To _NoOfChannels
                ' Looks up strips by name, "UctrlChannelVolume1" to "UctrlChannelVolumeN". List
                ' index i - 1 is therefore channel i, and the loop-based cases and SetValues rely
                ' on that order.
                _ChannelControls.Add(TryCast(GroupControl1.Controls.Item("UctrlChannelVolume" & i), uctrlChannelVolume))
            Next

            'Add number of channels
            Select Case _NoOfChannels
                Case 1 'Mono
                    UctrlChannelVolume1.GroupControl1.Text = "Mono"

                Case 2 'Stereo
                    UctrlChannelVolume1.GroupControl1.Text = "L"
                    UctrlChannelVolume2.GroupControl1.Text = "R"

                Case 3 '3.0
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"

                Case 4
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "SL"
                    UctrlChannelVolume4.GroupControl1.Text = "SR"

                Case 5 '5.0
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "SL"
                    UctrlChannelVolume5.GroupControl1.Text = "SR"

                Case 6
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "LFE"
                    UctrlChannelVolume5.GroupControl1.Text = "SL"
                    UctrlChannelVolume6.GroupControl1.Text = "SR"

                Case 7 '7.0
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "BL"
                    UctrlChannelVolume5.GroupControl1.Text = "BR"
                    UctrlChannelVolume6.GroupControl1.Text = "SL"
                    UctrlChannelVolume7.GroupControl1.Text = "SR"

                Case 8
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "LFE"
                    UctrlChannelVolume5.GroupControl1.Text = "BL"
                    UctrlChannelVolume6.GroupControl1.Text = "BR"
                    UctrlChannelVolume7.GroupControl1.Text = "SL"
                    UctrlChannelVolume8.GroupControl1.Text = "SR"

                Case 9
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "LFE"
                    UctrlChannelVolume5.GroupControl1.Text = "BL"
                    UctrlChannelVolume6.GroupControl1.Text = "BR"
                    UctrlChannelVolume7.GroupControl1.Text = "SL"
                    UctrlChannelVolume8.GroupControl1.Text = "SR"
                    ' Takes the ninth label from position 8 of the MP3 list. That is the layout's
                    ' ninth token when a layout was read, otherwise "TFL".
                    UctrlChannelVolume9.GroupControl1.Text = mMP3stereoConfInfo(8).ToUpper()

                Case 10
                    Dim mLayout = 0
                    For Each aChannel In _ChannelControls
                        ' Labels strips in list order. The list has exactly 10 entries, one for
                        ' each strip.
                        aChannel.GroupControl1.Text = mMP3_5_5_3_ConfInfo(mLayout)
                        mLayout += 1
                    Next
                Case 11
                    UctrlChannelVolume1.GroupControl1.Text = "FL"
                    UctrlChannelVolume2.GroupControl1.Text = "FR"
                    UctrlChannelVolume3.GroupControl1.Text = "C"
                    UctrlChannelVolume4.GroupControl1.Text = "LFE"
                    UctrlChannelVolume5.GroupControl1.Text = "BL"
                    UctrlChannelVolume6.GroupControl1.Text = "BR"
                    ' Positions 6 to 10 fill strips 7 to 11. With no layout text they read "SL",
                    ' "SR", "TFL", "TFR", "TBL".
                    UctrlChannelVolume7.GroupControl1.Text = mMP3stereoConfInfo(6).ToUpper()
                    UctrlChannelVolume8.GroupControl1.Text = mMP3stereoConfInfo(7).ToUpper()
                    UctrlChannelVolume9.GroupControl1.Text = mMP3stereoConfInfo(8).ToUpper()
                    UctrlChannelVolume10.GroupControl1.Text = mMP3stereoConfInfo(9).ToUpper()
                    UctrlChannelVolume11.GroupControl1.Text = mMP3stereoConfInfo(10).ToUpper()
                Case 12
                    Dim mLayout = 0
                    For Each aChannel In _ChannelControls
                        aChannel.GroupControl1.Text = mMP3_5_3_2_ConfInfo(mLayout)
                        mLayout += 1
                    Next
                Case 16
                    Dim mLayout = 0
                    For Each aChannel In _ChannelControls
                        aChannel.GroupControl1.Text = mFlacConfInfo(mLayout)
                        mLayout += 1
                    Next
                Case 24
                    Dim mLayout = 0
                    For Each aChannel In _ChannelControls
                        aChannel.GroupControl1.Text = mWavConfInfo(mLayout)
                        mLayout += 1
                    Next
                Case Else
                    ' Any unlisted count, such as 13 or 20, only shows this message. Setup still
                    ' carries on, so those strips appear without names.
                    XtraMessageBox.Show("Error In Number Of expected Channels. MMH does Not support " & _NoOfChannels & " channels For file: " & vbCrLf & _FileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select


            'Set double click events
            For mCount = 0 To _NoOfChannels - 1
                ' Each strip becomes visible and gets the double-click handler. Its gain box
                ' follows _EditGainAllowed.
                _ChannelControls(mCount).Visible = True
                _ChannelControls(mCount).spinGain.Enabled = _EditGainAllowed
                AddHandler _ChannelControls(mCount).ChannelDoubleClick, AddressOf ChannelVolume_ChannelDoubleClick
            Next

            LoadPlayChannelCombo(uctrlChannelPlayer1.cboPlayChannels, _NoOfChannels)
            ' Cleared only after labelling and wiring succeed. An exception above leaves the flag
            ' as it was.
            _IsSettingUp = False

            Me.Invalidate()

            ' Lets the resized, relabelled control repaint before the caller continues.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            XtraMessageBox.Show("Error geeting Channel Layout info " & _NoOfChannels & " channels for file: " & vbCrLf & _FileName & vbCrLf & "Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Probes the file with MediaInfo and sets the channel count, layout, sample rate, bit depth,
    ''' duration and bit rate. It then formats the duration and fills the sample-rate label.
    ''' </summary>
    Private Sub GetMediaInfo(ByVal pMusicFileName As String, ByRef pChannels As String, Optional ByRef pChannelLayout As String = "")
        pChannels = ""
        pChannelLayout = ""

        Try
            Using MI As New MediaInfo(pMusicFileName)
                ' Every query reads audio stream 0, so a file with several audio streams reports
                ' only its first one.
                pChannels = MI.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                pChannelLayout = MI.Get_(StreamKind.Audio, 0, "ChannelLayout", InfoKind.Text, InfoKind.Name)
                _SampleRate = GetInt(MI.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name))
                _BitDepth = GetInt(MI.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name))
                _Duration = MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name)
                ' Scales the bit rate by 0.001, so 320000 is stored as 320.
                _BiteRate = GetInt(MI.Get_(StreamKind.Audio, 0, "BitRate", InfoKind.Text, InfoKind.Name)) * 0.001
            End Using
            ' Treats the duration value as milliseconds and rewrites _Duration as minutes and
            ' seconds.
            Dim mTimeSpan As TimeSpan = TimeSpan.FromMilliseconds(GetInt(Duration))
            If mTimeSpan.Hours > 0 Then
                ' From one hour up, the hours fold into the minutes. For example, 3,725,000 ms is
                ' 1 h 2 min 5 s and becomes "62:05". Below an hour, 185,000 ms gives "3:05".
                _Duration = (mTimeSpan.Hours * 60 + mTimeSpan.Minutes).ToString.PadLeft(2, "0") & ":" & mTimeSpan.Seconds.ToString.PadLeft(2, "0")
            Else
                _Duration = mTimeSpan.Minutes.ToString & ":" & mTimeSpan.Seconds.ToString.PadLeft(2, "0")
            End If

            Try
                ' With 44100 Hz and 16 bit, the label reads "44.1kHz/16 bit". A failure here is
                ' ignored so that the values already read are kept.
                lblSampleRate.Text = String.Format("{0}kHz/{1} bit", _SampleRate * 0.001, _BitDepth.ToString)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            XtraMessageBox.Show("Error getting media file codec data: " & pMusicFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Opens Explorer at the output file's folder once a command has set _OutputFileName. Before
    ''' that, it opens the input file's folder. If the file does not exist, nothing happens.
    ''' </summary>
    Private Sub GroupControl1_DoubleClick(sender As Object, e As EventArgs) Handles GroupControl1.DoubleClick
        If _OutputFileName <> "" Then 'Command is run
            If IO.File.Exists(_OutputFileName) Then
                Dim mFileinfo As New IO.FileInfo(_OutputFileName)
                Process.Start("explorer.exe", mFileinfo.DirectoryName)
            End If
        Else
            If IO.File.Exists(_FileName) Then 'Just getting input file info for editing... until a command is run
                Dim mFileinfo As New IO.FileInfo(_FileName)
                Process.Start("explorer.exe", mFileinfo.DirectoryName)

            End If
        End If
    End Sub
    ''' <summary>DIsplay Values
    ''' Takes the channel numbers values sent back from the SOX output and puts in coorect position on screen
    ''' </summary>
    Public Sub SetValues(pChannelNo As Integer, pPeak As Double, pRMS As Double)

        ' Converts the 1-based channel number to the 0-based strip index. Channel 1 goes to
        ' _ChannelControls(0).
        _ChannelControls(pChannelNo - 1).Peak = pPeak
        _ChannelControls(pChannelNo - 1).RMS = pRMS
        ' Lets each strip repaint as values arrive, while the analysis is still running.
        Application.DoEvents()
    End Sub
    ''' <summary>Display target gain on screen.
    ''' Calculated gain displayed must be applied manually by selecting channel or file and using [+] or 
    ''' </summary>
    Public Sub CheckGainTargets()
        ' Copies each strip's peak, RMS and gain into a clsChannelVolumes, named "C1" to "Cn" in
        ' strip order. It then asks that object to check the peaks.
        Dim mChannelVolumes As New clsChannelVolumes()
        Dim mCount = 0
        For Each aChannel In _ChannelControls
            mChannelVolumes.Channels.Add(New ChannelVolume() With {.ChannelName = "C" & (mCount + 1),
                                                  .Peak = _ChannelControls(mCount).Peak,
                                                  .RMS = _ChannelControls(mCount).RMS,
                                                  .Gain = _ChannelControls(mCount).Gain})
            mCount += 1
        Next
        ' Gains are copied back by index only when the check returns False. This relies on
        ' Channels keeping the same order as _ChannelControls.
        If Not mChannelVolumes.CheckPeaksAndCorrectIfRequired() Then
            For mCount = 0 To _ChannelControls.Count - 1
                _ChannelControls(mCount).Gain = mChannelVolumes.Channels(mCount).Gain
            Next
        End If
        Me.Invalidate()

        'Gain must be manually applied there are different rules for applying based on where settings are determined from.
        'Plus including/not regenrating replaygain tags etc.
    End Sub


    ''' <summary>
    ''' Runs a user-defined remix on pFileName and records where the result ended up. It returns
    ''' False if the file names cannot be prepared or an exception occurs.
    ''' </summary>
    Private Function DoUserDefinedRemix(pFileName As String, pRemixChannels As String) As Boolean
        Dim mOutputFileName As String = ""
        Dim mOutputFilePath As String = ""
        Dim mWorkingFilePath As String = ""
        Dim mWorkingFileName As String = ""

        Try
            ' Fills the working path, output path and file names through its ByRef arguments. A
            ' False result stops the remix before anything runs.
            If Not GetFileNamesForConversion(pFileName, _BackUpParentFolder, mWorkingFilePath, mOutputFilePath, mOutputFileName, mWorkingFileName) Then
                'Don't if Destination folder =  Source folder - needs saving in case process fails
                Return False
            End If
            'pRemixChannels is a user defined Remix string in a command file.  
            RunExeAndSetChannelVolumes(mWorkingFilePath, mOutputFilePath, pRemixChannels)

            ' Clean-up only runs if the external program actually wrote the output file.
            If IO.File.Exists(mOutputFilePath) Then
                CleanUpOutputFile(mWorkingFilePath, mOutputFilePath, _BackUpParentFolder)
            End If

            ' With a backup folder, the result stays at the output path. Without one,
            ' CleanUpOutputFile has moved it onto the working path, so that path is recorded
            ' instead.
            If _BackUpParentFolder <> "" Then
                _OutputFileName = mOutputFilePath
            Else
                _OutputFileName = mWorkingFilePath
            End If

            ' True means the steps ran without an exception, whether or not an output file was
            ' produced.
            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error in DoUserDefinedRemix: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Carries tags over to the new file and, when no backup folder is given, puts it in place of
    ''' the original.
    ''' </summary>
    Private Sub CleanUpOutputFile(pWorkingFile As String, pOutputFileName As String, pBackUpOriginalToFolder As String)
        Try
            ' Tags are copied while the working file still exists, because the next step may
            ' delete it.
            CopyTags(pWorkingFile, pOutputFileName, True)
            Application.DoEvents()

            ' The output file is renamed to the original's path, so the result keeps the original
            ' name and location.
            If pBackUpOriginalToFolder = "" Then
                'Replace original file with corrected file
                File.Delete(pWorkingFile)
                File.Move(pOutputFileName, pWorkingFile)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error CleanUpOutputFile:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the global limiter flag is set, or when at least one strip has a non-zero
    ''' gain. If every gain is 0, or there are no strips, it returns False.
    ''' </summary>
    Public Function ValidateGain() As Boolean
        If gApplyVolumeLimiter Then
            Return True
        Else
            For Each mChannel In _ChannelControls
                If mChannel.Gain <> 0 Then
                    Return True
                End If
            Next
            Return False
        End If

    End Function
    ''' <summary>Average the Dynamic Range Correction values to allow for some calculation problems.
    ''' </summary>
    Private Function CalculateCorrectedDR(pChannelDRList As List(Of Single), Optional pShowDecimalValues As Boolean = False) As String
        'Average the Dynamic Range Correction values to allow for some calculation problems.
        'Average all DR values not equal to 0, 
        'Remove any where actual volume is at -30 db or less... as these will have calculation errors created when obtaining peak data.
        'average remaining ones.  DR was calculated to one point before rounding normally the highest value in the block.

        Dim mDRTotal As Single = 0
        Dim mDRCount = 0
        Dim mCount = 0
        Try
            ' Each DR value is matched by position with _PeakList. If _PeakList is shorter, the
            ' exception ends the loop, and the values gathered so far are still averaged.
            For Each mDR In pChannelDRList
                'Also excludes any values over 30 which is Album DR
                If mDR > 0 And mDR < 30 And GetInt(_PeakList(mCount)) > -30 Then
                    mDRTotal += mDR
                    mDRCount = mDRCount + 1
                End If
                mCount += 1
            Next
        Catch ex As Exception

        End Try
        Try
            ' For example, DR values {12.4, 0, 11.8, 35} with peaks all above -30 keep 12.4 and
            ' 11.8. Their average of 12.1 gives "12.1" with decimals shown, or "12" without. If no
            ' value qualifies, the result is "0".
            If mDRCount > 0 Then
                If pShowDecimalValues Then
                    Return Math.Round(mDRTotal / mDRCount, 1, MidpointRounding.AwayFromZero).ToString
                Else
                    Return Math.Round(mDRTotal / mDRCount, MidpointRounding.AwayFromZero).ToString

                End If
            Else
                Return "0"
            End If
        Catch ex As Exception
            Return "0"  'Must return number as text is accepted and re-Used in Api for other apps
        End Try

    End Function


    ''' <summary>
    ''' Runs ffmpeg's astats filter over the whole file and throws the decoded audio away. The
    ''' statistics arrive on standard error and are parsed line by line by OnFFmegErrorReceived.
    ''' </summary>
    Private Sub RunFFmpegAndGetOutput(pFileName As String)
        'This event uses events to trap error and standard output rather than waiting for the process to close as with
        'getting DR value.

        _NoMoreChanneldata = False
        _PeakList = New List(Of String)
        _RMSList = New List(Of String)

        ' "-map 0:a" analyses all audio streams, and "-f null -" writes no output file.
        Dim mArguments = "-i """ & pFileName & """ -af astats -map 0:a -f null -"
        Dim mDefaultAudioStream As Integer = 0
        'For mkv files find the default audio stream.
        If pFileName.ToLower.Contains(".mkv") Then
            mDefaultAudioStream = GetDefaultAudioStream(pFileName)
            mArguments = "-hide_banner -i """ & pFileName & """ -af astats -map 0:a:" & mDefaultAudioStream.ToString & " -f null -"
        End If

        Try
            Using myProcess As New Process()
                myProcess.StartInfo.CreateNoWindow = True ' Don't show cmp window
                myProcess.StartInfo.UseShellExecute = False
                myProcess.StartInfo.RedirectStandardOutput = True
                myProcess.EnableRaisingEvents = True
                myProcess.StartInfo.RedirectStandardError = True

                AddHandler myProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived


                myProcess.StartInfo.FileName = IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.4.4.exe")
                myProcess.StartInfo.Arguments = mArguments

                myProcess.Start()
                ' Asynchronous reading has to start before the blocking read below, so stderr is
                ' handled while stdout is drained.
                myProcess.BeginErrorReadLine() ' Begin reading the error output


                ' Draining stdout keeps ffmpeg from stalling on a full pipe.
                myProcess.StandardOutput.ReadToEnd()  'Any small amount of standard output is returned here 
                ' WaitForExit with no timeout also waits for the asynchronous stderr reader to
                ' finish. As a result, the lists are complete once this method returns.
                myProcess.WaitForExit()

                RemoveHandler myProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived


            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  Sox.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on a background thread for each stderr line. It only fills fields and never touches the
    ''' controls.
    ''' </summary>
    Private Sub OnFFmegErrorReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        Dim mData As String
        Dim mValue As String

        Try
            ' At the end of the stream e.Data is Nothing. If GetString throws on it, the line is
            ' skipped.
            mData = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try


        ' Lines before the "Overall" header are per-channel; lines after it describe the whole
        ' file.
        If _NoMoreChanneldata Then
            Try
            If mData.Contains("Peak level dB") Then
                'Overall values are also printed = get them as FInal peak level for whole file.
                Dim mCult As New CultureInfo("en-US")   'Use US decimal point  Sec:0.008504) setting decimal point to "," in resources/settings/translate... will cause a full stop to be used and interpreted as decimal place.
                ' InStr is 1-based, so adding 3 and using the result as a 0-based index starts one
                ' character past "dB:". For example, "Peak level dB: -0.51" yields "-0.51". The
                ' en-US culture makes "." the decimal point, whatever the system settings are.
                mValue = mData.Substring(InStr(mData, "dB:") + 3).Trim
                _OverallPeak = Convert.ToSingle(mValue, mCult)
            ElseIf mData.Contains("RMS level dB") Then
                Dim mCult As New CultureInfo("en-US")
                mValue = mData.Substring(InStr(mData, "dB:") + 3).Trim
                _OverallRMS = Convert.ToSingle(mValue, mCult)
            End If
            Catch ex As Exception

            End Try

        Else
            Try
                ' Per-channel values are kept as raw text, in the order ffmpeg prints them, so
                ' list index 0 is channel 1.
                If mData.Contains("Peak level dB") Then
                    mValue = mData.Substring(InStr(mData, "dB:") + 3).Trim
                    _PeakList.Add(mValue)
                ElseIf mData.Contains("RMS level dB") Then
                    mValue = mData.Substring(InStr(mData, "dB:") + 3).Trim
                    _RMSList.Add(mValue)
                ElseIf mData.Contains("Overall") Then
                    ' Once this header is seen, all later Peak and RMS lines update _OverallPeak
                    ' and _OverallRMS instead of the lists.
                    _NoMoreChanneldata = True

                End If
            Catch ex As Exception

            End Try
        End If


    End Sub

End Class
