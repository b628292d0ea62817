' Lets the user edit album-level tags in a dialog, plus the song title when there is exactly one
' chapter. The tags can come from either a clsMKVAlbumTags object or a MatroskaFile. The caller
' loads one source with LoadAlbumTags or LoadMatroskaFileTags, which copy its values into the text
' boxes and record the chapter count. Save writes the boxes back into that same object in place
' and returns DialogResult.OK, while Exit returns Cancel without writing anything. The artist
' box's button opens a MusicBrainz search in the default browser, and the EditValueChanging
' handlers can rewrite text as it is entered.
Imports System.Diagnostics.Process
Imports DevExpress.XtraEditors
Imports VelsaVo

Public Class frmMusicbrainzTagEdit
    Private _AlbumTags As clsMKVAlbumTags
    Private _MatroskaFile As MatroskaFile
    ''' <summary>
    ''' Chapter count captured at load time. Save uses this value, not the live count, to decide
    ''' whether chapter 0's title and artist are written, and only a count of exactly 1 enables the
    ''' song title box.
    ''' </summary>
    Private _NoOfChapters As Integer = 0

    Public ReadOnly Property AlbumTags() As clsMKVAlbumTags
        Get
            Return _AlbumTags
        End Get
    End Property

    Public ReadOnly Property MatroskaFileTags() As MatroskaFile
        Get
            Return _MatroskaFile
        End Get
    End Property

    ''' <summary>
    ''' Throws if pAlbumTags is Nothing, since Chapters.Count is read first. With 0 or 2+ chapters
    ''' the song title box is disabled and keeps whatever text it already had.
    ''' </summary>
    Public Sub LoadAlbumTags(ByVal pAlbumTags As clsMKVAlbumTags)
        _AlbumTags = pAlbumTags
        _NoOfChapters = pAlbumTags.Chapters.Count
        With _AlbumTags
            txtArtist.Text = .Artist
            If _NoOfChapters = 1 Then
                lblSongTitle.Enabled = True
                txtSongTitle.Enabled = True
                txtSongTitle.Text = .Chapters(0).Title
            Else
                lblSongTitle.Enabled = False
                txtSongTitle.Enabled = False
            End If
            txtAlbumTitle.Text = .Title
            txtYear.Text = .DATE_RECORDED
            txtGenre.Text = .Genre
            txtDiscSubTitle.Text = .DiscSubTitle
            txtMBAlbumArtistID.Text = .MUSICBRAINZ_ALBUMARTISTID
            txtMBReleaseID.Text = .MUSICBRAINZ_ALBUMID
            txtMBRealeaseGroupID.Text = .MUSICBRAINZ_RELEASEGROUPID
        End With
    End Sub

    ''' <summary>
    ''' Uses the same field-to-box mapping as LoadAlbumTags, but reads through the Tags and
    ''' ChapterTags indexers by key string, so these keys must match the ones btnSave_Click writes.
    ''' </summary>
    Public Sub LoadMatroskaFileTags(pMatroskaFile As MatroskaFile)
        _MatroskaFile = pMatroskaFile
        _NoOfChapters = pMatroskaFile.Chapters.Count
        With _MatroskaFile
            txtArtist.Text = .Tags("Artist")
            If _NoOfChapters = 1 Then
                lblSongTitle.Enabled = True
                txtSongTitle.Enabled = True
                txtSongTitle.Text = .Chapters(0).ChapterTags("Title")
            Else
                lblSongTitle.Enabled = False
                txtSongTitle.Enabled = False
            End If
            txtAlbumTitle.Text = .Tags("Title")
            txtYear.Text = .Tags("DATE_RECORDED")
            txtGenre.Text = .Tags("Genre")
            txtDiscSubTitle.Text = .Tags("DiscSubTitle")
            txtMBAlbumArtistID.Text = .Tags("MUSICBRAINZ_ALBUMARTISTID")
            txtMBReleaseID.Text = .Tags("MUSICBRAINZ_ALBUMID")
            txtMBRealeaseGroupID.Text = .Tags("MUSICBRAINZ_RELEASEGROUPID")
        End With
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' The branch depends only on whether a MatroskaFile was loaded. If both load methods were
        ' called, the MatroskaFile is written and the album tags object is left untouched. One of
        ' the two loads must have run before saving.
        If _MatroskaFile Is Nothing Then
            With _AlbumTags
                .Artist = txtArtist.Text
                .Title = txtAlbumTitle.Text
                If _NoOfChapters = 1 Then
                    .Chapters(0).Title = txtSongTitle.Text
                    .Chapters(0).Artist = txtArtist.Text
                End If
                .DATE_RECORDED = txtYear.Text
                .Genre = txtGenre.Text
                .DiscSubTitle = txtDiscSubTitle.Text
                ' One box feeds both the artist ID and the album artist ID.
                .MUSICBRAINZ_ARTISTID = txtMBAlbumArtistID.Text
                .MUSICBRAINZ_ALBUMARTISTID = txtMBAlbumArtistID.Text
                .MUSICBRAINZ_ALBUMID = txtMBReleaseID.Text
                .MUSICBRAINZ_RELEASEGROUPID = txtMBRealeaseGroupID.Text
            End With
        Else
            With _MatroskaFile
                .Tags("Artist") = txtArtist.Text
                If _NoOfChapters = 1 Then
                    .Chapters(0).ChapterTags("Title") = txtSongTitle.Text
                    .Chapters(0).ChapterTags("Artist") = txtArtist.Text
                End If
                .Tags("Title") = txtAlbumTitle.Text
                ' The album title box is stored under both the Title and Album keys, while loading
                ' reads only Title.
                .Tags("Album") = txtAlbumTitle.Text
                .Tags("DATE_RECORDED") = txtYear.Text
                .Tags("Genre") = txtGenre.Text
                .Tags("DiscSubTitle") = txtDiscSubTitle.Text
                .Tags("MUSICBRAINZ_ARTISTID") = txtMBAlbumArtistID.Text
                .Tags("MUSICBRAINZ_ALBUMARTISTID") = txtMBAlbumArtistID.Text
                .Tags("MUSICBRAINZ_ALBUMID") = txtMBReleaseID.Text
                .Tags("MUSICBRAINZ_RELEASEGROUPID") = txtMBRealeaseGroupID.Text
            End With
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtArtist_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtArtist.ButtonClick
        ' The trimmed artist is URL-encoded for the query string, so "Some Band" becomes
        ' "Some+Band".
        Dim aSearchText As String = txtArtist.Text.Trim
        aSearchText = System.Net.WebUtility.UrlEncode(aSearchText)

        ' Blank or whitespace-only text opens the general search page instead of sending an empty
        ' query.
        If txtArtist.Text.Trim = "" Then
            Dim p As New System.Diagnostics.ProcessStartInfo
            p.FileName = "https://musicbrainz.org/search"
            ' UseShellExecute lets the shell hand the URL to the default browser rather than
            ' treating it as an executable.
            p.UseShellExecute = True
            Dim s As System.Diagnostics.Process = Process.Start(p)
        Else
            Dim p As New System.Diagnostics.ProcessStartInfo
            p.FileName = "https://musicbrainz.org/search?query=" & aSearchText & "&type=artist&limit=25&method=indexed"
            p.UseShellExecute = True
            Dim s As System.Diagnostics.Process = Process.Start(p)
        End If
    End Sub

    Private Sub txtArtist_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtArtist.EditValueChanging
        ' Runs before an edit is committed. When gUsePropercaseTags is set, the pending value is
        ' replaced by GetString(e.NewValue).ToProper, so the box shows and saves the rewritten
        ' text.
        If gUsePropercaseTags Then e.NewValue = GetString(e.NewValue).ToProper
    End Sub

    Private Sub txtAlbumTitle_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtAlbumTitle.EditValueChanging
        ' Same rewrite as the artist box, for the album title.
        If gUsePropercaseTags Then e.NewValue = GetString(e.NewValue).ToProper
    End Sub

    Private Sub txtGenre_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtGenre.EditValueChanging
        If gUsePropercaseTags Then e.NewValue = GetString(e.NewValue).ToProper
    End Sub

    Private Sub txtDiscSubTitle_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtDiscSubTitle.EditValueChanging
        If gUsePropercaseTags Then e.NewValue = GetString(e.NewValue).ToProper
    End Sub

    ''' <summary>
    ''' Same rewrite for the song title, which only matters when a single chapter enabled this box.
    ''' </summary>
    Private Sub txtSongTitle_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtSongTitle.EditValueChanging
        If gUsePropercaseTags Then e.NewValue = GetString(e.NewValue).ToProper
    End Sub

End Class
