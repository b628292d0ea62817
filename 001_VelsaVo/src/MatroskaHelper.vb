' Drives external tools (mkvmerge, mkvextract, mkvpropedit and ffmpeg) to cut a Matroska file into
' one output per chapter, and describes each piece as a DataRow for the caller's grid. Callers
' first set OutputMode, UIDataTable, the separator and other options through write-only
' properties. On the per-chapter path, LoadChaptersFromMKVandSliptToAudio reads chapter times
' through MediaInfo and calls SplitMKVIntoChaptersAndConvertUsingStream once per chapter; that
' method builds and runs one ffmpeg command and raises AddNewRow. On the mkvmerge path, the file
' is split in one run and GetOutputFilesAndLoadIntoGrid lists the numbered pieces afterwards.
' Progress, rows and errors reach the caller only through events, and _CancelProcess is the shared
' flag that stops the chapter loop.
Imports System.ComponentModel
Imports System.IO

Public Class MatroskaHelper

    ''' <summary>
    ''' Failures are reported through this event rather than thrown. Some public methods, such as
    ''' RunExeAndWaitAsync, still return True after an error has been reported this way.
    ''' </summary>
    Public Event ErrorEvent(pErrorMsg As String)
    Public Event ProgressChanged(pProgress As Integer)
    Public Event IncrementProgress()
    ''' <summary>
    ''' Rows sent here are made with _UIDataTable.NewRow but are never added to the table in this
    ''' class, so the handler decides where they go.
    ''' </summary>
    Public Event AddNewRow(pRow As DataRow)
    ''' <summary>
    ''' objRunMKVMergeWithProgress runs the mkvmerge and mkvextract calls, and its percentage is
    ''' relayed as ProgressChanged. oRunExeWithTickerProgress runs the ffmpeg calls.
    ''' </summary>
    Private WithEvents objRunMKVMergeWithProgress As New RunMKVMergeWithProgress()
    Private WithEvents oRunExeWithTickerProgress As New RunExeWithTickerProgress()

    ''' <summary>
    ''' Sampling rate of the chosen audio stream. LoadChaptersFromMKVandSliptToAudio fills it and
    ''' the FLAC branch of the split reads it, so it stays 0 until a chapter load has begun.
    ''' </summary>
    Private _FLACSampleRate As Integer = 0
    Private _UIDataTable As DataTable = Nothing
    ''' <summary>
    ''' Shared stop flag. It is set from outside through CancelProcess, or internally when a Native
    ''' split meets an unsupported codec, and the chapter loop checks it before and after each
    ''' split.
    ''' </summary>
    Private _CancelProcess As Boolean = False
    Private _SplitMKAmode As Boolean = False
    Private _OutputMode As String = ""
    ''' <summary>
    ''' A value of 5 is treated as the default: at that value no -compression_level option is passed
    ''' to ffmpeg.
    ''' </summary>
    Private _FLACCompressionLevel As Integer = 5
    Private _AudioExtractionTypes As List(Of AudioExtractionType)

    Public WriteOnly Property UIDataTable() As DataTable
        Set(value As DataTable)
            _UIDataTable = value
        End Set
    End Property

    Public WriteOnly Property CancelProcess() As Boolean
        Set(value As Boolean)
            _CancelProcess = value
            ' Forwarded to the mkvmerge runner as well, so a running mkvmerge call sees the same
            ' request.
            objRunMKVMergeWithProgress.CancelProcess = value
        End Set
    End Property

    Public WriteOnly Property SplitMKAmode() As Boolean
        Set(value As Boolean)
            ' Choosing a mode starts a fresh job, so any earlier cancel request is cleared here
            ' and in the mkvmerge runner.
            _SplitMKAmode = value
            _CancelProcess = False
            objRunMKVMergeWithProgress.CancelProcess = False
        End Set
    End Property

    Public WriteOnly Property OutputMode() As String
        Set(value As String)
            ' The values compared below are MKV, MKA, M4A, MP4, FLAC, WAV, MLP and Native. Those
            ' comparisons are case-sensitive except in GetOutputFilesAndLoadIntoGrid, which
            ' upper-cases the mode first.
            _OutputMode = value
            _CancelProcess = False
            objRunMKVMergeWithProgress.CancelProcess = False
        End Set
    End Property
    Public WriteOnly Property FLACCompressionLevel() As Integer
        Set(value As Integer)
            _FLACCompressionLevel = value
        End Set
    End Property
    Public WriteOnly Property FileNameTrackSeparator() As String
        Set(value As String)
            ' Stored in the shared gFilenameTrackSeparator. Each use trims trailing spaces and
            ' appends exactly one, so " - " and " -" both give names like "01 - Intro".
            gFilenameTrackSeparator = value
        End Set
    End Property

    Public ReadOnly Property MatroskaAudioExtractionTypes() As List(Of AudioExtractionType)
        Get
            Return _AudioExtractionTypes
        End Get
    End Property

    Private Sub objRunMKVMergeWithProgress_ProgressChanged(pProgress As Integer) Handles objRunMKVMergeWithProgress.ProgressChanged
        RaiseEvent ProgressChanged(pProgress)
    End Sub


    ''' <summary>
    ''' Decides from MediaInfo's menu stream: Chapters_Pos_End minus Chapters_Pos_Begin must exceed
    ''' 1. For example, Begin 100 and End 105 gives True, while a difference of exactly 1 gives
    ''' False. An empty Begin, an unparsable value or any MediaInfo error also gives False.
    ''' </summary>
    Private Function DoesMKVHaveChapters(pFilePath As String) As Boolean
        Try
            Using oMI As New MediaInfo(pFilePath)
                If oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then
                    Return False
                Else
                    Dim intStartChapter As Integer = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                    Dim intEndChapter As Integer = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name))
                    Dim intNumChapters As Integer = intEndChapter - intStartChapter
                    If intNumChapters > 1 Then
                        Return True
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs a tool from the application folder, hidden and without a console, and blocks the
    ''' calling thread until it exits. The path is quoted so folders containing spaces still work.
    ''' Startup errors are raised as ErrorEvent and not rethrown, and the exit code is not
    ''' inspected.
    ''' </summary>
    Private Sub RunExeBG(pExeName As String, pCommandLineArgs As String)
        Dim strPath As String = Path.Combine(AppContext.BaseDirectory, pExeName)
        Dim strExe As String = """" & strPath & """"
        Try
            Dim processInfo As New ProcessStartInfo(strExe, pCommandLineArgs)
            processInfo.CreateNoWindow = True ' Prevent the console window from appearing
            processInfo.UseShellExecute = False ' Required for redirection
            processInfo.WindowStyle = ProcessWindowStyle.Hidden ' Hide the window
            ' Start the process
            Using oProcess As New Process()
                oProcess.StartInfo = processInfo.ForMono()
                oProcess.Start()
                oProcess.WaitForExit()
            End Using
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: " & pExeName & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes any previous output so ffmpeg does not meet an existing file. In M4A mode the .mp4
    ''' sibling is removed too, because that mode writes .mp4 first and renames it to .m4a
    ''' afterwards. False means a delete failed and ErrorEvent was raised.
    ''' </summary>
    Private Function CheckIfOutputFileExists(pOutputFileName As String) As Boolean
        Try
            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If
            If _OutputMode = "M4A" AndAlso File.Exists(pOutputFileName.Replace(".m4a", ".mp4")) Then
                File.Delete(pOutputFileName.Replace(".m4a", ".mp4"))
            End If
            Return True
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in DeleteOutputFileIfExists: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Normalises a MediaInfo chapter timestamp before TimeSpan.Parse. With three parts and hours
    ''' above 23, a leading "01:" is added: "25:03:10" becomes "01:01:03:10". Hours up to 23 are
    ''' only padded, so "5:03:10" becomes "05:03:10". With four parts, hours above 23 gain the
    ''' prefix and a dot before the last part, so "25:03:10:500" becomes "01:01:03:10.500". Any
    ''' other form, or a non-numeric hour, is returned unchanged.
    ''' </summary>
    Private Function ProcessTimeString(pTimeString As String) As String
        Try

            Dim arrTimeParts() As String = pTimeString.Split(":")
            If UBound(arrTimeParts) = 2 Then
                Dim strHH As String = arrTimeParts(0)
                Dim strMM As String = arrTimeParts(1)
                Dim strSS As String = arrTimeParts(2)
                If CInt(strHH) > 23 Then
                    pTimeString = "01:" & (CInt(strHH) - 24).ToString.PadLeft(2, "0"c) & ":" & strMM & ":" & strSS
                Else
                    pTimeString = strHH.PadLeft(2, "0"c) & ":" & strMM & ":" & strSS
                End If
            ElseIf UBound(arrTimeParts) = 3 Then
                Dim strHH As String = arrTimeParts(0)
                Dim strMM As String = arrTimeParts(1)
                Dim strSS As String = arrTimeParts(2)
                Dim strMS As String = arrTimeParts(3)
                If CInt(strHH) > 23 Then
                    pTimeString = "01:" & (CInt(strHH) - 24).ToString.PadLeft(2, "0"c) & ":" & strMM & ":" & strSS & "." & strMS
                End If

            End If
            Return pTimeString
        Catch ex As Exception
            Return pTimeString
        End Try
    End Function

    ''' <summary>
    ''' Renames rows of an existing table from the source file's chapter titles, in MKV or MKA mode
    ''' only. Row i takes the i-th chapter entry counted from Chapters_Pos_Begin. A blank title
    ''' leaves its row untouched but still advances the index, so rows and chapters stay paired.
    ''' With separator " - " and a first chapter titled Intro in MKV mode, row 0 gets NewName "01 -
    ''' Intro.mkv", Title "01 - Intro" and Track 1. Any error ends the update silently.
    ''' </summary>
    Public Sub UpdateChapterNamesFromOriginalMKV(pFilePath As String, ByRef pDataTable As DataTable)
        'extract from MKV
        Dim strExt As String
        Select Case _OutputMode
            Case "MKV"
                strExt = ".mkv"
            Case "MKA"
                strExt = ".mka"
            Case Else
                Return
        End Select

        Try
            'chapter update
            Using oMI As New MediaInfo(pFilePath)
                If oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then
                    Return
                End If
                'get chapter numbers
                Dim intStartChapter As Integer = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                Dim intEndChapter As Integer = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name))
                Dim strSeparator As String = gFilenameTrackSeparator.TrimEnd & " "

                'loop through chapters and get names and update file datatable
                Dim intIndex As Integer = 0
                ' Runs from Begin through End inclusive, and stops early once every row has been
                ' used.
                For I As Integer = intStartChapter To intEndChapter
                    Dim strChapterName As String = oMI.Get_(StreamKind.Menu, 0, I, InfoKind.Text).ToString()
                    If intIndex = pDataTable.Rows.Count Then Exit For
                    strChapterName = StripLanguagePrefix(strChapterName)
                    If strChapterName.Length > 0 Then
                        pDataTable.Rows(intIndex)("NewName") = (intIndex + 1).ToString.PadLeft(2, "0"c) & strSeparator & strChapterName & strExt
                        pDataTable.Rows(intIndex)("Title") = (intIndex + 1).ToString.PadLeft(2, "0"c) & strSeparator & strChapterName
                        pDataTable.Rows(intIndex)("Track") = (intIndex + 1)
                    End If
                    intIndex += 1
                Next
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits the whole file at every chapter in a single mkvmerge run. mkvmerge adds a running
    ''' number to each piece's name built from "Output", and the Output-* search in
    ''' GetOutputFilesAndLoadIntoGrid depends on that naming. In split-MKA mode, video is dropped
    ''' and track 1 is flagged as default.
    ''' </summary>
    Public Async Function RunMKVMergeSplitChaptersAsync(pSelectedFile As String, pOutputPath As String, pFileExt As String) As Task(Of Boolean)
        Dim strCommand As String
        If Not _SplitMKAmode Then
            'mkvmerge.exe -o output.ac3 --split chapters:all input.mkv --no-chapters
            strCommand = "-o """ & Path.Combine(pOutputPath, "Output" & pFileExt) & """ --split chapters:all """ & pSelectedFile & """ --no-chapters"
        Else
            strCommand = "-o """ & Path.Combine(pOutputPath, "Output" & pFileExt) & """ --split chapters:all --no-video --default-track 1:yes """ & pSelectedFile & """ --no-chapters"
        End If
        Try
            ' --priority highest is prepended here so that both command forms get it.
            Await objRunMKVMergeWithProgress.RunExeAndGetOutputAsync("mkvmerge.exe", "--priority highest " & strCommand)
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: MKVmerge " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Goes through the runner's mkvmerge entry point. When the file has more than one audio
    ''' stream, --audio-tracks keeps only pStream. MKA and M4A modes both produce Output.mka with
    ''' video dropped, and any other mode except MKV returns False without running anything.
    ''' </summary>
    Public Async Function RunMKVMergeSplitAndWait(pSelectedFile As String, pStream As Integer, pOutputPath As String, pOnlyOneAudioStreamInMKV As Boolean) As Task(Of Boolean)
        Dim strCommand As String

        If _OutputMode = "MKV" Then
            If pOnlyOneAudioStreamInMKV = True Then
                strCommand = "--output """ & Path.Combine(pOutputPath, "Output.mkv") & """ """ & pSelectedFile & """ --split chapters:all"
            Else
                strCommand = "--output """ & Path.Combine(pOutputPath, "Output.mkv") & """ --audio-tracks " & pStream & " """ & pSelectedFile & """ --split chapters:all"
            End If
        ElseIf _OutputMode = "MKA" Or _OutputMode = "M4A" Then
            If pOnlyOneAudioStreamInMKV = True Then
                strCommand = "--output """ & Path.Combine(pOutputPath, "Output.mka") & """  --no-video """ & pSelectedFile & """ --split chapters:all"
            Else
                strCommand = "--output """ & Path.Combine(pOutputPath, "Output.mka") & """ --audio-tracks " & pStream & " --no-video """ & pSelectedFile & """ --split chapters:all"
            End If
        Else
            Return False
        End If
        Try
            Await objRunMKVMergeWithProgress.RunRunMKVMergeAndGetOutputAsync(strCommand)
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: MKVmerge " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    Public Async Function RunMKVMergeWithProgress(pCommandLineArgs As String) As Task(Of Boolean)
        ' Runner errors are not caught here and pass to the caller; True is returned only once the
        ' awaited call completes.
        Await objRunMKVMergeWithProgress.RunMKVMergeAsync(pCommandLineArgs)
        Return True
    End Function
    Public Async Function RunExeAndWaitAsync(pExeName As String, pCommandLineArgs As String) As Task(Of Boolean)
        ' RunExeBG blocks until the tool exits, so it runs inside a LongRunning task that gets its
        ' own thread. The result is True even when RunExeBG reported an error through ErrorEvent.
        Dim tskRunExe As New Task(Sub() RunExeBG(pExeName, pCommandLineArgs), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        tskRunExe.Start()
        Await tskRunExe
        Return True
    End Function
    ''' <summary>
    ''' Extracts one track with mkvextract's tracks id:file syntax to a .truehd file beside the
    ''' source, then renames it to .mlp, overwriting any existing file. The old .truehd is deleted
    ''' first so the check after the run only sees output from this run. If no file appears, True is
    ''' still returned.
    ''' </summary>
    Public Async Function RunMKVExtractToMLPAndWait(pSelectedFile As String, pStream As Integer) As Task(Of Boolean)
        Dim InputFileInfo As New FileInfo(pSelectedFile)
        Dim strTrueHD As String = pSelectedFile.Replace(InputFileInfo.Extension, ".truehd")
        Dim strMLP As String = pSelectedFile.Replace(InputFileInfo.Extension, ".mlp")
        If File.Exists(strTrueHD) Then File.Delete(strTrueHD)
        Dim strCommand As String = """" & pSelectedFile & """ tracks """ & pStream & ":" & strTrueHD & """"
        Try
            Await objRunMKVMergeWithProgress.RunRunMKVExtractAndGetOutputAsync(strCommand)
            If File.Exists(strTrueHD) Then
                FileIO.FileSystem.MoveFile(strTrueHD, strMLP, True)
            End If
            Return True
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: mkvextract " & ex.Message)
        End Try
        Return False
    End Function
    Public Async Function RemoveExistingChaptersWait(pSelectedFile As String) As Task(Of Boolean)
        Try
            If DoesMKVHaveChapters(pSelectedFile) Then
                ' mkvpropedit with --chapters and an empty file name removes the chapters in
                ' place. Files that DoesMKVHaveChapters rejects are left alone.
                Dim tskRemoveChapters As New Task(Sub() RunExeBG("mkvpropedit.exe", """" & pSelectedFile & """ --chapters """""), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                tskRemoveChapters.Start()
                Await tskRemoveChapters
            End If
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Async Function RunExeWithTickerProgrssAsync(pExeName As String, pCommandLineArgs As String) As Task(Of Boolean)
        Await oRunExeWithTickerProgress.RunExeAsync(pExeName, pCommandLineArgs)
        Return True
    End Function
    Public Async Function RunMP4boxWithTickerProgrssAsync(pWorkingFolder As String, pCommandLineArgs As String) As Task(Of Boolean)
        Await oRunExeWithTickerProgress.RunMP4boxFolderAsync(pWorkingFolder, pCommandLineArgs)
        Return True
    End Function

    ''' <summary>
    ''' Per-chapter split path. Each chapter's start comes from the time name of its menu entry, and
    ''' its duration is the next entry's start minus its own. For example, starts of 00:03:00.000
    ''' and 00:07:30.500 give a start of 180 and a duration of 270.5 seconds. An empty next time
    ''' gives a duration of 0, which the split treats as running to the end of the input. The result
    ''' is 1 whether or not any chapter was split.
    ''' </summary>
    Public Async Function LoadChaptersFromMKVandSliptToAudio(pFilePath As String, pAudioStream As Integer, pPCMStream As Boolean) As Task(Of Integer)
        'get chapter splits and start times of chapters; split chapters using ffmpeg
        Dim intStartChapter As Integer
        Dim intEndChapter As Integer
        Dim strOutputCodec As String
        Dim strOutputPath As String

        Dim intChapterNum As Integer = 1

        Dim FileInfo As New FileInfo(pFilePath)
        strOutputPath = FileInfo.Directory.FullName
        ' Looked up once, because every chapter uses the same stream.
        strOutputCodec = GetMediaAudioCodec(pFilePath, pAudioStream, "")
        ' Cleared so a cancel left over from an earlier run does not stop this one at the first
        ' chapter.
        _CancelProcess = False
        Try
            Dim dblTotSecs As Double
            Using oMI As New MediaInfo(pFilePath)
                intStartChapter = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name))
                intEndChapter = CInt(oMI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name))
                ' Must be set before any split runs, because the FLAC branch reads it.
                _FLACSampleRate = GetInt(oMI.Get_(StreamKind.Audio, pAudioStream, "SamplingRate", InfoKind.Text, InfoKind.Name))
                Dim sngDuration As Single = 0
                ' Stops one entry short of Chapters_Pos_End so that j + 1 never goes past it.
                For j As Integer = intStartChapter To intEndChapter - 1
                    Dim strChapterName As String = oMI.Get_(StreamKind.Menu, 0, j, InfoKind.Text).ToString()
                    strChapterName = StripLanguagePrefix(strChapterName).Trim
                    ' An untitled chapter falls back to "Chapter" plus the running number, for
                    ' example Chapter3.
                    If strChapterName.Length = 0 Then
                        strChapterName = "Chapter" & intChapterNum.ToString
                    End If
                    ' Checked before the split and again after it, so a cancel set during a
                    ' chapter, including the Native branch's own, stops the loop before the next
                    ' chapter starts.
                    If _CancelProcess = True Then Exit For
                    Dim strStartMSec = oMI.Get_(StreamKind.Menu, 0, j, InfoKind.Name).ToString()
                    dblTotSecs = TimeSpan.Parse(ProcessTimeString(strStartMSec)).TotalSeconds
                    If j < intEndChapter Then
                        Dim strNextMSec As String = oMI.Get_(StreamKind.Menu, 0, j + 1, InfoKind.Name).ToString()
                        If strNextMSec = "" Then
                            sngDuration = 0
                        Else
                            sngDuration = TimeSpan.Parse(ProcessTimeString(strNextMSec)).TotalSeconds - dblTotSecs
                        End If
                        ' Start and duration are passed as text in the current culture; the split
                        ' turns a comma decimal separator into a dot for ffmpeg.
                        Await SplitMKVIntoChaptersAndConvertUsingStream(pFilePath, pAudioStream, strOutputCodec, strOutputPath, intChapterNum, dblTotSecs.ToString, sngDuration.ToString, pPCMStream, strChapterName)
                    End If

                    RaiseEvent IncrementProgress()
                    If _CancelProcess Then Exit For
                    intChapterNum += 1
                Next
            End Using
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in LoadChaptersFromMKVandSplitToAudio: " & ex.Message)
        End Try
        Return 1
    End Function

    ''' <summary>
    ''' Builds one ffmpeg command for a chapter. Each mode supplies the codec and output part,
    ''' except MP4, which runs its own full command with video copied and returns True before the
    ''' shared run, so it raises no row. The shared run seeks with -ss before -i, maps audio stream
    ''' pAudioStream, and adds -t only for a positive duration. Afterwards it applies renames, reads
    ''' the piece's duration and raises AddNewRow. False means the piece was skipped or its row
    ''' could not be built.
    ''' </summary>
    Private Async Function SplitMKVIntoChaptersAndConvertUsingStream(pInpuFilePath As String, pAudioStream As Integer, pCodec As String, pOutputPath As String _
                 , pChapterNo As Integer, pStartTime As String, pDuration As String, pPCMStream As Boolean, pChapterNamee As String) As Task(Of Boolean)
        Dim strCommand As String = ""
        Dim strOutputFile As String = ""
        Dim strOutputFileExt As String = ""
        Dim strArguments As String
        'get output file format
        Select Case _OutputMode
            Case "FLAC"
                strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.flac", pChapterNo.ToString.PadLeft(2, "0"c)))
                strOutputFileExt = ".flac"
                If CheckIfOutputFileExists(strOutputFile) = False Then
                    Return False
                End If
                ' asetrate is added only for .wav inputs above 48000 Hz; all other inputs get no
                ' filter.
                If _FLACSampleRate > 48000 And pInpuFilePath.ToLower.EndsWith(".wav") Then
                    If _FLACCompressionLevel = 5 Then
                        strCommand = " -acodec flac -af asetrate=" & _FLACSampleRate.ToString & " """ & strOutputFile & """"
                    Else
                        strCommand = " -acodec flac -compression_level " & _FLACCompressionLevel & " -af asetrate=" & _FLACSampleRate.ToString & " """ & strOutputFile & """"
                    End If
                Else
                    If _FLACCompressionLevel = 5 Then
                        strCommand = " -acodec flac """ & strOutputFile & """"
                    Else
                        strCommand = " -acodec flac -compression_level " & _FLACCompressionLevel & " """ & strOutputFile & """"
                    End If
                End If

            Case "M4A"
                strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.m4a", pChapterNo.ToString.PadLeft(2, "0"c)))
                strOutputFileExt = ".m4a"
                If CheckIfOutputFileExists(strOutputFile) = False Then
                    Return False
                End If
                ' Written as .mp4 and renamed to .m4a after the run. -map_chapters -1 keeps the
                ' source chapters out of the piece, and -strict -2 lets ffmpeg use experimental
                ' encoders.
                strCommand = " -c:a copy -strict -2 -map_chapters -1 """ & strOutputFile.Replace(".m4a", ".mp4") & """"
                ' For PCM sources, the copy option is swapped for FLAC encoding by a text replace.
                If pPCMStream Then
                    strCommand = strCommand.Replace("-c:a copy", "-c:a flac")
                End If
            Case "MP4"
                strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.mp4", pChapterNo.ToString.PadLeft(2, "0"c)))
                strOutputFileExt = ".mp4"
                If CheckIfOutputFileExists(strOutputFile) = False Then
                    Return False
                End If
                Try
                    ' A zero duration, which the loop gives when no next chapter time exists,
                    ' drops -t so the piece runs to the end of the input.
                    If CDbl(pDuration) > 0 Then
                        strArguments = "-ss " & pStartTime.ToString.Replace(",", ".") & " -i """ & pInpuFilePath & """ -map 0:v -map a:" & pAudioStream & " -c:v copy -c:a copy -strict -2 -t " & pDuration.ToString.Replace(",", ".") & " -map_chapters -1 """ & strOutputFile & """"
                        If pPCMStream Then
                            strArguments = strArguments.Replace("-c:a copy", "-c:a flac")
                        End If
                        Await oRunExeWithTickerProgress.RunExeAsync("ffmpeg.exe", strArguments)
                    Else
                        strArguments = "-ss " & pStartTime.ToString.Replace(",", ".") & " -i """ & pInpuFilePath & """ -map 0:v -map a:" & pAudioStream & " -c:v copy -c:a copy -strict -2 -map_chapters -1 """ & strOutputFile & """"
                        If pPCMStream Then
                            strArguments = strArguments.Replace("-c:a copy", "-c:a flac")
                        End If
                        Await oRunExeWithTickerProgress.RunExeAsync("ffmpeg.exe", strArguments)
                    End If
                Catch ex As Exception
                    RaiseEvent ErrorEvent("Error in SplitMKVIntoChaptersAndConvertUsingStream: " & ex.Message)
                End Try
                Return True
            Case "WAV"
                strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.wav", pChapterNo.ToString.PadLeft(2, "0"c)))
                strOutputFileExt = ".wav"
                If CheckIfOutputFileExists(strOutputFile) = False Then
                    Return False
                End If
                Dim strAudioBitDepth As String = ""
                Try
                    ' Reads the bit depth with pAudioStream - 1, one less than the index used for
                    ' mapping. Any failure leaves the text empty.
                    strAudioBitDepth = GetMediaAudioBitDepthOfStream(pInpuFilePath, pAudioStream - 1)
                Catch ex As Exception

                End Try
                ' Only an exact "16" leaves the codec to ffmpeg's default for .wav. Anything else,
                ' including an unknown depth, is written as 24-bit little-endian PCM.
                If strAudioBitDepth = "16" Then
                    strCommand = "  """ & strOutputFile & """"
                Else
                    strCommand = " -acodec pcm_s24le """ & strOutputFile & """"
                End If

            Case "MLP"
                strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.mlp", pChapterNo.ToString.PadLeft(2, "0"c)))
                strOutputFileExt = ".mlp"
                If CheckIfOutputFileExists(strOutputFile) = False Then
                    Return False
                End If
                Dim strAudioCodec As String = ""
                GetMediaAudioCodec(pInpuFilePath, pAudioStream, strAudioCodec)
                ' strAudioCodec is compared after the call. Only A_TRUEHD is stream-copied; other
                ' codecs are encoded to whatever ffmpeg picks for the .mlp extension.
                If strAudioCodec = "A_TRUEHD" Then
                    strCommand = " -c:a copy -strict -2 """ & strOutputFile & """"
                Else
                    strCommand = " """ & strOutputFile & """"
                End If

            ' Keeps the original codec and picks the extension from the codec ID. Old files are
            ' deleted directly here, so a failed delete falls into this branch's catch.
            Case "Native"
                Dim strAudioCodec As String = ""
                GetMediaAudioCodec(pInpuFilePath, pAudioStream, strAudioCodec)
                Try
                    Select Case strAudioCodec
                        Case "A_TRUEHD"
                            ' TrueHD is written as .thd first and renamed to .truehd after the
                            ' run.
                            strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.thd", pChapterNo.ToString.PadLeft(2, "0"c)))
                            If File.Exists(strOutputFile) Then File.Delete(strOutputFile)
                            strOutputFileExt = ".thd"
                            strCommand = " -c:a copy -strict -2 """ & strOutputFile & """"
                            'FFMpeg cannot extract to dts-hd only dts no point
                        Case "A_DTS"
                            strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.dts", pChapterNo.ToString.PadLeft(2, "0"c)))
                            If File.Exists(strOutputFile) Then File.Delete(strOutputFile)
                            strOutputFileExt = ".dts"
                            strCommand = " -c:a copy """ & strOutputFile & """"
                        Case "ec-3"
                            strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.eac3", pChapterNo.ToString.PadLeft(2, "0"c)))
                            If File.Exists(strOutputFile) Then File.Delete(strOutputFile)
                            strOutputFileExt = ".eac3"
                            strCommand = " -c:a copy """ & strOutputFile & """"
                        Case "A_AC3"
                            strOutputFile = Path.Combine(pOutputPath, String.Format("Output-{0}.ac3", pChapterNo.ToString.PadLeft(2, "0"c)))
                            If File.Exists(strOutputFile) Then File.Delete(strOutputFile)
                            strOutputFileExt = ".ac3"
                            strCommand = " -c:a copy """ & strOutputFile & """"
                        Case Else
                            RaiseEvent ErrorEvent("Error in SplitMKVIntoChaptersAndConvertUsingStream: unsupported audio codec for native output: " & strAudioCodec)
                            ' Every chapter has the same stream, so the split stops after one report.
                            _CancelProcess = True
                            Return False
                    End Select
                Catch ex As Exception
                    RaiseEvent ErrorEvent("Error in SplitMKVIntoChaptersAndConvertUsingStream: " & ex.Message)
                    Return False
                End Try
        End Select

        Try
            ' A positive duration adds -t; zero lets ffmpeg read to the end of the input.
            If GetSingle(pDuration) > 0 Then
                strArguments = "-ss " & pStartTime.Replace(",", ".") & " -i """ & pInpuFilePath & """ -map a:" & pAudioStream & " -t " & pDuration.Replace(",", ".") & strCommand
                Await oRunExeWithTickerProgress.RunExeAsync("ffmpeg.exe", strArguments)
            Else
                strArguments = "-ss " & pStartTime.Replace(",", ".") & " -i """ & pInpuFilePath & """ -map a:" & pAudioStream & strCommand
                Await oRunExeWithTickerProgress.RunExeAsync("ffmpeg.exe", strArguments)
            End If
            Await Task.Delay(10)
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in SplitMKVIntoChaptersAndConvertUsingStream: " & ex.Message)
        End Try

        Try
            ' Renames run even if ffmpeg failed above; each one acts only when its expected file
            ' exists.
            If _OutputMode = "M4A" AndAlso File.Exists(strOutputFile.Replace(".m4a", ".mp4")) Then
                File.Move(strOutputFile.Replace(".m4a", ".mp4"), strOutputFile)
            End If
            If _OutputMode = "Native" And strOutputFileExt = ".thd" Then
                ' Any older .truehd is removed first, because File.Move does not overwrite.
                ' strOutputFile then follows the rename, so the duration and the row refer to the
                ' final name.
                If File.Exists(strOutputFile.Replace(".thd", ".truehd")) Then File.Delete(strOutputFile.Replace(".thd", ".truehd"))
                If File.Exists(strOutputFile) Then File.Move(strOutputFile, strOutputFile.Replace(".thd", ".truehd"))
                strOutputFile = strOutputFile.Replace(".thd", ".truehd")
            End If
            Dim strSplitChapterTime As String = GetMediaFileDurationInMMSS(strOutputFile)
            Dim FileInfo As New FileInfo(strOutputFile)
            Dim strSeparator As String = gFilenameTrackSeparator.TrimEnd & " "

            ' Requires UIDataTable to be set and to have the columns Original, NewName, Type,
            ' Folder, Title, Duration and Track. If the table or a column is missing, the catch
            ' returns False with no event. For example, chapter 3 titled Intro in FLAC mode with
            ' separator " - " gives Original Output-03.flac and NewName "03 - Intro.flac".
            Dim dtUI As DataRow = _UIDataTable.NewRow
            dtUI("Original") = FileInfo.Name
            dtUI("NewName") = pChapterNo.ToString.PadLeft(2, "0"c) & strSeparator & pChapterNamee & FileInfo.Extension
            dtUI("Type") = FileInfo.Extension
            dtUI("Folder") = pOutputPath
            dtUI("Title") = pChapterNamee
            dtUI("Duration") = strSplitChapterTime
            dtUI("Track") = pChapterNo
            RaiseEvent AddNewRow(dtUI)

        Catch ex As Exception
            Return False
        End Try

        Await Task.Delay(20)
        Return True
    End Function

    ''' <summary>
    ''' Used after the one-run mkvmerge split. It clears the table, then lists the Output-* pieces
    ''' with the mode's extension in name order, so numbering follows split order. Each piece gets a
    ''' row titled with its file name without the extension, and then has its chapters stripped in
    ''' place. Only MKV and MKA modes are handled. The first row that fails stops the listing with
    ''' False.
    ''' </summary>
    Public Async Function GetOutputFilesAndLoadIntoGrid(pOutputPath As String) As Task(Of Boolean)
        If _UIDataTable.Rows.Count > 0 Then _UIDataTable.Rows.Clear()
        Dim strExt As String
        Select Case _OutputMode.ToUpper
            Case "MKV"
                strExt = ".mkv"
            Case "MKA"
                strExt = ".mka"
            Case Else
                Return False
        End Select

        Dim DirInfo As New DirectoryInfo(pOutputPath)
        Dim strSeparator As String = gFilenameTrackSeparator.TrimEnd & " "
        Dim intIndex As Integer = 1
        For Each File As FileInfo In DirInfo.GetFiles("Output-*" & strExt).OrderBy(Function(x) x.Name)
            Dim strTitle As String = System.IO.Path.GetFileNameWithoutExtension(File.Name)
            Dim strDuration As String = GetMediaFileDurationInMMSS(File.FullName)
            Try

                Dim dtUI As DataRow = _UIDataTable.NewRow
                dtUI("Original") = File.Name
                dtUI("NewName") = intIndex.ToString.PadLeft(2, "0"c) & strSeparator & strTitle & File.Extension
                dtUI("Type") = File.Extension
                dtUI("Folder") = pOutputPath
                dtUI("Title") = strTitle
                dtUI("Duration") = strDuration
                dtUI("Track") = intIndex
                RaiseEvent AddNewRow(dtUI)

            Catch ex As Exception
                RaiseEvent ErrorEvent("Error adding row to grid for: " & File.Name & vbNewLine & ex.Message)
                Return False
            End Try
            ' Awaited for each piece in turn, so mkvpropedit finishes on one file before the next
            ' file is listed.
            Await RemoveExistingChaptersWait(File.FullName)
            intIndex += 1
        Next
        Await Task.Delay(10)
        Return True
    End Function

End Class
