Imports System.IO
Imports DevExpress.XtraEditors

Public Class utrlMPEGHDecodeProgress
    Private _InputFileName As String
    Private _FileNameNoExtension As String = ""
    Private _InputFileType As String = ""
    Private _InputStreamNo As Integer = 0
    Private _OutputFolder As String = ""
    Private _TempFolder As String = ""
    Private _ChannelLayoutCode As Integer = 0
    Private _TargetLoudness As Integer = -31 'default value
    Private _ConvertToFLAC As Boolean = False
    Private _RemixToQuad As Integer = 0
    Private _TotalSamples As Integer = 0
    ''' <summary>
    ''' This single private event routes updates from the output thread and from RunDecoding into
    ''' one handler.
    ''' </summary>
    Private Event UpdateProgressBar(ByVal pValue As Integer)
    Public Event ProgressUpdate() 'used to check when progress bar changes
    Private _Progress As Integer = 0
    Private _ProgressCount As Integer = 0

    Public Sub New()
        'Add any initialization after the InitializeComponent() call.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Holds the last value published with ProgressUpdate, not necessarily the bar's current value.
    ''' </summary>
    Public ReadOnly Property Progress() As Integer
        Get
            Return _Progress
        End Get
    End Property

    ''' <summary>
    ''' Must be called before RunDecoding, which reads every field set here.
    ''' </summary>
    Public Function DecoderSettings(ByVal pInputFileName As String, pInputStreamNo As Integer, pOutputFolder As String,
                                    pTargetLoudness As Integer, pTempFolder As String, pChannelLayout As String,
                                    pConvertToFLAC As Boolean) As String
        Dim vFullOutputFileName As String = ""
        _InputFileName = pInputFileName
        Dim vInputFI As New IO.FileInfo(_InputFileName)
        ' Lowercased so ".M4A" also matches the ".m4a" check in RunDecoding.
        _InputFileType = vInputFI.Extension.ToLower
        _FileNameNoExtension = Path.GetFileNameWithoutExtension(vInputFI.Name)
        lblFileName.Text = "File: " & vInputFI.Name

        _InputStreamNo = pInputStreamNo
        ' "Source Sub-folder" uses the layout text as the folder name, for example "...\5.1". Any
        ' other value writes next to the source.
        If pOutputFolder = "Same as Source" Then
            _OutputFolder = vInputFI.Directory.FullName
        ElseIf pOutputFolder = "Source Sub-folder" Then
            _OutputFolder = Path.Combine(vInputFI.Directory.FullName, pChannelLayout)
        Else
            _OutputFolder = vInputFI.Directory.FullName
        End If

        _TargetLoudness = pTargetLoudness
        _TempFolder = pTempFolder
        _ConvertToFLAC = pConvertToFLAC
        ' Matching is exact and case-sensitive. An unknown layout gives code 0, which means the
        ' decoder default and no FLAC. Both quad entries share code 10 and differ only in
        ' _RemixToQuad, which selects the ffmpeg mapping in ConvertToFLAC.
        Select Case pChannelLayout
            Case "Quad"
                _ChannelLayoutCode = 10 '0x0a
                _RemixToQuad = 4
            Case "Quad (5.1 file)" 'Note this changes the output file to a quad layout 5.1 file may cal mpeghenc or mpeghopt
                _ChannelLayoutCode = 10 '0x0a
                _RemixToQuad = 6
            Case "5.1"
                _ChannelLayoutCode = 6
            Case "7.1"
                _ChannelLayoutCode = 12
            Case "5.1.4"
                _ChannelLayoutCode = 16
            Case "7.1.4"
                _ChannelLayoutCode = 19
            Case "9.1.6"
                _ChannelLayoutCode = 296
            Case "22.2" 'full 24.0 channels 22.2, not LFE 1 or 2
                _ChannelLayoutCode = 13
            Case "22.2 (7.1 bed)" 'only if they input a 22.2 master, will take the 7.1 bed
                _ChannelLayoutCode = 13
            Case Else
                'Returns mpeghdecoder default if no layout supplied
                _ChannelLayoutCode = 0
        End Select

        'return value
        Return vFullOutputFileName
    End Function

    Private Sub RunMPEGHDecoder(pArguments As String)
        Try
            ' The executable path is quoted because the application folder may contain spaces.
            Dim StartInfo As New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "mpeghDecoder.exe"), pArguments) With {
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .RedirectStandardError = True,
                .RedirectStandardOutput = True
            }
            'Don't seem to need standard error
            Using exeProcess As New Process() With {
                    .EnableRaisingEvents = True
                }
                AddHandler exeProcess.ErrorDataReceived, AddressOf OnErrorReceived
                AddHandler exeProcess.OutputDataReceived, AddressOf OnDataReceived
                exeProcess.StartInfo = StartInfo
                exeProcess.Start()
                exeProcess.BeginOutputReadLine()
                ' This blocks until the decoder exits. It runs on the LongRunning task created in
                ' RunDecoding, so the UI thread stays free.
                exeProcess.WaitForExit()
                RemoveHandler exeProcess.ErrorDataReceived, AddressOf OnErrorReceived
                RemoveHandler exeProcess.OutputDataReceived, AddressOf OnDataReceived
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: mpeghDecoder.exe " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        Try
            If GetString(e.Data) <> "" Then
                Debug.Print("Ocurred in OnErrorRecieved in utrlProgressDecode:" & e.Data)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Dim vValue As Decimal
        Dim vData As String
        Try
            vData = GetString(e.Data)
            If vData = "" Then
                Exit Sub
            End If
            '24000 kHz assuming most video is this rate, but could this be changed to the sample rate of the video?

        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' Decoder stdout lines are matched by text. A total must arrive before any processed
            ' count, or _TotalSamples is still 0.
            If vData.Contains("Total number of samples:") Then
                Dim vResults() As String = vData.Split(":")
                ' Val returns 0 for non-numeric text. The value taken is the text between the
                ' first and second colon.
                _TotalSamples = Val(vResults(1).Trim)
            ElseIf vData.Contains("Samples processed:") Then
                Dim vResults() As String = vData.Split(":")
                Dim vCurrentSampleCount As Integer = Val(vResults(1).Trim)
                'Calculate percent of total samples processed
                vValue = GetInt((vCurrentSampleCount / _TotalSamples) * 100)
                ' Example: 12000 of 48000 samples gives 25. Values of 100 and above are held back,
                ' so the bar only reaches 100 after the output file exists.
                If vValue < 100 Then RaiseEvent UpdateProgressBar(CInt(vValue))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This is raised from the process output thread and from RunDecoding, so UI changes go through
    ''' BeginInvoke. ProgressUpdate is also raised on the calling thread, so subscribers must
    ''' marshal themselves.
    ''' </summary>
    Private Sub sUpdateProgressBar(ByVal pValue As Integer) Handles Me.UpdateProgressBar
        Try
            'Update progress bar with predefined goal
            ProgressBarControl1.BeginInvoke(New Action(Sub() ProgressBarControl1.EditValue = pValue)) 'slower 300ms
            ProgressBarControl1.BeginInvoke(New Action(Sub() ProgressBarControl1.Invalidate)) 'faster 30ms
            _ProgressCount += 1
            ' Only every third call publishes. ProgressUpdate fires on calls 3, 6, 9 and so on, so
            ' Progress can lag the bar, including the final 100.
            If _ProgressCount > 2 Then
                'This provides updates but only once every few progress updates
                'rather than updateing progressbar on every update
                'since may be >1000/second
                _ProgressCount = 0
                _Progress = pValue
                RaiseEvent ProgressUpdate()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub RunExe(ByVal pFileName As String, ByVal pArguments As String)
        Try
            Using exeProcess2 As New Process()
                'use if you don't need to display the window
                exeProcess2.StartInfo.CreateNoWindow = True
                exeProcess2.StartInfo.UseShellExecute = False
                exeProcess2.StartInfo.RedirectStandardOutput = True
                exeProcess2.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, pFileName)
                exeProcess2.StartInfo.Arguments = pArguments
                exeProcess2.Start()
                exeProcess2.WaitForExit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RunFFmpeg(ByVal pArguments As String)
        Try
            Dim ffmpegProcessInfo As ProcessStartInfo
            ffmpegProcessInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), pArguments)
            ffmpegProcessInfo.CreateNoWindow = True
            ffmpegProcessInfo.UseShellExecute = False
            ffmpegProcessInfo.WindowStyle = ProcessWindowStyle.Hidden

            Dim ffmpegProcess As New Process()
            ffmpegProcess.StartInfo = ffmpegProcessInfo
            Using exeProcess2 = ffmpegProcess
                exeProcess2.Start()
                exeProcess2.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RunMP4box(ByVal pArguments As String)
        Try
            Dim ffmpegProcessInfo As ProcessStartInfo
            ffmpegProcessInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "MP4Box.exe"), pArguments)
            ffmpegProcessInfo.CreateNoWindow = True
            ffmpegProcessInfo.UseShellExecute = False
            ffmpegProcessInfo.WindowStyle = ProcessWindowStyle.Hidden

            Dim ffmpegProcess As New Process()
            ffmpegProcess.StartInfo = ffmpegProcessInfo
            Using exeProcess2 = ffmpegProcess
                exeProcess2.Start()
                exeProcess2.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program mb4box.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Async Function RunDecoding(Optional pConvertToMP4withMP4BOX As Boolean = False) As Task(Of Boolean)
        Dim vInputMP4File As String = Path.Combine(_TempFolder, _FileNameNoExtension & ".mp4")
        ' The MP4Box path builds the temp MP4 from the input's audio track whatever the input
        ' extension.
        If pConvertToMP4withMP4BOX Then
            'Use MP4BOX to convert the input AAC in the MP4 to an MP4 with no audio that can be updated with the MPEG-H audio
            RunMP4box("-add """ & _InputFileName & "#audio"" -new """ & vInputMP4File & """")
        Else
            'Check if input file is a .M4A file if so convert it to MP4 and then convert to WAV
            If _InputFileType = ".m4a" Then
                ' -c copy remuxes without re-encoding, and -map_metadata -1 drops the tags in the
                ' temp copy. Tags are later copied from the original input instead.
                RunFFmpeg("-i """ & _InputFileName & """ -map 0 -map_metadata -1 -c copy """ & vInputMP4File & """")
                If File.Exists(vInputMP4File) Then
                    'Some m4a files give an empty MP4 when copied with ffmpeg, so fall back to MP4Box
                    If New FileInfo(vInputMP4File).Length = 0 Then
                        RunMP4box("-add """ & _InputFileName & "#audio"" -new """ & vInputMP4File & """")
                    End If
                End If
                If Not File.Exists(vInputMP4File) Then
                    XtraMessageBox.Show("Error converting file: " & _FileNameNoExtension & ".m4a to mp4", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Else
                ' Inputs other than .m4a are decoded directly from the original file.
                vInputMP4File = _InputFileName
            End If
        End If
        Dim vInputWAV As String = Path.Combine(_TempFolder, _FileNameNoExtension & ".wav")
        ' A stale WAV is deleted so the File.Exists check after decoding only sees output from
        ' this run.
        If File.Exists(vInputWAV) Then
            File.Delete(vInputWAV)
        End If

        'Check if Output folder exists if not create it
        Try
            If Not Directory.Exists(_OutputFolder) Then
                Directory.CreateDirectory(_OutputFolder)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error creating Output folder: " & _OutputFolder & vbCrLf & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'Loudness value need to be "124" not "-31", "96" not "-24" and "64" not "-16"
        'still don't fully understand how this value is derived from the loudness value
        Dim vTargetLoudness
        ' Each mapped value is -4 times the loudness: -31 → 124, -24 → 96, -16 → 64. Any other
        ' loudness gets "96", the same as -24.
        Select Case _TargetLoudness
            Case -31
                vTargetLoudness = "124"
            Case -24
                vTargetLoudness = "96"
            Case -16
                vTargetLoudness = "64"
            Case Else
                'Should not occur, but if it does use default value
                vTargetLoudness = "96"
        End Select

        ' Example: "Quad" at -31 gives -tl 10 -rl 124, then the quoted input and output paths.
        ' Quotes keep paths with spaces as single arguments.
        Dim vMPEGHDecodeArguments As String = "-tl " & _ChannelLayoutCode.ToString & " -rl " & vTargetLoudness & " -if " & ControlChars.Quote & vInputMP4File & ControlChars.Quote & " -of " & ControlChars.Quote & vInputWAV & ControlChars.Quote
        'Run MPEG-H decoder
        Dim vProcess = New Task(Sub() RunMPEGHDecoder(vMPEGHDecodeArguments), TaskCreationOptions.LongRunning)
        vProcess.Start()
        ' Failures inside RunMPEGHDecoder are shown there and not rethrown, so a failed decode
        ' only shows up as a missing WAV below.
        Await vProcess

        'Even when converted raised Wav file is created, it takes some time till it can be copied I guess?
        Await Task.Delay(50)
        'Run mpeghdecoder exe and then convert to FLAC if vConvertToFLAC is 
        Dim vOutputWAV As String
        If File.Exists(vInputWAV) Then
            ' Only codes 10, 6 and 12 (Quad, 5.1, 7.1) become FLAC. Every other layout is copied
            ' as WAV even when FLAC was requested.
            If _ConvertToFLAC And (_ChannelLayoutCode = 10 Or _ChannelLayoutCode = 6 Or _ChannelLayoutCode = 12) Then ' only convert Quad, 5.1 or 7.1 files
                vOutputWAV = Path.Combine(_OutputFolder, _FileNameNoExtension & ".flac")

                'Convert the Quad output file to a FLAC file.  
                'Channel remapping from Quad to 5.1 channel ordering performed if vRemixToQuad = 6
                Dim vResult = Await ConvertToFLAC(vInputWAV, vOutputWAV, _RemixToQuad)
                'Update the media tags from the original MP4A file to the flac media tags
                If File.Exists(vOutputWAV) Then
                    Await Task.Delay(50)
                    ' Tags are copied only on the FLAC path. The WAV copy below gets none.
                    CopyTags(_InputFileName, vOutputWAV, False)
                End If
            Else
                ' File.Copy overwrites any existing output of the same name.
                vOutputWAV = Path.Combine(_OutputFolder, _FileNameNoExtension & ".wav")
                'Copies the Quad WAV file to the output folder with no compression
                File.Copy(vInputWAV, vOutputWAV, True)
            End If
            RaiseEvent UpdateProgressBar(100)
        Else
            XtraMessageBox.Show("Error converting file: " & _FileNameNoExtension & ".m4a to wav", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    'Convert 5.1 or Quad WAV output as FLAC file.  WAV file should be written to a disk ramdrive
    '5.1 channel ordering: Center / L , R Ls, Rs, notice that L & R & LFE are switched from Quad
    '4.0 channel ordering: Front left(L), Front right(R), Rear Left(L), Rear Right(R)
    '5.1 channel ordering: Center (C), L , R, LS, RS, LFE
    Private Async Function ConvertToFLAC(ByVal pInputWAV As String, pOutputFileName As String, Optional pRemixToQuad As Integer = 0) As Task(Of Boolean)
        Try
            If pOutputFileName.Length > MAX_PATH Then
                XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf & pOutputFileName &
                                    vbCrLf & "MMH cannot process the file", "Error",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' ffmpeg asks before overwriting an existing file unless given -y, so the old output
            ' is removed first.
            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If
            ' Only 0, 4 and 6 run ffmpeg. Any other value converts nothing and still returns True.
            If pRemixToQuad = 0 Then
                RunExe("ffmpeg.exe", "-i """ & pInputWAV & """ """ & pOutputFileName & """")
            ElseIf pRemixToQuad = 4 Then
                'ffmpeg -i inputfile outputfile
                'https://ffmpeg.org/ffmpeg-filters.html#Examples-9
                RunExe("ffmpeg.exe", "-i """ & pInputWAV & """ -af ""channelmap=0|1|2|3:quad"" """ & pOutputFileName & """")
            ElseIf pRemixToQuad = "6" Then
                ' In 5.1 order (FL FR FC LFE BL BR), the quad channels go to FL, FR, BL and BR,
                ' and FC and LFE stay silent.
                RunExe("ffmpeg.exe", "-i """ & pInputWAV & """ -af ""pan=5.1|c0=c0|c1=c1|c4=c2|c5=c3"" """ & pOutputFileName & """")
            End If
            'Wait around 20 milliseconds for file to convert, may need more
            Await Task.Delay(20)
            ' True only means no exception was thrown, since RunExe swallows errors. Callers must
            ' check that the output file exists.
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error converting in ConvertToFLA:" & ex.Message)
            Return False
        End Try
    End Function
End Class
