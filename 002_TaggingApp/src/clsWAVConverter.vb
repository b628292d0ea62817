' Turns a decoded WAV in a temp folder into a 24-bit PCM file in a final output folder by running
' ffmpeg. It can apply a gain in dB and remap channels, and it can also split the file into one
' mono WAV per channel. The caller sets the write-only properties first, then calls
' CreateFinalOutputForDecodedWavs, which calls CreateFinalWavFile and, for non-interleaved output,
' RunFFmpegSplitToMonWavs. Each ffmpeg run goes through RunExe or RunExeFromFolder on a background
' task, so the UI stays responsive while the calling code awaits completion. Most failures are
' shown in message boxes and turned into sentinel return values rather than thrown.
Imports System.IO
Imports DevExpress.XtraEditors
Public Class clsWavConverter
    Private _InputFileName As String = ""
    ''' <summary>
    ''' Full path of the decoded WAV that is expected in the temp folder, rebuilt on every
    ''' CreateFinalOutputForDecodedWavs call from the input's base name.
    ''' </summary>
    Private _DecodedOutputWavFileName As String = ""
    ''' <summary>
    ''' Fixed once at construction; it is the working directory for RunExe, and split outputs are
    ''' collected from it.
    ''' </summary>
    Private _TempFolder As String = ""
    Private _CurrentFileMaxVolume As Decimal = -100

    Public Sub New()

        _TempFolder = GetDecoderTempFolder()

    End Sub

    ''' <summary>
    ''' Gain in dB used when ApplyAutoGain is False; 0 means no volume filter is added.
    ''' </summary>
    Public WriteOnly Property FixedChannelGain As Decimal
        Set(value As Decimal)
            _FixedChannelGain = value
        End Set
    End Property
    ''' <summary>
    ''' When True, CreateFinalWavFile uses AutolGainTarget as the gain instead of FixedChannelGain.
    ''' </summary>
    Public WriteOnly Property ApplyAutoGain As Boolean
        Set(value As Boolean)
            _ApplyAutoGain = value
        End Set
    End Property
    ''' <summary>
    ''' Used directly as the dB value passed to ffmpeg's volume filter when auto gain is on.
    ''' </summary>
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
    ''' <summary>
    ''' When True, the pan mapping for the height layouts exchanges output channels 4-5 with 6-7.
    ''' </summary>
    Public WriteOnly Property SideChannelsBeforeRears As Boolean
        Set(value As Boolean)
            _SideChannelsBeforeRears = value
        End Set
    End Property
    ''' <summary>
    ''' Normalises a colon-separated timestamp so the hour field is at most 23, folding a 24+ hour
    ''' into a leading "01" field.
    ''' </summary>
    Private Function ProcessTimeString(pTimeString As String) As String

        Try
            Dim lstrSplit() As String
            lstrSplit = pTimeString.Split(":")
            ' Three fields: "25:10:05" becomes "01:01:10:05", and "5:10:05" is padded to
            ' "05:10:05".
            If UBound(lstrSplit) = 2 Then

                Dim lstrHH As String
                Dim lstrMM As String
                Dim lstrSS As String
                Dim lstrFF As String

                lstrHH = lstrSplit(0)
                lstrMM = lstrSplit(1)
                lstrSS = lstrSplit(2)

                ' If the hour field isn't numeric, the conversion throws and the catch returns the
                ' input unchanged, because pTimeString has not been reassigned yet.
                If CType(lstrHH, Integer) > 23 Then
                    pTimeString = "01" & ":" & (CInt(lstrHH) - 24).ToString.PadLeft(2, "0") & ":" & lstrMM & ":" & lstrSS
                Else
                    pTimeString = lstrHH.PadLeft(2, "0") & ":" & lstrMM & ":" & lstrSS
                End If


            ElseIf UBound(lstrSplit) = 3 Then

                Dim lstrHH As String
                Dim lstrMM As String
                Dim lstrSS As String
                Dim lstrFF As String

                lstrHH = lstrSplit(0)
                lstrMM = lstrSplit(1)
                lstrSS = lstrSplit(2)
                lstrFF = lstrSplit(3)

                ' Four fields: "24:00:01:12" becomes "01:00:00:01.12", with the last field joined
                ' by a dot. A four-field value with an hour of 23 or less is returned as given.
                If CType(lstrHH, Integer) > 23 Then
                    pTimeString = "01" & ":" & (CInt(lstrHH) - 24).ToString.PadLeft(2, "0") & ":" & lstrMM & ":" & lstrSS & "." & lstrFF
                End If

            End If
            Return pTimeString
        Catch ex As Exception
            ' Input with any other field count also falls through unchanged.
            Return pTimeString
        End Try

    End Function
    ''' <summary>
    ''' Runs an external program and blocks until it exits, with the temp folder as its working
    ''' directory, so relative output names land there.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)


        Dim lstrFileName As String
        ' A bare name such as "ffmpeg.exe" is resolved against the application's base directory,
        ' while any name containing a backslash is used as given.
        If pFileName.Contains("\") Then
            lstrFileName = pFileName
        Else
            lstrFileName = Path.Combine(AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using lProc = New Process


                lProc.StartInfo.CreateNoWindow = True
                lProc.StartInfo.UseShellExecute = False
                lProc.StartInfo.RedirectStandardOutput = True
                lProc.EnableRaisingEvents = True
                lProc.StartInfo.RedirectStandardError = True
                lProc.StartInfo.WorkingDirectory = _TempFolder
                ' Quoted so paths containing spaces still start.
                lProc.StartInfo.FileName = """" & lstrFileName & """"

                lProc.StartInfo.Arguments = pArguments

                lProc.Start()
                ' Standard error is read asynchronously, so a chatty child process can't stall on
                ' a full error pipe while WaitForExit blocks.
                lProc.BeginErrorReadLine()
                ' The exit code is not inspected. Callers judge success by whether the expected
                ' output file exists.
                lProc.WaitForExit()

                lProc.Close()
                lProc.Dispose()


            End Using
        Catch ex As Exception
            ' Start failures are shown and swallowed, so the task wrapping this call still
            ' completes normally.
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
    ''' <summary>
    ''' Same as RunExe, except the caller chooses the working directory. An empty folder leaves the
    ''' process's current directory in effect.
    ''' </summary>
    Private Sub RunExeFromFolder(pFileName As String, pArguments As String, pWorkingFolder As String)


        Dim lstrFileName As String
        If pFileName.Contains("\") Then
            lstrFileName = pFileName
        Else
            lstrFileName = Path.Combine(AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using lProc = New Process


                lProc.StartInfo.CreateNoWindow = True
                lProc.StartInfo.UseShellExecute = False
                lProc.StartInfo.RedirectStandardOutput = True
                lProc.EnableRaisingEvents = True
                lProc.StartInfo.RedirectStandardError = True
                lProc.StartInfo.WorkingDirectory = pWorkingFolder
                lProc.StartInfo.FileName = """" & lstrFileName & """"

                lProc.StartInfo.Arguments = pArguments

                lProc.Start()
                lProc.BeginErrorReadLine()
                lProc.WaitForExit()

                lProc.Close()
                lProc.Dispose()


            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
    ''' <summary>
    ''' Builds one ffmpeg command line that splits a multichannel file into one mono WAV per
    ''' channel, using a channelsplit filter graph with one labelled output per channel.
    ''' </summary>
    Private Function GetFFmpegSplitArguments(pInputFileName As String, pOutputFolder As String, pFileNameNoExtension As String, pChannelLayout As String, pbits As Integer) As String

        ' Kept False, so every layout that has side channels lists SL, SR before BL, BR. Setting
        ' it True would put the back pair first.
        Dim lFIXME_FORCE_OLD_CHANNEL_LAYOUT As Boolean = False

        Dim lstrChannels As New List(Of String)
        Dim lstrChannelLayout As String = pChannelLayout
        Select Case pChannelLayout
            ' An empty layout leaves the channel list empty, so the command gets no outputs.
            Case ""
            Case "5.1"
                lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR"}
            Case "7.1"
                If lFIXME_FORCE_OLD_CHANNEL_LAYOUT = False Then
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR"}
                Else
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR"}

                End If

            Case "5.1.2"
                lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TBL", "TBR"}
            Case "5.1.4"
                lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}
            Case "7.1.2"
                If lFIXME_FORCE_OLD_CHANNEL_LAYOUT = False Then
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "TBL", "TBR"}
                Else
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TBL", "TBR"}
                End If
            Case "7.1.4"
                If lFIXME_FORCE_OLD_CHANNEL_LAYOUT = False Then
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}
                Else
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}
                End If
            Case "9.1.4"
                If lFIXME_FORCE_OLD_CHANNEL_LAYOUT = False Then
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "LW", "RW", "TFL", "TFR", "TBL", "TBR"}
                Else
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TBL", "TBR"}

                End If
            Case "9.1.6"
                If lFIXME_FORCE_OLD_CHANNEL_LAYOUT = False Then
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR", "BL", "BR", "LW", "RW", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"}
                Else
                    lstrChannels = New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"}
                End If
                ' 9.1.6 is passed to channelsplit as the 16-channel "hexadecagonal" layout, with
                ' the channel labels listed here.
                lstrChannelLayout = "hexadecagonal"

        End Select


        Dim lstrFFmpegArguments As String = ""


        ' Metadata is dropped from the outputs. For "5.1" the filter text ends up as
        ' channelsplit=channel_layout=5.1[FL][FR][FC][LFE][BL][BR].
        lstrFFmpegArguments = "-i " & """" & pInputFileName & """" & " -map_metadata -1 -filter_complex " & """channelsplit=channel_layout=" & lstrChannelLayout

        For var As Integer = 0 To lstrChannels.Count - 1
            lstrFFmpegArguments &= "[" & lstrChannels(var) & "]"
        Next
        lstrFFmpegArguments &= """"

        Dim lstrMapChannelsString As String
        lstrMapChannelsString = ""

        Dim TEMPOutPutFile As String = ""
        Try
            For var As Integer = 0 To lstrChannels.Count - 1
                ' Output names are base.NN.Channel.wav, with a 1-based two-digit index. For "5.1"
                ' and base "Movie" they are Movie.01.L.wav, Movie.02.R.wav, Movie.03.C.wav,
                ' Movie.04.LFE.wav, Movie.05.Lrs.wav and Movie.06.Rrs.wav.
                TEMPOutPutFile = pFileNameNoExtension & "." & (var + 1).ToString.PadLeft(2, "0") & "." & TranslateChannelNames(lstrChannels(var)) & ".wav"
                ' The names are relative, so the delete works in whatever current directory
                ' RunFFmpegSplitToMonWavs has set.
                If File.Exists(TEMPOutPutFile) Then File.Delete(TEMPOutPutFile)

                ' Only 16 selects pcm_s16le; any other value gives 24-bit output.
                If pbits = 16 Then
                    lstrMapChannelsString &= " -c:a pcm_s16le" & " -map " & """[" & lstrChannels(var) & "]""" & " " & """" & TEMPOutPutFile & """"

                Else
                    lstrMapChannelsString &= " -c:a pcm_s24le" & " -map " & """[" & lstrChannels(var) & "]""" & " " & """" & TEMPOutPutFile & """"
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetFFmpegSplitArguments: " & TEMPOutPutFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' An empty string tells RunFFmpegSplitToMonWavs to abort.
            Return ""
        End Try

        lstrFFmpegArguments &= lstrMapChannelsString


        Return lstrFFmpegArguments

    End Function
    ''' <summary>
    ''' Maps ffmpeg channel labels to the short names used in the split file names.
    ''' </summary>
    Public Function TranslateChannelNames(pInputChannelName As String) As String
        Dim lstrTranslatedName As String = ""
        Dim lstrInputChanel As String = pInputChannelName

        ' Any label starting with F just loses its F characters: "FL" gives "L" and "FC" gives
        ' "C".
        If lstrInputChanel.StartsWith("F") Then
            lstrTranslatedName = lstrInputChanel.Replace("F", "")
        Else
            If lstrInputChanel.StartsWith("S") Then
                ' S or B labels other than the listed pairs give an empty name.
                If lstrInputChanel = "SL" Then
                    lstrTranslatedName = "Ls"
                ElseIf lstrInputChanel = "SR" Then
                    lstrTranslatedName = "Rs"
                End If
            ElseIf lstrInputChanel.StartsWith("B") Then
                If lstrInputChanel = "BL" Then
                    lstrTranslatedName = "Lrs"
                ElseIf lstrInputChanel = "BR" Then
                    lstrTranslatedName = "Rrs"
                End If
            Else
                If lstrInputChanel = "LFE" Then
                    Return lstrInputChanel
                Else
                    ' Remaining labels keep the first letter and lower-case the rest: "TFL" gives
                    ' "Tfl" and "LW" gives "Lw".
                    lstrTranslatedName = lstrInputChanel.Substring(0, 1) & lstrInputChanel.Substring(1).ToLower
                End If
            End If
        End If
        Return lstrTranslatedName
    End Function
    ''' <summary>
    ''' Returns the final file name from CreateFinalWavFile, "Wav Conversion failed", or "Decode
    ''' Failed" if an exception occurred. When split output is requested, the mono files are
    ''' produced as a side effect.
    ''' </summary>
    Public Async Function CreateFinalOutputForDecodedWavs(pInputFile As String, pFinalOutputFolder As String, pCreateMCHInterleavedOutput As Boolean, pChannelLayout As String) As Task(Of String)

        Dim lInputFile As New FileInfo(pInputFile)
        Dim lNoExtFileName As String = ""
        Dim lstrExt As String

        lstrExt = lInputFile.Extension
        ' Removes every occurrence of the extension text, so "Movie.mkv" gives the base name
        ' "Movie".
        lNoExtFileName = lInputFile.Name.Replace(lstrExt, "")

        _DecodedOutputWavFileName = Path.Combine(_TempFolder, lNoExtFileName & ".wav")

        Dim lstrOutputFullFileName As String = ""
        lstrOutputFullFileName = Path.Combine(pFinalOutputFolder, lNoExtFileName & ".wav")

        Dim lstrOutputFullFileNameW64 As String = ""
        lstrOutputFullFileNameW64 = Path.Combine(pFinalOutputFolder, lNoExtFileName & ".w64")

        Try

            ' Stale outputs are deleted first, so an old file can't make CreateFinalWavFile's
            ' existence check succeed.
            If File.Exists(lstrOutputFullFileName) Then File.Delete(lstrOutputFullFileName)
            If File.Exists(lstrOutputFullFileNameW64) Then File.Delete(lstrOutputFullFileNameW64)

            If pCreateMCHInterleavedOutput Then
                ' For interleaved output the original input path is also passed on as the
                ' chapter-source argument.
                lstrOutputFullFileName = Await CreateFinalWavFile(_DecodedOutputWavFileName, lstrOutputFullFileName, pChannelLayout, pInputFile)
            Else
                lstrOutputFullFileName = Await CreateFinalWavFile(_DecodedOutputWavFileName, lstrOutputFullFileName, pChannelLayout, "")
            End If

            If pCreateMCHInterleavedOutput Then
                Return lstrOutputFullFileName
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in CreateFinalOutputForDecodedWavs: " & lstrOutputFullFileName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return "Decode Failed"
        End Try

        ' For split output, the value returned by CreateFinalWavFile is handed to the split step,
        ' and the result of that step is not checked.
        If pCreateMCHInterleavedOutput = False Then
            If Await RunFFmpegSplitToMonWavs(lstrOutputFullFileName, pFinalOutputFolder, pChannelLayout, 24) Then
            End If
            Await Task.Delay(50)
            Return lstrOutputFullFileName

        End If

    End Function

    ''' <summary>
    ''' Effective gain for the current conversion, recomputed at the start of each
    ''' CreateFinalWavFile call.
    ''' </summary>
    Private _ChannelGain As Decimal = 0
    Private _FixedChannelGain As Decimal = 0
    Private _ApplyAutoGain As Boolean = False
    Private _AutolGainTarget As Decimal = 0
    Private _FileMaxPeak As Decimal
    Private _SideChannelsBeforeRears As Boolean = False

    ''' <summary>
    ''' Re-encodes the decoded WAV to 24-bit PCM, optionally with a volume filter and a pan remap
    ''' for height layouts. On success it returns the input's file name rather than a full path.
    ''' </summary>
    Private Async Function CreateFinalWavFile(pInputFile As String, pOutputFileName As String, pChannelLayout As String, Optional pMKVFileNameForChapters As String = "") As Task(Of String)
        Dim lInputFileObject As New FileInfo(pInputFile)

        Dim lOutputFileName As String
        Dim lOutputFileNameMONO As String

        ' 1024 × 1024 × 1024 × 4 = 4,294,967,296 bytes (4 GiB). A RIFF WAV can't hold more, so
        ' inputs this large get a .w64 (Wave64) output, which ffmpeg selects from the extension.
        Dim FILESIZELIMIT As Long
        FILESIZELIMIT = 1024
        FILESIZELIMIT = FILESIZELIMIT * 1024 * 1024 * 4
        If lInputFileObject.Length < FILESIZELIMIT Then
            lOutputFileName = pOutputFileName
            lOutputFileNameMONO = lInputFileObject.Name
        Else
            lOutputFileName = pOutputFileName.Replace(".wav", ".w64")
            lOutputFileNameMONO = lInputFileObject.Name.Replace(".wav", ".w64")
        End If

        ' Example: with auto gain on and a target of -3.5, ffmpeg gets volume=-3.5dB.
        If _ApplyAutoGain Then
            _ChannelGain = _AutolGainTarget
        Else
            _ChannelGain = _FixedChannelGain
        End If

        Dim lchannelCount As Integer = 0

        Dim lMapChannels As String = ""

        Dim lPanArgument As String = ""

        Dim llayoutChannels As Integer = 0
        Select Case pChannelLayout
            ' These layouts need no pan mapping and return early after a straight 24-bit
            ' conversion. -ignore_length makes ffmpeg ignore the data length written in the WAV
            ' header.
            Case "Stereo", "5.1", "7.1"
                If _ChannelGain <> 0 Then
                    ' The decimal's text has commas replaced by dots, so locales that use a
                    ' decimal comma still produce a value ffmpeg can parse.
                    If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -af " & """" & "volume=" & _ChannelGain.ToString.Replace(",", ".") & "dB" & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then
                    End If
                Else
                    If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then
                    End If
                End If

                If File.Exists(lOutputFileName) Then
                    Return lOutputFileNameMONO
                Else
                    Return "Wav Conversion failed"
                End If

            ' For height layouts, llayoutChannels sets how many identity pan terms are appended
            ' below.
            Case "5.1.2"
                llayoutChannels = 8

                lPanArgument = "pan=5.1.2"

            Case "5.1.4"
                llayoutChannels = 10

                lPanArgument = "pan=5.1.4"

            Case "7.1.2"
                llayoutChannels = 10

                lPanArgument = "pan=7.1.2"



            Case "7.1.4"
                llayoutChannels = 12

                lPanArgument = "pan=7.1.4"

            Case "9.1.4"
                llayoutChannels = 14

                lPanArgument = "pan=9.1.4"


            Case "9.1.6"
                llayoutChannels = 16

                lPanArgument = "pan=16c"
        End Select

        ' Builds an identity mapping, e.g. "pan=5.1.2|c0=c0|c1=c1|…|c7=c7".
        For var As Integer = 0 To llayoutChannels - 1
            lPanArgument &= "|c" & var & "=c" & var

        Next


        'also swap side and rear channels if appropriate .. just patch quick
        If _SideChannelsBeforeRears Then
            ' Output channel 4 takes input 6, output 5 takes input 7, and the reverse, so the side
            ' and back pairs swap places. This only matches layouts with at least eight channels.
            lPanArgument = lPanArgument.Replace("c4=c4|c5=c5|c6=c6|c7=c7", "c4=c6|c5=c7|c6=c4|c7=c5")
        End If

        If _ChannelGain <> 0 Then
            ' For 9.1.6 the "pan=16c" string is built but never applied, so the side/back swap has
            ' no effect on that layout.
            If pChannelLayout = "9.1.6" Then
                'no pan involved
                If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -af " & """" & "volume=" & _ChannelGain.ToString.Replace(",", ".") & "dB" & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then
                End If

            Else

                ' The two quoted filters sit side by side on the command line and reach ffmpeg as
                ' one chain, "volume=…dB,pan=…".
                If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -af " & """" & "volume=" & _ChannelGain.ToString.Replace(",", ".") & "dB" & """" & "," & """" & lPanArgument & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then
                End If
            End If
        Else
            If pChannelLayout = "9.1.6" Then
                'no pan involved
                If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then

                End If
            Else

                If Await RunExeBGAndGetOutput("ffmpeg.exe", "-ignore_length true -i " & """" & pInputFile & """" & " -af " & """" & lPanArgument & """" & " -c:a pcm_s24le " & """" & lOutputFileName & """") Then

                End If
            End If
        End If

        If lchannelCount > 2 Then
            If File.Exists(lOutputFileName) Then
                Return lchannelCount & " x " & lOutputFileNameMONO
            Else
                Return "Wav Conversion failed"
            End If
        Else
            ' Success is decided only by whether the output file exists.
            If File.Exists(lOutputFileName) Then
                Return lOutputFileNameMONO
            Else
                Return "Wav Conversion failed"
            End If
        End If

    End Function
    ''' <summary>
    ''' Runs RunExe on its own task so the blocking wait happens off the calling thread. Awaiting it
    ''' lets the UI keep processing messages.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)

        Try

            ' LongRunning hints that the scheduler should give the blocking process wait a
            ' dedicated thread instead of a pool thread.
            Dim ljobTask As New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            ljobTask.Start()
            Await ljobTask
            ' Returns True whenever the task completes. RunExe catches its own errors, so False
            ' comes only from a faulted task.
            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    Private Async Function RunExeBGAndGetOutputFromFolder(pFileName As String, pArguments As String, pWorkingFolder As String) As Task(Of Boolean)

        Try

            Dim ljobTask As New Task(Sub() RunExeFromFolder(pFileName, pArguments, pWorkingFolder), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            ljobTask.Start()
            Await ljobTask
            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Splits a multichannel file into mono WAVs in the output folder. Returns False if the folder
    ''' can't be entered or the arguments can't be built.
    ''' </summary>
    Private Async Function RunFFmpegSplitToMonWavs(pFileName As String, pOutputFolder As String, pChannelLayout As String, pBits As Integer) As Task(Of Boolean)
        Dim lstrCurrentFolder As String
        ' The process-wide current directory is changed below, so it is saved here and restored on
        ' every return path.
        lstrCurrentFolder = Directory.GetCurrentDirectory()

        Dim lstrFileNameNoExtension As String
        Dim lInputFileObject As New FileInfo(pFileName)
        lstrFileNameNoExtension = lInputFileObject.Name.Replace(lInputFileObject.Extension, "")

        Try
            ' An empty output folder means the input file's own directory, and a missing folder is
            ' created.
            If pOutputFolder = "" Then
                Directory.SetCurrentDirectory(lInputFileObject.DirectoryName)
            Else
                If Directory.Exists(pOutputFolder) = False Then Directory.CreateDirectory(pOutputFolder)
                Directory.SetCurrentDirectory(pOutputFolder)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonWavs: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lstrCurrentFolder)
            Return False
        End Try

        ' The relative names and deletes inside this call depend on the current directory set
        ' above.
        Dim lstrArguments As String = GetFFmpegSplitArguments(pFileName, pOutputFolder, lstrFileNameNoExtension, pChannelLayout, pBits)

        ' Lets pending UI messages run before ffmpeg starts.
        Application.DoEvents()
        If lstrArguments = "" Then
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonoWavs: Could not get FileArguments for file split for: " & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lstrCurrentFolder)
            Return False
        End If

        If Await RunExeBGAndGetOutputFromFolder("ffmpeg.exe", lstrArguments, pOutputFolder) Then


        End If

        'Now copy the output files to the output folder ... 
        '       these end in .nn.nn.wav
        Dim ldirDecodeTemp As New DirectoryInfo(_TempFolder)
        Dim lFileObject As FileInfo = Nothing
        Dim larrFiles() As FileInfo

        ' Picks up any files in the temp folder named base.*.wav, which matches the split names
        ' such as Movie.01.L.wav.
        larrFiles = ldirDecodeTemp.GetFiles(lstrFileNameNoExtension & ".*.wav")
        For Each lFileObject In larrFiles
            ' Overwrites files of the same name already in the output folder.
            FileIO.FileSystem.MoveFile(lFileObject.FullName, Path.Combine(pOutputFolder, lFileObject.Name), True)

        Next

        Directory.SetCurrentDirectory(lstrCurrentFolder)
        Return True

    End Function

End Class
