Imports System.IO
Imports DevExpress.XtraEditors
Imports VelsaVo

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Function ProcessInputFile(ByVal pInputFile As String) As Task(Of Boolean)
        'Split MKV to audio files. Analyse and determine the chapters in the input file.
        'If the type of MKV file is not a Matroska chapter based format then 
        '   if the input is a FLAC file then we just copy it to the output folder
        '   for all other types, the entire file is converted to the target format.

        'Populate the frmFilesGrid with each of the created output files
        'We really should have a better type of file - one with file extension, chapter number,
        'chapter name, Position in MKV, Start and end times - so we can update strings in a class
        'FileInfo is too limited as per chapter title. We can create a new instance as required.

        Dim mStreamNo As Integer = 0 'This index is for the audio stream based on a zero start index
        Dim mSelectedAudioStream As clsAudioStream
        Dim mAudioType As String = ""

        Me._OutputMode = cboOutputFormat.Text.Trim

        Dim mOnlyOneAudioFile As Boolean = False 'Flag used when the Matroska file contains only one audio file.

        Me._ImportFile = pInputFile

        ' An empty path jumps to ExitFunction, so the function still returns True after
        ' re-enabling the controls.
        If pInputFile = "" Then
            GoTo ExitFunction
        End If

        Dim mSelectedMKV As New FileInfo(pInputFile)
        Me._InputFileExtension = mSelectedMKV.Extension
        Dim mWorkingFolder As String = mSelectedMKV.Directory.FullName

        mLastFolder = mWorkingFolder

        'INFO: Get the Number of CHAPTERS and exit Function if there is an error or if the output mode is mka, mkv or m4a
        mNoOfChaptersInMKV = GetNumberOfChapters(pInputFile)
        ' Any answer other than Yes, including Cancel, returns False before anything is processed.
        If Me.mNoOfChaptersInMKV = 0 And
           (Me._OutputMode <> "MKV" And
            Me._OutputMode <> "MKA") Then

            If XtraMessageBox.Show(
               $"The input file does not contain chapters so it cannot be split into chapter files{Environment.NewLine}" &
               $"Do you want to convert this file into a single {Me._OutputMode} file with no chapters?{Environment.NewLine}" &
               "(You can use the Launcher tool: 'Edit Chapters in MKV' to add chapters to this file, then split into chapters)",
               "Question",
               MessageBoxButtons.YesNoCancel,
               MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then
                Return False
            End If
        End If

        ' .m4a inputs are let through because the whole-file path below handles them.
        If mSelectedMKV.Extension.ToLower <> ".m4a" And Me.mNoOfChaptersInMKV = 0 And
           (Me._OutputMode = "MKV" Or Me._OutputMode = "MKA") Then
            XtraMessageBox.Show("The input file does not contain chapters it cannot be processed with this tool",
                                "Warning",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            Return False
        End If

        ' An .m4a input always goes through whole-file conversion, whatever its chapter count. A
        ' zero-chapter input goes the same way unless the mode is "MLP no split". This path
        ' returns True whatever the conversion result.
        If mSelectedMKV.Extension.ToLower = ".m4a" Or 'We can only output to MLP from .m4a files
            (Me.mNoOfChaptersInMKV = 0 And Me._OutputMode <> "MLP no split") Then 'one input, one output file
            Dim mFiles() As String = {pInputFile}
            If pInputFile <> "" Then
                Dim mSucces As Boolean = Await ProcessMultipleFileConversions(mFiles)
                EnableDisableControls()
                Return True
            End If
        End If

        'INFO: Select Audio Stream to use
        'Get the audio file types in the input file.
        'As MKV files can contain a video file and/or up to 63 audio streams
        'we have to find the audio stream we want to use. If we find more than one audio stream
        'we must ask the user which one to process or to ignore the file.

        Dim mAudioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(pInputFile)
        If mAudioStreams Is Nothing Then
            Return False
        End If

        If mAudioStreams.Count > 1 Then 'We need to ask the user to select which audio stream we wish to use.
            Dim mfrmSelectAudioStream = New frmSelectAudioStream("")
            mfrmSelectAudioStream.AudioStreams = mAudioStreams
            mfrmSelectAudioStream.OutputFormat = Me._OutputMode
            mfrmSelectAudioStream.NoOfChapters = mNoOfChaptersInMKV

            mfrmSelectAudioStream.ShowDialog(Me)
            mStreamNo = mfrmSelectAudioStream.SelectedStreamNo
            mAudioType = mfrmSelectAudioStream.SelectedStreamInfo
            mSelectedAudioStream = mfrmSelectAudioStream.SelectedStream
            mfrmSelectAudioStream.Dispose()
            ' A number of -1 or less means the dialog closed without a stream being chosen.
            If mStreamNo > -1 Then
                Me.lblAudioStream.Text = "Using: " & mAudioType.Trim
            Else
                XtraMessageBox.Show("You must select an Audio Stream",
                                    "Information",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                Return False
            End If
        ElseIf mAudioStreams.Count = 1 Then
            mOnlyOneAudioFile = True
            ' The stream's own StreamNo is used, not a fixed 0. mOnlyOneAudioFile is passed on to
            ' the merge-split step.
            mStreamNo = mAudioStreams(0).StreamNo
            mSelectedAudioStream = mAudioStreams(0)
            Me.lblAudioStream.Text = "Using: " & mAudioStreams(0).StreamInfo.Trim
            mAudioType = mAudioStreams(0).StreamInfo.Trim
        End If

        btnStop.Enabled = True

        'INFO: If the Matroska file contains chapters then self select the Artist and Artist Name.
        GetArtistAndAlbumNames(mSelectedMKV)
        If mCancelProcessing Then
            Return False
        End If

        ' Re-read from the combo and stored as the last output type for the next run.
        Me._OutputMode = cboOutputFormat.Text.Trim
        Me._LastOutputType = Me._OutputMode
        Dim mIsPCM As Boolean = False

        ' PCM is detected only from the stream description text. The flag changes how the chapter
        ' split decodes.
        If mAudioType.ToUpper.Contains("PCM") Then
            mIsPCM = True
        End If

        If mAudioType.ToUpper.Contains("FLAC") And
            (Me._OutputMode.ToLower = "mkv" Or
                Me._OutputMode.ToLower = "mka" Or
                Me._OutputMode.ToLower = "m4a") Then
            XtraMessageBox.Show("A FLAC stream cannot be split into Matroska files or .M4A file from a Matroska file. Split a FLAC stream to FLAC",
                                "Information",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Return False
        End If

        '***********************************************************************
        'WE ARE NOW PROCESSING THE STREAM

        CurrentConvertTime = New TimeSpan(0)
        LastConvertTime = New TimeSpan(0)
        Dim mStopWatch As Stopwatch = Stopwatch.StartNew()

        'INFO: SELECT FILE TYPE (MKV or M4A) AND CONVERSION OPTIONS
        'The MkvMergeSplit.Exe converter splits the metadata and DOES NOT DECODE the audio if the streams are not M4A.
        'So for all streams that are not M4A we can use Just MkvExtract where we extract the
        'audio streams then we can Demux the mlp or .mka and get the metadata.
        If Me.mNoOfChaptersInMKV = 0 Then 'Just get the audio streams and write them as MKA Files
            Select Case Me._OutputMode
                Case "MLP no split"
                    oMatroskaHelper.OutputMode = Me._OutputMode
                    oMatroskaHelper.UIDataTable = mdtFiles
                    Await oMatroskaHelper.RunMKVExtractToMLPAndWait(Me._ImportFile, mStreamNo + 1)
            End Select

            ' This goes to EndProcessing so the timing and the completion message still show.
            GoTo EndProcessing
        End If

        oMatroskaHelper.OutputMode = Me._OutputMode
        oMatroskaHelper.FLACCompressionLevel = Me._FLACCompressionLevel
        oMatroskaHelper.UIDataTable = mdtFiles

        'Select the extract process by output type and input audio format
        Select Case Me._OutputMode
            Case "MKV", "MKA", "M4A"
                Me.ProgressBar1.EditValue = 0
                Me.ProgressBar1.Properties.Minimum = 0
                Me.ProgressBar1.Properties.Maximum = 100
                Me.ProgressBar1.Visible = True
                ' Stream numbers here are zero-based and the helper is given one higher, so stream
                ' 0 is passed as 1.
                Await oMatroskaHelper.RunMKVMergeSplitAndWait(Me._ImportFile, mStreamNo + 1, mWorkingFolder, mOnlyOneAudioFile)
                ' On cancel this jumps to the label inside this Case. That skips the grid load,
                ' TrackCount and chapter-name update, but still hides the progress bar.
                If Me.mCancelProcessing Then GoTo Exit_Function

                Await Me.GetOutputMatroskaFilesAndLoadIntoGrid(mWorkingFolder, Me._ImportFile)

                ' Every row gets the total row count, so 12 chapters gives TrackCount 12 on each
                ' row.
                Dim mTrackCount As Integer = Me.GridView1.RowCount
                For row As Integer = 0 To mTrackCount - 1
                    Me.GridView1.SetRowCellValue(row, "TrackCount", mTrackCount)
                Next

                'As the table in the MKVToolNix output is blank except for the sort number
                'the chapter names get dropped into the nummbers. We need to fix that so
                'the chapter names are correctly mapped to the original mkv by title,
                'track no and start time. The MKVMerge splitter kills the metadata but it
                'is still present in the descriptor
Exit_Function:

                Me.ProgressBar1.Visible = False

                ' M4A output does not get chapter names copied back from the source file.
                If Not Me.mCancelProcessing And Not Me._OutputMode = "M4A" Then
                    oMatroskaHelper.UpdateChapterNamesFromOriginalMKV(Me._ImportFile, mdtFiles)
                End If

            Case "MLP no split"
                Await oMatroskaHelper.RunMKVExtractToMLPAndWait(Me._ImportFile, mStreamNo + 1)
                'Now we need to load the mPMLPFile into the grid
                Dim mDuration As String = GetMediaFileDurationInMMSS(Me._ImportFile)
                Dim mMlpFile As New FileInfo(Me._ImportFile)
                ' Values must follow the column order of mdtFiles, with the duration last. The row
                ' names the input file itself.
                mdtFiles.Rows.Add(mMlpFile.Name, mMlpFile.Name, mMlpFile.Extension, mWorkingFolder, GetString(mArtist), "", "", "", "", "", "", "", mDuration)

            Case Else
                ' Old rows are cleared so the chapter split fills an empty table.
                If mdtFiles.Rows.Count > 0 Then
                    mdtFiles.Rows.Clear()
                End If

                Dim mTrackCount As Integer

                Me.ProgressBar1.EditValue = 0
                Me.ProgressBar1.Properties.Minimum = 0
                Me.ProgressBar1.Visible = True
                ' The bar advances one step per chapter.
                Me.ProgressBar1.Properties.Maximum = Me.mNoOfChaptersInMKV

                Dim mMKVMeta As New MatroskaFile(mSelectedMKV)
                mMKVMeta.GetMetadata()

                ' This call takes the zero-based stream number, while the extract and merge calls
                ' take it plus one. The TrackCount written below comes from the grid's row count,
                ' not from this return value.
                mTrackCount = Await oMatroskaHelper.LoadChaptersFromMKVandSliptToAudio(Me._ImportFile, mStreamNo, mIsPCM)
                mTrackCount = Me.GridView1.RowCount
                ' Batching stops the grid repainting after each of the cell writes per row.
                GridView1.BeginUpdate()
                For row As Integer = 0 To mTrackCount - 1
                    GridView1.SetRowCellValue(row, "TrackCount", mTrackCount)
                    'Set the Artist and Album MUSICBRAINZ ID Tags
                    GridView1.SetRowCellValue(row, "MUSICBRAINZ_ArtistID", mMKVMeta.Tags("MUSICBRAINZ_ARTISTID"))
                    GridView1.SetRowCellValue(row, "MUSICBRAINZ_AlbumArtistID", mMKVMeta.Tags("MUSICBRAINZ_ALBUMARTISTID"))
                    GridView1.SetRowCellValue(row, "MUSICBRAINZ_AlbumID", mMKVMeta.Tags("MUSICBRAINZ_ALBUMID"))
                    GridView1.SetRowCellValue(row, "MUSICBRAINZ_ReleaseGroupID", mMKVMeta.Tags("MUSICBRAINZ_RELEASEGROUPID"))
                Next
                GridView1.EndUpdate()
        End Select

EndProcessing:
        mStopWatch.Stop()

        Me.lblStatus.Text = ""
        btnStop.Enabled = False
        ' Shown as whole minutes, seconds and zero-padded milliseconds. For example, 75.045 s
        ' shows as "1:   15.045".
        Dim mTotalTime As String = $"{CInt(Math.Floor(mStopWatch.Elapsed.TotalMinutes)).ToString}:   {mStopWatch.Elapsed.Seconds.ToString}.{mStopWatch.Elapsed.Milliseconds.ToString("D3")}"

        If mCancelProcessing Then
            ShowAutoCloseMessageBox($"Split And Conversion Cancelled by User after: {mTotalTime}", 5000)
        Else
            ShowAutoCloseMessageBox($"Split and Conversion Completed in: {mTotalTime}", 5000)
        End If

' Both the normal end and the empty-path exit finish here and return True.
ExitFunction:
        'INFO: Output file(s) extraction and processing completed. 

        EnableDisableControls()

        Me.ProgressBar1.Visible = False

        Return True
    End Function

End Class
