' Turns a decoded multichannel wav into a 24-bit wav with ffmpeg, switching to a .w64 file when
' the decoded input is 4 GiB or larger. Along the way it applies a dB gain and, for height
' layouts, a channel map. It can cut the result into one file per chapter of a Matroska source,
' and can split it into numbered mono wavs per channel. Control runs from
' CreateFinalOutputForDecodedWavs to CreateFinalWavFile, then to the chapter split, then to
' RunFFmpegSplitToMonWavs and GetFFmpegSplitArguments. Every external run goes through a
' background task that waits for the process, and errors are shown in a message box instead of
' being thrown. The write-only settings must be set before CreateFinalOutputForDecodedWavs is
' called, and the temp folder fixed by the constructor is shared by every run.
Imports System.IO
Imports DevExpress.XtraEditors

Public Class clsWavConverter

#Region "Variables and Constructors"
    Dim _InputFileName As String = ""
    ''' <summary>
    ''' Set by CreateFinalOutputForDecodedWavs to the temp folder plus the cleaned source name plus
    ''' ".wav", and handed to CreateFinalWavFile as its input, so the decoded wav is expected at
    ''' that path.
    ''' </summary>
    Dim _DecodedOutputWavFileName As String = ""
    ''' <summary>
    ''' Fixed once by the constructor; it is the working directory for RunExe and the folder
    ''' searched for leftover split files after the mono split.
    ''' </summary>
    Dim _TempFolder As String = ""

    ''' <summary>
    ''' dB gain worked out again at the start of every CreateFinalWavFile call from the auto or the
    ''' fixed value; zero means no volume filter is added to the ffmpeg command.
    ''' </summary>
    Dim _ChannelGain As Decimal = 0
    Dim _FixedChannelGain As Decimal = 0
    Dim _ApplyAutoGain As Boolean = False
    Dim _AutolGainTarget As Decimal = 0
    Dim _FileMaxPeak As Decimal
    ''' <summary>
    ''' When set, this changes the order of the channel labels in GetFFmpegSplitArguments and swaps
    ''' channel indexes 4-5 with 6-7 in the channel map of 7.1.x and 9.1.x layouts.
    ''' </summary>
    Dim _RearChannelsBeforeSides As Boolean = False

    ''' <summary>
    ''' Acted on only when the Matroska source has more than two chapters.
    ''' </summary>
    Dim _SplitMKVIntoChapterFiles As Boolean = False

    Public Sub New()
        _TempFolder = GetDecoderTempFolder()
    End Sub

    ''' <summary>
    ''' The settings are write-only, so they flow only into the converter and keep their last values
    ''' across conversions.
    ''' </summary>
    Public WriteOnly Property FixedChannelGain As Decimal
        Set(value As Decimal)
            _FixedChannelGain = value
        End Set
    End Property

    Public WriteOnly Property ApplyAutoGain As Boolean
        Set(value As Boolean)
            _ApplyAutoGain = value
        End Set
    End Property

    Public WriteOnly Property AutolGainTarget As Decimal
        Set(value As Decimal)
            _AutolGainTarget = value
        End Set
    End Property

    Public WriteOnly Property FileMaxPeak As Decimal
        Set(value As Decimal)
            _FileMaxPeak = value
        End Set
    End Property

    Public WriteOnly Property RearChannelsBeforeSides As Boolean
        Set(value As Boolean)
            _RearChannelsBeforeSides = value
        End Set
    End Property

    Public WriteOnly Property SplitMKVIntoChapterFiles As Boolean
        Set(value As Boolean)
            _SplitMKVIntoChapterFiles = value
        End Set
    End Property

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Rewrites a chapter timecode before TimeSpan.Parse reads it. With three parts, an hour above
    ''' 23 is moved into a leading day field: "25:03:10.500" becomes "01:01:03:10.500", and
    ''' "1:03:10" is padded to "01:03:10". With four parts, a first field above 23 gets the same
    ''' rewrite, with a "." before the last field. Other shapes, and any non-numeric field that
    ''' makes CInt throw, give back the input unchanged.
    ''' </summary>
    Private Function ProcessTimeString(pTimeString As String) As String
        Try
            Dim StringParts() As String = pTimeString.Split(":")
            If UBound(StringParts) = 2 Then '00:00:00:000
                Dim hours As String = StringParts(0)
                Dim minutes As String = StringParts(1)
                Dim seconds As String = StringParts(2)

                If CInt(hours) > 23 Then
                    pTimeString = "01:" & (CInt(hours) - 24).ToString.PadLeft(2, "0"c) & ":" & minutes & ":" & seconds
                Else
                    pTimeString = hours.PadLeft(2, "0"c) & ":" & minutes & ":" & seconds
                End If
            ElseIf UBound(StringParts) = 3 Then
                Dim Days As String = StringParts(0)
                Dim Hours As String = StringParts(1)
                Dim Minutes As String = StringParts(2)
                Dim Seconds As String = StringParts(3)
                If CInt(Days) > 23 Then
                    pTimeString = "01:" & (CInt(Days) - 24).ToString.PadLeft(2, "0"c) & ":" & Hours & ":" & Minutes & "." & Seconds
                End If
            End If
            Return pTimeString
        Catch ex As Exception
            Return pTimeString
        End Try
    End Function

    ''' <summary>
    ''' Removes a two-character prefix followed by a colon, as in "en:Intro" giving "Intro". Titles
    ''' shorter than three characters make Substring throw, and the catch returns them as given.
    ''' </summary>
    Private Function StripLanguagePrefix(pTitle As String) As String
        If pTitle.Length = 0 Then Return ""

        Try
            If pTitle.Substring(2, 1) = ":" Then
                Return pTitle.Substring(3)
            Else
                Return pTitle
            End If
        Catch ex As Exception
            Return pTitle
        End Try
    End Function

    ''' <summary>
    ''' A bare program name is resolved against the application folder, while a name containing a
    ''' backslash is used as given. The process runs without a window in the temp folder and blocks
    ''' its thread until it exits. The exit code is not read, so callers judge success by checking
    ''' whether the expected output file exists.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)

        Dim ModifiedFileName As String

        If pFileName.Contains("\") Then
            ModifiedFileName = pFileName
        Else
            ModifiedFileName = Path.Combine(AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using fsc As Process = New Process()

                With fsc
                    .StartInfo.CreateNoWindow = True
                    .StartInfo.UseShellExecute = False
                    .StartInfo.RedirectStandardOutput = True
                    .EnableRaisingEvents = True
                    .StartInfo.RedirectStandardError = True
                    .StartInfo.WorkingDirectory = _TempFolder
                    .StartInfo.FileName = ModifiedFileName
                    .StartInfo.Arguments = pArguments
                    .Start()
                    ' Starts asynchronous reading of stderr; no ErrorDataReceived handler is
                    ' attached, so the lines are read and dropped.
                    .BeginErrorReadLine()
                    ' Blocks the calling thread, which is why callers start this through
                    ' RunExeBGAndGetOutput on a separate task.
                    .WaitForExit()
                End With

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same as RunExe, except the working folder is passed in. The mono split writes relative
    ''' output names, so ffmpeg's working folder decides where those files land. An empty folder
    ''' falls back to the process current directory, which RunFFmpegSplitToMonWavs has already set.
    ''' </summary>
    Private Sub RunExeFromFolder(pFileName As String, pArguments As String, pWorkingFolder As String)

        Dim ModifiedFileName As String

        If pFileName.Contains("\") Then
            ModifiedFileName = pFileName
        Else
            ModifiedFileName = Path.Combine(AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using fsc As Process = New Process()

                With fsc
                    .StartInfo.CreateNoWindow = True
                    .StartInfo.UseShellExecute = False
                    .StartInfo.RedirectStandardOutput = True
                    .EnableRaisingEvents = True
                    .StartInfo.RedirectStandardError = True
                    .StartInfo.WorkingDirectory = pWorkingFolder
                    .StartInfo.FileName = ModifiedFileName
                    .StartInfo.Arguments = pArguments
                    .Start()
                    .BeginErrorReadLine()
                    .WaitForExit()
                    .Close()
                    .Dispose()
                End With

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one ffmpeg command in which the channelsplit filter gives one labelled output per
    ''' input channel, and each label is mapped to its own mono wav. Link labels attach to
    ''' channelsplit's outputs in list order, so the list order decides which file each channel
    ''' lands in. A layout with no case here, such as "Stereo", leaves the list empty, so no labels
    ''' or outputs are added.
    ''' </summary>
    Private Function GetFFmpegSplitArguments(pInputFileName As String, pOutputFolder As String, pFileNameNoExtension As String, pChannelLayout As String, pbits As Integer) As String

        Dim FFMPEGArguments As String
        Dim SplitFileArguments As String
        Dim FileName As String
        Dim ChannelList As List(Of String) = New List(Of String)
        Dim ModifiedChannelLayout As String = pChannelLayout

        Select Case pChannelLayout
            Case "5.1"
                ' ffmpeg's "5.1" layout names its surround pair BL/BR, so the 5.1 lists use those
                ' labels.
                ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR"}
            Case "7.1"
                ' Reversing the SL/SR and BL/BR labels renames files 05-08 without moving any
                ' samples: with the flag set, channels 5-6 are named as rears and 7-8 as sides.
                If Not _RearChannelsBeforeSides Then
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR"}
                Else
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR"}
                End If
            Case "5.1.2"
                ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TBL", "TBR"}
            Case "5.1.4"
                ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}
            Case "7.1.2"
                If Not _RearChannelsBeforeSides Then
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "TBL", "TBR"}
                Else
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TBL", "TBR"}
                End If
            Case "7.1.4"
                If Not _RearChannelsBeforeSides Then
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}
                Else
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}
                End If
            Case "9.1.4"
                If Not _RearChannelsBeforeSides Then
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "WL", "WR", "TFL", "TFR", "TBL", "TBR"}
                Else
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "WL", "WR", "TFL", "TFR", "TBL", "TBR"}
                End If
            Case "9.1.6"
                If Not _RearChannelsBeforeSides Then
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "WL", "WR", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"}
                Else
                    ChannelList = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "WL", "WR", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"}
                End If
                ' Only 9.1.6 passes ffmpeg a different layout name, its 16-channel
                ' "hexadecagonal"; every other layout passes the name it was given.
                ModifiedChannelLayout = "hexadecagonal"
        End Select

        'The user supplied layout name may need to be changed to be compatible with ffmpeg
        FFMPEGArguments = "-i """ & pInputFileName & """ -map_metadata -1 -filter_complex ""channelsplit=channel_layout=" & ModifiedChannelLayout

        For i As Integer = 0 To ChannelList.Count - 1
            FFMPEGArguments &= "[" & ChannelList(i) & "]"
        Next
        FFMPEGArguments &= """"

        'Build the remaining string to split the input into one file per channel
        SplitFileArguments = ""
        FileName = ""

        Try
            For i As Integer = 0 To ChannelList.Count - 1

                ' The name is relative, so both the delete below and ffmpeg's output resolve
                ' against the current directory, which the caller set to the output folder. For
                ' 5.1 and base "Film" this gives Film.01.L.wav, Film.02.R.wav, Film.03.C.wav,
                ' Film.04.LFE.wav, Film.05.Lrs.wav and Film.06.Rrs.wav.
                FileName = pFileNameNoExtension & "." & (i + 1).ToString.PadLeft(2, "0"c) & "." & TranslateChannelNames(ChannelList(i)) & ".wav"
                ' Delete file if it exists
                If IO.File.Exists(FileName) Then IO.File.Delete(FileName)


                ' 16 selects 16-bit PCM and any other value 24-bit; the only call shown passes 24.
                If pbits = 16 Then
                    SplitFileArguments &= " -c:a pcm_s16le -map ""[" & ChannelList(i) & "]"" """ & FileName & """"
                Else
                    SplitFileArguments &= " -c:a pcm_s24le -map ""[" & ChannelList(i) & "]"" """ & FileName & """"
                End If

            Next
        Catch ex As Exception
            ' An empty return is the signal RunFFmpegSplitToMonWavs checks to abandon the split.
            XtraMessageBox.Show("Error in GetFFmpegSplitArguments: " & FileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

        FFMPEGArguments = FFMPEGArguments & SplitFileArguments

        Return FFMPEGArguments

    End Function

    ''' <summary>
    ''' Maps ffmpeg channel labels to the names used in the mono file names. Names starting with "F"
    ''' lose every "F" ("FL" gives "L", "FC" gives "C"). SL/SR become Ls/Rs, BL/BR become Lrs/Rrs,
    ''' WL/WR become Lw/Rw, and LFE is kept. Top channels keep their first letter and lowercase the
    ''' rest ("TFL" gives "Tfl"). Other S, B or W names give "".
    ''' </summary>
    Public Function TranslateChannelNames(pInputChannelName As String) As String

        Dim OutputChannelName As String = ""

        If pInputChannelName.StartsWith("F") Then
            OutputChannelName = pInputChannelName.Replace("F", "")
        ElseIf pInputChannelName.StartsWith("S") Then
            If pInputChannelName = "SL" Then
                OutputChannelName = "Ls"
            ElseIf pInputChannelName = "SR" Then
                OutputChannelName = "Rs"
            End If
        ElseIf pInputChannelName.StartsWith("B") Then
            If pInputChannelName = "BL" Then
                OutputChannelName = "Lrs"
            ElseIf pInputChannelName = "BR" Then
                OutputChannelName = "Rrs"
            End If
        Else
            If pInputChannelName = "LFE" Then
                Return pInputChannelName
            End If
            If pInputChannelName.StartsWith("W") Then
                If pInputChannelName = "WL" Then
                    OutputChannelName = "Lw"
                ElseIf pInputChannelName = "WR" Then
                    OutputChannelName = "Rw"
                End If
            Else
                '"TFL", "TFR", "TCL", "TCR", "TBL", "TBR"
                OutputChannelName = pInputChannelName.Substring(0, 1) & pInputChannelName.Substring(1).ToLower
            End If
        End If

        Return OutputChannelName
    End Function

#End Region


    ''' <summary>
    ''' Returns the bare name of the 24-bit file ("Movie.wav" or "Movie.w64"), "N x name" after a
    ''' chapter split, "Wav Conversion failed", or "Decode Failed" when an exception reaches the
    ''' catch. The mono split runs only when interleaved output is not wanted and the returned name
    ''' exists in the final folder.
    ''' </summary>
    Public Async Function CreateFinalOutputForDecodedWavs(pInputFile As String, i As Integer, pFinalOutputFolder As String,
                                                          pCreateMCHInterleavedOutput As Boolean, pChannelLayout As String) As Task(Of String)
        Dim FileExtension As String
        Dim FileName As String
        Dim InputFileNameNoExtension = New FileInfo(pInputFile)
        FileExtension = InputFileNameNoExtension.Extension
        FileName = InputFileNameNoExtension.Name
        ' File name without its extension, e.g. "Movie.mkv" gives "Movie"; a name without an
        ' extension is used as is.
        Dim FileNameNoExtension = If(FileExtension = "", FileName, FileName.Replace(FileExtension, ""))

        'Make a valid windows filename from the filename passed in
        Dim ModifiedFileName = RemoveIllegalFileNameCharacters(FileNameNoExtension)

        'Temp full file name and path
        _DecodedOutputWavFileName = Path.Combine(_TempFolder, ModifiedFileName & ".wav")


        'Generate 24bit temp file name (full path)
        Dim Temp24bitFileName As String = Path.Combine(pFinalOutputFolder, FileNameNoExtension & ".wav")

        'Generate final 24bit file name (fully qualified path)
        Dim Final24bitFileName As String = Path.Combine(pFinalOutputFolder, FileNameNoExtension & ".w64")

        ' Old outputs are deleted first so that the File.Exists checks later cannot mistake a file
        ' from an earlier run for success. Deleting also keeps ffmpeg, which is run without -y,
        ' from stopping to ask whether to overwrite.
        Try
            'Delete the files if they exist
            If IO.File.Exists(Temp24bitFileName) Then IO.File.Delete(Temp24bitFileName)
            If IO.File.Exists(Final24bitFileName) Then IO.File.Delete(Final24bitFileName)

            ' Check if the file is an MKV file so that it may be split into multiple files
            Dim NumberOfChapters As Integer = 0
            ' Chapters are counted only for .mkv and .mka sources, in any letter case.
            If (FileExtension.ToLower = ".mkv") Or (FileExtension.ToLower = ".mka") Then
                NumberOfChapters = GetNumberOfChapters(pInputFile)
            End If
            ' The source path is passed along only when there are more than two chapters; the
            ' empty default turns off chapter counting and splitting in CreateFinalWavFile.
            If NumberOfChapters > 2 Then
                Temp24bitFileName = Await CreateFinalWavFile(_DecodedOutputWavFileName, Temp24bitFileName, pChannelLayout, pInputFile)
            Else
                Temp24bitFileName = Await CreateFinalWavFile(_DecodedOutputWavFileName, Temp24bitFileName, pChannelLayout)
            End If


            gLogList.Add("Creating Final 24bit wav: " & _TempFolder)

            ' When the returned string is not a file in the output folder, as with "Wav Conversion
            ' failed", it is returned straight away and the mono split is skipped.
            If pCreateMCHInterleavedOutput OrElse Not IO.File.Exists(Path.Combine(pFinalOutputFolder, Temp24bitFileName)) Then
                Return (Temp24bitFileName)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateFinalOutputForDecodedWavs: " & Temp24bitFileName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return "Decode Failed"
        End Try

        'Now run ffmpeg to demux the 24bit wav into mono wav files with the naming needed to load ino a DAW 
        If Not pCreateMCHInterleavedOutput Then
            ' pFileName here is the bare name from CreateFinalWavFile; ffmpeg finds it because it
            ' runs with the output folder as its working directory.
            Await RunFFmpegSplitToMonWavs(Temp24bitFileName, pFinalOutputFolder, pChannelLayout, 24)
            Await Task.Delay(50)
            Return (Temp24bitFileName)
        Else
            Return ""
        End If
    End Function

    ' This function is called to apply any changes to the final wav file
    Private Async Function CreateFinalWavFile(pInputFile As String, pOutputFileName As String, pChannelLayout As String, Optional pMKVFileNameForChapters As String = "") As Task(Of String)

        ' The decoded input's size chooses between .wav and .w64. The gain is then resolved, and
        ' stereo, 5.1 and 7.1 are written as 24-bit PCM with only a volume filter. Height layouts
        ' also get a channelmap filter that re-labels the channels with the target layout. Success
        ' is judged by the output file existing.
        Dim OutputFileNameNoExtension = New FileInfo(pOutputFileName)
        Dim InputFileNameNoExtension = New FileInfo(pInputFile)

        Dim FinalTempWavFileName As String
        Dim ExtractAudioInputFile As String

        Dim MaxWavFileSize As Long = 1024
        ' 1024 × 1024 × 1024 × 4 = 4,294,967,296 bytes (4 GiB). A 5 GB decoded input therefore
        ' writes "Movie.w64" in place of "Movie.wav". If the decoded file is missing, reading
        ' Length throws, and the caller's catch returns "Decode Failed".
        MaxWavFileSize = MaxWavFileSize * 1024 * 1024 * 4

        If InputFileNameNoExtension.Length < MaxWavFileSize Then
            'We can safely use the 32bit wav file
            FinalTempWavFileName = pOutputFileName
            ' Only the name is returned, without a folder; callers combine it with the output
            ' folder themselves.
            ExtractAudioInputFile = OutputFileNameNoExtension.Name
        Else
            ' If file is 4GB or larger, we will use the 64 bit wav file
            FinalTempWavFileName = pOutputFileName.Replace(".wav", ".w64")
            ExtractAudioInputFile = OutputFileNameNoExtension.Name.Replace(".wav", ".w64")
        End If

        ' Use the gain supplied by the user or the auto calculated gain. AutolGainTarget already
        ' holds that gain (the caller's target minus the folder's loudest peak), not the target.
        If _ApplyAutoGain Then
            _ChannelGain = _AutolGainTarget
        Else
            _ChannelGain = _FixedChannelGain
        End If

        ' Holds the chapter count despite its name, and stays 0 when no Matroska path was given,
        ' which keeps the split checks below false.
        Dim Channel_Count As Integer = 0
        If pMKVFileNameForChapters <> "" Then
            Channel_Count = GetNumberOfChapters(pMKVFileNameForChapters)
        End If

        Dim ChannelMap As String = ""
        Dim NumberOfChannels As Integer
        Dim ChannelList As String = ""

        ChannelMap = "channelmap="
        NumberOfChannels = 0
        Select Case pChannelLayout
            ' These layouts are converted without a channel map. Their chapter split runs when
            ' there are more than two chapters and SplitMKVIntoChapterFiles is set.
            Case "Stereo", "5.1", "7.1"
                ' Commas are turned into dots so that a gain formatted as "-3,5" under a
                ' comma-decimal culture reaches ffmpeg as "volume=-3.5dB". -ignore_length makes
                ' ffmpeg's wav reader ignore the length field in the input header.
                If _ChannelGain <> 0 Then
                    Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i """ & pInputFile & """ -af ""volume=" & _ChannelGain.ToString.Replace(",", ".") & "dB"" -c:a pcm_s24le """ & FinalTempWavFileName & """")
                Else
                    Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i """ & pInputFile & """ -c:a pcm_s24le """ & FinalTempWavFileName & """")
                End If

                If Channel_Count > 2 And _SplitMKVIntoChapterFiles Then ' File has chapters - split it
                    Await LoadChaptersFromMKVandSliptWaveFile(pMKVFileNameForChapters, FinalTempWavFileName)
                End If

                If IO.File.Exists(FinalTempWavFileName) = True Then
                    Return (ExtractAudioInputFile)
                Else
                    Return "Wav Conversion failed"
                End If
            ' Each height layout sets its channel count, and its name is appended to the channel
            ' map as the output layout.
            Case Is = "5.1.2"
                NumberOfChannels = 8
                ChannelList = "5.1.2"
            Case Is = "5.1.4"
                NumberOfChannels = 10
                ChannelList = "5.1.4"
            Case Is = "7.1.2"
                NumberOfChannels = 10
                ChannelList = "7.1.2"
            Case Is = "7.1.4"
                NumberOfChannels = 12
                ChannelList = "7.1.4"
            Case Is = "9.1.4"
                NumberOfChannels = 14
                ChannelList = "9.1.4"
            Case Is = "9.1.6"
                NumberOfChannels = 16
                ChannelList = "9.1.6"
        End Select

        If ChannelList = "pan=16c" Then
            For i As Integer = 0 To NumberOfChannels - 1
                ChannelMap = ChannelMap & "|c" & i & "=c" & i
            Next
            If _RearChannelsBeforeSides Then
                ChannelMap = ChannelMap.Replace("c4=c4|c5=c5|c6=c6|c7=c7", "c4=c6|c5=c7|c6=c4|c7=c5")
            End If
            ChannelMap = "pan=16c" & ChannelMap
        Else
            For i As Integer = 0 To NumberOfChannels - 1
                ChannelMap = ChannelMap & "|" & i
            Next
            ' For 7.1.x and 9.1.x the swap gives "0|1|2|3|6|7|4|5|..."; 5.1.x layouts are left as
            ' they are.
            If _RearChannelsBeforeSides AndAlso Not pChannelLayout.StartsWith("5.1") Then
                ChannelMap = ChannelMap.Replace("4|5|6|7", "6|7|4|5")
            End If
            ChannelMap = ChannelMap.Replace("map=|", "map=")
            ChannelMap = ChannelMap & ":" & ChannelList
        End If

        ' The two quoted pieces -af "volume=-2dB","channelmap=..." join into a single argument
        ' when the command line is parsed, so the volume and channelmap filters run as one
        ' comma-separated chain.
        If _ChannelGain <> 0 Then
            Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i """ & pInputFile & """ -af ""volume=" & _ChannelGain.ToString.Replace(",", ".") & "dB"",""" & ChannelMap & """ -c:a pcm_s24le """ & FinalTempWavFileName & """")
        Else
            Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i """ & pInputFile & """ -af """ & ChannelMap & """ -c:a pcm_s24le """ & FinalTempWavFileName & """")
        End If

        ' After a split the result reads e.g. "5 x Movie.wav"; that string is not a file name, so
        ' the caller then skips the mono split.
        If Channel_Count > 2 And _SplitMKVIntoChapterFiles Then ' File has chapters - split it
            If IO.File.Exists(FinalTempWavFileName) Then
                Await LoadChaptersFromMKVandSliptWaveFile(pMKVFileNameForChapters, FinalTempWavFileName)
                Return Channel_Count & " x " & ExtractAudioInputFile
            Else
                Return "Wav Conversion failed"
            End If
        Else
            If IO.File.Exists(FinalTempWavFileName) = True Then
                Return (ExtractAudioInputFile)
            Else
                Return "Wav Conversion failed"
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes one file per chapter, named after the Matroska file followed by -Output-01.wav,
    ''' -Output-02.wav and so on, into the folder of the Matroska file. Returns 0 only when no
    ''' chapters are found, and 1 otherwise, including
    ''' after a caught error.
    ''' </summary>
    Private Async Function LoadChaptersFromMKVandSliptWaveFile(pMKVFilePath As String, pWaveFilePath As String) As Task(Of Integer)
        Dim nextChapterCue As Double
        Dim ChapterCounter As Integer = 1
        Dim MKVFileNameNoExtension = New FileInfo(pMKVFilePath)
        ' Chapter files go beside the Matroska source, not into the final output folder of the
        ' conversion.
        Dim ParentFolder As String = MKVFileNameNoExtension.Directory.FullName

        Try
            Using MediaInfo As New MediaInfo(pMKVFilePath)

                Dim FirstChapter As Integer
                Dim LastChapter As Integer

                ' When the chapter count is zero, the user is told and 0 is returned before any
                ' chapter range is read.
                If GetNumberOfChapters(pMKVFilePath) = 0 Then
                    XtraMessageBox.Show("Input file has Not chapters. Cannot Split into chapters.")
                    MediaInfo.Close()
                    Return (0)
                End If
                ' The code reads each menu entry between these two positions using the entry's
                ' name as its timecode and its text as its title.
                FirstChapter = GetInt(MediaInfo.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                LastChapter = GetInt(MediaInfo.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name))
                Dim ChapterDuration As Single = 0
                Dim StartingSeconds As Double

                For chapter As Integer = FirstChapter To LastChapter - 1

                    Dim ChapterName As String = GetString(MediaInfo.Get_(StreamKind.Menu, 0, chapter, InfoKind.Text))
                    ChapterName = StripLanguagePrefix(ChapterName).Trim
                    If ChapterName.Length = 0 Then ChapterName = "Chapter" & ChapterCounter.ToString

                    Dim ChapterTimecode = MediaInfo.Get_(StreamKind.Menu, 0, chapter, InfoKind.Name).ToString
                    ' A timecode that still fails to parse throws, and the catch below stops the
                    ' remaining chapters while 1 is still returned.
                    Dim ts As TimeSpan = TimeSpan.Parse(ProcessTimeString(ChapterTimecode))

                    StartingSeconds = ts.TotalSeconds

                    ' Allow time for the DoEvents to refresh the window and update the progress bar
                    Application.DoEvents()

                    ' Get the end-time offset (relative to when the current chapter starts)
                    ' That is: the starting time-code of the next chapter - the starting time-code of the current one
                    ' If there is no next chapter, the duration is left at 0 so the split runs to the end of the file

                    If Not chapter >= LastChapter Then
                        ' For the entry just before the end position this lookup is expected to
                        ' come back empty. A cue of 0 then sets the duration to 0, and the last
                        ' chapter runs to the end of the file.
                        Dim nextChapterTimecode = MediaInfo.Get_(StreamKind.Menu, 0, chapter + 1, InfoKind.Name).ToString

                        If nextChapterTimecode = "" Then
                            nextChapterCue = 0
                        Else
                            ts = TimeSpan.Parse(ProcessTimeString(nextChapterTimecode))
                            nextChapterCue = ts.TotalSeconds
                        End If
                        If nextChapterCue = 0 Then
                            ChapterDuration = 0
                        Else
                            ' E.g. a chapter at 00:05:00 (300 s) with the next at 00:12:30 (750 s)
                            ' gives a duration of 450 seconds.
                            ChapterDuration = nextChapterCue - StartingSeconds
                        End If

                        ' Names run "Movie-Output-01.wav", "Movie-Output-02.wav" and so on; the
                        ' counter advances for every entry, so the numbering follows the chapter
                        ' order.
                        Await SplitMKVIntoChaptersAndConvertToAudioFileUsingStream(pWaveFilePath, Path.Combine(ParentFolder, $"{Path.GetFileNameWithoutExtension(pMKVFilePath)}-Output-{ChapterCounter.ToString.PadLeft(2, "0"c)}.wav"),
                                                                                StartingSeconds.ToString, ChapterDuration.ToString)

                        Application.DoEvents()
                    End If
                    ChapterCounter = ChapterCounter + 1
                Next
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in LoadChaptersFromMKVandSplitToAudio:  " & ex.Message)
        End Try
        Return (1)
    End Function

    ''' <summary>
    ''' Cuts one chapter out of the converted wav. Placing -ss before -i seeks in the input, and -t
    ''' limits the length. An existing output is deleted first because ffmpeg is run without -y.
    ''' </summary>
    Private Async Function SplitMKVIntoChaptersAndConvertToAudioFileUsingStream _
        (pInpuFilePath As String, pOutputFileName As String, pStartTime As String, pDuration As String) As Task(Of Integer)
        Dim BitsPerSampleForStream As String

        Dim SourceAudio As String = ""

        Try
            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitMKVIntoChaptersAndConvertToAudioFileUsingStream: " & ex.Message)
            Return 0
        End Try

        'Need to know if the audio is 16 or 24 bit
        BitsPerSampleForStream = ""
        Try
            ' A failed bit-depth lookup leaves the value empty, which falls through to forced
            ' 24-bit output.
            BitsPerSampleForStream = GetMediaAudioBitDepthOfStream(pInpuFilePath, 0)
        Catch ex As Exception
        End Try

        If BitsPerSampleForStream = "16" Then
            ' For 16-bit sources no codec is given, so ffmpeg uses its default codec for .wav
            ' output, which is 16-bit PCM.
            SourceAudio = " """ & pOutputFileName & """"
        Else
            SourceAudio = " -c:a pcm_s24le """ & pOutputFileName & """"
        End If

        Try


            Dim SplitArguments As String
            If GetSingle(pDuration) > 0 Then

                ' E.g. start "300" and duration "450" give: -ss 300 -i "in.wav" -t 450 "out.wav",
                ' with any decimal commas turned into dots.
                SplitArguments = "-ss " & pStartTime.Replace(",", ".") & " -i """ & pInpuFilePath & """ -t " & pDuration.Replace(",", ".") & SourceAudio

                Await RunExeBGAndGetOutput("ffmpeg.exe", SplitArguments)
            Else
                ' This code is used for the last chapter of the MKV file, 
                '   We must not set the duration as we dont know what time the last chapter ends at
                '   The default will be to use the end of the file as the end of the chapter

                SplitArguments = "-ss " & pStartTime.Replace(",", ".") & " -i """ & pInpuFilePath & """ " & SourceAudio

                Await RunExeBGAndGetOutput("ffmpeg.exe", SplitArguments)

            End If

            Await Task.Delay(10)

            Return (1)
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitMKVIntoChaptersAndConvertToAudioFileUsingStream: " & ex.Message)
            Return (0)
        End Try
    End Function


#Region "****Run External Program"

    ''' <summary>
    ''' Runs RunExe on a task marked LongRunning and awaits it, so the UI thread keeps working while
    ''' the process runs. RunExe catches its own errors, so this returns True even when the program
    ''' failed to start.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)
        Try
            'Run all the calls to external programs outside of the user interface main execution thread.

            Dim RunTask As Task = New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RunTask.Start()
            Await RunTask
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as RunExeBGAndGetOutput but with an explicit working folder, used by the mono split.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutputFromFolder(pFileName As String, pArguments As String, pWorkingFolder As String) As Task(Of Boolean)
        Try
            'Run all the calls to external programs outside of the user interface main execution thread.

            Dim RunTask As Task = New Task(Sub() RunExeFromFolder(pFileName, pArguments, pWorkingFolder), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            RunTask.Start()
            Await RunTask
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Changes the process-wide current directory to the output folder so that the relative file
    ''' deletes in GetFFmpegSplitArguments apply there. Every return path shown sets the directory
    ''' back to CurrentFolder. FileInfo is created before that change, but only its name is used
    ''' here.
    ''' </summary>
    Private Async Function RunFFmpegSplitToMonWavs(pFileName As String, pOutputFolder As String, pChannelLayout As String, pBits As Integer) As Task(Of Boolean)
        Dim CurrentFolder = Directory.GetCurrentDirectory()

        Dim fi As New FileInfo(pFileName)
        Dim FileNameNoExtension As String = fi.Name.Replace(fi.Extension, "")

        ' Set current working folder for Ffmpeg
        Try
            If pOutputFolder = "" Then
                ' With no output folder given, the split files go next to the input file.
                Directory.SetCurrentDirectory(fi.DirectoryName)
            Else
                If Not Directory.Exists(pOutputFolder) Then Directory.CreateDirectory(pOutputFolder)
                Directory.SetCurrentDirectory(pOutputFolder)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonWavs: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(CurrentFolder)
            Return False
        End Try

        Dim FileArguments As String = GetFFmpegSplitArguments(pFileName, pOutputFolder, FileNameNoExtension, pChannelLayout, pBits)

        Application.DoEvents()

        If FileArguments = "" Then
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonoWavs: Could not get FileArguments for file split for: " & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(CurrentFolder)
            Return False
        End If

        Await RunExeBGAndGetOutputFromFolder("ffmpeg.exe", FileArguments, pOutputFolder)

        'Move any split files left in the temp folder to the output folder
        Dim TempFolder As DirectoryInfo = New DirectoryInfo(_TempFolder)

        ' Any "<name>.NN.<channel>.wav" files found in the temp folder are moved to the output
        ' folder.
        For Each OriginalFileName As FileInfo In TempFolder.GetFiles(FileNameNoExtension & ".*.wav")
            FileMove(OriginalFileName.FullName, Path.Combine(pOutputFolder, OriginalFileName.Name), True)
        Next

        Directory.SetCurrentDirectory(CurrentFolder)
        Return True

    End Function

#End Region

End Class
