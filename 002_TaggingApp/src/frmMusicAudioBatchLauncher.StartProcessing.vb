Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns

Partial Public Class frmMusicAudioBatchLauncher
    Private Async Sub btnStartProcessing_Click(sender As Object, e As EventArgs) Handles btnStartProcessing.Click

        ' Check that a source folder has been specified and that it exists
        If Me.tbSource.Text.Trim = "" Then
            XtraMessageBox.Show("You must set a Source Directory", "Error")
            Exit Sub
        End If
        If Not Directory.Exists(Me.tbSource.Text.Trim) Then
            XtraMessageBox.Show("The Source Folder does not exists", "Error")
            Exit Sub
        End If

        Me.mNoOfFoldersProcessed = 0
        If Me.rbtnAnalyzeReplyGain.Checked Then
            ' EXECUTE  the Analyze Reply Gain Command
            Me._LastAudioBatchCommandUsed = "1"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()

            If Not Directory.Exists(Me.tbSource.Text.Trim) Then
                XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Check for expected executable
            Dim bs1770gainPath As String = Path.Combine(AppContext.BaseDirectory, "bs1770gain.exe")
            If Not File.Exists(bs1770gainPath) Then
                XtraMessageBox.Show("Replay Gain module not found ", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' At least one of the two ReplayGain options is needed, otherwise the run would have
            ' nothing to do.
            If Not Me.chkGetExistingReplayGain.Checked And Not Me.chkAnalyzeReplayGain.Checked Then
                XtraMessageBox.Show("You must check at one (or both) ReplayGain options:" & vbCrLf & "to 'Get Existing ReplayGain' or 'Analyze ReplayGain'", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Me.SetColumnHeadersForReplayGain()


            ' The flag is cleared before the cancel button is enabled. Only a cancel during this
            ' run can set it, and it is read afterwards to choose the closing message.
            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)

            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            ' The label shows while counting. Only the silent channel mode changes it before
            ' processing starts.
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder heirachy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            ' The count must finish before the Maximum is set, or the bar would be sized to zero.
            Await Me.CountNumberOfFoldersToProcessAsync(di)


            Me.ProgressBarControl1.Position = 0
            Me.ProgressBarControl1.Properties.Maximum = Me.mNoOfFoldersToProcess
            ' Reset after counting so the processing pass starts from zero.
            Me.mNoOfFoldersProcessed = 0


            ' Call the Recursive Process Directory Tree sub routine
            Await Me.ProcessReplyGainDirectoryTree(di, False)
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Finished Processing", "Info")
            End If

        ElseIf Me.rbtnAnalyzeAlbumArt.Checked Then
            ' EXECUTE  the Analyze Album  command
            Me._LastAudioBatchCommandUsed = "2"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()

            ' Column 2 of mdtSources is shared between modes and relabelled for each one. DR mode
            ' relabels column 1 instead.
            With Me.GridView1.Columns(Me.mdtSources.Columns(2).ColumnName)
                .Caption = "Cover Art"
                ' Width follows the text scale. For example, a factor of 1.5 gives 90 x 1.5 = 135.
                .Width = CInt(90 * Me.TextScaleFactor)
                .Visible = True
            End With
            Me.SetColunHeadersForCoverARt()

            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)

            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder heirachy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            ' The list is replaced on each run so entries from an earlier run are not kept. The
            ' processing call below takes no folder argument, so this list is what the progress
            ' maximum is set from.
            Me._ListOfDirectoriesToProcess = New List(Of DirectoryInfo)
            Await Me.GetFoldersToProcessAsync(di)

            Me.ProgressBarControl1.Position = 0
            ' Art and DR modes size the bar from the list count, not from mNoOfFoldersToProcess.
            Me.ProgressBarControl1.Properties.Maximum = Me._ListOfDirectoriesToProcess.Count
            Me.mNoOfFoldersProcessed = 0
            ' Call the Recursive Process Directory Tree sub routine
            Await Me.ProcessAlbumArtDirectoriesAsync(Me.chkExractEmbeddedArt.Checked)
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Completed check for Cover Art", "Info")
            End If

        ElseIf Me.rbtnAnalyzeDiscArt.Checked Then
            ' EXECUTE  the Analyze Disc  command
            Me._LastAudioBatchCommandUsed = "3"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()

            Dim oGrdCol As GridColumn
            oGrdCol = Me.GridView1.Columns(Me.mdtSources.Columns(2).ColumnName)
            oGrdCol.Caption = "Disc Art"
            ' A fixed width, not scaled by TextScaleFactor.
            oGrdCol.Width = 90
            Me.SetColunHeadersForDiscARt()

            Me._CreateNewDRFiles = Me.chkCreateNewDRFiles.Checked


            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)

            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder heirachy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            Me._ListOfDirectoriesToProcess = New List(Of DirectoryInfo)
            Await Me.GetFoldersToProcessAsync(di)

            Me.ProgressBarControl1.Position = 0
            Me.ProgressBarControl1.Properties.Maximum = Me._ListOfDirectoriesToProcess.Count
            Me.mNoOfFoldersProcessed = 0
            ' Call the Recursive Process Directory Tree sub routine
            Await Me.ProcessAlbumDiscArtDirectoriesAsync()
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Completed check for Disc Art", "Info")
            End If

        ElseIf Me.rbtnGetDynamicRange.Checked Then
            ' EXECUTE  the Get Dynamic Range command
            Me._LastAudioBatchCommandUsed = "3a"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()

            Dim oGrdCol As GridColumn
            oGrdCol = Me.GridView1.Columns(Me.mdtSources.Columns(1).ColumnName)
            oGrdCol.Caption = "DR (from file)"
            oGrdCol.Width = 100
            Me.SetColunHeadersForDynamicRange()

            Me._CreateNewDRFiles = Me.chkCreateNewDRFiles.Checked

            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)

            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder hierarchy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            Me._ListOfDirectoriesToProcess = New List(Of DirectoryInfo)
            Await Me.GetFoldersToProcessAsync(di)

            Me.ProgressBarControl1.Position = 0
            Me.ProgressBarControl1.Properties.Maximum = Me._ListOfDirectoriesToProcess.Count
            Me.mNoOfFoldersProcessed = 0
            ' Call the Recursive Process Directory Tree sub routine
            Await Me.ProcessAlbumDRDirectoriesAsync()
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Completed getting Dynamic Range", "Info")
            End If


        ElseIf Me.rbtnMusicBrainzIDs.Checked Then
            ' EXECUTE  the Check for MusicBrainz IDs Command
            Me._LastAudioBatchCommandUsed = "4"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()
            Me.SetColunHeadersForMusicBrainzIDs()

            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)


            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder heirachy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            Await Me.CountNumberOfFoldersToProcessAsync(di)

            Me.ProgressBarControl1.Position = 0
            Me.ProgressBarControl1.Properties.Maximum = Me.mNoOfFoldersToProcess
            Me.mNoOfFoldersProcessed = 0
            ' Call the Recursive Process Directory Tree sub routine
            Me.ProcessMusicBrainzDirectoryTree(di)
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Completed check for Musicbrainz IDs", "Info")
            End If

        ElseIf Me.rbtnCheckSilentChannels.Checked Then
            ' EXECUTE  the Check for Silent Channels Command
            Me._LastAudioBatchCommandUsed = "5"

            ' ensure Sources data table is cleanned out
            Me.mdtSources.Clear()
            Me.SetColunHeadersForSilentChannelCheck()

            Me.mCancelProcessing = False
            Me.btnCancelProcessing.Enabled = True
            Dim di As New DirectoryInfo(Me.tbSource.Text.Trim)


            ' Indicate display of the progress bar
            Me.ProgressBarControl1.Visible = True
            Me.lblInfo.Text = "Preparing - Please Wait..."

            ' First Loop thru the folder heirachy and count the total number of folders to process
            Me.mNoOfFoldersToProcess = 0
            Await Me.CountNumberOfFoldersToProcessAsync(di)

            Me.ProgressBarControl1.Position = 0
            Me.ProgressBarControl1.Properties.Maximum = Me.mNoOfFoldersToProcess
            Me.mNoOfFoldersProcessed = 0

            Me.lblInfo.Text = "Processing files..."

            ' Call the Recursive Process Directory Tree sub routine
            Await Me.ProcessSilentChannelsDirectoryTree(di)
            Me.btnCancelProcessing.Enabled = False
            If mCancelProcessing = True Then
                XtraMessageBox.Show("Processing Cancelled by User", "Info")
            Else
                XtraMessageBox.Show("Completed check for Silent Channel Check", "Info")
            End If


        End If

        ' This runs after every branch, including when no mode is selected. The early Exit Sub
        ' paths return before reaching it.
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Counts only folders that directly hold audio files, to size the progress bar. It returns
    ''' False only for an "extrafanart" folder, whose whole subtree is left out of the count, and
    ''' True otherwise.
    ''' </summary>
    Private Async Function CountNumberOfFoldersToProcessAsync(pDirectory As DirectoryInfo) As Task(Of Boolean)

        If pDirectory.Name = "extrafanart" Then
            Return False ' do not include extra fanarts directory or it's subdirectories
        End If

        ' A folder with only subfolders adds nothing here but is still descended into below.
        If Me.DoesFolderContainAudioFiles(pDirectory) Then
            Me.mNoOfFoldersToProcess += 1
        End If

        ' search through the subdirectories looking for music directories
        Try
            ' Subfolders are visited in name order. Any exception in this loop ends it silently,
            ' so the remaining subfolders of this folder are not counted.
            For Each oFolder As DirectoryInfo In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                ' The recycle bin folder is skipped by name.
                If (Not oFolder.Attributes.HasFlag(FileAttributes.Hidden) And Not oFolder.Attributes.HasFlag(FileAttributes.System)) And oFolder.Name <> "$RECYCLE.BIN" Then
                    Await Me.CountNumberOfFoldersToProcessAsync(oFolder)
                End If
            Next
        Catch ex As Exception

        End Try


        Return True

    End Function
End Class
