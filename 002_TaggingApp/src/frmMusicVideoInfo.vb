' Shows and edits artist, concert name, year and genre for a music video. Edited values reach the
' properties only when the copy button closes the dialog with OK. Setting Artist or ConcertName
' fills its text box and re-checks whether scraping is allowed. In batch mode a Cancel button
' appears that sets ProcessingCancelled, while the Close button returns the same Cancel result
' without setting it.
Imports DevExpress.XtraEditors

Public Class frmMusicVideoInfo
    ''' <summary>
    ''' Hold values set by the caller or captured by the copy button; typing in the boxes does not
    ''' change them.
    ''' </summary>
    Private mArtist As String
    Private mConcertName As String
    Private mYear As String
    Private mGenre As String
    Private mInBatchMode As Boolean = False
    Private mCancelProcessing As Boolean = False

    Public Property Artist() As String
        Get
            Return mArtist
        End Get
        Set(ByVal value As String)
            ' Trimmed before storage and display, so " Queen " becomes "Queen"; Year and Genre are
            ' stored as given.
            mArtist = value.Trim
            txtArtist.Text = mArtist

            ' Keeps the scrape button in step with values set in code, since the KeyUp handlers
            ' only fire on typing.
            EbnableDisableControls()
        End Set

    End Property

    Public Property ConcertName() As String
        Get
            Return mConcertName
        End Get
        Set(ByVal value As String)
            mConcertName = value.Trim
            txtConcertName.Text = mConcertName

            EbnableDisableControls()
        End Set

    End Property

    Public Property Year() As String
        Get
            Return mYear
        End Get
        Set(ByVal value As String)
            mYear = value
            txtYear.Text = mYear
        End Set

    End Property

    Public Property Genre() As String
        Get
            Return mGenre
        End Get
        Set(ByVal value As String)
            mGenre = value
            txtGenre.Text = mGenre
        End Set

    End Property

    Public WriteOnly Property DialogTitle() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public WriteOnly Property CurrentFolder() As String
        Set(ByVal value As String)
            ' A single ampersand in a label marks a mnemonic, so doubling it shows a path like
            ' "Rock & Roll" literally.
            lblCurrentFolder.Text = value.Replace("&", "&&")
        End Set
    End Property

    Public WriteOnly Property InBatchMode() As Boolean
        Set(ByVal value As Boolean)
            mInBatchMode = value
            ' Setting false leaves the button's visibility as it was.
            If value = True Then
                btnCancel.Visible = True
            End If
        End Set
    End Property

    Public ReadOnly Property ProcessingCancelled() As Boolean
        Get
            Return mCancelProcessing
        End Get
    End Property

    Private Sub btnGenre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenre.Click
        Dim genre As New frmSelectGenre
        genre.ShowDialog(Me)

        ' Cancel or the close box leave no genre, and then the genre text is kept.
        If genre.SelectedGenre <> "" Then txtGenre.Text = genre.SelectedGenre
        genre.Dispose()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnCopyTracks_Click(sender As Object, e As EventArgs) Handles btnCopyTracks.Click
        ' Trimmed here, so a year typed as " 1985 " comes back as "1985".
        mArtist = txtArtist.Text.Trim
        mConcertName = txtConcertName.Text.Trim
        mYear = txtYear.Text.Trim
        mGenre = txtGenre.Text.Trim

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Tells the caller to stop the whole batch, not just skip this item.
        mCancelProcessing = True
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub EbnableDisableControls()
        ' A box holding only spaces counts as filled here, though the search trims it.
        If txtArtist.Text <> "" And txtConcertName.Text <> "" Then
            btnScrape.Enabled = True
        Else
            btnScrape.Enabled = False
        End If
    End Sub

    Private Sub txtArtist_KeyUp(sender As Object, e As KeyEventArgs) Handles txtArtist.KeyUp
        EbnableDisableControls()
    End Sub

    Private Sub txtConcertName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtConcertName.KeyUp
        EbnableDisableControls()
    End Sub

    Private Async Sub btnScrape_Click(sender As Object, e As EventArgs) Handles btnScrape.Click
        Dim clsScraper As New clsVideoScraper
        ' The query uses the text currently in the boxes; the stored fields are left untouched.
        Dim searchArtist As String = txtArtist.Text.Trim
        Dim searchConcert As String = txtConcertName.Text.Trim
        ' The two values are joined with a colon, as in "Queen: Live Aid".
        Await clsScraper.GetConcertInfo(searchArtist & ": " & searchConcert)

        'Check to see if there were no results
        If clsScraper.ReleaseList.Count = 0 Then
            XtraMessageBox.Show("Could not find a match for: " & searchArtist & ": " & searchConcert)
        End If
    End Sub
End Class
