Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors

''' <summary>
''' M3U playlist editor. Tracks are added from files, a dropped folder, an opened playlist or the
''' Media File Manager (AddNewSongToPlayList); the playlist is saved with the path form chosen in
''' frmPlaylistPreferences (absolute, absolute without drive, or relative to the playlist; forward
''' slashes), and the listed files can be copied to a folder, re-tagged, renumbered and renamed as
''' those preferences say.
''' </summary>
Public Class frmPlayList2
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private mdtTracks As DataTable
    Private _LastFolderSelected As String = ""
    Private Const mSupportedFileTypes As String = ".flac .mp3 .wav .m4a .mp4 .mkv .mka .dsf .ape .ogg .opus .wv .aiff .wma"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        mdtTracks = New DataTable("Tracks")
        With mdtTracks.Columns
            .Add("No", GetType(Integer))
            .Add("Artist", GetType(String))
            .Add("Title", GetType(String))
            .Add("PlayTime", GetType(String))
            .Add("PlayTimeSecs", GetType(Integer))
            .Add("FileName", GetType(String))
        End With
        GridControl1.DataSource = mdtTracks
    End Sub

    Private Sub frmPlayList2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        _LastFolderSelected = ConfigManager.Read("PLLastFolder", "")
        With GridView1
            .Columns("PlayTimeSecs").Visible = False
            .Columns("No").Width = 40
            .Columns("PlayTime").Caption = "Time"
            .Columns("PlayTime").Width = 60
            .Columns("FileName").Caption = "File"
        End With
        EnableDisableControls()
    End Sub

    Private Sub frmPlayList2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ConfigManager.Write("PLLastFolder", _LastFolderSelected)
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    ''' <summary>Adds one track at the end of the playlist (e.g. from the Media File Manager).</summary>
    Public Sub AddNewSongToPlayList(pFilePath As String)
        If Me.InvokeRequired Then
            Me.Invoke(Sub() AddNewSongToPlayList(pFilePath))
            Return
        End If
        If Not File.Exists(pFilePath) Then Exit Sub
        AddTrack(pFilePath)
        EnableDisableControls()
    End Sub

#Region "Adding and ordering"

    Private Sub AddTrack(pFilePath As String, Optional pArtist As String = "", Optional pTitle As String = "", Optional pPlayTimeSecs As Integer = -1)
        Dim lArtist As String = pArtist
        Dim lTitle As String = pTitle
        Dim lSecs As Integer = pPlayTimeSecs
        If File.Exists(pFilePath) AndAlso (lTitle = "" OrElse lSecs < 0) Then
            Try
                Using lTagFile As TagLib.File = TagLib.File.Create(pFilePath)
                    If lArtist = "" Then lArtist = If(lTagFile.Tag.FirstPerformer, "")
                    If lTitle = "" Then lTitle = If(lTagFile.Tag.Title, "")
                    If lSecs < 0 AndAlso ConfigManager.ReadBoolean("PLGetFilePlayTime", True) Then
                        lSecs = CInt(lTagFile.Properties.Duration.TotalSeconds)
                    End If
                End Using
            Catch ex As Exception
                ' A file TagLib cannot read is listed under its file name.
            End Try
        End If
        If lTitle = "" Then lTitle = Path.GetFileNameWithoutExtension(pFilePath)

        Dim lRow As DataRow = mdtTracks.NewRow
        lRow("No") = mdtTracks.Rows.Count + 1
        lRow("Artist") = lArtist
        lRow("Title") = lTitle
        lRow("PlayTimeSecs") = Math.Max(lSecs, 0)
        lRow("PlayTime") = If(lSecs > 0, TimeSpan.FromSeconds(lSecs).ToString("m\:ss"), "")
        lRow("FileName") = pFilePath
        mdtTracks.Rows.Add(lRow)
    End Sub

    Private Sub AddFiles(pFiles As IEnumerable(Of String))
        For Each lFile In pFiles
            If Directory.Exists(lFile) Then
                AddFiles(Directory.GetFiles(lFile).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase))
            ElseIf Path.GetExtension(lFile).ToLower = ".m3u" OrElse Path.GetExtension(lFile).ToLower = ".m3u8" Then
                LoadPlaylist(lFile)
            ElseIf Path.GetExtension(lFile) <> "" AndAlso mSupportedFileTypes.Contains(Path.GetExtension(lFile).ToLower) Then
                AddTrack(lFile)
            End If
        Next
        EnableDisableControls()
    End Sub

    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        Using lDialog As New OpenFileDialog
            lDialog.Multiselect = True
            lDialog.Filter = "Audio and Video Files|*.flac;*.mp3;*.wav;*.m4a;*.mp4;*.mkv;*.mka;*.dsf;*.ape;*.ogg;*.opus;*.wv;*.aiff;*.wma|All Files|*.*"
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then lDialog.InitialDirectory = _LastFolderSelected
            If lDialog.ShowDialog(Me) = DialogResult.OK Then
                _LastFolderSelected = Path.GetDirectoryName(lDialog.FileNames(0))
                AddFiles(lDialog.FileNames)
            End If
        End Using
    End Sub

    Private Sub GridControl1_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub GridControl1_DragDrop(sender As Object, e As DragEventArgs) Handles GridControl1.DragDrop
        Dim lFiles As String() = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If lFiles IsNot Nothing Then AddFiles(lFiles)
    End Sub

    Private Function SelectedRows() As List(Of DataRow)
        Return GridView1.GetSelectedRows().Where(Function(h) h >= 0).Select(Function(h) GridView1.GetDataRow(h)).Where(Function(r) r IsNot Nothing).ToList
    End Function

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each lRow In SelectedRows()
            mdtTracks.Rows.Remove(lRow)
        Next
        Renumber()
        EnableDisableControls()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        mdtTracks.Clear()
        txtPlaylistName.Text = ""
        EnableDisableControls()
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        MoveFocusedRow(-1)
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        MoveFocusedRow(1)
    End Sub

    Private Sub MoveFocusedRow(pStep As Integer)
        Dim lRow As DataRow = GridView1.GetDataRow(GridView1.FocusedRowHandle)
        If lRow Is Nothing Then Exit Sub
        Dim lIndex As Integer = mdtTracks.Rows.IndexOf(lRow)
        Dim lNewIndex As Integer = lIndex + pStep
        If lNewIndex < 0 OrElse lNewIndex >= mdtTracks.Rows.Count Then Exit Sub
        ' A DataRow cannot be moved, so its values are re-inserted at the new position.
        Dim lValues As Object() = lRow.ItemArray
        mdtTracks.Rows.RemoveAt(lIndex)
        Dim lNewRow As DataRow = mdtTracks.NewRow
        lNewRow.ItemArray = lValues
        mdtTracks.Rows.InsertAt(lNewRow, lNewIndex)
        Renumber()
        GridView1.FocusedRowHandle = lNewIndex
    End Sub

    Private Sub Renumber()
        For i As Integer = 0 To mdtTracks.Rows.Count - 1
            mdtTracks.Rows(i)("No") = i + 1
        Next
        GridView1.RefreshData()
    End Sub

    Private Sub EnableDisableControls()
        Dim lHasTracks As Boolean = mdtTracks.Rows.Count > 0
        btnSavePlaylist.Enabled = lHasTracks
        btnCopyFiles.Enabled = lHasTracks
        btnRemove.Enabled = lHasTracks
        btnClear.Enabled = lHasTracks
        btnMoveUp.Enabled = lHasTracks
        btnMoveDown.Enabled = lHasTracks
        lblInfo.Text = mdtTracks.Rows.Count & " tracks"
    End Sub

#End Region

#Region "M3U files"

    Private Sub btnOpenPlaylist_Click(sender As Object, e As EventArgs) Handles btnOpenPlaylist.Click
        Using lDialog As New OpenFileDialog
            lDialog.Filter = "Playlists (*.m3u;*.m3u8)|*.m3u;*.m3u8"
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then lDialog.InitialDirectory = _LastFolderSelected
            If lDialog.ShowDialog(Me) = DialogResult.OK Then
                mdtTracks.Clear()
                LoadPlaylist(lDialog.FileName)
                EnableDisableControls()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Reads an M3U (plain or extended). Relative entries are resolved against the playlist's
    ''' folder; "#EXTINF:secs,Artist - Title" gives the time and names.
    ''' </summary>
    Private Sub LoadPlaylist(pPlaylistFile As String)
        Dim lFolder As String = Path.GetDirectoryName(pPlaylistFile)
        _LastFolderSelected = lFolder
        txtPlaylistName.Text = Path.GetFileNameWithoutExtension(pPlaylistFile)
        Dim lSecs As Integer = -1
        Dim lArtist As String = ""
        Dim lTitle As String = ""
        For Each lLine In File.ReadAllLines(pPlaylistFile, Encoding.UTF8)
            Dim lText As String = lLine.Trim
            If lText = "" Then Continue For
            If lText.StartsWith("#EXTINF:", StringComparison.OrdinalIgnoreCase) Then
                Dim lInfo As String = lText.Substring(8)
                Dim lComma As Integer = lInfo.IndexOf(","c)
                If lComma > 0 Then
                    Integer.TryParse(lInfo.Substring(0, lComma), lSecs)
                    Dim lName As String = lInfo.Substring(lComma + 1)
                    Dim lDash As Integer = lName.IndexOf(" - ")
                    If lDash > 0 Then
                        lArtist = lName.Substring(0, lDash)
                        lTitle = lName.Substring(lDash + 3)
                    Else
                        lTitle = lName
                    End If
                End If
                Continue For
            End If
            If lText.StartsWith("#") Then Continue For

            Dim lPath As String = lText.Replace("/", Path.DirectorySeparatorChar).Replace("\", Path.DirectorySeparatorChar)
            If Not Path.IsPathRooted(lPath) Then lPath = Path.GetFullPath(Path.Combine(lFolder, lPath))
            AddTrack(lPath, lArtist, lTitle, lSecs)
            lSecs = -1
            lArtist = ""
            lTitle = ""
        Next
    End Sub

    Private Sub btnSavePlaylist_Click(sender As Object, e As EventArgs) Handles btnSavePlaylist.Click
        Using lDialog As New SaveFileDialog
            lDialog.Filter = "Playlists (*.m3u)|*.m3u|Playlists UTF-8 (*.m3u8)|*.m3u8"
            lDialog.FileName = If(txtPlaylistName.Text.Trim = "", "Playlist", txtPlaylistName.Text.Trim) & ".m3u"
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then lDialog.InitialDirectory = _LastFolderSelected
            If lDialog.ShowDialog(Me) = DialogResult.OK Then
                SavePlaylist(lDialog.FileName, GetTracks())
                _LastFolderSelected = Path.GetDirectoryName(lDialog.FileName)
                lblInfo.Text = "Saved: " & lDialog.FileName
            End If
        End Using
    End Sub

    Private Function GetTracks() As List(Of clsM3Utrack)
        Dim lTracks As New List(Of clsM3Utrack)
        For Each lRow As DataRow In mdtTracks.Rows
            lTracks.Add(New clsM3Utrack With {
                        .Artist = lRow("Artist").ToString,
                        .TrackName = lRow("Title").ToString,
                        .PlayTimeSecs = lRow("PlayTimeSecs").ToString,
                        .FileName = Path.GetFileName(lRow("FileName").ToString),
                        .FolderName = Path.GetDirectoryName(lRow("FileName").ToString)})
        Next
        Return lTracks
    End Function

    ''' <summary>
    ''' Writes an extended M3U with one #EXTINF line (seconds, "Artist - Title") per track and the
    ''' path in the form the preferences choose.
    ''' </summary>
    Private Sub SavePlaylist(pPlaylistFile As String, pTracks As List(Of clsM3Utrack))
        Dim lAbsolute As Boolean = ConfigManager.Read("PLPrefsAbsoluteOrRelative", "Absolute") = "Absolute"
        Dim lRemoveDrive As Boolean = ConfigManager.ReadBoolean("PLPrefsRemoveDrive", False)
        Dim lForwardSlashes As Boolean = ConfigManager.ReadBoolean("PLPrefsUseForwardSlashes", False)
        Dim lPlaylistFolder As String = Path.GetDirectoryName(Path.GetFullPath(pPlaylistFile))

        Dim lText As New StringBuilder("#EXTM3U" & vbCrLf)
        For Each lTrack In pTracks
            Dim lFullPath As String = Path.Combine(lTrack.FolderName, lTrack.FileName)
            Dim lName As String = If(lTrack.Artist <> "", lTrack.Artist & " - ", "") & lTrack.TrackName
            lText.Append("#EXTINF:" & If(lTrack.PlayTimeSecs = "" OrElse lTrack.PlayTimeSecs = "0", "-1", lTrack.PlayTimeSecs) & "," & lName & vbCrLf)
            lText.Append(PlaylistPath(lFullPath, lPlaylistFolder, lAbsolute, lRemoveDrive, lForwardSlashes) & vbCrLf)
        Next
        Dim lEncoding As Encoding = If(pPlaylistFile.ToLower.EndsWith(".m3u8"), New UTF8Encoding(False), Encoding.Default)
        File.WriteAllText(pPlaylistFile, lText.ToString, lEncoding)
    End Sub

    ''' <summary>
    ''' "C:\Music\A\1.flac" as "C:\Music\A\1.flac", "\Music\A\1.flac" (drive removed) or, for a
    ''' playlist in C:\Music\Lists, "..\A\1.flac"; backslashes become "/" when asked.
    ''' </summary>
    Private Function PlaylistPath(pFullPath As String, pPlaylistFolder As String, pAbsolute As Boolean, pRemoveDrive As Boolean, pForwardSlashes As Boolean) As String
        Dim lPath As String = pFullPath
        If pAbsolute Then
            If pRemoveDrive AndAlso lPath.Length > 1 AndAlso lPath(1) = ":"c Then lPath = lPath.Substring(2)
        Else
            Dim lFrom As New Uri(pPlaylistFolder.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar)
            Dim lTo As New Uri(pFullPath)
            lPath = Uri.UnescapeDataString(lFrom.MakeRelativeUri(lTo).ToString).Replace("/", "\")
        End If
        If pForwardSlashes Then lPath = lPath.Replace("\", "/")
        Return lPath
    End Function

#End Region

#Region "Copying"

    ''' <summary>
    ''' Copies the listed files into a folder, then applies the copy preferences to the copies:
    ''' album artist "Various Artists", title "Artist - Title", track number from the position,
    ''' album from the playlist name, a "NN - " number prefix, and a name from the tags. A playlist
    ''' of the copies is written beside them.
    ''' </summary>
    Private Sub btnCopyFiles_Click(sender As Object, e As EventArgs) Handles btnCopyFiles.Click
        Dim lDestination As String
        Using lDialog As New FolderBrowserDialog
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then lDialog.SelectedPath = _LastFolderSelected
            If lDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            lDestination = lDialog.SelectedPath
        End Using

        Dim lPlaylistName As String = If(txtPlaylistName.Text.Trim = "", "Playlist", txtPlaylistName.Text.Trim)
        Dim lReTagVarious As Boolean = ConfigManager.ReadBoolean("PLReTagVariousArtists", False)
        Dim lReTagTitle As Boolean = ConfigManager.ReadBoolean("PLReTagSongTitle", False)
        Dim lReTagTrackNo As Boolean = ConfigManager.ReadBoolean("PLReTagTrackNo", False)
        Dim lReTagAlbum As Boolean = ConfigManager.ReadBoolean("PLReTagAlbumName", False)
        Dim lReNumber As Boolean = ConfigManager.ReadBoolean("PLReNumberFiles", False)
        Dim lRename As Boolean = ConfigManager.ReadBoolean("PLRenameFiles", False)

        Dim lCopies As New List(Of clsM3Utrack)
        Dim lTracks As List(Of clsM3Utrack) = GetTracks()
        Dim lDigits As String = New String("0"c, Math.Max(2, lTracks.Count.ToString.Length))
        Cursor = Cursors.WaitCursor
        Try
            For i As Integer = 0 To lTracks.Count - 1
                Dim lTrack As clsM3Utrack = lTracks(i)
                Dim lSource As String = Path.Combine(lTrack.FolderName, lTrack.FileName)
                If Not File.Exists(lSource) Then Continue For
                Dim lExt As String = Path.GetExtension(lSource)
                Dim lBaseName As String = Path.GetFileNameWithoutExtension(lSource)
                If lRename Then lBaseName = If(lTrack.Artist <> "", lTrack.Artist & " - ", "") & lTrack.TrackName
                If lReNumber Then lBaseName = (i + 1).ToString(lDigits) & " - " & lBaseName
                For Each c In Path.GetInvalidFileNameChars()
                    lBaseName = lBaseName.Replace(c, "_"c)
                Next
                Dim lDest As String = Path.Combine(lDestination, lBaseName & lExt)
                lblInfo.Text = "Copying " & (i + 1) & " of " & lTracks.Count & ": " & lTrack.FileName
                Application.DoEvents()
                File.Copy(lSource, lDest, True)

                If lReTagVarious OrElse lReTagTitle OrElse lReTagTrackNo OrElse lReTagAlbum Then
                    Try
                        Using lTagFile As TagLib.File = TagLib.File.Create(lDest)
                            If lReTagVarious Then lTagFile.Tag.AlbumArtists = {"Various Artists"}
                            If lReTagTitle AndAlso lTrack.Artist <> "" Then lTagFile.Tag.Title = lTrack.Artist & " - " & lTrack.TrackName
                            If lReTagTrackNo Then
                                lTagFile.Tag.Track = CUInt(i + 1)
                                lTagFile.Tag.TrackCount = CUInt(lTracks.Count)
                            End If
                            If lReTagAlbum Then lTagFile.Tag.Album = lPlaylistName
                            lTagFile.Save()
                        End Using
                    Catch ex As Exception
                        XtraMessageBox.Show("Error tagging: " & lDest & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                lCopies.Add(New clsM3Utrack With {.Artist = lTrack.Artist, .TrackName = lTrack.TrackName, .PlayTimeSecs = lTrack.PlayTimeSecs,
                                                  .FileName = Path.GetFileName(lDest), .FolderName = lDestination})
            Next
            SavePlaylist(Path.Combine(lDestination, lPlaylistName & ".m3u"), lCopies)
            lblInfo.Text = "Copied " & lCopies.Count & " files to " & lDestination
        Catch ex As Exception
            XtraMessageBox.Show("Error copying files: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    Private Sub btnPreferences_Click(sender As Object, e As EventArgs) Handles btnPreferences.Click
        Using lPrefs As New frmPlaylistPreferences
            lPrefs.ShowDialog(Me)
        End Using
        ' The preferences are stored by their screen and read again when used.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub
End Class
