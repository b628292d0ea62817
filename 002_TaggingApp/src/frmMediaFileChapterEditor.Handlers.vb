Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports VelsaVo

''' <summary>
''' The handlers for the buttons, grid and helper events that had none, and the members the form
''' calls but did not hold (chapter loading, row order, album names, default MP4 audio stream).
''' </summary>
Partial Public Class frmMediaFileChapterEditor

#Region "Buttons"

    Private Async Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If mWorkingFile = "" OrElse Not CheckValidChapters() Then Return
        If _FileType = ".mp4" Or _FileType = ".m4a" Then
            Await SaveMP4Chapters(New FileInfo(mWorkingFile))
        ElseIf UpdateMatrokaChaptersfromGridData() Then
            Await SaveChaptersAndTags()
        End If
    End Sub

    ''' <summary>Chapters from a CUE sheet: one row per track, starting at the track's INDEX time.</summary>
    Private Sub btnGetChaptersFromCue_Click(sender As Object, e As EventArgs) Handles btnGetChaptersFromCue.Click
        Using lDialog As New XtraOpenFileDialog With {.Title = "Please select a CUE file", .Filter = "CUE|*.cue", .InitialDirectory = GetInitialDirectory(_LastFolderSelected)}
            If lDialog.ShowDialog(Me) <> DialogResult.OK OrElse lDialog.FileName = "" Then Return
            Dim lCue As New clsCUEfile
            If Not lCue.ProcessCUEtoGetTracks(lDialog.FileName) Then
                XtraMessageBox.Show("Could not read the CUE file: " & lDialog.FileName)
                Return
            End If
            mdtFiles.Clear()
            For Each lTrack As clsCUETrack In lCue.TrackList
                Dim lRow As DataRow = mdtFiles.NewRow
                lRow("Order") = mdtFiles.Rows.Count + 1
                lRow("Chapter") = mdtFiles.Rows.Count + 1
                lRow("Title") = lTrack.TrackName
                lRow("TrackArtist") = lTrack.Artist
                lRow("StartTimeDec") = GetMilliSecondsFromHHMMSSFF(lTrack.StartTime) * 0.001D
                mdtFiles.Rows.Add(lRow)
            Next
            If GetString(lCue.AlbumArtist) <> "" Then _Artist = lCue.AlbumArtist
            If GetString(lCue.AlbumName) <> "" Then _Album = lCue.AlbumName
            ResetRowOrder()
        End Using
        EnableDisableControls()
    End Sub

    ''' <summary>Chapter starts from the track lengths of a MusicBrainz release (disc 1), titles included.</summary>
    Private Sub btnGetChaptersFromMBZ_Click(sender As Object, e As EventArgs) Handles btnGetChaptersFromMBZ.Click
        Dim lRelease As clsMusicBrainzRelease = PickMusicBrainzRelease(True)
        If lRelease Is Nothing OrElse lRelease.Discs.Count = 0 Then Return
        mdtFiles.Clear()
        Dim lStart As Decimal = 0
        For Each lTrack As clsTrack In lRelease.Discs(0).Tracks
            Dim lRow As DataRow = mdtFiles.NewRow
            lRow("Order") = mdtFiles.Rows.Count + 1
            lRow("Chapter") = mdtFiles.Rows.Count + 1
            lRow("Title") = lTrack.Title
            lRow("StartTimeDec") = lStart
            mdtFiles.Rows.Add(lRow)
            lStart += lTrack.Length * 0.001D
        Next
        ResetRowOrder()
        EnableDisableControls()
    End Sub

    ''' <summary>Album tags and chapter titles (in row order) from a MusicBrainz release.</summary>
    Private Sub btnMusicBrainzTagging_Click(sender As Object, e As EventArgs) Handles btnMusicBrainzTagging.Click
        Dim lRelease As clsMusicBrainzRelease = PickMusicBrainzRelease(False)
        If lRelease Is Nothing OrElse lRelease.Discs.Count = 0 Then Return
        Dim lTracks As List(Of clsTrack) = lRelease.Discs(0).Tracks
        For i As Integer = 0 To Math.Min(lTracks.Count, mdtFiles.Rows.Count) - 1
            mdtFiles.Rows(i)("Title") = lTracks(i).Title
        Next
    End Sub

    ''' <summary>The album tags (artist, album, year, genre) in the album-info dialog; kept for saving.</summary>
    Private Sub btnEditTags_Click(sender As Object, e As EventArgs) Handles btnEditTags.Click
        Using lForm As New frmMusicCUEInfo
            lForm.Artist = GetString(_Artist)
            lForm.Album = GetString(_Album)
            lForm.Year = GetString(_Year)
            lForm.Genre = GetString(_Genre)
            If lForm.ShowDialog(Me) = DialogResult.Cancel Then Return
            _Artist = lForm.Artist
            _Album = lForm.Album
            _Year = lForm.Year
            _Genre = lForm.Genre
        End Using
        If oMatroskaFile IsNot Nothing Then
            oMatroskaFile.Tags("Artist") = _Artist
            oMatroskaFile.Tags("Title") = _Album
            oMatroskaFile.Tags("Year") = _Year
            oMatroskaFile.Tags("Genre") = _Genre
        End If
    End Sub

    Private Sub bbtnPreferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPreferences.ItemClick
        frmAppPreferences.ShowDialog(Me)
        GetPreferenceSettings()
    End Sub

    ''' <summary>The MusicBrainz search seeded with the album's artist and name; Nothing when cancelled.</summary>
    Private Function PickMusicBrainzRelease(pChapterMode As Boolean) As clsMusicBrainzRelease
        Dim lForm As New frmMusicBrainzTagging(True, True)
        lForm.Artist = GetString(_Artist)
        lForm.Album = GetString(_Album)
        If mWorkingFile <> "" Then lForm.CurrentAlbumFolder = New FileInfo(mWorkingFile).DirectoryName
        If pChapterMode Then lForm.CreateChapterMode = True
        If lForm.ShowDialog(Me) <> DialogResult.OK OrElse lForm.SelectedRelease Is Nothing Then Return Nothing
        With lForm.SelectedRelease
            _Artist = .AlbumArtist
            _Album = .AlbumName
            _Year = .Year
            _Genre = .Genre
        End With
        Return lForm.SelectedRelease
    End Function

#End Region

#Region "Grid"

    Private Sub GridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles GridView1.MouseDown
        Dim hitInfo As GridHitInfo = GridView1.CalcHitInfo(New Point(e.X, e.Y))
        downHitInfo = If(e.Button = MouseButtons.Left AndAlso hitInfo.InRow, hitInfo, Nothing)
    End Sub

    ''' <summary>A chapter row dragged with the left button past the system drag size starts a drag of that row.</summary>
    Private Sub GridView1_MouseMove(sender As Object, e As MouseEventArgs) Handles GridView1.MouseMove
        If e.Button <> MouseButtons.Left OrElse downHitInfo Is Nothing Then Return
        Dim dragSize As Size = SystemInformation.DragSize
        Dim dragRect As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)
        If Not dragRect.Contains(New Point(e.X, e.Y)) Then
            GridControl1.DoDragDrop(downHitInfo, DragDropEffects.Move)
            downHitInfo = Nothing
        End If
    End Sub

    Private Sub GridControl1_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
        If e.Data.GetDataPresent(GetType(GridHitInfo)) Then e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>A dragged chapter row moves to the row it is dropped on (below the rows: to the end); a dropped MKV/MKA/MP4/M4A file opens as the working file.</summary>
    Private Sub GridControl1_DragDrop(sender As Object, e As DragEventArgs) Handles GridControl1.DragDrop
        Dim lDragged = TryCast(e.Data.GetData(GetType(GridHitInfo)), GridHitInfo)
        If lDragged IsNot Nothing Then
            Dim lDrop As GridHitInfo = GridView1.CalcHitInfo(GridControl1.PointToClient(New Point(e.X, e.Y)))
            Dim lMoved As DataRow = mdtFiles.NewRow
            lMoved.ItemArray = GridView1.GetDataRow(lDragged.RowHandle).ItemArray
            mdtFiles.Rows.Remove(GridView1.GetDataRow(lDragged.RowHandle))
            mdtFiles.Rows.InsertAt(lMoved, If(lDrop.InRow, lDrop.RowHandle, mdtFiles.Rows.Count))
            ReIndexChapterNos()
            Return
        End If
        Dim lFiles = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If lFiles Is Nothing OrElse lFiles.Length = 0 OrElse Not File.Exists(lFiles(0)) Then Return
        Dim lFile As New FileInfo(lFiles(0))
        _FileType = lFile.Extension.ToLower
        If _FileType = "" OrElse Not mSupportedFileMediaTypesForProcessing.Contains(_FileType) Then Return
        _LastFolderSelected = lFile.Directory.FullName
        Me.Text = "Create/Edit Chapters (" + lFile.FullName + ")"
        ProcessInputFile(lFile.FullName, Path.GetFileNameWithoutExtension(lFile.Name))
        EnableDisableControls()
        btnSetAudioStream.Enabled = True
    End Sub

    ''' <summary>Delete removes the selected chapters.</summary>
    Private Sub GridControl1_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles GridControl1.ProcessGridKey
        If e.KeyData = Keys.Delete AndAlso Not GridView1.IsEditing Then
            btnRemove_Click(sender, EventArgs.Empty)
            e.Handled = True
        End If
    End Sub

    ''' <summary>Ctrl+V pastes chapter titles.</summary>
    Private Sub GridControl1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl1.KeyPress
        If e.KeyChar = ChrW(22) AndAlso Not GridView1.IsEditing Then
            btnPaste_Click(sender, EventArgs.Empty)
            e.Handled = True
        End If
    End Sub

    ''' <summary>Renumbers Order 0..n-1 in row order and derives each chapter's duration from the next start (the last from the file's length).</summary>
    Private Sub ResetRowOrder()
        Dim lFileSeconds As Decimal = If(mWorkingFile <> "" AndAlso File.Exists(mWorkingFile), GetMediaFileDurationInSeconds(mWorkingFile), 0D)
        For i As Integer = 0 To GridView1.DataRowCount - 1
            Dim lRow As DataRow = GridView1.GetDataRow(i)
            lRow("Order") = i
            If IsDBNull(lRow("StartTimeDec")) Then Continue For
            Dim lEnd As Decimal = lFileSeconds
            If i < GridView1.DataRowCount - 1 AndAlso Not IsDBNull(GridView1.GetDataRow(i + 1)("StartTimeDec")) Then lEnd = GetDecimal(GridView1.GetDataRow(i + 1)("StartTimeDec"))
            lRow("DurationDec") = Math.Max(0D, lEnd - GetDecimal(lRow("StartTimeDec")))
        Next
    End Sub

#End Region

#Region "Matroska helper progress"

    Private Sub oMatroskaHelper_IncrementProgress() Handles oMatroskaHelper.IncrementProgress
        Me.BeginInvoke(New Action(Sub() Me.ProgressBarControl1.Increment(1)))
    End Sub

    Private Sub oMatroskaHelper_ProgressChanged(pProgress As Integer) Handles oMatroskaHelper.ProgressChanged
        Me.BeginInvoke(New Action(Sub() Me.ProgressBarControl1.Position = pProgress))
    End Sub

#End Region

#Region "Loading"

    ''' <summary>Chapters and album tags of a Matroska file into the grid; the file is kept for saving.</summary>
    Private Sub LoadChaptersFromOriginalMKV(pFileName As String)
        If oMatroskaHelper Is Nothing Then oMatroskaHelper = New MatroskaHelper
        oMatroskaFile = New MatroskaFile(New FileInfo(pFileName))
        oMatroskaFile.GetMetadata()
        _Artist = If(GetString(oMatroskaFile.Tags("AlbumArtist")) <> "", oMatroskaFile.Tags("AlbumArtist"), GetString(oMatroskaFile.Tags("Artist")))
        _Album = GetString(oMatroskaFile.Tags("Title"))
        _Year = GetString(oMatroskaFile.Tags("Year"))
        _Genre = GetString(oMatroskaFile.Tags("Genre"))
        mdtFiles.Clear()
        For Each lChapter As MatroskaChapter In oMatroskaFile.Chapters
            Dim lRow As DataRow = mdtFiles.NewRow
            lRow("Order") = mdtFiles.Rows.Count + 1
            lRow("Chapter") = mdtFiles.Rows.Count + 1
            lRow("Title") = lChapter.Title
            lRow("TrackArtist") = If(lChapter.ChapterTags.ContainsKey("Artist"), lChapter.ChapterTags("Artist"), "")
            lRow("ChapterUID") = lChapter.ChapterUID
            lRow("StartTimeDec") = lChapter.StartTimeDec
            lRow("DurationDec") = lChapter.DurationDec
            mdtFiles.Rows.Add(lRow)
        Next
        EnableDisableControls()
    End Sub

    ''' <summary>Chapters of an MP4/M4A file into the grid.</summary>
    Private Sub LoadChaptersFromOriginalMP4(pFileName As String)
        If oMatroskaHelper Is Nothing Then oMatroskaHelper = New MatroskaHelper
        oMatroskaFile = Nothing
        mdtFiles.Clear()
        Dim lChapters As List(Of clsChapter) = New clsMP4ChapterProcessor().GetChapterListFromMP4File(pFileName)
        If lChapters IsNot Nothing Then
            For Each lChapter As clsChapter In lChapters
                Dim lRow As DataRow = mdtFiles.NewRow
                lRow("Order") = mdtFiles.Rows.Count + 1
                lRow("Chapter") = mdtFiles.Rows.Count + 1
                lRow("Title") = lChapter.ChapterName
                lRow("StartTimeDec") = CDec(TimeSpan.Parse(lChapter.StartTime).TotalSeconds)
                mdtFiles.Rows.Add(lRow)
            Next
        End If
        ResetRowOrder()
        EnableDisableControls()
    End Sub

    ''' <summary>Artist, album, year and genre of an MP4/M4A file from its tags, else from the folder name.</summary>
    Private Sub GetArtistAndAlbumNames(pFile As FileInfo)
        _Artist = "" : _Album = "" : _Year = "" : _Genre = ""
        Try
            Using lFile = TagLib.File.Create(pFile.FullName)
                _Artist = GetString(If(lFile.Tag.FirstAlbumArtist, lFile.Tag.FirstPerformer))
                _Album = GetString(lFile.Tag.Album)
                _Year = If(lFile.Tag.Year > 0, lFile.Tag.Year.ToString, "")
                _Genre = GetString(lFile.Tag.FirstGenre)
            End Using
        Catch ex As Exception
        End Try
        If _Artist = "" OrElse _Album = "" Then
            Dim lArtist As String = "", lAlbum As String = ""
            GetArtistAndAlbumName(pFile.FullName, lArtist, lAlbum)
            If _Artist = "" Then _Artist = GetString(lArtist)
            If _Album = "" Then _Album = GetString(lAlbum)
        End If
    End Sub

    ''' <summary>Makes audio stream pStreamNo the only default one of an MP4/M4A file (ffmpeg stream copy without the old chapter data track, which ffmpeg writes anew from the chapters; then the file is replaced).</summary>
    Private Sub RunFFmpegChangeDEfaultAudio(pFile As FileInfo, pStreamNo As Integer)
        Dim lTemp As String = Path.Combine(pFile.DirectoryName, Path.GetFileNameWithoutExtension(pFile.Name) & ".default" & pFile.Extension)
        Dim lArguments As String = $"-y -hide_banner -i ""{pFile.FullName}"" -map 0 -map -0:d -c copy -disposition:a 0 -disposition:a:{pStreamNo} default ""{lTemp}"""
        If RunProcessAndWait(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), lArguments) = 0 AndAlso File.Exists(lTemp) Then
            FileIO.FileSystem.MoveFile(lTemp, pFile.FullName, True)
            _CurrentFefaultAudioStream = pStreamNo
        Else
            If File.Exists(lTemp) Then File.Delete(lTemp)
            XtraMessageBox.Show("Could not change the default audio stream of " & pFile.Name)
        End If
    End Sub

#End Region

End Class
