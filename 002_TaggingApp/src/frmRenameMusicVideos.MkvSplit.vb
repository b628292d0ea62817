Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList.Nodes
Imports HqUtils
Imports VelsaVo
Imports TMDbLib.Objects.TvShows
Imports TaggingApp.frmRenameMusicVideos
Imports TaggingLibrary

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Import Files / Folders "

#Region " Import Files "

    Private Async Function ImportFolderFiles(ByVal pDirectory As DirectoryInfo) As Task(Of Integer)

        Dim mNewRows As New List(Of DataRow)
        Dim mGridView As DevExpress.XtraGrid.Views.Grid.GridView

        ' gridview
        GridView1.Columns("Original").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        ' Any context other than "Audio" uses the video file types.
        If _AudioOrVideoFileContext = "Audio" Then
            mSupportedFileMediaTypesForProcessing = mSupportedAudioFileTypesForProcessing
        Else
            mSupportedFileMediaTypesForProcessing = mSupportedVideoFileTypesForProcessing
        End If

        ' Reset before the loop so a previous import's value cannot suppress the numbering below.
        _ImportedFilesHaveTrackNumbers = False

        mGridView = GridView1

        GridView1.BeginUpdate()
        ' load each file into the grid
        For Each mFile As IO.FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
            Dim mRow As DataRow = LoadFileIntoGrid(mFile)
            If mRow IsNot Nothing Then
                mNewRows.Add(mRow)
            End If
        Next

        ' Auto-numbering runs only when no imported row set the track-number flag, so files that
        ' already carry track numbers keep them.
        If Not _ImportedFilesHaveTrackNumbers And mNewRows.Count > 0 Then
            ' the imported files are not standard "CD" Format with sequential Track Numbers so need to create sensible track numbers
            Dim mTrackNumber As Integer = 1 ' sequential

            ' Example: three rows get Track 1, 2 and 3, each with TrackCount 3, and their new
            ' names are rebuilt from those values.
            For Each mRow As DataRow In mNewRows
                mRow.Item("Track") = mTrackNumber
                mRow.Item("TrackCount") = mNewRows.Count
                UpdateTrackNewName(mRow, _UseArtistInFileName, "")
                mTrackNumber += 1
            Next
        End If

        mGridView.EndUpdate()

        mGridView.BestFitColumns()
        mGridView.ExpandAllGroups()

        mGridView.Invalidate()

        ' ensure at least one row in this group is selected 
        Try
            ' A group row selects its first child; a data row selects the first child of its
            ' parent group. Failures here are ignored so the import still completes.
            If GridView1.IsValidRowHandle(_LastRowHandleAdded) Then

                If mGridView.IsGroupRow(_LastRowHandleAdded) Then
                    mGridView.SelectRow(mGridView.GetChildRowHandle(_LastRowHandleAdded, 0))
                Else
                    Dim mGroupRow = GridView1.GetParentRowHandle(_LastRowHandleAdded)
                    mGridView.SelectRow(mGridView.GetChildRowHandle(mGroupRow, 0))
                End If
            End If
        Catch ex As Exception

        End Try

        mGridView = Nothing

        EnableDisableControls()

        Await Task.Delay(5)

        Return mNewRows.Count
    End Function

#End Region
#End Region

#Region " Menu Option - Split MKV File "
    Private Async Sub btnSplitMKVFile_Click(sender As Object, e As EventArgs) Handles btnSplitMKVFile.Click
        Dim mDialogue As DevExpress.XtraEditors.XtraOpenFileDialog
        Dim mFilename As String = ""

        Try

            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then XtraOpenMKVFile.InitialDirectory = _LastFolderSelected

            XtraOpenMKVFile.Multiselect = False
            XtraOpenMKVFile.Title = "Please Select your Matroska MKV To split into Chapter files"
            XtraOpenMKVFile.Filter = "Matroska Files (*.MKV)|*.mkv"

            If XtraOpenMKVFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                If XtraOpenMKVFile.FileName <> "" Then
                    mFilename = XtraOpenMKVFile.FileName
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Import Error. Opening file: " & ex.Message)
            Exit Sub
        End Try

        If mFilename = "" Then Exit Sub

        Await ProcessSplitMKV(mFilename)

    End Sub
    Private Async Function ProcessSplitMKV(ByVal pInputFile As String) As Task(Of Boolean)

        Dim mExt As String = ""
        Dim mNumberOfChapters As Integer = 0

        ' Set output mode - this can be changed at the form itself
        _OutputMode = cboOutputFormat.Text.Trim()

        _CancelProcessing = False

        Dim mImportFileInfo As New FileInfo(pInputFile)

        ' Returns before any setting is written or the grid is cleared.
        If CheckIsEnoughDriveSpace(mImportFileInfo.Length, mImportFileInfo.Directory.FullName, False) = False Then Return False

        Dim mOutputFolder As String = mImportFileInfo.Directory.FullName

        mExt = mImportFileInfo.Extension.ToLower

        mLastFolder = mOutputFolder
        ' The folder and output type are saved before the chapter and audio checks, so they are
        ' kept even if processing stops there.
        ConfigManager.Write("MVRenameListFolder", mOutputFolder)
        ConfigManager.Write("MVLastOutputType", _OutputMode)
        ConfigManager.Persist()

        ' The grid is cleared here, so any later early return leaves it empty.
        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()
        UcntrlTagEditor1.ClearData()

        ' and set artist/album based on the original directory holding this file (it may have been loaded before)
        Dim mLastYear As String = ""
        GetArtistTitleAndYearFromFileFolderName(mImportFileInfo.Directory.Name, mAlbumArtist, mAlbumName, mLastYear, "")

        _MusicBrainzRealeaseID = ""

        mNumberOfChapters = GetNumberOfChapters(pInputFile)

        ' MKV output needs chapters, so a file without them is rejected.
        If _OutputMode = "MKV" And mNumberOfChapters = 0 Then
            XtraMessageBox.Show("The selected input file does Not contain chapters so it cannot be split into chapter files" & vbCrLf & "The Launcher tool 'Edit Chapters' can add chapters to this file. Then split it into chapters", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If _OutputMode = "MP4" And mNumberOfChapters = 0 Then
            ' Both No and Cancel stop processing; only Yes continues to a whole-file conversion.
            If XtraMessageBox.Show("The selected input file does not contain chapters so it cannot be split into chapter files." & vbCrLf & vbCrLf & "Do you want to convert your file to a .MP4 (without splitting into Chapters)?", "Question", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return False
            End If

        End If

        ' See if we have multiple audio streams, if so, display them and ask the user. When done, it sets _SelectedAudioStream to the Audio Stream required
        DisplayAudioStreams(pInputFile)

        Application.DoEvents()
        ' -1 shows a message, while -2 returns without one.
        If _SelectedAudioStream = -1 Then
            XtraMessageBox.Show("You must select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf _SelectedAudioStream = -2 Then
            Return False
        End If

        ProgressBarControl1.Properties.Minimum = 0
        ProgressBarControl1.Properties.Maximum = 100
        ProgressBarControl1.Position = 0
        ProgressBarControl1.Visible = True
        btnCancelProcessing.Visible = True

        If _OutputMode = "MKV" Then

            ' full escaped name for the source file with extension needs to be passed to the function 
            ' can be a full filespec so use directory in these cases

            'go go split file into chapters (works only for MKV with MKV)
            If _SelectedAudioStreamType.ToUpper.Contains("FLAC") Then
                ' currently chapter extraction from MKV doesn't work for FLAC audio

            Else
                ' A FLAC stream skips the split but still falls through to load the output folder
                ' into the grid.
                Await oMatroskaHelper.RunMKVMergeSplitChaptersAsync(pInputFile, mOutputFolder, mExt)
            End If

        ElseIf _OutputMode = "MP4" Then
            '------------ one file to AAC audio in an MP4 container 
            If mNumberOfChapters > 0 Then
                ' go ahead & Use CMDMP4 to split te file into chapters using a set of chapter files
                Await LoadChaptersFromMP4andSplit(pInputFile, _SelectedAudioStream)
            Else
                Dim mDoDirectChaptersToPCM As Boolean = False
                ' A PCM stream sets this flag for the conversion call.
                If _SelectedAudioStreamType.ToUpper.Contains("PCM") Then mDoDirectChaptersToPCM = True
                ' No chapters, convert only to .MP4
                Dim mResult As Boolean = Await SplitMP4IntoChaptersAndConvertToAudioFileUsingStream(pInputFile, _SelectedAudioStream, Path.ChangeExtension(pInputFile, ".mp4"), 0, 0, mDoDirectChaptersToPCM)

                Dim mDuration As String
                Try
                    ' A failed conversion leaves no .mp4 or an empty one (ffmpeg's own errors still
                    ' return True); it is shown, no row is added and False is returned.
                    Dim mMp4File As New FileInfo(Path.ChangeExtension(pInputFile, ".mp4"))
                    If Not mResult OrElse Not mMp4File.Exists OrElse mMp4File.Length = 0 Then Throw New IOException("The file could not be converted to .mp4")
                    mDuration = GetMediaFileDurationInMMSS(Path.ChangeExtension(pInputFile, ".mp4"))
                    mdtFiles.Rows.Add(mImportFileInfo.Name, Nothing, ".mp4", mOutputFolder, "", "", "", "", "", "", "", mDuration)
                    GridControl1.DataSource = mdtFiles
                    GridView1.RefreshData()
                    chkJRiverXMLFiles.Visible = True
                Catch ex As Exception
                    mResult = False
                    XtraMessageBox.Show("Conversion error: " & ex.Message)
                End Try

                btnCancelProcessing.Visible = False
                ProgressBarControl1.Visible = False

                EnableDisableControls()

                ' Returns here so the single converted file is not followed by the chapter-folder
                ' scan below.
                Return mResult
            End If
        End If

        ProgressBarControl1.Visible = False
        btnCancelProcessing.Visible = False

        Application.DoEvents()
        ' Cancellation is checked only after the split has finished; a cancelled run does not
        ' reload the grid.
        If _CancelProcessing Then Return False

        Application.DoEvents()
        ' The grid is rebound before the output files are loaded and the chapter names applied.
        GridControl1.DataSource = mdtFiles
        Await GetOutputFilesAndLoadIntoGrid(mOutputFolder)

        UpdateChapterNamesFromOriginalMKV(pInputFile)

        GridView1.RefreshData()
        GridView1.BestFitColumns()
        chkJRiverXMLFiles.Visible = True
        ProgressBarControl1.Visible = False

        EnableDisableControls()

        Await Task.Delay(10)

        Return True

    End Function

#End Region


End Class
