Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors

''' <summary>
''' The ffmpeg remixes, resampling and joins behind the audio screens. Every per-file method takes
''' the backup parent folder the screens pass: "" replaces the source file (a result in another
''' format is put beside it), "#REMIXED#" writes the result into a Remixed folder beside the
''' source, and any other folder receives the result under a sub-folder named after the source's
''' folder. Channel numbers follow ffmpeg's order for the layout (5.1 is FL FR FC LFE BL BR, 7.1
''' adds SL SR).
''' </summary>
Public Class clsConversion

    ''' <summary>
    ''' Raised once for every whole percent of the current ffmpeg run, so a handler that adds one
    ''' step per event reaches 100 at the end.
    ''' </summary>
    Public Event Progress(pPercent As Integer)
    Public Event LogInfo(pInfo As String)

    Private _UserDefinedInputChannelsList As New List(Of Integer)
    Private _LastPercent As Integer = 0
    Private _DurationSecs As Double = 0

    ''' <summary>
    ''' The input channels the user-defined matrix reads, as chosen in the remix definition screen.
    ''' </summary>
    Public Property UserDefinedInputChannelsList As List(Of Integer)
        Get
            Return _UserDefinedInputChannelsList
        End Get
        Set(value As List(Of Integer))
            _UserDefinedInputChannelsList = value
        End Set
    End Property

#Region "Joining"

    ''' <summary>
    ''' Joins the files, in list order, into pMergedFileName with ffmpeg's concat demuxer. FLAC and
    ''' WAV/W64 outputs are re-encoded so the stream header holds the joined length; other
    ''' containers are copied. pExtraArguments is placed before the output name.
    ''' </summary>
    Public Async Function MergeAudioFilesAsync(pMergedFileName As String, pFilesToMerge As List(Of String), pExtraArguments As String) As Task(Of Boolean)
        If pFilesToMerge Is Nothing OrElse pFilesToMerge.Count = 0 Then Return False

        Dim lListFile As String = Path.Combine(Path.GetDirectoryName(pMergedFileName), "MergeList.txt")
        Dim lTotal As Double = 0
        Using sw As New StreamWriter(lListFile, False, New System.Text.UTF8Encoding(False))
            For Each lFile In pFilesToMerge
                ' The concat list quotes each path; a quote inside a name is escaped as '\''.
                sw.WriteLine("file '" & lFile.Replace("'", "'\''") & "'")
                lTotal += GetAudioInfo(lFile).Duration
            Next
        End Using

        Dim lInfo As AudioInfo = GetAudioInfo(pFilesToMerge(0))
        Dim lCodec As String
        Select Case Path.GetExtension(pMergedFileName).ToLower
            Case ".flac", ".wav", ".w64"
                lCodec = GetCodecArguments(Path.GetExtension(pMergedFileName), lInfo.BitDepth)
            Case Else
                lCodec = "-c copy"
        End Select

        Try
            If File.Exists(pMergedFileName) Then File.Delete(pMergedFileName)
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting existing file: " & pMergedFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Dim lArguments As String = "-hide_banner -y -f concat -safe 0 -i """ & lListFile & """ -map 0:a " & lCodec & " " & GetString(pExtraArguments) & " """ & pMergedFileName & """"
        Await Task.Run(Sub() RunFFmpeg(lArguments, lTotal))

        Try
            File.Delete(lListFile)
        Catch ex As Exception
        End Try
        RaiseEvent LogInfo("Merged " & pFilesToMerge.Count & " files into " & pMergedFileName)
        Return File.Exists(pMergedFileName)
    End Function

#End Region

#Region "Resampling and re-encoding"

    ''' <summary>
    ''' Resamples with the soxr resampler. The rate may be given in Hz ("96000") or kHz ("96",
    ''' "44.1"); the bit depth as "16", "24" or "32", or "" to keep the source's.
    ''' </summary>
    Public Function DoReSampling(pFileName As String, pOutputSamplingRate As String, pBits As String, pBackUpParentFolder As String) As Boolean
        Dim lRate As Integer = RateInHz(pOutputSamplingRate)
        Dim lFilter As String = "aresample=resampler=soxr:precision=28"
        If lRate > 0 Then lFilter &= ":out_sample_rate=" & lRate
        Return RunFilter(pFileName, pBackUpParentFolder, lFilter, pBitDepth:=GetInt(pBits)) <> ""
    End Function

    ''' <summary>
    ''' Resamples to pOutputSamplingRate when it differs from the input rate and re-encodes: a
    ''' compression of -1 gives E-AC-3 (.eac3), otherwise FLAC at that compression level (0-8).
    ''' </summary>
    Public Function DoSpecialRemixResampleReencode(pFileName As String, pBackUpParentFolder As String, pInputSamplingRate As String, pOutputSamplingRate As String, pInputChannels As String, pCompression As Integer) As Boolean
        Dim lInRate As Integer = RateInHz(pInputSamplingRate)
        Dim lOutRate As Integer = RateInHz(pOutputSamplingRate)
        Dim lFilter As String = ""
        If lOutRate > 0 AndAlso lOutRate <> lInRate Then
            lFilter = "aresample=resampler=soxr:precision=28:out_sample_rate=" & lOutRate
        End If

        Dim lResult As String
        If pCompression = -1 Then
            ' 640 kb/s for surround sources, 256 kb/s for stereo or mono.
            Dim lBitRate As String = If(GetInt(pInputChannels) > 2, "640k", "256k")
            lResult = RunFilter(pFileName, pBackUpParentFolder, lFilter, ".eac3", "-c:a eac3 -b:a " & lBitRate)
        Else
            Dim lLevel As Integer = Math.Max(0, Math.Min(8, pCompression))
            lResult = RunFilter(pFileName, pBackUpParentFolder, lFilter, ".flac", "-compression_level " & lLevel)
        End If
        If lResult <> "" Then
            RaiseEvent LogInfo("Created: " & lResult)
        Else
            RaiseEvent LogInfo("Failed: " & pFileName)
        End If
        Return lResult <> ""
    End Function

    ''' <summary>
    ''' Decodes a FLAC that carries a DTS bitstream (DTS-CD) to multichannel PCM FLAC: the FLAC's
    ''' samples are written out as the raw DTS stream, which ffmpeg then decodes.
    ''' </summary>
    Public Function DoConvertDTSFLACtoPCMFLAC(pFileName As String, pBackUpParentFolder As String) As Boolean
        Dim lRawDTS As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".dts")
        Try
            RunFFmpeg("-hide_banner -y -i """ & pFileName & """ -map 0:a:0 -f s16le -c:a pcm_s16le """ & lRawDTS & """", 0)
            If Not File.Exists(lRawDTS) Then Return False
            Return RunFilter(pFileName, pBackUpParentFolder, "", ".flac", "", lRawDTS, "-f dts", 24) <> ""
        Finally
            Try
                If File.Exists(lRawDTS) Then File.Delete(lRawDTS)
            Catch ex As Exception
            End Try
        End Try
    End Function

#End Region

#Region "Channel layouts"

    ''' <summary>Quad (FL FR BL BR) to 5.0 with a silent centre.</summary>
    Public Function DoAddSilentChannelToQuad(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.0|c0=c0|c1=c1|c2=0*c0|c3=c2|c4=c3") <> ""
    End Function

    ''' <summary>Quad to 5.1 with a silent centre and LFE.</summary>
    Public Function DoAddSilentCandLFEToQuad(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.1|c0=c0|c1=c1|c2=0*c0|c3=0*c0|c4=c2|c5=c3") <> ""
    End Function

    ''' <summary>
    ''' A Penteo 4.1 upmix stored in six channels holds FL FR LFE BL BR in the first five; this
    ''' moves them to their 5.1 places with a silent centre.
    ''' </summary>
    Public Function DoRemix4pt1for6ch(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.1|c0=c0|c1=c1|c2=0*c0|c3=c2|c4=c3|c5=c4") <> ""
    End Function

    ''' <summary>Five channels FL FR LFE BL BR (4.1) to 5.1 with a silent centre.</summary>
    Public Function DoAddSilentCTo5CHfile(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.1|c0=c0|c1=c1|c2=0*c0|c3=c2|c4=c3|c5=c4") <> ""
    End Function

    ''' <summary>5.0 (FL FR FC BL BR) to 5.1 with a silent LFE.</summary>
    Public Function DoAddSilentLFETo5CHfile(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.1|c0=c0|c1=c1|c2=c2|c3=0*c0|c4=c3|c5=c4") <> ""
    End Function

    ' The two quad outputs below use channelmap: ffmpeg 5.1's pan takes "c0=c0|c1=c1|…" as a pure
    ' channel mapping and mixes the kept channels as 4.0 (FL FR FC BC) into quad.
    ''' <summary>5.0 to quad, dropping the centre.</summary>
    Public Function DoDoRemoveCentreChannel(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "channelmap=map=0|1|3|4:channel_layout=quad") <> ""
    End Function

    ''' <summary>5.1 to quad, dropping the centre and the LFE.</summary>
    Public Function DoRemoveCentreAndSubChannels(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "channelmap=map=0|1|4|5:channel_layout=quad") <> ""
    End Function

    ''' <summary>7.1 to 5.1: each side channel is folded into the back channel of its side.</summary>
    Public Function RemixTo5pt1From7pt1(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=5.1|c0=c0|c1=c1|c2=c2|c3=c3|c4=0.707*c4+0.707*c6|c5=0.707*c5+0.707*c7") <> ""
    End Function

    ''' <summary>
    ''' Any multichannel layout to stereo with ffmpeg's standard downmix matrix, optionally at a new
    ''' rate ("" keeps it) and bit depth ("" keeps it). The output is a FLAC unless the source is
    ''' WAV or W64.
    ''' </summary>
    Public Function RemixMCHtoStereo(pFileName As String, pChannels As String, pOutputSamplingRate As String, pOutputBits As String, pBackUpParentFolder As String) As Boolean
        ' "-ac 2" below applies the standard matrix for whatever layout the source has.
        Dim lFilter As String = ""
        Dim lRate As Integer = RateInHz(pOutputSamplingRate)
        If lRate > 0 Then lFilter = "aresample=resampler=soxr:out_sample_rate=" & lRate
        Dim lExt As String = Path.GetExtension(pFileName).ToLower
        If lExt <> ".wav" AndAlso lExt <> ".w64" Then lExt = ".flac"
        Return RunFilter(pFileName, pBackUpParentFolder, lFilter, lExt, "-ac 2", pBitDepth:=GetInt(pOutputBits)) <> ""
    End Function

    ''' <summary>Puts true digital silence in the centre of a 5.0 or 5.1 file.</summary>
    Public Function DoDoRefreshSilentCentre(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RefreshSilent(pFileName, pBackUpParentFolder, {2})
    End Function

    ''' <summary>Puts true digital silence in the centre and LFE of a 5.1 file.</summary>
    Public Function DDoRefreshSilentCentreAndLFE(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return RefreshSilent(pFileName, pBackUpParentFolder, {2, 3})
    End Function

    ''' <summary>
    ''' A four-channel file whose last two channels are flagged as front/centre channels is
    ''' re-flagged as quad, so they play from the rear speakers. The samples are not changed.
    ''' </summary>
    Public Function MoveQuadChannelsToRear(pFileName As String, pBackUpParentFolder As String) As Boolean
        Return DoUpdateChannelMap(pFileName, pBackUpParentFolder, "quad")
    End Function

    ''' <summary>
    ''' Re-flags the channels with the ffmpeg layout name given ("quad", "quad(side)", "5.1",
    ''' "5.1(side)" …); the samples keep their order.
    ''' </summary>
    Public Function DoUpdateChannelMap(pFileName As String, pBackUpParentFolder As String, pChannelLayout As String) As Boolean
        Dim lInfo As AudioInfo = GetAudioInfo(pFileName)
        Dim lMap As New List(Of String)
        For i As Integer = 0 To lInfo.Channels - 1
            lMap.Add(i.ToString)
        Next
        Return RunFilter(pFileName, pBackUpParentFolder, "channelmap=map=" & String.Join("|", lMap) & ":channel_layout=" & pChannelLayout) <> ""
    End Function

    ''' <summary>
    ''' Applies the user's matrix from the remix definition screen (an ffmpeg pan expression, with
    ''' or without the "pan=" prefix). More than eight outputs do not fit a FLAC, so such a result
    ''' is written as WAV.
    ''' </summary>
    Public Function DoUserDefinedRemix(pFileName As String, pBackUpParentFolder As String, pRemixChannels As String, pMoreThan8Channels As Boolean) As Boolean
        Dim lPan As String = GetString(pRemixChannels).Trim
        If lPan = "" Then Return False
        If Not lPan.StartsWith("pan=") Then lPan = "pan=" & lPan
        Dim lExt As String = ""
        If pMoreThan8Channels AndAlso Path.GetExtension(pFileName).ToLower = ".flac" Then lExt = ".wav"
        Return RunFilter(pFileName, pBackUpParentFolder, lPan, lExt) <> ""
    End Function

    ''' <summary>
    ''' Inverts the polarity of the channels listed in pChannels, one digit per channel counted
    ''' from 1 ("13" inverts the first and third). pOutputFileName receives the file written.
    ''' </summary>
    Public Function InvertChannelPhase(pFileName As String, pBackUpParentFolder As String, ByRef pOutputFileName As String, pChannels As String) As Boolean
        pOutputFileName = RunFilter(pFileName, pBackUpParentFolder, InvertFilter(pFileName, pChannels))
        Return pOutputFileName <> ""
    End Function

    ''' <summary>
    ''' As InvertChannelPhase for a DSF file. ffmpeg decodes DSD but cannot write it, so the result
    ''' is a 24-bit 176.4 kHz FLAC beside (or in place of) the DSF.
    ''' </summary>
    Public Function InvertChannelPhaseForDSF(pFileName As String, pBackUpParentFolder As String, ByRef pOutputFileName As String, pChannels As String) As Boolean
        Dim lFilter As String = "aresample=resampler=soxr:out_sample_rate=176400," & InvertFilter(pFileName, pChannels)
        pOutputFileName = RunFilter(pFileName, pBackUpParentFolder, lFilter, ".flac", pBitDepth:=24)
        Return pOutputFileName <> ""
    End Function

    Private Function InvertFilter(pFileName As String, pChannels As String) As String
        Dim lInfo As AudioInfo = GetAudioInfo(pFileName)
        Dim lParts As New List(Of String)
        For i As Integer = 0 To lInfo.Channels - 1
            If GetString(pChannels).Contains(CStr(i + 1)) Then
                lParts.Add("c" & i & "=-1*c" & i)
            Else
                lParts.Add("c" & i & "=c" & i)
            End If
        Next
        Return "pan=" & LayoutOrCount(lInfo) & "|" & String.Join("|", lParts)
    End Function

    Private Function RefreshSilent(pFileName As String, pBackUpParentFolder As String, pSilentChannels As Integer()) As Boolean
        Dim lInfo As AudioInfo = GetAudioInfo(pFileName)
        If lInfo.Channels < 5 Then Return False
        Dim lParts As New List(Of String)
        For i As Integer = 0 To lInfo.Channels - 1
            If pSilentChannels.Contains(i) Then
                lParts.Add("c" & i & "=0*c0")
            Else
                lParts.Add("c" & i & "=c" & i)
            End If
        Next
        Return RunFilter(pFileName, pBackUpParentFolder, "pan=" & LayoutOrCount(lInfo) & "|" & String.Join("|", lParts)) <> ""
    End Function

    Private Function LayoutOrCount(pInfo As AudioInfo) As String
        If pInfo.Layout <> "" AndAlso Not pInfo.Layout.Contains("channels") Then Return pInfo.Layout
        Return pInfo.Channels & "c"
    End Function

#End Region

#Region "ffmpeg"

    ''' <summary>
    ''' Runs one ffmpeg pass over the first audio stream with the audio filter given (none when
    ''' empty) and places the result as the backup folder says. Returns the file written, or "".
    ''' </summary>
    Private Function RunFilter(pFileName As String, pBackUpParentFolder As String, pFilter As String,
                               Optional pOutputExtension As String = "", Optional pCodecArguments As String = "",
                               Optional pInputFile As String = "", Optional pInputFormat As String = "",
                               Optional pBitDepth As Integer = 0) As String
        If Not File.Exists(pFileName) Then
            RaiseEvent LogInfo("File not found: " & pFileName)
            Return ""
        End If
        Dim lExt As String = If(pOutputExtension = "", Path.GetExtension(pFileName).ToLower, pOutputExtension)
        ' ffmpeg can read DSD but not write it.
        If lExt = ".dsf" OrElse lExt = ".dff" Then lExt = ".flac"

        Dim lFinalFile As String = Path.ChangeExtension(MakeOutputPath(pFileName, GetString(pBackUpParentFolder)), lExt)
        Dim lTempFile As String = Path.Combine(Path.GetDirectoryName(lFinalFile), Path.GetFileNameWithoutExtension(lFinalFile) & "-temp" & lExt)

        Dim lInfo As AudioInfo = GetAudioInfo(pFileName)
        Dim lBitDepth As Integer = If(pBitDepth > 0, pBitDepth, lInfo.BitDepth)
        Dim lInput As String = If(pInputFile = "", pFileName, pInputFile)

        Dim lArgs As String = "-hide_banner -y " & pInputFormat & " -i """ & lInput & """"
        If pInputFile <> "" Then lArgs &= " -i """ & pFileName & """ -map_metadata 1" Else lArgs &= " -map_metadata 0"
        lArgs &= " -map 0:a:0"
        ' Cover art travels with FLAC outputs only.
        If lExt = ".flac" AndAlso pInputFile = "" Then lArgs &= " -map 0:v? -c:v copy -disposition:v attached_pic"
        If pFilter <> "" Then lArgs &= " -af """ & pFilter & """"
        lArgs &= " " & GetCodecArguments(lExt, lBitDepth) & " " & pCodecArguments & " """ & lTempFile & """"

        RunFFmpeg(lArgs, lInfo.Duration)

        If Not File.Exists(lTempFile) OrElse New FileInfo(lTempFile).Length = 0 Then
            RaiseEvent LogInfo("ffmpeg produced no output for: " & pFileName)
            Try
                If File.Exists(lTempFile) Then File.Delete(lTempFile)
            Catch ex As Exception
            End Try
            Return ""
        End If

        Try
            ' Without a backup folder the result replaces the source. A result in another format
            ' (E-AC-3, a FLAC from DSD, a WAV for more than eight channels) is put beside the source,
            ' which is kept.
            If GetString(pBackUpParentFolder) = "" AndAlso String.Equals(lFinalFile, pFileName, StringComparison.OrdinalIgnoreCase) Then File.Delete(pFileName)
            If File.Exists(lFinalFile) Then File.Delete(lFinalFile)
            File.Move(lTempFile, lFinalFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error replacing file: " & lFinalFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
        RaiseEvent LogInfo(lFinalFile)
        Return lFinalFile
    End Function

    Private Function GetCodecArguments(pExtension As String, pBitDepth As Integer) As String
        Select Case pExtension.ToLower
            Case ".flac"
                If pBitDepth > 16 Then Return "-c:a flac -sample_fmt s32 -bits_per_raw_sample 24"
                Return "-c:a flac -sample_fmt s16"
            Case ".wav", ".w64"
                If pBitDepth = 32 Then Return "-c:a pcm_s32le"
                If pBitDepth > 16 Then Return "-c:a pcm_s24le"
                Return "-c:a pcm_s16le"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' "#REMIXED#" gives Source\Remixed\name; another folder gives Folder\SourceFolderName\name;
    ''' "" gives the source path itself.
    ''' </summary>
    Private Function MakeOutputPath(pFileName As String, pBackUpParentFolder As String) As String
        Dim lFI As New FileInfo(pFileName)
        Dim lFolder As String
        If pBackUpParentFolder = "" Then
            lFolder = lFI.Directory.FullName
        ElseIf pBackUpParentFolder = "#REMIXED#" Then
            lFolder = Path.Combine(lFI.Directory.FullName, "Remixed")
        ElseIf lFI.Directory.Parent Is Nothing Then
            lFolder = pBackUpParentFolder
        Else
            lFolder = Path.Combine(pBackUpParentFolder, lFI.Directory.Name)
        End If
        If Not Directory.Exists(lFolder) Then Directory.CreateDirectory(lFolder)
        Return Path.Combine(lFolder, lFI.Name)
    End Function

    ''' <summary>
    ''' Runs ffmpeg and waits. Progress is read from the "time=" field of its status lines against
    ''' pDurationSecs (no progress when 0).
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String, pDurationSecs As Double)
        _LastPercent = 0
        _DurationSecs = pDurationSecs
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                lProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
                lProcess.StartInfo.Arguments = pArguments
                AddHandler lProcess.ErrorDataReceived, AddressOf OnFFmpegErrorReceived
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
                RemoveHandler lProcess.ErrorDataReceived, AddressOf OnFFmpegErrorReceived
            End Using
            If _DurationSecs > 0 Then
                For i As Integer = _LastPercent + 1 To 100
                    RaiseEvent Progress(i)
                Next
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnFFmpegErrorReceived(sender As Object, e As DataReceivedEventArgs)
        If e.Data Is Nothing OrElse _DurationSecs <= 0 Then Exit Sub
        Dim lMatch As Match = Regex.Match(e.Data, "time=(\d+):(\d+):(\d+(\.\d+)?)")
        If Not lMatch.Success Then Exit Sub
        Dim lSecs As Double = CInt(lMatch.Groups(1).Value) * 3600 + CInt(lMatch.Groups(2).Value) * 60 +
                              Double.Parse(lMatch.Groups(3).Value, CultureInfo.InvariantCulture)
        Dim lPercent As Integer = CInt(Math.Min(100, Math.Floor(lSecs * 100 / _DurationSecs)))
        For i As Integer = _LastPercent + 1 To lPercent
            RaiseEvent Progress(i)
        Next
        If lPercent > _LastPercent Then _LastPercent = lPercent
    End Sub

    Private Structure AudioInfo
        Public Channels As Integer
        Public Layout As String
        Public SampleRate As Integer
        Public BitDepth As Integer
        Public Duration As Double
    End Structure

    ''' <summary>
    ''' First audio stream's channels, layout, rate and bit depth and the file duration, by
    ''' ffprobe. Unknown values stay 0 or "".
    ''' </summary>
    Private Function GetAudioInfo(pFileName As String) As AudioInfo
        Dim lInfo As New AudioInfo With {.Layout = ""}
        Dim lOutput As String = ""
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                lProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffprobe.exe")
                lProcess.StartInfo.Arguments = "-v error -select_streams a:0 -show_entries stream=channels,channel_layout,sample_rate,bits_per_raw_sample,bits_per_sample,sample_fmt:format=duration -of default=noprint_wrappers=1 """ & pFileName & """"
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                lOutput = lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
            End Using
        Catch ex As Exception
            Return lInfo
        End Try

        For Each lLine In lOutput.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim lParts = lLine.Split({"="c}, 2)
            If lParts.Length < 2 Then Continue For
            Select Case lParts(0)
                Case "channels" : lInfo.Channels = GetInt(lParts(1))
                Case "channel_layout" : If lParts(1) <> "unknown" Then lInfo.Layout = lParts(1)
                Case "sample_rate" : lInfo.SampleRate = GetInt(lParts(1))
                Case "bits_per_raw_sample", "bits_per_sample"
                    If GetInt(lParts(1)) > lInfo.BitDepth Then lInfo.BitDepth = GetInt(lParts(1))
                Case "sample_fmt"
                    ' A PCM-less codec reports only its decoded format.
                    If lInfo.BitDepth = 0 AndAlso lParts(1).StartsWith("s16") Then lInfo.BitDepth = 16
                    If lInfo.BitDepth = 0 AndAlso (lParts(1).StartsWith("s32") OrElse lParts(1).StartsWith("flt")) Then lInfo.BitDepth = 24
                Case "duration"
                    Double.TryParse(lParts(1), NumberStyles.Float, CultureInfo.InvariantCulture, lInfo.Duration)
            End Select
        Next
        Return lInfo
    End Function

    ''' <summary>"44.1" and "44100" both give 44100; "" or text gives 0.</summary>
    Private Function RateInHz(pRate As String) As Integer
        Dim lValue As Double
        If Not Double.TryParse(GetString(pRate).ToLower.Replace("khz", "").Replace("hz", "").Trim, NumberStyles.Float, CultureInfo.InvariantCulture, lValue) Then Return 0
        If lValue < 1000 Then lValue *= 1000
        Return CInt(lValue)
    End Function

    Private Shared Function GetString(pValue As Object) As String
        If pValue Is Nothing OrElse pValue Is DBNull.Value Then Return ""
        Return pValue.ToString
    End Function

    Private Shared Function GetInt(pValue As Object) As Integer
        Dim lValue As Integer
        Integer.TryParse(GetString(pValue).Trim, lValue)
        Return lValue
    End Function

#End Region

End Class
