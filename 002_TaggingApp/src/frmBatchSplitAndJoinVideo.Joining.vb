' Joins media files listed in the grid into one output file per group, and dispatches the Convert
' button to either splitting or joining. ProcessJoins walks the grid rows and collects each
' group's files as "path|chapters" strings, prefixed with "FLAC|" when the row's audio mentions
' FLAC. It then hands each list to JoinFilesContainingFLAC or JoinFiles, updating two progress
' bars and checking mStopProcessing and spare disc space between lists. JoinFiles chooses the
' output name and extension, runs mkvmerge or DoMergeMP4Files, and then passes the result to
' clsCUEfiles for chapter handling. objRunMKVMergeWithProgress and _CueProcessor are created in
' ProcessJoins before JoinFiles uses them.
Imports System.IO
Imports DevExpress.XtraEditors
Imports MMH.Shared

Partial Public Class frmBatchSplitAndJoinVideo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Needs exactly three colon-separated parts, for example "01:02:03" gives 3600000 + 120000 +
    ''' 3000 = 3723000. Any other part count falls through and returns the default 0. A non-numeric
    ''' part, or hours large enough to overflow the Integer multiplication, throws and returns -1.
    ''' </summary>
    Private Function GetMilliSecondsFromHHMMSSmsmFFmpeg(ByVal pTimeString As String) As Long

        Try
            Dim TempArr1() As String = pTimeString.Split(":")

            If UBound(TempArr1) = 2 Then
                Dim HH As String = TempArr1(0)
                Dim mm As String = TempArr1(1)
                Dim ss As String = TempArr1(2)
                Return (CInt(HH) * 3600000) + (CInt(mm) * 60000) + (CInt(ss) * 1000)
            End If

        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click

        ' Clears the flag so that a Stop pressed during an earlier run does not end this run at
        ' its first check.
        mStopProcessing = False

        Select Case _MODE
            Case "Split"
                If GridView1.DataRowCount = 0 Then
                    XtraMessageBox.Show("No files files added", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Await DoSplit()


            Case "Join"

                ' A join needs at least two data rows.
                If GridView1.DataRowCount < 2 Then
                    XtraMessageBox.Show("No folder/files added", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Await ProcessJoins()


        End Select
    End Sub

    Private Async Function ProcessJoins() As Task(Of Boolean)

        Try

            Dim folders As New List(Of List(Of String))

            btnStop.Enabled = True

            Try

                ' Starts at 0 so that the first data row's parent handle differs from it and opens
                ' the first list, because DevExpress gives group rows negative handles.
                Dim previousParentRowHandle = 0
                Dim subFolder As List(Of String) = Nothing
                Dim MediaPath As String

                ' Loops over visible row indexes and converts each one to a handle, so the files
                ' come out in the grid's sorted and grouped order.
                For SelectedRowHandle As Integer = 0 To GridView1.RowCount - 1

                    Dim rowHandle = GridView1.GetRowHandle(SelectedRowHandle)
                    If GridView1.IsGroupRow(rowHandle) Then Continue For

                    Dim parentRowHandle = GridView1.GetParentRowHandle(rowHandle)

                    ' A new parent group closes the previous list and starts a new one. Rows with
                    ' a Warning are left out, so a group whose rows all have warnings yields an
                    ' empty list.
                    If parentRowHandle <> previousParentRowHandle Then
                        previousParentRowHandle = parentRowHandle
                        If subFolder IsNot Nothing Then
                            folders.Add(subFolder)
                        End If

                        subFolder = New List(Of String)

                        If GridView1.GetRowCellValue(rowHandle, "Warning") = "" Then
                            MediaPath = GridView1.GetRowCellValue(rowHandle, "SourceFolder")
                            MediaPath = IO.Path.Combine(MediaPath, GridView1.GetRowCellValue(rowHandle, "MediaFileName"))

                            ' Each entry is "path|chapters", for example "C:\A\01.mkv|12", or
                            ' "FLAC|C:\A\01.flac|0" when the audio column contains FLAC.
                            If GridView1.GetRowCellValue(rowHandle, "Audio").contains("FLAC") Then
                                MediaPath = "FLAC|" & MediaPath & "|" & GridView1.GetRowCellValue(rowHandle, "NoOfChapters")
                            Else
                                MediaPath &= "|" & GridView1.GetRowCellValue(rowHandle, "NoOfChapters")
                            End If

                            subFolder.Add(MediaPath)
                        End If

                    Else

                        If GridView1.GetRowCellValue(rowHandle, "Warning") = "" Then
                            MediaPath = GridView1.GetRowCellValue(rowHandle, "SourceFolder")
                            MediaPath = IO.Path.Combine(MediaPath, GridView1.GetRowCellValue(rowHandle, "MediaFileName"))

                            If GridView1.GetRowCellValue(rowHandle, "Audio").contains("FLAC") Then
                                MediaPath = "FLAC|" & MediaPath & "|" & GridView1.GetRowCellValue(rowHandle, "NoOfChapters")
                            Else
                                MediaPath &= "|" & GridView1.GetRowCellValue(rowHandle, "NoOfChapters")
                            End If

                            subFolder.Add(MediaPath)

                        End If

                    End If
                Next

                ' Adds the last group, which no later parent change would close.
                If subFolder IsNot Nothing Then
                    folders.Add(subFolder)
                End If


            Catch ex As Exception
                btnStop.Enabled = False
                XtraMessageBox.Show($"Error reading files to join: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

            ' The outer bar counts whole groups, one step per finished join.
            If folders.Count > 0 Then
                objRunMKVMergeWithProgress = New RunMKVMergeWithProgress
                ProgressBarMKVMerge.Visible = True
                ProgressBarMKVMerge.EditValue = 0

                ProgressBar1.Visible = True
                ProgressBar1.EditValue = 0
                ProgressBar1.Properties.Minimum = 0
                ProgressBar1.Properties.Maximum = folders.Count

            End If


            Dim stopwatch As Stopwatch = New Stopwatch()
            Dim elapsedTime As String = ""
            stopwatch.Start()

            _CueProcessor = New clsCUEfiles

            Dim Stopped As Boolean = False
            ' Starts at 1, so the completion message subtracts 1. It counts every group that
            ' reaches the end of the loop, whatever JoinFiles returns.
            Dim FileCount As Integer = 1

            For Each FolderFilesToProcess In folders

                Application.DoEvents()
                If FolderFilesToProcess.Count = 0 Then Continue For

                ' Checked before each group, and a failure ends the whole run rather than skipping
                ' only that group.
                If Not CheckIfMergedMKVwillFitInSpareDiscSpace(FolderFilesToProcess) Then
                    XtraMessageBox.Show("Not Enough Spare Disc Space to continue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Stopped = True
                    Exit For
                End If


                If Me.mStopProcessing = True Then Exit For
                ProgressBarMKVMerge.EditValue = 0

                ' Only the first entry's prefix decides the route for the whole group.
                If FolderFilesToProcess(0).StartsWith("FLAC|") Then
                    Await JoinFilesContainingFLAC(FolderFilesToProcess)
                Else
                    MarqueeProgressBarControl1.Visible = True
                    Await JoinFiles(FolderFilesToProcess)
                    MarqueeProgressBarControl1.Visible = False

                End If

                ' Leaves the loop before PerformStep, so a stopped join does not advance the bar
                ' or the count.
                If Me.mStopProcessing = True Or Stopped Then Exit For

                ProgressBar1.PerformStep()
                FileCount = FileCount + 1

            Next

            stopwatch.Stop()
            Dim ts As TimeSpan = stopwatch.Elapsed
            ts = ts.Duration()
            ' The "mm" format shows only the minutes component, so a run of 1h05m displays as
            ' 05:xx.
            elapsedTime = ts.ToString("mm\:ss")
            btnStop.Enabled = False

            If Stopped Then
                XtraMessageBox.Show("Stopped by System: Not Enough Spare Disc Space to continue." & vbCrLf &
                "You should move files to make room for new Merged files being created")

            ElseIf Me.mStopProcessing Then
                XtraMessageBox.Show("Stopped by User")

            Else
                XtraMessageBox.Show("Completed merging and created: " & FileCount - 1 & " file(s) " & "(in " & elapsedTime & " min:sec)")

            End If

            ProgressBarMKVMerge.Visible = False

            ProgressBar1.Visible = False

            MarqueeProgressBarControl1.Visible = False

            Return True

        Catch ex As Exception

            btnStop.Enabled = False
            ProgressBarMKVMerge.Visible = False
            ProgressBar1.Visible = False
            MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show($"Error in ProcessJoins: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Merges one group's files into a single file named after the first file's folder and placed
    ''' inside it. It returns True only when that output exists and its chapter post-processing did
    ''' not throw. With an empty list, newFile stays Nothing, File.Exists returns False and the "not
    ''' joined" message is shown.
    ''' </summary>
    Private Async Function JoinFiles(ByVal pFolderFilesToProcess As List(Of String)) As Task(Of Boolean)

        Try

            Dim newFile As String
            Dim newFolder As String
            Dim strInputFiles As String = ""
            Dim ArgString As String

            If pFolderFilesToProcess.Count > 0 Then
                ' Get FirstFileIn the Folder 
                Dim strFirstFile As String = pFolderFilesToProcess(0)
                ' Strips the FLAC tag and the chapter suffix to get the bare path, for example
                ' "D:\M\Album\01.flac" gives the output "D:\M\Album\Album.mkv".
                If strFirstFile.Contains("FLAC|") Then
                    strFirstFile = strFirstFile.Replace("FLAC|", "")
                End If

                If strFirstFile.Contains("|") Then
                    strFirstFile = strFirstFile.Split("|")(0)
                End If

                Dim objMediaFile As New FileInfo(strFirstFile)
                newFolder = objMediaFile.Directory.Name
                newFile = IO.Path.Combine(objMediaFile.Directory.FullName, newFolder & ".mkv")

                Dim MaxNoOfChapters As Integer = 0
                ' Starts at 50 so that any real count lowers it; counts above 50 leave it at 50.
                Dim MinNoOfChapters As Integer = 50
                Dim ChapterCount As Integer = 0
                Dim subFilesToAdd As New List(Of String)

                Dim totalDuration As Long = 0

                ' Extract all file paths with chapter counts
                For Each FilePath In pFolderFilesToProcess

                    Dim FileString As String = FilePath

                    ' Check if the string contains '|'
                    If FileString.Contains("|") Then
                        ' Takes the last two parts, so both "path|12" and "FLAC|path|12" give the
                        ' path and 12.
                        Dim parts = FileString.Split("|"c)

                        ' Ensure there are at least two parts and the last contains a valid integer

                        If parts.Length >= 2 Then
                            FilePath = parts(parts.Length - 2)
                            ' Remove the last '|part' to isolate the actual file path
                            ChapterCount = modUtils.GetInt(parts(parts.Length - 1))
                            ' Convert the last part to an integer

                            MaxNoOfChapters = Math.Max(MaxNoOfChapters, ChapterCount)
                            MinNoOfChapters = Math.Min(MinNoOfChapters, ChapterCount)


                        End If
                    End If
                    subFilesToAdd.Add(FilePath)
                    ' The summed duration is only passed to DoMergeMP4Files.
                    totalDuration += modUtils.GetMediaFileDurationInMllliSeconds(FilePath)


                    If strInputFiles = "" Then
                        ' Wraps each path as "(" "path" ")" and links files with " + ", which
                        ' tells mkvmerge to append each file to the previous one.
                        strInputFiles = """("" """ & FilePath & """ "")"""
                    Else
                        strInputFiles = strInputFiles & " + ""("" """ & FilePath & """ "")"""
                    End If
                Next

                ' Any .mp4 or .m4a input makes the output .mp4, an .mkv input keeps .mkv, and
                ' anything else becomes .mka. The test is a substring search over the whole
                ' argument string.
                If strInputFiles.ToLower.Contains(".mp4") Then
                    newFile = newFile.Replace(".mkv", ".mp4")
                ElseIf strInputFiles.ToLower.Contains(".m4a") Then
                    newFile = newFile.Replace(".mkv", ".mp4")
                ElseIf strInputFiles.ToLower.Contains(".mkv") Then

                Else
                    newFile = newFile.Replace(".mkv", ".mka")
                End If

                ' Build ArgString based on ChapterCount consistency
                If MaxNoOfChapters > 2 And MinNoOfChapters > 0 Then

                    ArgString = $"-o ""{newFile}"" --append-mode {_MergeMode.ToLower()} {strInputFiles}"

                Else

                    ' When counts are small or some file has none, each appended file also gets
                    ' --no-chapters, so the only chapters are the ones generated per file at the
                    ' merge.
                    strInputFiles = ""

                    ' Ignore chapters since inconsistent or less than 2 chapters and add --no-chapters for all entries after first
                    For Each FilePath In pFolderFilesToProcess
                        Dim FileString As String = FilePath
                        ' Check if the string contains '|'
                        If FileString.Contains("|") Then
                            FilePath = FileString.Replace("FLAC|", "").Split("|")(0)
                        End If

                        If strInputFiles = "" Then
                            strInputFiles = """("" """ & FilePath & """ "")"""
                        Else
                            strInputFiles = strInputFiles & " --no-chapters + ""("" """ & FilePath & """ "")"""
                        End If
                    Next


                End If


                ' Deletes an earlier output, so the existence check below reflects this merge and
                ' not a leftover file.
                If File.Exists(newFile) Then
                    File.Delete(newFile)
                End If

                If newFile.EndsWith(".mp4") Or newFile.EndsWith(".m4a") Then

                    ' MP4 output goes through DoMergeMP4Files with the bare paths and the summed
                    ' duration, not through the mkvmerge argument string.
                    Await DoMergeMP4Files(newFile, subFilesToAdd, totalDuration)

                Else
                    ' The leading --no-chapters applies to the first input, and "when-appending"
                    ' adds one chapter per appended file, named after that file.
                    ArgString = $"--priority higher -o ""{newFile}"" --append-mode {_MergeMode.ToLower()} --no-chapters {strInputFiles} --generate-chapters-name-template ""<FILE_NAME>"" --generate-chapters when-appending  --clusters-in-meta-seek"
                    Await objRunMKVMergeWithProgress.RunExeBGAndGetOutputAsync(IO.Path.Combine(System.AppContext.BaseDirectory, "mkvmerge.exe"), ArgString)

                End If

                Application.DoEvents()

            End If

            ' Gives the merge tool a moment to release the output before it is checked.
            Await Task.Delay(100)

            Try

                ' The output's existence is the only success test. An MP4 with more than one
                ' chapter has its chapter titles checked, and every other output gets a CUE built
                ' from its chapters.
                If File.Exists(newFile) Then
                    Dim objMediaFile As New FileInfo(newFile)
                    If objMediaFile.Extension.ToLower = ".mp4" Or objMediaFile.Extension.ToLower = ".m4a" Then
                        Dim lstChaptersFromFile = New clsMP4ChapterProcessor().GetChapterListFromMP4File(objMediaFile.FullName)
                        Dim ChapterCount As Integer = lstChaptersFromFile.Count

                        If ChapterCount > 1 Then


                            ' Created here when JoinFiles runs without ProcessJoins having set it
                            ' first.
                            If _CueProcessor Is Nothing Then
                                _CueProcessor = New clsCUEfiles
                            End If

                            _CueProcessor.CheckIfMP4ChaptersHaveTitles(lstChaptersFromFile, objMediaFile)

                        End If

                    Else

                        If _CueProcessor Is Nothing Then
                            _CueProcessor = New clsCUEfiles
                        End If

                        _CueProcessor.CreateCUEfromChaptersInMediaFile(objMediaFile)

                    End If

                    Await Task.Delay(100)


                Else

                    XtraMessageBox.Show("Files were not joined", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                End If


            Catch ex As Exception

                ' Failures in chapter post-processing return False without a message.
                Return False

            End Try

            Return True

        Catch ex As Exception

            XtraMessageBox.Show($"Error in JoinFiles: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function

End Class
