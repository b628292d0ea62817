' Handles files dropped onto the music-video grid and uses ffmpeg to produce new media files from
' them. A drop is handled in one of three ways: a single file goes to the split workflow, dropped
' .mkv files are re-muxed to MP4 when MP4 output is chosen, or otherwise the files are loaded as
' grid rows and given track numbers and new names. Each ffmpeg run is started by passing a built
' argument string to ExecuteFFMpegCommand on a long-running task and awaiting it. Shared form
' fields such as _OutputMode, _NoSpltMKVOption, _CancelProcessing and the last-folder settings
' connect these steps.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports VelsaVo
Imports System.IO

Partial Public Class frmRenameMusicVideos
    Inherits XtraForm

    ''' <summary>
    ''' Copies one section of the input, starting at pStartTime, with all video and one chosen audio
    ''' stream, into pOutputFileName. It returns True once the ffmpeg task finishes without
    ''' throwing. It returns False if the old output cannot be deleted, if building or running the
    ''' command throws, or if _OutputMode is neither "MP4" nor "MKV".
    ''' </summary>
    Private Async Function SplitMP4IntoChaptersAndConvertToAudioFileUsingStream(pInpuFilePath As String,
                                                                            pAudioStream As Integer,
                                                                            pOutputFileName As String,
                                                                            pStartTime As Single,
                                                                            pDuration As Single,
                                                                            pPCMTrack As Boolean) As Task(Of Boolean)
        Dim lFFMpegCommand As String
        ' The path is wrapped in quotes because the application folder may contain spaces, and the
        ' arguments are added after it.
        Dim lFFMpegLocation As String = """" & Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe") & """"
        Try
            ' A leftover output file is removed first, because ffmpeg run without -y stops to ask
            ' before it overwrites a file.
            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitMKVIntoChaptersAndConvertToAudioFileUsingStream: " & ex.Message)
            Return False
        End Try
        Select Case _OutputMode

            Case "MP4"
                Try
                    ' A duration of zero or less omits -t, so the copy runs from pStartTime to the
                    ' end of the input.
                    If pDuration > 0 Then
                        ' Placing -ss before -i makes ffmpeg seek in the input. The commas are
                        ' replaced because Single.ToString follows the current culture, so 12,5
                        ' becomes 12.5, which ffmpeg accepts. The value in 0:a:N counts audio
                        ' streams only, starting at 0. -map_chapters -1 drops the chapters, and
                        ' -strict -2 allows experimental codecs.
                        lFFMpegCommand = $"-ss {pStartTime.ToString.Replace(",", ".")} -i ""{pInpuFilePath}"" -map 0:v -map 0:a:{pAudioStream} -c:v copy -c:a copy -strict -2 -t {pDuration.ToString.Replace(",", ".")} -map_chapters -1 ""{pOutputFileName}"""
                    Else
                        lFFMpegCommand = $"-ss {pStartTime.ToString.Replace(",", ".")} -i ""{pInpuFilePath}"" -map 0:v -map 0:a:{pAudioStream} -c:v copy -c:a copy -strict -2 -map_chapters -1 ""{pOutputFileName}"""
                    End If
                    If pPCMTrack Then
                        ' This Replace only works while the command above contains the exact text
                        ' "-c:a copy".
                        lFFMpegCommand = lFFMpegCommand.Replace("-c:a copy", "-c:a flac")
                    End If

                    ' LongRunning gives ExecuteFFMpegCommand its own thread, and Await resumes on
                    ' the form's context afterwards. The lambda reads lFFMpegCommand only when the
                    ' task runs.
                    Dim splitTask = New Task(Sub() ExecuteFFMpegCommand(lFFMpegLocation & " " & lFFMpegCommand), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                    splitTask.Start()
                    Await splitTask
                    Return True

                Catch ex As Exception
                    XtraMessageBox.Show("Error in SplitMKVIntoChaptersAndConvertToAudioFileUsingStream: " & ex.Message)
                End Try


            ' The MKV case matches the MP4 case except that it has no -strict -2 and never
            ' converts PCM, so the audio is always stream-copied.
            Case "MKV"
                Try
                    If pDuration > 0 Then
                        lFFMpegCommand = $"-ss {pStartTime.ToString.Replace(",", ".")} -i ""{pInpuFilePath}"" -map 0:v -map 0:a:{pAudioStream} -c:v copy -c:a copy -t {pDuration.ToString.Replace(",", ".")} -map_chapters -1 ""{pOutputFileName}"""
                    Else
                        lFFMpegCommand = $"-ss {pStartTime.ToString.Replace(",", ".")} -i ""{pInpuFilePath}"" -map 0:v -map 0:a:{pAudioStream} -c:v copy -c:a copy -map_chapters -1 ""{pOutputFileName}"""
                    End If

                    Dim splitTask = New Task(Sub() ExecuteFFMpegCommand(lFFMpegLocation & " " & lFFMpegCommand), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                    splitTask.Start()
                    Await splitTask
                    Return True

                Catch ex As Exception
                    XtraMessageBox.Show("Error in SplitMKVIntoChaptersAndConvertToAudioFileUsingStream: " & ex.Message)
                End Try
        End Select
        ' This line is reached when _OutputMode matches neither case or when a Try block above
        ' caught an exception.
        Return False
    End Function

    Private Async Sub gridControl1_DragDrop(sender As Object, e As DragEventArgs) Handles GridControl1.DragDrop
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim lGridControl As GridControl = TryCast(sender, GridControl)

                Dim lView As GridView = TryCast(lGridControl.MainView, GridView)
                Dim lLocationInControl As Point = lGridControl.PointToClient(New Point(e.X, e.Y))
                Dim hi = lView.CalcHitInfo(lLocationInControl)
                Dim lFiles As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
                ' Folders in the drop are expanded into the supported media files they contain.
                If lFiles.Count > 0 Then
                    ' Each dropped folder that yields files is replaced by those files; other items are kept.
                    lFiles = Await GetFilesIfDraggedObjectsAreFoldersAsync(lFiles, mSupportedFileMediaTypesForProcessing)
                End If
                ' Exactly one file, with the split option enabled, goes to the split workflow. Any
                ' other drop is re-muxed or loaded into the grid.
                If lFiles.Count = 1 AndAlso _NoSpltMKVOption = False Then

                    Dim lFile As New FileInfo(lFiles(0))

                    Await ProcessSplitMKV(lFiles(0))
                Else
                    ' _OutputMode is refreshed from the combo box only on this path.
                    _OutputMode = Me.cboOutputFormat.Text.Trim
                    If _NoSpltMKVOption = False And _OutputMode = "MP4" Then
                        Dim lMKVFiles As New List(Of String)
                        Dim lFileCount As Integer = lFiles.Count - 1
                        For i = 0 To lFileCount
                            Dim lFileInfo As New FileInfo(lFiles(i))
                            ' Only .mkv files are collected here, so other dropped files are
                            ' ignored on this path.
                            If lFileInfo.Extension.ToLower = ".mkv" Then
                                lMKVFiles.Add(lFiles(i))
                                ' The folder is remembered only when the first file in the drop is
                                ' an MKV.
                                If i = 0 Then
                                    mLastFolder = lFileInfo.DirectoryName
                                    _LastFolderSelected = mLastFolder
                                    ConfigManager.Write("MVRenameListFolder", mLastFolder)
                                    ConfigManager.Persist()

                                End If
                            End If
                        Next
                        If lMKVFiles.Count > 0 Then
                            Await ProcessMultipleMKVConversions(lMKVFiles.ToArray)
                        End If
                    Else
                        ' The flag is cleared before loading. Nothing else in this method sets it
                        ' to True, so after the loop it reflects only the LoadFileIntoGrid calls
                        ' for this drop.
                        _ImportedFilesHaveTrackNumbers = False
                        'process Dropped File(s)
                        Dim lImportedFiles As New List(Of DataRow)
                        ' BeginUpdate stops the grid from repainting during the bulk load, and the
                        ' Finally block makes sure EndUpdate still runs if a load throws.
                        Me.GridView1.BeginUpdate()
                        Try
                            ' Files load in reverse drop order. For example, a drop of A, B, C
                            ' loads C, B, A, so C's folder is the one saved.
                            Dim lReverseList = lFiles.Reverse
                            For i = 0 To lFiles.Count() - 1
                                Dim file As New FileInfo(lReverseList(i))
                                If i = 0 Then
                                    mLastFolder = file.DirectoryName
                                    _LastFolderSelected = mLastFolder
                                    ConfigManager.Write("MVRenameListFolder", mLastFolder)
                                    ConfigManager.Persist()
                                End If
                                Dim lDataRow As DataRow = LoadFileIntoGrid(file)
                                ' A file that LoadFileIntoGrid does not load returns Nothing and
                                ' gets no track number.
                                If lDataRow IsNot Nothing Then
                                    lImportedFiles.Add(lDataRow)
                                End If
                                _MusicBrainzRealeaseID = ""
                            Next
                            ' Tracks are numbered 1 to n in load order. For example, with three
                            ' rows whose TrackCount is 0, the rows become 1/3, 2/3 and 3/3, while
                            ' a row that already has a non-zero TrackCount keeps it.
                            If Not _ImportedFilesHaveTrackNumbers And lImportedFiles.Count > 0 Then
                                Dim lTrackNo As Integer = 1
                                For Each lDataRow In lImportedFiles
                                    lDataRow.Item("Track") = lTrackNo
                                    If GetInt(lDataRow.Item("TrackCount")) = 0 Then
                                        lDataRow.Item("TrackCount") = lImportedFiles.Count
                                    End If
                                    ' The new file name is rebuilt so that it reflects the track
                                    ' number just assigned.
                                    UpdateTrackNewName(lDataRow, _UseArtistInFileName, "")
                                    lTrackNo += 1
                                Next
                            End If

                        Finally
                            Me.GridView1.EndUpdate()
                        End Try
                        With Me.GridView1
                            .BestFitColumns()
                            .ExpandAllGroups()
                            .Invalidate()
                            Try
                                ' The first child of the last added group is selected. If the
                                ' handle points to a data row, its parent group is used instead.
                                ' Any failure here is ignored.
                                If Me.GridView1.IsValidRowHandle(_LastRowHandleAdded) Then
                                    If .IsGroupRow(_LastRowHandleAdded) Then
                                        .SelectRow(.GetChildRowHandle(_LastRowHandleAdded, 0))
                                    Else
                                        Dim lParentRowHandle As Integer = Me.GridView1.GetParentRowHandle(_LastRowHandleAdded)
                                        .SelectRow(.GetChildRowHandle(lParentRowHandle, 0))
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        End With
                        EnableDisableControls()
                    End If
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes. The first pass picks an audio stream for each file, asking the user
    ''' when needed. The second pass re-muxes each chosen file to MP4 and adds a grid row for it.
    ''' The method returns False only when processing is cancelled during the first pass.
    ''' </summary>
    Private Async Function ProcessMultipleMKVConversions(pFiles As String()) As Task(Of Boolean)
        Dim lAudioStreamNo As Integer
        Dim lStreamBitDepth As String = ""
        Dim lStreamInfo As String = ""
        Dim lLastStreamInfo As String = ""
        ' This counter includes skipped files, so the dialog can show a position such as "3 Of
        ' 10".
        Dim pMKVFileCountDone As Integer = 1
        Dim lFilesToProcess As New List(Of FileToProcess)
        For Each file In pFiles
            If _CancelProcessing Then
                Return False
            End If
            Dim fiFileInfo As New FileInfo(file)
            Dim lInputFileName As String = fiFileInfo.FullName
            Dim lInputFileNameShort As String
            ' Long paths keep only their last 60 characters after "...". For example, a
            ' 75-character path shows "..." followed by its final 60 characters.
            If lInputFileName.Length > 60 Then
                lInputFileNameShort = "..." & lInputFileName.Substring(lInputFileName.Length - 60)
            Else
                lInputFileNameShort = lInputFileName
            End If
            Dim lAudioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(lInputFileName)
            ' A file with no audio streams matches neither branch and is not queued below.
            ' For the first file the number starts at 0.
            If lAudioStreams.Count = 1 Then
                lAudioStreamNo = lAudioStreams(0).StreamNo
                lStreamBitDepth = lAudioStreams(0).BitDepth
                lStreamInfo = lAudioStreams(0).StreamInfo
            End If
            If lAudioStreams.Count > 1 Then
                ' The layout key is built as "SC" plus the stream count, then "|" and each
                ' stream's info. The dialog appears only when this key differs from the previous
                ' multi-stream file's key. When it matches, the previous choice of stream number,
                ' info and bit depth is reused without asking.
                Dim lMediaStreamsInfo As String = "SC" & lAudioStreams.Count
                For Each lItem In lAudioStreams
                    lMediaStreamsInfo = lMediaStreamsInfo & "|" & lItem.StreamInfo
                Next
                If lMediaStreamsInfo <> lLastStreamInfo Then
                    lLastStreamInfo = lMediaStreamsInfo
                    Dim lFormSelectAudioStream As New frmSelectAudioStream("")
                    lFormSelectAudioStream.FileName = lInputFileNameShort & " (" & pMKVFileCountDone & " Of " & pFiles.Count() & ")"
                    lFormSelectAudioStream.AudioStreams = lAudioStreams
                    lFormSelectAudioStream.ShowDialog(Me)
                    lAudioStreamNo = lFormSelectAudioStream.SelectedStreamNo
                    lStreamInfo = lFormSelectAudioStream.SelectedStreamInfo
                    lFormSelectAudioStream.Dispose()
                    ' A negative number means no stream was chosen. lLastStreamInfo has already
                    ' been updated, so later files with the same layout reuse -1 and are skipped
                    ' without a prompt.
                    If lAudioStreamNo < 0 Then
                        XtraMessageBox.Show("You must Select an Audio Stream For MKVs With more than one audio stream." & vbNewLine &
                                            "File: " & lInputFileName & " will not be converted to " & _OutputMode, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        ' The chosen stream number is used directly as an index into
                        ' lAudioStreams.
                        lStreamBitDepth = lAudioStreams(lAudioStreamNo).BitDepth
                    End If
                Else
                    lAudioStreamNo = lAudioStreamNo
                End If
            End If
            ' Files with no audio streams, or with no chosen stream, are left out of the queue.
            If lAudioStreamNo < 0 OrElse lAudioStreams.Count = 0 Then
            Else
                Dim lFileToProcess As New FileToProcess
                lFileToProcess.FullFileName = lInputFileName
                lFileToProcess.SelectedStream = lAudioStreamNo
                lFileToProcess.BitDepth = lStreamBitDepth
                lFileToProcess.StreamType = lStreamInfo
                lFilesToProcess.Add(lFileToProcess)
            End If
            pMKVFileCountDone += 1
        Next
        ' End of processing.  Now for each item in lFilesToProcess, extract audio stream and re-mux.
        Dim lNewFileName As String = ""
        Dim lFFMpegLocation As String = """" & Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe") & """"
        Try
            ' The progress bar counts only queued files, not every dropped file.
            Me.ProgressBarControl2.Properties.Maximum = lFilesToProcess.Count
            Me.ProgressBarControl2.EditValue = 0
            Me.ProgressBarControl2.Visible = True
            Dim lMKVFileCountDone As Integer = 1
            For Each lFileToConvert In lFilesToProcess
                Dim lFFMpegCommand As String
                Dim lFullFileName As String = lFileToConvert.FullFileName
                Dim fiFileInfo As New FileInfo(lFullFileName)
                Dim lFileFolder = fiFileInfo.Directory.FullName

                If _CancelProcessing Then
                    Exit For
                End If
                ' DoEvents lets waiting UI messages run between files.
                Application.DoEvents()
                lFFMpegCommand = ""
                ' The output goes next to the source file, with the same base name and a .mp4
                ' extension.
                lNewFileName = Path.ChangeExtension(lFullFileName, ".mp4")
                Try
                    If File.Exists(lNewFileName) Then
                        File.Delete(lNewFileName)
                    End If
                Catch ex As Exception
                    ' A delete failure is only reported, and ffmpeg still runs for this file.
                    XtraMessageBox.Show("Error deleting existsing file: " & lNewFileName & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                lFFMpegCommand = $"-i ""{lFullFileName}"" -map 0:v -map 0:a:{lFileToConvert.SelectedStream}  -c:v copy -c:a copy -strict -2 -map_chapters -1 ""{lNewFileName}"""
                ' PCM audio is encoded to FLAC. Every other stream type is copied as it is.
                If lFileToConvert.StreamType.ToUpper.Contains("PCM") Then
                    lFFMpegCommand = lFFMpegCommand.Replace("-c:a copy", "-acodec flac")
                End If

                Dim splitTask = New Task(Sub() ExecuteFFMpegCommand(lFFMpegLocation & " " & lFFMpegCommand), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                splitTask.Start()
                Await splitTask
                ' The duration is read from the source MKV, but the row is added with a .mp4
                ' extension.
                Dim lDuration As String = GetMediaFileDurationInMMSS(fiFileInfo.FullName)
                Dim lAlbumTrackTags As New clsAlbumTrackTags
                AddRowToGrid(fiFileInfo.Name, fiFileInfo.Name, ".mp4", fiFileInfo.DirectoryName, lDuration, lAlbumTrackTags)
                Me.ProgressBarControl2.Increment(1)
                Application.DoEvents()
                lMKVFileCountDone += 1
            Next
            EnableDisableControls()
        Catch ex As Exception
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The bar is hidden whether the loop finished, was cancelled or threw an exception.
        Me.ProgressBarControl2.Visible = False
        Return True
    End Function

End Class
