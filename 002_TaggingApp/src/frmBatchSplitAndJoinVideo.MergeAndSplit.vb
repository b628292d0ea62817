' Merges and splits media files for the batch form by running command-line tools on background
' tasks and waiting for them. MP4 merging writes a concat list next to the output, runs the FFCmd
' tool through frmRunProcess, deletes the list, and saves chapters only when the output is larger
' than 100 bytes. FLAC joining builds an MKV named after the tracks' folder, writes an XML chapter
' file, applies it with mkvpropedit through RunMKVPropeditAndWait, and then builds a CUE file from
' the new file's chapters. DoSplit counts grid rows whose Warning cell is blank, then calls
' SplitMKVFile for each such row while advancing a progress bar and checking mStopProcessing.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports System.IO.Path
Imports VelsaVo
Imports System.Xml

Partial Public Class frmBatchSplitAndJoinVideo
    Inherits XtraForm

#Region "DoMergeMP4Files"

    ''' <summary>
    ''' The result is True whenever the method runs to its end; whether the merge produced a usable
    ''' file only decides if chapters are saved.
    ''' </summary>
    Private Async Function DoMergeMP4Files(pOutputFileName As String, pListOfFilesToMerge As List(Of String), pDuration As Long) As task(Of Boolean)
        Dim MergeListFile As String
        Dim OutputFolder As String

        'get the output folder
        Dim fi As New FileInfo(pOutputFileName)
        ' The temporary list file is written into the output file's own folder.
        OutputFolder = fi.Directory.FullName

        MergeListFile = Path.Combine(OutputFolder, "MergeList.txt") 'should delete this file after use

        WriteTracksToTxtFile(MergeListFile, pListOfFilesToMerge)

        'delete the output file (a new one will be created
        Try
            ' A failed delete is ignored and the merge still runs.
            If File.Exists(pOutputFileName) Then File.Delete(pOutputFileName)
        Catch ex As Exception

        End Try

        ' In ffmpeg terms, -f concat reads the list written above, -safe 0 allows absolute paths
        ' in it, -c copy copies streams without re-encoding, and -strict -2 permits experimental
        ' codecs.
        Dim Arguments As String = "-safe 0 -f concat -i """ & MergeListFile & """ -c copy -strict -2 """ & pOutputFileName & """"

        Dim AllDone As Boolean = False

        ' The dialog runs on a long-running task, so awaiting it leaves the UI thread free until
        ' the process dialog returns.
        Dim mergeTask = New Task(Sub() frmRunProcess.ShowDialogBox("merging video and audio tracks", frmMain.TheAppPaths.FFCmd, Arguments, pDuration, False, False, 0, 0, False), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        mergeTask.Start()

        Await mergeTask

        ' Don't release until processing has complteted
        ' it seems that longer files take longer to complete even after the dialog has stopped.
        If File.Exists(pOutputFileName) Then
            Dim fileInfo = New FileInfo(pOutputFileName)
            ' An output of 100 bytes or less is treated as a failed merge: a 0-byte or header-only
            ' file sets no AllDone, so no chapters are written.
            If fileInfo.Length > 100 Then
                AllDone = True
            End If
        End If

        ' The list file is removed whether or not the merge succeeded.
        If File.Exists(MergeListFile) Then File.Delete(MergeListFile)

        If AllDone Then
            Dim MP4ChapterProcessor As New clsMP4ChapterProcessor
            ' Chapters for the merged file are derived from the list of source files in merge
            ' order.
            Await MP4ChapterProcessor.SaveMP4ChaptersForMergedFileList(pListOfFilesToMerge, New System.IO.FileInfo(pOutputFileName))
        End If

        Await Task.Delay(10)

        Return True

    End Function

#End Region

#Region "JoinFilesContainingFLAC  MERGE"


    ''' <summary>
    ''' Entries may start with "FLAC|" and may carry extra "|"-separated fields after the path; only
    ''' the path is kept, e.g. "FLAC|C:\Vol1\01.flac|x" becomes "C:\Vol1\01.flac". Output goes to
    ''' the first entry's folder, named after it, so tracks in Vol1 produce Vol1.mkv there. An empty
    ''' list returns False at once.
    ''' </summary>
    Private Async Function JoinFilesContainingFLAC(pFolderFilesToProcess As List(Of String)) As Task(Of Boolean)

        Dim Volume As String
        Dim OutputFolder As String
        Dim OutputFile As String
        Dim ListOfTracksToMerge As List(Of String)

        If pFolderFilesToProcess.Count > 0 Then
            Dim fi As New FileInfo(pFolderFilesToProcess(0).Replace("FLAC|", ""))
            Volume = fi.Directory.Name
            OutputFolder = fi.Directory.FullName
        Else
            Return False
        End If

        OutputFile = Path.Combine(OutputFolder, Volume & ".mkv")

        ListOfTracksToMerge = New List(Of String)
        Dim SingleTrack As String
        Dim TotalDuration As Long = 0
        For Each track In pFolderFilesToProcess
            SingleTrack = track.Replace("FLAC|", "")
            If SingleTrack.Contains("|") Then SingleTrack = SingleTrack.Split("|")(0)
            ' Track durations are summed and passed to the process dialog along with the
            ' arguments.
            TotalDuration += GetMediaFileDurationInMllliSeconds(SingleTrack)
            ListOfTracksToMerge.Add(SingleTrack)
        Next

        'write the list of files to marge to a temporary file
        Dim MergeListFile As String = Path.Combine(OutputFolder, "MergeList.txt") 'should delete this file after use
        WriteTracksToTxtFile(MergeListFile, ListOfTracksToMerge)

        ' Unlike the MP4 merge, no -strict option is passed here.
        Dim Arguments As String = "-f concat -safe 0 -i """ & MergeListFile & """ -c copy """ & OutputFile & """"

        Try

            'delete the output file (a new one will be created
            If File.Exists(OutputFile) Then File.Delete(OutputFile)

            Application.DoEvents()

            Dim RunFFMpegTask = New Task(Sub() frmRunProcess.ShowDialogBox("Merging Tracks", frmMain.TheAppPaths.FFCmd, Arguments, TotalDuration, False, False, 0,
                                                                            3000, False), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            RunFFMpegTask.Start()

            Await RunFFMpegTask

            Application.DoEvents()

            ' The list file is deleted before chapter work starts, since only the merged MKV is
            ' needed from here on.
            If File.Exists(MergeListFile) Then File.Delete(MergeListFile)

            'save the chapters
            Dim ChapterFile = Path.Combine(OutputFolder, "Chapters.xml")  ' should delete this file after use
            ' Chapters are built from the same track list, in the order the tracks were
            ' concatenated.
            CreateTemporaryMKVChapterFile(ChapterFile, ListOfTracksToMerge)

            Application.DoEvents()

            Await RunMKVPropeditAndWait(OutputFile, ChapterFile)

            Application.DoEvents()

            If File.Exists(ChapterFile) Then File.Delete(ChapterFile)

        Catch ex As Exception
            ' Any exception from deletion, merging or chapter writing ends here with a message and
            ' False; a temporary file created before the failure is not removed.
            XtraMessageBox.Show("Error in JoinFiles:    " & ex.Message,
                                      "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Await Task.Delay(100)   ' Try to allow time for the MKV file to complete
        Application.DoEvents()

        Try
            If File.Exists(OutputFile) Then
                Dim NewFile As New FileInfo(OutputFile)

                ' The CUE processor is created once on first use and kept in the field for later
                ' calls.
                If Me._CueProcessor Is Nothing Then
                    Me._CueProcessor = New clsCUEfiles
                End If

                Me._CueProcessor.CreateCUEfromChaptersInMediaFile(NewFile)

            End If
        Catch exCue As Exception
            ' A CUE failure returns False without a message, even though the MKV was already
            ' produced.
            Return False
        End Try

        Return True

    End Function


#End Region

#Region "RunMKVPropeditAndWait"

    ''' <summary>
    ''' Works in two passes: existing chapters are cleared only if DoesMKVHaveChapters reports some,
    ''' then the chapter file is applied. An empty --chapters value tells mkvpropedit to remove
    ''' chapters.
    ''' </summary>
    Private Async Function RunMKVPropeditAndWait(pSelectedFile As String, pChapterFile As String) As Task(Of Boolean)

        Dim MKVPropeditApplication As String
        Dim MKVPropeditArguments As String

        MKVPropeditApplication = Path.Combine(AppContext.BaseDirectory, "mkvpropedit")
        MKVPropeditArguments = """" & pSelectedFile & """ --chapters """"" 'remove any existing chapters

        'Remove the current chapters
        If DoesMKVHaveChapters(pSelectedFile) Then
            Dim RunMKVToolNIXTask1 = New Task(Sub() RunProcessAndWait(MKVPropeditApplication, MKVPropeditArguments), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            RunMKVToolNIXTask1.Start()

            Await RunMKVToolNIXTask1
        End If

        Application.DoEvents()

        ' The variable is reassigned only after the first task has finished, because the lambda
        ' reads it when it runs, not when it is created.
        MKVPropeditArguments = """" & pSelectedFile & """ --chapters """ & pChapterFile & """" 'add new chapters

        Dim RunMKVToolNIXTask2 = New Task(Sub() RunProcessAndWait(MKVPropeditApplication, MKVPropeditArguments), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        RunMKVToolNIXTask2.Start()

        Await RunMKVToolNIXTask2

        Return True

    End Function

#End Region

#Region "RemoveExistingChaptersWait"

    ''' <summary>
    ''' Files ending in .m2ts or .mp4 (any case) are skipped with True; others have their chapters
    ''' cleared if present, and any exception yields False.
    ''' </summary>
    Private Async Function RemoveExistingChaptersWait(pSelectedFile As String) As Task(Of Boolean)

        Dim MKVPropeditApplication As String
        Dim MKVPropeditArguments As String

        MKVPropeditApplication = Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe")
        MKVPropeditArguments = """" & pSelectedFile & """ --chapters """""

        'remove any existing chapters
        If pSelectedFile.ToLower.EndsWith(".m2ts") Or pSelectedFile.ToLower.EndsWith(".mp4") Then     'no chapters
            Return True
        End If

        Try

            If DoesMKVHaveChapters(pSelectedFile) Then 'don't remove chapters if they do not exist -- will generate an error
                Dim RunMKVToolNIXTask = New Task(Sub() RunProcessAndWait(MKVPropeditApplication, MKVPropeditArguments), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
                RunMKVToolNIXTask.Start()

                Await RunMKVToolNIXTask
            End If

            Application.DoEvents()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region "DoSplit Async"

    Private Async Function DoSplit() As Task(Of Boolean)

        ' When a temporary folder is in use it must be set and must exist, otherwise nothing is
        ' split.
        If Me._UseTemporaryFolder Then
            If Me._TemporaryFolder.Trim = "" Then
                XtraMessageBox.Show("The Temporary Folder is not set. Please use 'Preferences' to set the folder", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                If Not Directory.Exists(Me._TemporaryFolder) Then
                    XtraMessageBox.Show("The Temporary Folder does not Exist. Please use 'Preferences' to set the folder", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
        End If

        Dim CountFiles As Integer = 0
        ' DataRowCount - 1 is the last row index, so the loop visits every data row.
        Dim RowCount As Integer = Me.GridView1.DataRowCount - 1
        Dim FileNameWithPath As String

        For RowIndex As Integer = 0 To RowCount
            ' A blank Warning cell marks a row as eligible; this first pass only counts them to
            ' size the progress bar.
            If Me.GridView1.GetRowCellValue(RowIndex, "Warning").ToString.Trim = "" Then 'must be has MKV or VOB files
                CountFiles += 1
            End If
        Next

        If CountFiles = 0 Then
            XtraMessageBox.Show("No MKV files suitable for Splitting into Chapters", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Me.ProgressBar1.Properties.Minimum = 0
        Me.ProgressBar1.Properties.Maximum = CountFiles
        Me.ProgressBar1.Properties.Step = 1
        Me.ProgressBar1.Visible = True

        Me.btnStop.Enabled = True

        Dim TheTimer As New Stopwatch
        Dim TimeUsed As String = ""
        TheTimer.Start()

        Dim LastRowIndex As Integer = Me.GridView1.DataRowCount - 1
        For RowIndex As Integer = 0 To LastRowIndex
            ' DoEvents lets a Stop click be handled between files; a split already running
            ' finishes before the flag is seen.
            Application.DoEvents()

            If Me.mStopProcessing Then Exit For

            If Me.GridView1.GetRowCellValue(RowIndex, "Warning").ToString.Trim = "" Then 'must be has MKV or VOB files
                FileNameWithPath = Path.Combine(Me.GridView1.GetRowCellValue(RowIndex, "Folder").ToString, Me.GridView1.GetRowCellValue(RowIndex, "MediaFileName").ToString)
                Await SplitMKVFile(FileNameWithPath)
            End If

            ' The bar advances for every row visited, eligible or not.
            Me.ProgressBar1.PerformStep()

        Next

        TheTimer.Stop()
        Dim ts As TimeSpan = TheTimer.Elapsed
        ' Duration keeps the span non-negative; the mm:ss format shows no hours, so 1 h 5 min 30 s
        ' prints as 05:30.
        ts = ts.Duration
        TimeUsed = ts.ToString("mm\:ss")

        If Me.mStopProcessing Then
            XtraMessageBox.Show("Stopped by User")
        Else
            ' CountFiles is the number of eligible rows counted before the loop, not a count of
            ' successful splits.
            XtraMessageBox.Show("Completed " & CountFiles & " source files (in " & TimeUsed & " min:sec)")
        End If

        Me.ProgressBar1.Visible = False

        Return True

    End Function

#End Region


End Class
