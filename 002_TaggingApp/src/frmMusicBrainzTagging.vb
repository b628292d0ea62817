' Looks up an album on MusicBrainz, either by artist and album title or by release ID, and lets
' the user pick one of the returned releases, review and edit its track list, and optionally pull
' cover and disc art from fanart.tv. The result goes back as a clsMusicBrainzRelease or as a list
' of chapter lengths. A search in btnFind_Click fills _ReleaseList through the ReleaseFound event.
' Selecting a release then loads CurrentRelease, and GetAlbumTracks turns it into rows of
' lbxTracks. Artwork takes its own path: GetReleaseAlbumArt raises FanartTvAlbumFound, whose
' handler queues GetReleaseCoverArt to fill the two gallery groups. The shared flags _IsLoading
' and _IsDoingWebSearch make handlers ignore selection events while lists are being rebuilt.
Imports System.IO
Imports System.Net.Http
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FanartTv.Music
Imports FanartTv.Types

''' <summary>
''' Dialog form. Callers set the write-only properties before showing it and read SelectedRelease or
''' ChapterLengthsList only after a DialogResult of OK.
''' </summary>
Public Class frmMusicBrainzTagging
    Private ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Declared WithEvents so its ArtistFound and ReleaseFound events reach the handlers below. It
    ''' is replaced by a new instance on release-ID searches, and GetAlbumRelease creates one only
    ''' when none exists yet.
    ''' </summary>
    Private WithEvents MusicBrainzLookup As clsMusicBrainz
    ''' <summary>
    ''' The release whose tracks are shown. It is set by a release-ID lookup, by GetAlbumRelease and
    ''' by the release selection handler, and it is reset to Nothing at the start of each search.
    ''' </summary>
    Private CurrentRelease As clsMusicBrainzRelease
    Private _ChapterLengthsList As List(Of Integer)
    ''' <summary>
    ''' When True, btnCopyTracks returns the track lengths of the first disc instead of building a
    ''' release.
    ''' </summary>
    Private _InCreateChaptersMode As Boolean = False
    ''' <summary>
    ''' Bound as the data source of lbxReleases in the constructor, so it is cleared and appended to
    ''' rather than replaced.
    ''' </summary>
    Private _ReleaseList As New List(Of clsListBoxRelease)
    Private _ArtistsList As New List(Of ArtistMBInfo)
    Private _LastArtistID As String = ""
    Private _IsVariousArtists As Boolean = False
    Private _ArtistID As String = ""
    ''' <summary>
    ''' Guard read by the gallery, disc and release handlers. The Load event sets it to True, and it
    ''' stays True until btnFind_Click clears it, so those handlers do nothing before the first
    ''' search.
    ''' </summary>
    Private _IsLoading As Boolean
    Private _AllowShowHideArtwork As Boolean = False
    ''' <summary>
    ''' Tracks whether the form is at full width with the gallery visible. It decides whether a
    ''' release selection also fetches artwork.
    ''' </summary>
    Private _ArtworkIsShowing As Boolean = False
    Private _TempFolder As String
    ''' <summary>
    ''' True only while btnFind_Click awaits a title search. During that time, release and disc
    ''' selection events and GetAlbumTracks return at once.
    ''' </summary>
    Private _IsDoingWebSearch As Boolean = False
    ''' <summary>
    ''' Holds a release group ID, not a release ID. btnShowHideArtwork_Click uses it to fetch
    ''' artwork when the gallery is reopened.
    ''' </summary>
    Private _SelectedReleaseID As String = ""
    Private mArtist As String
    Private mShowFirstGenreOnly As Boolean = True
    Private mUseFirstReleaseYear As Boolean = True
    Private mCurrenFanartTvAlbum As Album = Nothing
    Public Event FanartTvAlbumFound(pFanartTvAlbum As Album)
    Private mAlbum As String
    Private mSelectedRelease As clsMusicBrainzRelease = Nothing
    Private _CurrentAlbumFolder As String = ""
    Private _MUSICBRAINZ_RELEASEID As String = ""
    Private _ReleaseFormat As String = ""

    ''' <summary>
    ''' Runs when GetReleaseAlbumArt raises the event. BeginInvoke posts the download loop to the
    ''' form's message queue, so it starts after the current handler returns instead of inside the
    ''' raising call.
    ''' </summary>
    Private Sub frmShowAlbumArt_FanartTvAlbumFound(pFanartTvAlbum As Album) Handles Me.FanartTvAlbumFound
        mCurrenFanartTvAlbum = pFanartTvAlbum
        Me.BeginInvoke(New Action(Sub() GetReleaseCoverArt(mCurrenFanartTvAlbum)))
    End Sub

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property Artist As String
        Set(value As String)
            ' Both the stored value and the text box get the trimmed text. btnFind_Click later
            ' overwrites mArtist with whatever the text box holds.
            mArtist = value.Trim
            Me.txtArtist.Text = value.Trim
        End Set
    End Property

    Public WriteOnly Property Album As String
        Set(value As String)
            ' The untouched trimmed title stays in mAlbum, while the text box shows the version
            ' returned by modUtils.RemoveBracketedText. Only the text box feeds the search.
            mAlbum = value.Trim
            Me.TextAlbum.Text = modUtils.RemoveBracketedText(mAlbum)
        End Set
    End Property

    Public ReadOnly Property SelectedRelease As clsMusicBrainzRelease
        Get
            Return mSelectedRelease
        End Get
    End Property

    Public WriteOnly Property CurrentAlbumFolder As String
        Set(value As String)
            ' Target folder for folder.jpg and discart.png when the user double-clicks artwork. If
            ' it is left empty, the art is kept on CurrentRelease but not written to disk.
            _CurrentAlbumFolder = value
        End Set
    End Property

    Public WriteOnly Property MUSICBRAINZ_RELEASEID As String
        Set(value As String)
            ' Consumed by the next click of Find, which searches this ID and then clears it. It
            ' takes priority over whatever is in the album box.
            _MUSICBRAINZ_RELEASEID = value
        End Set
    End Property

    Public WriteOnly Property ReleaseFormat As String
        Set(value As String)
            _ReleaseFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Only a True value changes the buttons. Setting False later leaves the editing button
    ''' disabled and the Copy Chapters caption in place.
    ''' </summary>
    Public WriteOnly Property CreateChapterMode As Boolean
        Set(value As Boolean)
            _InCreateChaptersMode = value
            If value = True Then
                Me.btnCopyTracksToEdit.Enabled = False
                Me.btnCopyTracks.Text = "Copy Chapters"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless the dialog closed through btnCopyTracks in chapter mode.
    ''' </summary>
    Public ReadOnly Property ChapterLengthsList As List(Of Integer)
        Get
            Return _ChapterLengthsList
        End Get
    End Property

    Public Sub New(Optional pAllowShowHideArtwork As Boolean = False, Optional pHideArtworkOnOpen As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Set here and again in Load, so that selection events raised while the controls are being
        ' bound are ignored.
        _IsLoading = True

        Me.btnCopyTracksToEdit.Parent = Me.gpctrlAlbumInfo

        Try
            ' Settings are read inside the Try. If the store cannot be opened, the field defaults
            ' stay: both checkboxes' flags True, and _ReleaseFormat as the ReleaseFormat property
            ' or the initializer left it.
            ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
            mShowFirstGenreOnly = ConfigManager.ReadBoolean("ShowFirstGenreOnly", True)
            Me.chkShowFirstGenreOnly.Checked = mShowFirstGenreOnly

            mUseFirstReleaseYear = ConfigManager.ReadBoolean("UseFirstReleaseYear", True)
            Me.chkUseFirstReleaseYear.Checked = mUseFirstReleaseYear

            _ReleaseFormat = ConfigManager.Read("UseReleaseFormat", "Blu-ray")
            ' An empty stored format is shown as All. btnFind_Click maps All back to an empty
            ' filter before searching.
            If _ReleaseFormat = "" Then
                _ReleaseFormat = "All"
            End If
            Me.cboReleaseFormat.Text = _ReleaseFormat

        Catch ex As Exception

        End Try

        Me.lbxReleases.AllowHtmlDraw = DefaultBoolean.True
        Me.lbxReleases.ItemAutoHeight = True
        Me.lbxReleases.DataSource = _ReleaseList
        Me.lbxReleases.DisplayMember = "ReleaseName"

        ' Starts with an empty list so the DataSource.Count reads elsewhere have an object to
        ' count before any release is loaded.
        Dim TracksList As New List(Of clsListBoxTrack)
        Me.lbxTracks.DataSource = TracksList
        Me.lbxTracks.ItemAutoHeight = True

        Me.GalleryControl1.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        Me.GalleryControl1.Gallery.ImageSize = New System.Drawing.Size(180, 180)
        Me.GalleryControl1.Gallery.ShowItemText = True
        ' Group order matters: index 0 is Covers and index 1 is Disc Art. The artwork loader,
        ' btnClear_Click and the double-click handler address them by that index or caption.
        Dim AlbumCoverGalleryGroup As New GalleryItemGroup
        AlbumCoverGalleryGroup.Caption = "Covers"
        Me.GalleryControl1.Gallery.Groups.Add(AlbumCoverGalleryGroup)
        Dim DiscArtGalleryGroup As New GalleryItemGroup
        DiscArtGalleryGroup.Caption = "Disc Art"
        Me.GalleryControl1.Gallery.Groups.Add(DiscArtGalleryGroup)

        _AllowShowHideArtwork = pAllowShowHideArtwork
        If _AllowShowHideArtwork = False Then
            Me.btnShowHideArtwork.Visible = False
            ' The width is set to twice the group's left margin plus its width, giving equal
            ' margins around the album panel and cutting off the gallery to its right.
            Me.Width = Me.gpctrlAlbumInfo.Left * 2 + Me.gpctrlAlbumInfo.Width
            _ArtworkIsShowing = False
        Else
            Me.btnShowHideArtwork.Visible = True
            Me.btnShowHideArtwork.Text = "<< Hide Artwork"
            Me.Width = 1208
            _ArtworkIsShowing = True
        End If

        ' This check runs after the one above, so its width and _ArtworkIsShowing are the values
        ' that remain when the form opens.
        If pHideArtworkOnOpen = True Then
            Me.Width = Me.gpctrlAlbumInfo.Left * 2 + Me.gpctrlAlbumInfo.Width
            Me.btnShowHideArtwork.Text = "Show Artwork>>"
            _ArtworkIsShowing = False
        Else
            Me.Width = 1208
            _ArtworkIsShowing = True
        End If

        Me.lblNoOfTracks.Text = ""

    End Sub

    Private Sub frmMusicBrainzTagging_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _IsLoading = True
    End Sub

    ''' <summary>
    ''' Called once per artist the lookup reports. Each call appends to _ArtistsList, and _ArtistID
    ''' ends up holding the last reported ID.
    ''' </summary>
    Private Sub MusicBrainzLookup_ArtistFound(pArtist As String, pCountry As String, pDisambiguation As String, pID As String) Handles MusicBrainzLookup.ArtistFound
        Me._ArtistID = pID.Trim
        Dim artist As New ArtistMBInfo(pArtist, pCountry, pDisambiguation, Me._ArtistID)
        Me._ArtistsList.Add(artist)
    End Sub

    ''' <summary>
    ''' Called once per release the lookup reports. It enables the release, album and copy controls
    ''' and appends one row to the bound release list.
    ''' </summary>
    Private Sub MusicBrainzLookup_ReleaseFound(pArtist As String, pReleaseName As String, pDate As String, pFormat As String, pID As String, pReleaseGroupID As String, pArtistID As String) Handles MusicBrainzLookup.ReleaseFound
        Me.lbxReleases.Enabled = True
        Me.gpctrlAlbumInfo.Enabled = True
        Me.btnCopyTracks.Enabled = True
        Me._ArtistID = pArtistID

        Dim release As New clsListBoxRelease
        release.ReleaseName = pReleaseName
        release.ReleaseDate = pDate
        release.Type = pFormat
        release.ReleaseID = pID
        release.ReleaseGroupID = pReleaseGroupID
        release.ArtistID = pArtistID
        Me._ReleaseList.Add(release)

    End Sub

    ''' <summary>
    ''' Takes a 1-based disc number and converts it to the 0-based Discs index. For example, disc 1
    ''' reads Discs(0).
    ''' </summary>
    Private Sub GetAlbumTracks(Optional pDiscNo As Integer = 1)

        ' During a title search, CurrentRelease is being replaced, so the track list is not
        ' rebuilt until the search ends.
        If Me._IsDoingWebSearch = True Then
            Exit Sub
        End If

        Me._IsLoading = True

        Dim discNo As Integer = pDiscNo - 1

        Try
            If Me.CurrentRelease IsNot Nothing Then

                Me.txtGenre.Text = Me.CurrentRelease.Genre

                Me.lbxDiscs.Items.Clear()

                Dim trackArtist As String

                ' Stored in the field so that lbxDiscs_SelectedIndexChanged can format later disc
                ' switches the same way without rescanning.
                Me._IsVariousArtists = CheckIfVariousArtists(Me.CurrentRelease)

                ' The disc picker is shown only for multi-disc releases, listing each disc as its
                ' number followed by its format.
                If Me.CurrentRelease.Discs.Count > 1 Then
                    Me.lbxDiscs.Visible = True
                    Me.lblDiscs.Visible = True
                    For Each disc As clsDisc In Me.CurrentRelease.Discs
                        Me.lbxDiscs.Items.Add(disc.DiscNo & " " & disc.Format)
                    Next
                Else
                    Me.lbxDiscs.Visible = False
                    Me.lblDiscs.Visible = False
                End If

                If Me.CurrentRelease.Discs.Count > 0 Then
                    Dim trackslist As New List(Of clsListBoxTrack)

                    If Me.CurrentRelease.Discs(discNo).Tracks.Count > 0 Then
                        Me.ClearLbxTracks()
                        For i = 0 To Me.CurrentRelease.Discs(discNo).Tracks.Count - 1
                            Dim track As New clsListBoxTrack
                            trackArtist = Me.CurrentRelease.Discs(discNo).Tracks(i).Artist

                            If Me._IsVariousArtists Then
                                track.TrackName = Me.CurrentRelease.Discs(discNo).Tracks(i).Title
                                track.Artist = trackArtist
                            Else
                                track.TrackName = Me.CurrentRelease.Discs(discNo).Tracks(i).Title
                                track.Artist = Me.CurrentRelease.Discs(discNo).Tracks(i).Artist
                            End If

                            track.Length = Me.CurrentRelease.Discs(discNo).Tracks(i).Length

                            trackslist.Add(track)
                        Next
                    End If

                    ' A new list is assigned rather than filling the old one. If the chosen disc
                    ' has no tracks, trackslist stays empty and is still bound.
                    Me.lbxTracks.DataSource = trackslist

                Else
                    Me.lblNoOfTracks.Text = "0"
                End If

            End If

            ' The count label and the edit button follow the bound list. The button is only ever
            ' enabled here, never disabled.
            Me.lblNoOfTracks.Text = Me.lbxTracks.DataSource.Count

            If Me.lbxTracks.DataSource.Count > 0 Then
                Me.btnCopyTracksToEdit.Enabled = True
            End If

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in GetAlbumTracks: " & ex.Message)

        End Try

        ' Reached even after an error, because the Catch only shows a message. Selection handlers
        ' are therefore unblocked again.
        Me._IsLoading = False

    End Sub

    ''' <summary>
    ''' Counts distinct track artists across all discs and answers True as soon as there are three.
    ''' For example, artists A, B, A, C return True at C, while a release with only A and B returns
    ''' False.
    ''' </summary>
    Private Function CheckIfVariousArtists(pCurrentRelease As clsMusicBrainzRelease) As Boolean
        If pCurrentRelease Is Nothing Then Return False
        Dim DiscArtistsList As New List(Of String)
        If CurrentRelease.Discs.Count > 0 Then
            For i = 0 To CurrentRelease.Discs.Count - 1
                For ii = 0 To CurrentRelease.Discs(i).Tracks.Count - 1
                    Dim TrackArtist As String = CurrentRelease.Discs(i).Tracks(ii).Artist
                    If DiscArtistsList.Contains(TrackArtist) = False Then
                        DiscArtistsList.Add(TrackArtist)
                    End If
                    If DiscArtistsList.Count > 2 Then 'Speed up the process
                        Return True
                    End If
                Next
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only items tagged Download react. Items in the Covers group become CurrentRelease.CovertArt
    ''' and folder.jpg, saved as JPEG. Items in the other group become DiscArt and discart.png,
    ''' saved as PNG.
    ''' </summary>
    Private Sub GalleryControlClient1_MouseDoubleClick(sender As Object, e As GalleryItemClickEventArgs) Handles GalleryControl1.Gallery.ItemDoubleClick
        If _IsLoading Then Exit Sub
        If CurrentRelease Is Nothing Then Exit Sub

        Try
            If e.Item.GalleryGroup.Caption = "Covers" Then
                If e.Item.Tag = "Download" Then
                    CurrentRelease.CovertArt = e.Item.ImageOptions.Image
                    If _CurrentAlbumFolder = "" Then Exit Sub
                    If Directory.Exists(_CurrentAlbumFolder) Then
                        ' An existing file is deleted before saving, so each double-click replaces
                        ' the previous choice.
                        If File.Exists(Path.Combine(_CurrentAlbumFolder, "folder.jpg")) Then
                            File.Delete(Path.Combine(_CurrentAlbumFolder, "folder.jpg"))
                        End If
                        e.Item.ImageOptions.Image.Save(Path.Combine(_CurrentAlbumFolder, "folder.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                    End If
                End If
            Else
                If e.Item.Tag = "Download" Then
                    CurrentRelease.DiscArt = e.Item.ImageOptions.Image
                    If _CurrentAlbumFolder = "" Then Exit Sub
                    If Directory.Exists(_CurrentAlbumFolder) Then
                        If File.Exists(Path.Combine(_CurrentAlbumFolder, "discart.png")) Then
                            File.Delete(Path.Combine(_CurrentAlbumFolder, "discart.png"))
                        End If
                        e.Item.ImageOptions.Image.Save(Path.Combine(_CurrentAlbumFolder, "discart.png"), System.Drawing.Imaging.ImageFormat.Png)
                    End If
                End If
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in Saving Art to the album folder: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing array or for bytes that cannot be decoded as an image.
    ''' </summary>
    Public Function GetImageFromByteArray(pByteArray() As Byte) As Image
        If pByteArray Is Nothing Then Return Nothing
        Dim outImage As Image = Nothing
        Try
            Using ms = New MemoryStream(pByteArray)
                outImage = Image.FromStream(ms)
                Return outImage
            End Using
        Catch ex As Exception
            'No action needed
        End Try

        Return outImage
    End Function

    ''' <summary>
    ''' Encodes the image in its own RawFormat. Any failure, including a Nothing image, returns
    ''' Nothing.
    ''' </summary>
    Public Function GetByteArrayFromImage(pImage As Image) As Byte()
        Try
            Using MS = New MemoryStream()
                pImage.Save(MS, pImage.RawFormat)
                Return MS.ToArray()
            End Using
        Catch ex As Exception
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Builds the dialog's result from the edited list box rows rather than from CurrentRelease's
    ''' tracks, so deletions and edits made in the dialog are what the caller receives.
    ''' </summary>
    Private Sub btnCopyTracks_Click(sender As Object, e As EventArgs) Handles btnCopyTracks.Click
        If _IsLoading OrElse CurrentRelease Is Nothing Then Exit Sub

        ' In chapter mode, the lengths of the first disc's tracks are returned in order, and
        ' settings are not saved.
        If _InCreateChaptersMode Then
            _ChapterLengthsList = New List(Of Integer)
            For Each track As clsTrack In CurrentRelease.Discs(0).Tracks
                _ChapterLengthsList.Add(track.Length)
            Next
            mSelectedRelease = CurrentRelease
            MyBase.DialogResult = DialogResult.OK
            Me.Close()
            Exit Sub
        End If

        Dim tmpRelease As New clsMusicBrainzRelease
        tmpRelease.AlbumArtist = mArtist
        tmpRelease.AlbumName = Me.TextAlbum.Text.Trim
        tmpRelease.Year = Me.txtYear.Text
        tmpRelease.Genre = Me.txtGenre.Text.Trim
        tmpRelease.Musicbrainz_ArtistID = Me._ArtistID
        tmpRelease.Musicbrainz_AlbumArtistID = Me._ArtistID
        tmpRelease.Musicbrainz_ReleaseID = Me.CurrentRelease.Musicbrainz_ReleaseID
        tmpRelease.Musicbrainz_ReleaseGroupID = Me.CurrentRelease.Musicbrainz_ReleaseGroupID

        tmpRelease.CovertArt = Me.CurrentRelease.CovertArt
        tmpRelease.DiscArt = Me.CurrentRelease.DiscArt
        ' Every row ends up on a single disc numbered 1, even when the source release had several
        ' discs. Tracks are renumbered from 1 in list order.
        Dim tmpDisc As New clsDisc
        tmpDisc.DiscNo = 1
        Dim trackno As Integer = 1
        For Each item As clsListBoxTrack In Me.lbxTracks.DataSource
            Dim tmpTrack As New clsTrack
            tmpTrack.TracNo = trackno
            tmpTrack.Title = item.TrackName

            ' A row without an artist falls back to the searched artist name. Both branches attach
            ' the same _ArtistID.
            If item.Artist = "" Then
                tmpTrack.Artist = mArtist
                tmpTrack.Musicbrainz_ArtistID = Me._ArtistID
            Else
                tmpTrack.Artist = item.Artist
                tmpTrack.Musicbrainz_ArtistID = Me._ArtistID
            End If

            tmpDisc.Tracks.Add(tmpTrack)
            trackno += 1
        Next

        tmpRelease.Discs.Add(tmpDisc)

        mSelectedRelease = tmpRelease

        ' The checkbox choices and the release format filter are written to the settings store
        ' only on this path. Failures to save do not stop the dialog from closing.
        Try
            gShowOnlyFirstGenre = mShowFirstGenreOnly
            ConfigManager.Write("ShowFirstGenreOnly", CStr(mShowFirstGenreOnly))
            gUseFirstReleaseYear = mUseFirstReleaseYear
            ConfigManager.Write("UseFirstReleaseYear", CStr(mUseFirstReleaseYear))
            ConfigManager.Write("UseReleaseFormat", Me.cboReleaseFormat.Text)
            ConfigManager.Persist()
        Catch ex As Exception
            'No action needed
        End Try

        MyBase.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnGenre_Click(sender As Object, e As EventArgs) Handles btnGenre.Click
        Using frm As New frmSelectGenre
            frm.ShowDialog(Me)
            ' Cancel or the close box leave no genre, and then txtGenre keeps its text.
            If frm.SelectedGenre <> "" Then
                Me.txtGenre.Text = frm.SelectedGenre
            End If
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The selection is copied first because removing items from the data source changes
    ''' SelectedItems while it is being enumerated.
    ''' </summary>
    Private Sub lbxTracks_KeyDown(sender As Object, e As KeyEventArgs) Handles lbxTracks.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If Me.lbxTracks.SelectedItems.Count > 0 Then
                    Dim selected As New ArrayList()
                    For Each item As clsListBoxTrack In Me.lbxTracks.SelectedItems
                        selected.Add(item)
                    Next
                    For Each sP As clsListBoxTrack In selected
                        Me.lbxTracks.DataSource.Remove(sP)
                    Next
                End If
                Me.lblNoOfTracks.Text = Me.lbxTracks.DataSource.Count
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds a fresh empty list instead of clearing the current one, so a list already handed out
    ''' as a data source is left unchanged.
    ''' </summary>
    Private Sub ClearLbxTracks()
        Dim TracksList As New List(Of clsListBoxTrack)
        Me.lbxTracks.DataSource = TracksList
        Me.lblNoOfTracks.Text = "0"
    End Sub

    ''' <summary>
    ''' Turns the track rows into text for the editor, one line per track. When rows have more than
    ''' one distinct artist, a row with an artist and without " - " in its name is written as the
    ''' name right-aligned in 60 characters and cut to 60, then "|" and the artist. For example,
    ''' "Song" becomes 56 spaces, "Song", "|Artist".
    ''' </summary>
    Private Sub btnCopyTracksToEdit_Click(sender As Object, e As EventArgs) Handles btnCopyTracksToEdit.Click
        Dim rte As New frmRichTextConvertAndEdit("")
        Dim tmpString As String = ""
        Dim artistsList As New List(Of String)
        Dim IsVariousArtists As Boolean = False

        For Each item As clsListBoxTrack In Me.lbxTracks.DataSource
            artistsList.Add(item.Artist)
        Next
        If artistsList.Distinct.Count > 1 Then IsVariousArtists = True

        For Each item As clsListBoxTrack In Me.lbxTracks.DataSource

            If item.Artist = "" Then
                If tmpString = "" Then
                    tmpString = item.TrackName
                Else
                    tmpString = tmpString & vbCrLf & item.TrackName
                End If
            Else
                ' A name already containing " - ", as built by the disc switch for various
                ' artists, is written alone without the artist column.
                If item.TrackName.Contains(" - ") = False Then
                    If tmpString = "" Then
                        If IsVariousArtists Then
                            tmpString = item.TrackName.PadLeft(60).Substring(0, 60) & "|" & item.Artist
                        Else
                            tmpString = item.TrackName
                        End If
                    Else
                        If IsVariousArtists Then
                            tmpString = tmpString & vbCrLf & item.TrackName.PadLeft(60).Substring(0, 60) & "|" & item.Artist
                        Else
                            tmpString = tmpString & vbCrLf & item.TrackName
                        End If
                    End If
                Else
                    If tmpString = "" Then
                        tmpString = item.TrackName
                    Else
                        tmpString = tmpString & vbCrLf & item.TrackName
                    End If
                End If

            End If
        Next

        rte.MemoEdit1.Text = tmpString
        rte.MemoEdit1.DeselectAll()
        ' Any result other than Cancel rebuilds the list. The text is parsed from the clipboard,
        ' not from MemoEdit1, so whatever the editor leaves on the clipboard becomes the track
        ' list.
        If rte.ShowDialog(Me) <> DialogResult.Cancel Then
            Me.ClearLbxTracks()

            Dim TrackList As New List(Of clsListBoxTrack)

            Using sr As New StringReader(Clipboard.GetText)
                While sr.Peek <> -1
                    ' Each line becomes one track, including blank lines, which give a track with
                    ' an empty name.
                    Dim strLine As String = sr.ReadLine().ToString.Trim
                    Dim listItem As New clsListBoxTrack()
                    If strLine.Contains("|") Then
                        ' Text before the first "|" is the name and text after it is the artist,
                        ' both trimmed, which strips the padding added above. Anything after a
                        ' second "|" is dropped.
                        Dim leftAndRight() As String = strLine.Split("|", StringSplitOptions.None)
                        If leftAndRight.Count > 1 Then
                            listItem.TrackName = leftAndRight(0).Trim
                            listItem.Artist = leftAndRight(1).Trim
                        Else

                            listItem.TrackName = strLine
                            listItem.Artist = ""
                        End If
                    Else
                        listItem.TrackName = strLine
                        listItem.Artist = ""
                    End If
                    TrackList.Add(listItem)
                End While
            End Using

            Me.lbxTracks.DataSource = TrackList
            Me.lblNoOfTracks.Text = Me.lbxTracks.DataSource.Count
        End If
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Indexes 0 and 1 are the Covers and Disc Art groups created in the constructor.
        Me.GalleryControl1.Gallery.Groups(0).Items.Clear()
        Me.GalleryControl1.Gallery.Groups(1).Items.Clear()
    End Sub

    Private Sub hyperlinklanarttv_Click(sender As Object, e As HyperlinkClickEventArgs) Handles hyperlinklanarttv.HyperlinkClick
        Dim url As String = e.Link
        ' Opens the link with the shell so the default browser handles it.
        System.Diagnostics.Process.Start(New ProcessStartInfo() With {.FileName = url, .UseShellExecute = True})
    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into the module-wide flag immediately. It reaches the settings store
    ''' only when btnCopyTracks closes the dialog.
    ''' </summary>
    Private Sub chkShowFirstGenreOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowFirstGenreOnly.CheckedChanged
        If Me.chkShowFirstGenreOnly.Checked = True Then
            Me.mShowFirstGenreOnly = Me.chkShowFirstGenreOnly.Checked
            gShowOnlyFirstGenre = mShowFirstGenreOnly
        Else
            Me.mShowFirstGenreOnly = Me.chkShowFirstGenreOnly.Checked
            gShowOnlyFirstGenre = mShowFirstGenreOnly
        End If

    End Sub

    ''' <summary>
    ''' The selected index is used directly as the Discs index, which matches because GetAlbumTracks
    ''' lists discs in the order of Discs.
    ''' </summary>
    Private Sub lbxDiscs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxDiscs.SelectedIndexChanged
        If _IsLoading Then Exit Sub
        If _IsDoingWebSearch Then Exit Sub

        Dim trackArtist As String
        Dim discno As Integer = Me.lbxDiscs.SelectedIndex
        If Me.CurrentRelease.Discs.Count > 0 Then
            If Me.CurrentRelease.Discs(discno).Tracks.Count > 0 Then
                Me.ClearLbxTracks()
                Dim trackslist As New List(Of clsListBoxTrack)
                For i = 0 To Me.CurrentRelease.Discs(discno).Tracks.Count - 1
                    Dim track As New clsListBoxTrack
                    trackArtist = Me.CurrentRelease.Discs(discno).Tracks(i).Artist

                    ' Formats tracks differently from GetAlbumTracks. For various artists the row
                    ' name becomes "Artist - Title" with the artist also set, and otherwise the
                    ' artist is left empty.
                    If Me._IsVariousArtists Then
                        track.TrackName = trackArtist & " - " & Me.CurrentRelease.Discs(discno).Tracks(i).Title
                        track.Artist = trackArtist
                    Else
                        track.TrackName = Me.CurrentRelease.Discs(discno).Tracks(i).Title
                        track.Artist = ""
                    End If

                    trackslist.Add(track)
                Next
                Me.lbxTracks.DataSource = trackslist
            End If
        End If
        Me.lblNoOfTracks.Text = Me.lbxTracks.DataSource.Count

    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into the module-wide flag right away. Saving happens in btnCopyTracks.
    ''' </summary>
    Private Sub chkUseFirstReleaseYear_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseFirstReleaseYear.CheckedChanged
        If Me.chkUseFirstReleaseYear.Checked = True Then
            Me.mUseFirstReleaseYear = True
            gUseFirstReleaseYear = True
        Else
            Me.mUseFirstReleaseYear = False
            gUseFirstReleaseYear = False
        End If
    End Sub

    Private Sub txtArtist_EditValueChanged(sender As Object, e As EventArgs) Handles txtArtist.EditValueChanged
        ' Any edit of the artist text clears the remembered artist ID.
        _LastArtistID = ""
    End Sub

    Private Sub txtArtist_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtArtist.ButtonClick
        ' The name is URL-encoded before it is placed in the query string. An empty box opens the
        ' general search page instead.
        Dim ArtistSearch As String = System.Net.WebUtility.UrlEncode(Me.txtArtist.Text.Trim)
        If Me.txtArtist.Text.Trim = "" Then
            System.Diagnostics.Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/search", .UseShellExecute = True})
        Else
            System.Diagnostics.Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/search?query=" & ArtistSearch & "&type=artist&limit=25&method=indexed", .UseShellExecute = True})
        End If
    End Sub

    Private Sub txtMBZReleaseGroupID_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles txtMBZReleaseGroupID.ButtonClick
        ' Does nothing when there is no release group ID to open.
        If Me.txtMBZReleaseGroupID.Text.Trim <> "" Then
            System.Diagnostics.Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/release-group/" & Me.txtMBZReleaseGroupID.Text.Trim, .UseShellExecute = True})
        End If
    End Sub

    ''' <summary>
    ''' Has two paths. A release ID does a direct lookup and fills the form from the single release
    ''' found. An artist and title start a cancellable search that fills the release list through
    ''' ReleaseFound and then loads one release through the selection handler.
    ''' </summary>
    Private Async Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click

        Dim ArtistName As String = Me.txtArtist.Text.Trim
        Dim AlbumName As String = Me.TextAlbum.Text.Trim
        Dim IsReleaseID As Boolean = False

        ' A pasted release URL is reduced to its trailing ID before the shape test below.
        If AlbumName.StartsWith("https://musicbrainz.org/release/") Then
            AlbumName = AlbumName.Replace("https://musicbrainz.org/release/", "")
        End If

        ' Treated as a release ID when the text is 36 characters long with hyphens at zero-based
        ' positions 8 and 13, the layout of a hyphenated GUID.
        If AlbumName.Length = 36 Then
            If AlbumName.Substring(8, 1) = "-" And AlbumName.Substring(13, 1) = "-" Then
                IsReleaseID = True
            End If
        End If

        ' A release ID set by the caller forces the direct lookup even when the album box holds a
        ' title.
        If _MUSICBRAINZ_RELEASEID <> "" Then IsReleaseID = True

        ' allow 'Find' to act as a 'Stop'
        If Me.btnFind.Text = "Stop" Then
            ' While a search is running, the button reads Stop. Clicking it sets the shared cancel
            ' flag and restores the caption without starting a new search.
            gCancelWebSearch = True
            Application.DoEvents()
            Me.btnFind.Text = "Find"
            Exit Sub
        End If

        gCancelWebSearch = False

        Try
            If Me._AllowShowHideArtwork = True Then
                ' The temp subfolder is created only for forms that allow artwork, and a failure
                ' to create it is ignored.
                Me._TempFolder = IO.Path.Combine(FileIO.SpecialDirectories.Temp, "MMH")
                If Directory.Exists(Me._TempFolder) = False Then
                    Directory.CreateDirectory(Me._TempFolder)
                End If
            End If
        Catch ex As Exception

        End Try

        ' Clears the state of the previous search before either path starts. _IsLoading is
        ' released so the handlers work again.
        Me._ArtistID = ""

        mArtist = ArtistName

        Me._ReleaseList.Clear()
        Me.CurrentRelease = Nothing
        Me.ClearLbxTracks()
        Me.lblNoOfTracks.Text = ""
        Me._ArtistsList = New List(Of ArtistMBInfo)

        Me._IsLoading = False

        If IsReleaseID = True Then
            ' The caller's ID replaces the typed text and is cleared, so the next click of Find
            ' uses the box again.
            If Me._MUSICBRAINZ_RELEASEID <> "" Then
                AlbumName = Me._MUSICBRAINZ_RELEASEID
                Me._MUSICBRAINZ_RELEASEID = ""
            End If

            Dim release As clsMusicBrainzRelease = Nothing

            Try

                Me.MusicBrainzLookup = New clsMusicBrainz
                release = Await MusicBrainzLookup.GetReleaseByMusicBrainzReleaseID(AlbumName)

                If Not release Is Nothing Then
                    Me.CurrentRelease = release
                    Me._ArtistID = Me.CurrentRelease.Musicbrainz_ArtistID
                    Me.txtArtist.Text = Me.CurrentRelease.AlbumArtist
                    Me.TextAlbum.Text = Me.CurrentRelease.AlbumName
                    Me.txtYear.Text = Me.CurrentRelease.Year
                    Me.txtGenre.Text = Me.CurrentRelease.Genre
                    Me._SelectedReleaseID = Me.CurrentRelease.Musicbrainz_ReleaseGroupID
                    Dim release2 As New clsListBoxRelease With {.ReleaseName = Me.CurrentRelease.AlbumName,
                                                               .ReleaseDate = Me.CurrentRelease.Year,
                                                               .Type = Me.CurrentRelease.FormatType,
                                                               .ReleaseID = Me.CurrentRelease.Musicbrainz_ReleaseID,
                                                               .ReleaseGroupID = Me.CurrentRelease.Musicbrainz_ReleaseGroupID,
                                                               .ArtistID = Me._ArtistID}
                    Me._ReleaseList.Add(release2)
                    ' Loads disc 1 immediately. This path does not go through the release
                    ' selection handler and does not fetch artwork.
                    Me.GetAlbumTracks(1)
                    Me.gpctrlAlbumInfo.Enabled = True
                    Me.btnCopyTracks.Enabled = True
                End If

            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error in GetReleaseByMusicBrainzReleaseID: " & ex.Message)
            End Try

        Else

            ' The title search needs both fields. Nothing is changed beyond the clearing done
            ' above when one of them is missing.
            If ArtistName = "" Or AlbumName = "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show("You must enter both Artist and Album before you can search for this release", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Me.MarqueeProgressBarControl1.Visible = True

            Me.btnFind.Text = "Stop"
            ' Blocks the release and disc handlers while release rows arrive during the await.
            Me._IsDoingWebSearch = True

            If cboReleaseFormat.Text = "All" Then
                Me._ReleaseFormat = ""
            Else
                Me._ReleaseFormat = cboReleaseFormat.Text
            End If

            Await Me.GetAlbumRelease(mArtist, AlbumName)
            Application.DoEvents()
            Me.btnFind.Text = "Find"
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me._IsDoingWebSearch = False
            Me.MarqueeProgressBarControl1.Visible = False

            ' Called directly with Nothing arguments after the search, so the handler falls back
            ' to the first release when none is selected.
            If Not Me.lbxReleases.Items.Count = 0 Then
                lbxReleases_SelectedIndexChanged(Nothing, Nothing)
            End If

        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs an artist lookup on a fresh instance. Matches arrive through ArtistFound, and a Nothing
    ''' result adds a not-found line when the release list is empty. It always returns True.
    ''' </summary>
    Private Async Function GetArtist(pArtist As String) As Task(Of Boolean)

        Me.MusicBrainzLookup = New clsMusicBrainz
        Dim result = Await Me.MusicBrainzLookup.ShowArtists(pArtist)

        If result Is Nothing Then
            If Me.lbxReleases.Items.Count = 0 Then
                Me.lbxReleases.Items.Add("Artist not found: " & Me.txtArtist.Text.Trim)
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the title search with the current format filter. Releases arrive through ReleaseFound,
    ''' and the returned value becomes CurrentRelease. Errors are ignored, and it always returns
    ''' True.
    ''' </summary>
    Private Async Function GetAlbumRelease(pArtist As String, pAlbum As String) As Task(Of Boolean)
        Me.ClearLbxTracks()
        Me.lblTracks.Text = "No. of Tracks: "
        Me.MarqueeProgressBarControl1.Visible = True

        Me._IsLoading = True
        If Me.MusicBrainzLookup Is Nothing Then
            Me.MusicBrainzLookup = New clsMusicBrainz
        End If
        Try

            Me.CurrentRelease = Await Me.MusicBrainzLookup.ShowReleases(pArtist, pAlbum, Me._ReleaseFormat)

            If Me.CurrentRelease Is Nothing Then
                ' The not-found row is added only when the search produced no releases, so it does
                ' not mix with real results.
                If Me.lbxReleases.Items.Count = 0 Then
                    Dim release As New clsListBoxRelease
                    release.ReleaseName = "Album not found: " & pArtist.Trim & " - " & pAlbum.Trim
                    Me.lbxReleases.Items.Add(release)
                End If
                Me.MarqueeProgressBarControl1.Visible = False
            Else
                Me._ArtistID = Me.CurrentRelease.Musicbrainz_ArtistID
            End If

        Catch ex As Exception

        End Try

        Me._IsLoading = False
        Return True
    End Function

    ''' <summary>
    ''' Loads the chosen release. It takes the release group ID for artwork and the link box, copies
    ''' the release ID to the clipboard, optionally fetches artwork, then fetches the full release
    ''' and shows its year and tracks.
    ''' </summary>
    Private Async Sub lbxReleases_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxReleases.SelectedIndexChanged

        If Me._IsLoading = True Then
            Exit Sub
        End If

        If Me._IsDoingWebSearch Then Exit Sub

        If Me.lbxReleases.Items.Count = 0 Then Exit Sub

        Dim selectedRelease As clsListBoxRelease

        '======================================================================================================================
        ' Can be triggered without a manual click, at the end of a search

        If Me.lbxReleases.SelectedItem IsNot Nothing Then
            selectedRelease = DirectCast(Me.lbxReleases.SelectedItem, clsListBoxRelease)
        Else
            ' Used when the handler is called from btnFind_Click without a selection.
            selectedRelease = Me.lbxReleases.Items(0)
        End If

        '======================================================================================================================


        Me.ClearLbxTracks()
        Me.lblTracks.Text = "No. of Tracks: "

        Dim sValue As String = ""

        'gets a specific album's info
        sValue = modUtils.GetString(selectedRelease.ReleaseGroupID)
        Me._SelectedReleaseID = sValue
        Me._ArtistID = modUtils.GetString(selectedRelease.ArtistID)
        Me.txtMBZReleaseGroupID.Text = sValue
        ' A release row without a group ID, such as the not-found placeholder, stops here before
        ' the clipboard and the lookups.
        If sValue = "" Then Exit Sub
        System.Windows.Forms.Clipboard.SetText(selectedRelease.ReleaseID.Trim)

        If Me._ArtworkIsShowing = True Then
            Me.MarqueeProgressBarControl1.Visible = True
            ' Awaited before the album lookup, so artwork fetching starts before the track list is
            ' loaded.
            Await Me.GetReleaseAlbumArt(sValue)
        End If

        Try
            Me.CurrentRelease = Await Me.MusicBrainzLookup.GetAlbumInfo(selectedRelease.ReleaseID.Trim, Me.txtArtist.Text.Trim, Me._ArtistID)
        Catch ex As Exception

        End Try

        Try
            ' Takes the first four characters of the listed date, for example "1997-05-21" gives
            ' "1997". Shorter dates throw, and the error is ignored.
            Me.txtYear.Text = selectedRelease.ReleaseDate.Trim.Substring(0, 4)
        Catch ex As Exception

        End Try

        Try

            If Me.CurrentRelease IsNot Nothing Then
                ' When the full lookup succeeds, its Year replaces the year taken from the list
                ' row.
                Me.txtYear.Text = Me.CurrentRelease.Year
                Me.GetAlbumTracks(1)
                If Me._ArtworkIsShowing = False Then Me.MarqueeProgressBarControl1.Visible = False
            Else
                Me.lblTracks.Text = "No. of Tracks: "
                If Me._ArtworkIsShowing = False Then Me.MarqueeProgressBarControl1.Visible = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the fanart.tv album on a separate task so the form stays responsive. It raises
    ''' FanartTvAlbumFound when the album is built. Errors are ignored, and it returns the album or
    ''' Nothing.
    ''' </summary>
    Private Async Function GetReleaseAlbumArt(pReleaseID As String) As Task(Of Album)

        Dim FanartTvAlbum As Album = Nothing

        Me.lblFanarttv.Visible = True
        Me.lblFanarttv2.Visible = True
        Me.hyperlinklanarttv.Visible = True

        Try

            ' LongRunning asks the scheduler for a dedicated thread. The lambda writes into the
            ' local variable that is read after the await.
            Dim AlbumTask As New Task(Sub()
                                          FanartTvAlbum = New Album(pReleaseID, gFanArtTVAPIKey, gFanArtTVClientKey)
                                      End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            AlbumTask.Start()
            Await AlbumTask

            If FanartTvAlbum IsNot Nothing Then
                RaiseEvent FanartTvAlbumFound(FanartTvAlbum)
            Else
                Me.MarqueeProgressBarControl1.Visible = False
            End If
            Application.DoEvents()

        Catch ex As Exception

        End Try

        Return FanartTvAlbum

    End Function

    ''' <summary>
    ''' Downloads every album cover and CD art image listed for the album. Covers go to gallery
    ''' group 0 and disc art to group 1, each tagged Download so a double-click saves it. Errors
    ''' stop the loop silently.
    ''' </summary>
    Private Async Sub GetReleaseCoverArt(pFanartTvAlbum As Album)

        Me.MarqueeProgressBarControl1.Visible = True

        Try
            If pFanartTvAlbum IsNot Nothing Then
                For Each Material As KeyValuePair(Of String, Albums) In pFanartTvAlbum.List.Albums
                    If Material.Value.Albumcover IsNot Nothing Then
                        For Each item As ArtistImage In Material.Value.Albumcover
                            Dim ourImage As Image = Await DownloadImageAsStream(item.Url)
                            Try
                                Application.DoEvents()
                                If ourImage IsNot Nothing Then
                                    Dim description As String = "Web (" & ourImage.Height.ToString & "x" & ourImage.Width.ToString & ")"
                                    ' The gallery gets a clone, so the downloaded original can be
                                    ' disposed in Finally without affecting the displayed item.
                                    Dim imgItem As New GalleryItem(CType(ourImage.Clone(), Image), description, "Fanart.Tv")
                                    imgItem.Tag = "Download"
                                    GalleryControl1.Gallery.Groups(0).Items.Add(imgItem)
                                End If

                            Finally
                                If ourImage IsNot Nothing Then ourImage.Dispose()
                            End Try
                            Application.DoEvents()
                        Next
                    End If

                    If Material.Value.Cdart IsNot Nothing Then
                        For Each item As Art In Material.Value.Cdart
                            Dim ourImage As Image = Await DownloadImageAsStream(item.Url)
                            Try
                                Application.DoEvents()
                                If ourImage IsNot Nothing Then
                                    Dim description As String = "Web (" & ourImage.Height.ToString & "x" & ourImage.Width.ToString & ")"
                                    Dim imgItem As New GalleryItem(CType(ourImage.Clone(), Image), description, "Fanart.Tv")
                                    imgItem.Tag = "Download"
                                    GalleryControl1.Gallery.Groups(1).Items.Add(imgItem)
                                End If

                            Finally
                                If ourImage IsNot Nothing Then ourImage.Dispose()
                            End Try
                            Application.DoEvents()
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            'Trap and ignore.
        End Try
        Me.MarqueeProgressBarControl1.Visible = False
    End Sub

    ''' <summary>
    ''' Downloads the bytes and decodes them as an image. Any failure, network or decoding, returns
    ''' Nothing, which the callers skip.
    ''' </summary>
    Private Async Function DownloadImageAsStream(uri As String) As Task(Of Image)
        Try

            Dim client = New System.Net.Http.HttpClient()
            Dim response As HttpResponseMessage = Await client.GetAsync(uri)
            Dim responseByteArray As Byte() = Await response.Content.ReadAsByteArrayAsync()
            Return Image.FromStream(New MemoryStream(responseByteArray))

        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Toggles the form between narrow and full width. Opening the gallery fetches art for the last
    ''' selected release group, or shows a message when none has been selected.
    ''' </summary>
    Private Async Sub btnShowHideArtwork_Click(sender As Object, e As EventArgs) Handles btnShowHideArtwork.Click
        If Me._ArtworkIsShowing = True Then
            Me.Width = Me.gpctrlAlbumInfo.Left * 2 + Me.gpctrlAlbumInfo.Width
            Me.btnShowHideArtwork.Text = "Show Artwork >"
            Me._ArtworkIsShowing = False
        Else
            Me.Width = 1208
            Me.btnShowHideArtwork.Text = "< Hide Artwork"
            Me._ArtworkIsShowing = True

            If Me._SelectedReleaseID <> "" Then
                Await Me.GetReleaseAlbumArt(Me._SelectedReleaseID)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("No Release Selected In Release List. Unable To search For Art")
            End If

        End If
    End Sub

End Class
