' Writes ReplayGain Vorbis comment tags into FLAC files and embeds folder.jpg or cover.jpg as
' cover art, acting on the rows the user selects in a DevExpress grid bound to the mdtSources
' DataTable. Rows reach mdtSources in two ways: from parsed bs1770gain analysis output stored by
' the FolderAnalyzed handler, or from tags already present in a file. The single Update button
' picks ReplayGain or cover art work by its caption. Both update loops run on the UI thread, using
' Application.DoEvents to keep the form responsive, and poll mCancelProcessing, which the Cancel
' button sets. Rows raised through AddNewRow are marshalled onto the UI thread with Invoke.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraBars
Imports FlacLibSharp

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The dialog opens at the typed path only when that text names an existing directory;
    ''' otherwise it keeps whatever SelectedPath it already had. Its style comes from the shared
    ''' gFolderDialogStyle setting.
    ''' </summary>
    Private Sub bSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSource.Click
        If Not tbSource.Text.Trim = "" Then
            If Directory.Exists(tbSource.Text.Trim) Then
                XtraFolderBrowserDialog1.SelectedPath = tbSource.Text.Trim
            End If
        End If
        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            If XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                tbSource.Text = XtraFolderBrowserDialog1.SelectedPath
            End If
            ' Control states refresh whenever the box holds a path, even if the dialog was
            ' cancelled and the old path was kept.
            If Not tbSource.Text.Trim = "" Then
                EnableDisableControls()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The preferences dialog is modal. After it closes, the configuration manager is fetched again
    ''' and the settings are re-read, so changes made in the dialog apply to this form without
    ''' reopening it.
    ''' </summary>
    Private Sub barBtnPreferences_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnPreferences.ItemClick
        Dim fPreferences As frmPlaylistPreferences

        fPreferences = New frmPlaylistPreferences
        fPreferences.ShowDialog()
        fPreferences.Dispose()
        Application.DoEvents()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        GetPreferenceSettings()
    End Sub

    Private Sub btnUpdateReplayGain_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        ' One button serves both modes and its caption decides the action. A caption that starts
        ' with neither prefix makes the click do nothing, so code that sets the caption must keep
        ' these exact prefixes.
        If btnUpdate.Text.StartsWith("Update ReplayGain") Then
            UpdateReplayGain()
        ElseIf btnUpdate.Text.StartsWith("Update Cover Art") Then
            UpdateCoverArt()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelProcessing.Click
        ' Sets both the flag polled by this form's update loops and the flag on mProcessFolders
        ' when one exists. Whichever job is running stops at its next check, not at once.
        mCancelProcessing = True
        If mProcessFolders IsNot Nothing Then
            mProcessFolders.CancelProcessing = True
        End If
    End Sub

    ''' <summary>
    ''' AddNewRow may be raised off the UI thread, so Invoke runs both the grid insert and the
    ''' progress step on the controls' thread. Only the progress step is guarded, because it can
    ''' throw during cancellation and that failure is ignored.
    ''' </summary>
    Private Sub addnew(pInfo As List(Of String)) Handles Me.AddNewRow
        GridControl1.Invoke(Sub()
                                AddRowToGrid(pInfo)
                            End Sub)

        'add to process bar
        Try
            ProgressBarControl1.Invoke(Sub()
                                           ProgressBarControl1.Increment(1)
                                       End Sub)
        Catch ex As Exception
            'ignore may occur during cancellation
        End Try

    End Sub


    ''' <summary>
    ''' Requires processed data in mdtSources, visible grid rows and at least one selected data row.
    ''' When chkRemoveReplayGain is checked, each tag is passed as an empty string, which
    ''' UpdateVorbisCommentTag treats as remove-only, so the four ReplayGain tags are cleared.
    ''' </summary>
    Private Sub UpdateReplayGain()
        'go thru selected rows on grid
        Dim liCount As Integer
        Dim ldrow As DataRow
        Dim lDrList As ArrayList

        Dim i As Integer
        Dim lsListOfFiles As String
        Dim liTotalCount As Integer
        Dim liCurrentCount As Integer

        If mdtSources.Rows.Count = 0 Then
            XtraMessageBox.Show("You must 'Process' files before updating", "Error")
            Exit Sub
        End If
        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("Your Grid contains no data", "Error")
            Exit Sub
        End If

        'make list of selected rows
        lblInfo.Visible = True
        lblInfo.Text = "Processing..."

        ' Snapshots the selected DataRows before any file is written. GetSelectedRows yields row
        ' handles, and negative handles belong to group rows, so those are skipped.
        lDrList = New ArrayList
        For i = 0 To GridView1.SelectedRowsCount - 1
            If GridView1.GetSelectedRows(i) >= 0 Then
                If GridView1.IsGroupRow(i) = False Then
                    lDrList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(i)))
                End If
            End If
        Next

        liTotalCount = lDrList.Count
        ' A selection holding only group rows stops here, and lblInfo stays visible showing
        ' "Processing...".
        If liTotalCount = 0 Then
            XtraMessageBox.Show("You must Select at least one media file to update", "Error")
            Exit Sub
        End If

        ' The cancel flag is reset before the loop so a cancel left over from an earlier run does
        ' not stop this one. The progress maximum equals the row count, so each row advances the
        ' bar by one.
        mCancelProcessing = False
        ProgressBarControl1.Position = 0
        ProgressBarControl1.Properties.Maximum = liTotalCount
        btnCancelProcessing.Enabled = True

        liCount = 0
        liCurrentCount = 0

        For i = 0 To lDrList.Count - 1
            ldrow = lDrList(i)

            ' Cancellation is checked only at the start of each row, so the file being written
            ' always finishes first. A Cancel click is handled only during the DoEvents calls.
            If mCancelProcessing Then
                Exit For
            End If
            liCurrentCount += 1
            lblInfo.Text = String.Format("Updating {0} of {1}", liCurrentCount, liTotalCount)
            Application.DoEvents()

            ' For example, Folder "D:\Music\Album" and FileName "01.flac" give
            ' "D:\Music\Album\01.flac".
            lsListOfFiles = Path.Combine(ldrow("Folder").ToString, ldrow("FileName").ToString)
            If chkRemoveReplayGain.Checked = False Then
                ' The Ex columns change only when the write returns True, so they mirror what is
                ' now in the file. AcceptChanges then marks the row unmodified. ExReference
                ' receives _Algorithm, not the Reference column. A failed write leaves the row as
                ' it was and the loop moves on.
                If UpdateReplayGainInfo(lsListOfFiles, GetString(ldrow("TrackGain")), GetString(ldrow("AlbumGain")), GetString(ldrow("Reference")), _Algorithm) Then
                    ldrow("ExTrackGain") = GetString(ldrow("TrackGain"))
                    ldrow("ExAlbumGain") = GetString(ldrow("AlbumGain"))
                    ldrow("ExReference") = _Algorithm
                    ldrow.AcceptChanges()
                End If
            Else
                If UpdateReplayGainInfo(lsListOfFiles, "", "", "", "") Then
                    ldrow("ExTrackGain") = ""
                    ldrow("ExAlbumGain") = ""
                    ldrow("ExReference") = ""
                    ldrow.AcceptChanges()
                End If

            End If

            ' The count advances for failed writes too, so the bar shows rows attempted, not rows
            ' written.
            liCount += 1
            Try
                ProgressBarControl1.Position = liCount
            Catch ex As Exception
                'ignore may occur during cancellation
            End Try

            Application.DoEvents()
        Next

        ' "Completed" is shown even when some files failed, because each failure was already
        ' reported in its own message box.
        If mCancelProcessing Then
            XtraMessageBox.Show("ReplayGain Update Cancelled by User", "Info")
        Else
            XtraMessageBox.Show("ReplayGain Update Completed", "Info")
        End If

        btnCancelProcessing.Enabled = False
    End Sub

    ''' <summary>
    ''' Any exception raised by the runner is shown here. Analysis results are not returned by this
    ''' call; they arrive through the FolderAnalyzed handler below.
    ''' </summary>
    Private Sub RunReplyaGainAndCaptureOutput(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String, ByVal pSelectedFolder As String)
        Try
            mObjRunReplyaGainAndCaptureOutput.RunExeBGAndGetOutput(pExePathAndName, pCommandLineArgs, pSelectedFolder)

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  bs1770gain " & ex.Message,
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mObjRunReplyaGainAndCaptureOutput_FolderAnalyzed(pFolderReplayGainInfo As List(Of ReplayGainFileInfo)) Handles mObjRunReplyaGainAndCaptureOutput.FolderAnalyzed
        ' Each event replaces the stored list. UpdateGridWithReplayGainFileInfo reads it, so that
        ' method must run after this event has fired for the folder it is given.
        mListOfReplayGainFileInfo = pFolderReplayGainInfo

    End Sub

    ''' <summary>
    ''' Progress events are received and ignored.
    ''' </summary>
    Private Sub mObjRunReplyaGainAndCaptureOutput_ProgressChanged(pProgress As String) Handles mObjRunReplyaGainAndCaptureOutput.ProgressChanged
    End Sub

    ''' <summary>
    ''' Works in two passes over the stored list. The first pass finds the ALBUM entry, whose gain
    ''' is shared by every track. The second pass adds one mdtSources row per non-ALBUM entry. When
    ''' no list has been stored, it returns without adding rows. Any exception ends that pass
    ''' silently.
    ''' </summary>
    Private Sub UpdateGridWithReplayGainFileInfo(ByVal pCurrentFolder As String)
        Dim lCollection As List(Of ReplayGainFileInfo)
        Dim lReplayGainFileInfo As ReplayGainFileInfo

        If mListOfReplayGainFileInfo Is Nothing Then Exit Sub

        Dim lExTrackGain As String = ""
        Dim lExAlbumGain As String = ""
        Dim lExReference As String = ""
        Dim lExAlgorithm As String = ""
        Dim lTrackTagGain As String = ""

        lCollection = mListOfReplayGainFileInfo

        'Get Album info
        Try
            For Each lReplayGainFileInfo In lCollection
                If lReplayGainFileInfo.FileNameInfo = "ALBUM" Then
                    'ALBUM bs1770gain.exe output
                    'Replaygain album gain result:
                    '-8.6 LUFS/-25.87 LU
                    Dim lsAlbumInfo() As String = lReplayGainFileInfo.ReplayGainInfo.Split("/")

                    If lsAlbumInfo.Count() = 2 Then
                        lTrackTagGain = lsAlbumInfo(1).Replace("LU", "").Trim().Replace(",", ".") & " db"
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        'get FolderTag for each track
        Try
            For Each lReplayGainFileInfo In lCollection
                Dim lstrFileName As String = ""
                'TRACK bs1770gain.exe output
                'Replaygain gain result:
                '-8.6 LUFS

                lstrFileName = lReplayGainFileInfo.FileNameInfo.Replace("""", "").Trim()

                Dim LiPos As Integer = 0
                ' Everything up to and including the first "]" is dropped, so "[2] 01.flac"
                ' becomes "01.flac". With no "]", IndexOf returns -1 and Substring(0) keeps the
                ' whole name.
                LiPos = lstrFileName.IndexOf("]")
                lstrFileName = lstrFileName.Substring(LiPos + 1).Trim

                Dim lCurrentTrackGain As String = ""
                ' This uses the same parse as the album value. A value with no "/" splits into one
                ' part and leaves this track's gain empty.
                Dim lsTrackInfo() As String = lReplayGainFileInfo.ReplayGainInfo.Split("/")

                If lsTrackInfo.Count() = 2 Then
                    lCurrentTrackGain = lsTrackInfo(1).Replace("LU", "").Trim().Replace(",", ".") & " db"
                End If

                ' The ALBUM entry is also parsed in this pass but produces no row.
                If lReplayGainFileInfo.FileNameInfo <> "ALBUM" Then
                    Dim ldrow As DataRow

                    ' When set, the file's current tags fill positions 5 to 7 next to the new
                    ' values. Position 7 receives the stored algorithm rather than the reference
                    ' loudness. The reader clears its ByRef outputs on every call, so no values
                    ' carry over from the previous track.
                    If _GetExistingReplayGain Then
                        Dim lsFileName As String = Path.Combine(pCurrentFolder, lstrFileName)
                        GetExistingReplayGainInfoFromMediaFile(lsFileName, lExTrackGain, lExAlbumGain, lExReference, lExAlgorithm)
                        Try
                            ' Failure to build or add the row is swallowed, and that track is
                            ' simply missing from the grid.
                            ldrow = mdtSources.NewRow()
                            ldrow(0) = pCurrentFolder
                            ldrow(1) = GetString(lstrFileName)
                            ldrow(2) = GetString(lCurrentTrackGain)
                            ldrow(3) = GetString(lTrackTagGain)
                            ldrow(4) = _Algorithm
                            ldrow(5) = GetString(lExTrackGain)
                            ldrow(6) = GetString(lExAlbumGain)
                            ldrow(7) = GetString(lExAlgorithm)
                            mdtSources.Rows.Add(ldrow)
                            Application.DoEvents()
                        Catch ex As Exception
                        End Try
                    Else

                        Try
                            ldrow = mdtSources.NewRow()
                            ldrow(0) = pCurrentFolder
                            ldrow(1) = GetString(lstrFileName)
                            ldrow(2) = GetString(lCurrentTrackGain)
                            ldrow(3) = GetString(lTrackTagGain)
                            ldrow(4) = _Algorithm
                            mdtSources.Rows.Add(ldrow)
                            Application.DoEvents()
                        Catch ex As Exception

                        End Try
                    End If  'If _GetExistingReplayGain Then

                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Opens the file as FLAC and adds a VorbisComment block if none exists, so the tags have
    ''' somewhere to go. It then replaces the four ReplayGain tags and saves. A non-FLAC, missing or
    ''' locked file throws, which is reported and returns False so the caller leaves that row's Ex
    ''' columns unchanged.
    ''' </summary>
    Private Function UpdateReplayGainInfo(pFileName As String, pTrackGain As String, pAlbumGain As String, pRGReference As String, pAlgorithm As String) As Boolean
        Try

            Using lFlacFile As New FlacFile(pFileName)
                Dim lVorbisComments As VorbisComment = lFlacFile.VorbisComment

                If lVorbisComments Is Nothing Then
                    lFlacFile.Metadata.Add(New VorbisComment())
                    lVorbisComments = lFlacFile.VorbisComment
                End If

                UpdateVorbisCommentTag(lVorbisComments, "REPLAYGAIN_TRACK_GAIN", pTrackGain)
                UpdateVorbisCommentTag(lVorbisComments, "REPLAYGAIN_ALBUM_GAIN", pAlbumGain)
                UpdateVorbisCommentTag(lVorbisComments, "REPLAYGAIN_REFERENCE_LOUDNESS", pRGReference)
                UpdateVorbisCommentTag(lVorbisComments, "REPLAYGAIN_ALGORITHM", pAlgorithm)

                lFlacFile.Save()
            End Using
            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error: Saving ReplayGain tags to file failed: " & vbCrLf & pFileName & vbCrLf & ex.Message,
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removing before adding leaves each tag with at most one value after this call. A blank or
    ''' whitespace-only value leaves the tag removed. Errors are shown but not rethrown, so the
    ''' caller still saves the other tags and returns True.
    ''' </summary>
    Private Sub UpdateVorbisCommentTag(ByRef pVorbisComment As VorbisComment, pTag As String, pValue As String)
        Try
            If pVorbisComment.Exists(pTag) Then
                pVorbisComment.RemoveComment(pTag)
            End If
            If pValue.Trim() <> "" Then
                pVorbisComment.AddComment(pTag, pValue)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: Saving ReplayGain tag to VorbisComment failed: " & pTag & ": " & pValue & vbCrLf & ex.Message,
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Adds a row for a file that has not been analysed: positions 2 to 4 are blank and 5 to 7 come
    ''' from the file's tags. The folder comes from _CurrentFolder, not from pFileName, so that
    ''' field must name the file's folder before this is called. Position 7 gets the reference
    ''' loudness here, while the analysis path stores the algorithm there. All exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub AddFileWithExistingReplayGainInfoToGrid(ByVal pFileName As String)

        Try
            Dim ldrow As DataRow
            Dim lCurrentTrackGain As String = ""
            Dim lCurrentAlbumGain As String = ""
            Dim lCurrentReference As String = ""
            Dim lCurrentAlgorithm As String = ""
            'First see if any replaygain info exists in MediaFile
            GetExistingReplayGainInfoFromMediaFile(pFileName, lCurrentTrackGain, lCurrentAlbumGain, lCurrentReference, lCurrentAlgorithm)

            ldrow = mdtSources.NewRow()
            ldrow(0) = _CurrentFolder
            ldrow(1) = Path.GetFileName(pFileName)
            ldrow(2) = ""
            ldrow(3) = ""
            ldrow(4) = ""
            ldrow(5) = GetString(lCurrentTrackGain)
            ldrow(6) = GetString(lCurrentAlbumGain)
            ldrow(7) = GetString(lCurrentReference)
            mdtSources.Rows.Add(ldrow)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every output is cleared first, so a missing file, an absent tag block or an absent tag
    ''' yields an empty string. On a read error a message is shown, and any values already read
    ''' before the failure are kept.
    ''' </summary>
    Private Sub GetExistingReplayGainInfoFromMediaFile(pFileName As String, ByRef pTrackGain As String, ByRef pAlbumGain As String, ByRef pRGReference As String, ByRef pAlgorithm As String)
        pTrackGain = ""
        pAlbumGain = ""
        pRGReference = ""
        pAlgorithm = ""
        If File.Exists(pFileName) Then
            Try
                Dim lFlacFile As New FlacFile(pFileName)
                Dim lVorbisComments As VorbisComment = lFlacFile.VorbisComment
                If lVorbisComments IsNot Nothing Then
                    If lVorbisComments.Exists("REPLAYGAIN_TRACK_GAIN") Then
                        pTrackGain = lVorbisComments("REPLAYGAIN_TRACK_GAIN").Value
                    End If
                    If lVorbisComments.Exists("REPLAYGAIN_ALBUM_GAIN") Then
                        pAlbumGain = lVorbisComments("REPLAYGAIN_ALBUM_GAIN").Value
                    End If
                    If lVorbisComments.Exists("REPLAYGAIN_REFERENCE_LOUDNESS") Then
                        pRGReference = lVorbisComments("REPLAYGAIN_REFERENCE_LOUDNESS").Value
                    End If
                    If lVorbisComments.Exists("REPLAYGAIN_ALGORITHM") Then
                        pAlgorithm = lVorbisComments("REPLAYGAIN_ALGORITHM").Value
                    End If
                End If
                lFlacFile.Dispose()
            Catch ex As Exception
                XtraMessageBox.Show("Error reading ReplayGain info from: " & pFileName & " " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The handler is attached when an editor appears and removed in HiddenEditor. Each editor
    ''' instance therefore gets one subscription, and its double-clicks are routed to
    ''' DoRowDoubleClick.
    ''' </summary>
    Private Sub gridView1_ShownEditor(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.ShownEditor
        inplaceEditor = CType(sender, GridView).ActiveEditor
        AddHandler inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
    End Sub

    Private Sub gridView1_HiddenEditor(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.HiddenEditor
        If inplaceEditor IsNot Nothing Then
            RemoveHandler inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
            inplaceEditor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Queries the first audio stream. pChannels is a String that receives GetInt's result by
    ''' implicit conversion. On failure a message is shown and the ByRef values keep what they held
    ''' before.
    ''' </summary>
    Private Sub GetMediaInfo(ByVal pMusicFileName As String, ByRef pChannels As String, ByRef pSampleRate As Integer, ByRef pBitdDepth As Integer)

        Try
            Using lotinfo As New MediaInfo(pMusicFileName)
                pChannels = GetInt(lotinfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name))
                pSampleRate = GetInt(lotinfo.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name))
                pBitdDepth = GetInt(lotinfo.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name))
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error getting media file codec data: " & pMusicFileName & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub inplaceEditor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Handle the DoubleClick event for the InplaceEditor
        Dim gridControl As DevExpress.XtraGrid.GridControl = CType(CType(sender, BaseEdit).Parent, DevExpress.XtraGrid.GridControl)
        ' The screen mouse position is converted to grid client coordinates for DoRowDoubleClick.
        ' The cast assumes the editor's parent is the GridControl; otherwise it throws.
        Dim eventPoint As Point = gridControl.PointToClient(Control.MousePosition)
        Dim view As GridView = CType(gridControl.FocusedView, GridView)
        DoRowDoubleClick(view, eventPoint)
    End Sub

    ''' <summary>
    ''' Scans files in natural name order, so "2.flac" comes before "10.flac", and reads only the
    ''' first supported file that opens. Album artist is preferred over the first performer. Files
    ''' that fail to open are skipped. If no file opens, or the opened file has no artist tags, the
    ''' matching ByRef values keep their incoming contents.
    ''' </summary>
    Private Sub GetArtistAndAlbumNamesFromFirstMediaFile(pFolderName As String, ByRef pArtist As String, ByRef pAlbum As String)

        Dim di As New DirectoryInfo(pFolderName)
        For Each fi In di.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
            If fi.Extension <> "" AndAlso mSupportedsForTagging.Contains(fi.Extension.ToLower) Then
                Try
                    Using f = TagLib.File.Create(fi.FullName)
                        pAlbum = GetString(f.Tag.Album)
                        If f.Tag.AlbumArtists.Count > 0 Then
                            pArtist = f.Tag.AlbumArtists(0).ToString
                        ElseIf f.Tag.Performers.Count > 0 Then
                            pArtist = f.Tag.Performers(0).ToString
                        End If
                        Exit Sub
                    End Using
                Catch ex As Exception
                End Try
            End If
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Uses the same selection, cancel and progress scheme as UpdateReplayGain. After a successful
    ''' embed, position 2 of the row receives "Embedded".
    ''' </summary>
    Private Sub UpdateCoverArt()

        If mdtSources.Rows.Count = 0 Then
            XtraMessageBox.Show("You must 'Process' files before updating", "Error")
            Exit Sub
        End If

        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("Your Grid contains no data", "Error")
            Exit Sub
        End If

        'make list of selected rows
        lblInfo.Visible = True
        lblInfo.Text = "Processing..."

        Dim lDrList As New ArrayList
        For i = 0 To GridView1.SelectedRowsCount - 1
            If GridView1.GetSelectedRows(i) >= 0 Then
                If GridView1.IsGroupRow(i) = False Then
                    lDrList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(i)))
                End If
            End If
        Next

        Dim liTotalCount As Integer
        liTotalCount = lDrList.Count
        If liTotalCount = 0 Then
            XtraMessageBox.Show("You must Select at least one media file to update", "Error")
            Exit Sub
        End If


        Dim lCoverArt As String
        Dim liCount As Integer


        mCancelProcessing = False
        ProgressBarControl1.Position = 0
        ProgressBarControl1.Properties.Maximum = liTotalCount

        btnCancelProcessing.Enabled = True

        liCount = 0
        Dim liCurrentCount As Integer = 0
        For i = 0 To lDrList.Count - 1
            Dim ldrow As DataRow = lDrList(i)
            If mCancelProcessing Then
                Exit For
            End If
            liCurrentCount += 1
            lblInfo.Text = String.Format("Updating {0} of {1}", liCurrentCount, liTotalCount)
            Application.DoEvents()

            lCoverArt = UpdateCoverArt(Path.Combine(ldrow("Folder").ToString, ldrow("FileName").ToString))

            ' An empty result means no image file was found or tagging failed, and the row is left
            ' unchanged.
            If lCoverArt <> "" Then
                'update sources datatable with new coverart
                ldrow(2) = lCoverArt
            End If

            liCount += 1
            Try
                ProgressBarControl1.Position = liCount
            Catch ex As Exception
                'ignore may occur during cancellation
            End Try

            Application.DoEvents()
        Next

        If mCancelProcessing Then
            XtraMessageBox.Show("Updating Cancelled by User", "Info")
        Else
            XtraMessageBox.Show("Updating Completed", "Info")
        End If

        btnCancelProcessing.Enabled = False
    End Sub
    ''' <summary>
    ''' Checks only the folder's top level, not its subfolders. Matching is case-insensitive through
    ''' ToLower, and files without an extension are skipped. EnumerateFiles lets the scan stop at
    ''' the first match instead of listing the whole folder.
    ''' </summary>
    Private Function DoesFolderContainAudioFiles(ByVal pDirectory As DirectoryInfo) As Boolean
        For Each fi In pDirectory.EnumerateFiles("*.*")
            If fi.Extension <> "" AndAlso mSupportedAudioFileTypesForProcessing.Contains(fi.Extension.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' folder.jpg takes precedence over cover.jpg. Any embedded pictures are replaced by that
    ''' single image, marked FrontCover with MIME type image/jpeg whatever the file holds. Returns
    ''' "Embedded" after saving, or "" when neither image exists or tagging fails.
    ''' </summary>
    Private Function UpdateCoverArt(ByVal pFileName As String) As String
        Dim lPath As String = Path.GetDirectoryName(pFileName)

        If File.Exists(Path.Combine(lPath, "folder.jpg")) = False Then
            If File.Exists(Path.Combine(lPath, "cover.jpg")) = False Then
                Return ""
            End If
        End If

        Try

            Using f = TagLib.File.Create(pFileName)
                If File.Exists(Path.Combine(lPath, "folder.jpg")) Then
                    f.Tag.Pictures = New TagLib.IPicture() {TagLib.Picture.CreateFromPath(Path.Combine(lPath, "folder.jpg"))}
                Else
                    f.Tag.Pictures = New TagLib.IPicture() {TagLib.Picture.CreateFromPath(Path.Combine(lPath, "cover.jpg"))}
                End If
                Application.DoEvents()
                f.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                f.Tag.Pictures(0).MimeType = "image/jpeg"
                f.Save()
            End Using
            Application.DoEvents()

            Return "Embedded"
        Catch ex As Exception
            XtraMessageBox.Show("Error: Tagging Album Art failed" & vbCrLf & "File: " & pFileName & vbCrLf & ex.Message,
            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Walks the tree depth-first: the files in this folder are processed before recursing into
    ''' subfolders in name order. Hidden, system and $RECYCLE.BIN folders are skipped, and
    ''' cancellation is checked on entry to each folder. If listing subfolders throws, a bare
    ''' "error" message is shown and the rest of that level is abandoned, while outer levels
    ''' continue.
    ''' </summary>
    Private Sub ProcessMusicBrainzDirectoryTree(ByVal pDirectory As DirectoryInfo)

        If mCancelProcessing = True Then Exit Sub

        ProcessMusicBrainzMediaFiles(pDirectory)

        Try
            For Each dir As DirectoryInfo In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                'Don't process hidden or system directories.
                If ((dir.Attributes And (System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System)) = 0) And
                    (dir.Name <> "$RECYCLE.BIN") Then
                    Application.DoEvents()
                    ProcessMusicBrainzDirectoryTree(dir)
                End If
            Next

        Catch ex As Exception
            XtraMessageBox.Show("error")
        End Try
    End Sub


End Class
