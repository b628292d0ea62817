''' <summary>
''' Dialog that collects tag values (artist, album, year, genre), an output file name and two output
''' options for a media file. The caller sets the properties first, and most setters store the value
''' and copy it into the matching control. Save copies the trimmed control values back into the
''' fields and closes with OK. Close returns Cancel and leaves the fields as the caller set them.
''' The two check boxes clear each other through their change handlers.
''' </summary>
Public Class frmMusicCUEInfo
    Private mArtist As String
    Private mAlbum As String
    Private mYear As String
    Private mGenre As String
    Private mCreateMKAwithNoChapters As Boolean
    Private mRemoveVideoStreamAndSaveAsMKV
    Private mMediaFilehasVideoStream As Boolean
    Private mOutputFileName As String
    Private mStream As clsAudioStream
    Private mCancelProcessing As Boolean = False

    Public Property Artist() As String
        Get
            Return mArtist
        End Get
        Set(ByVal value As String)
            ' Trim runs before the store, so passing Nothing throws here. Year and Genre are
            ' stored untrimmed until Save trims them.
            mArtist = value.Trim()
            txtArtist.Text = mArtist
        End Set
    End Property

    Public Property Album() As String
        Get
            Return mAlbum
        End Get
        Set(ByVal value As String)
            mAlbum = value.Trim()
            txtConcertName.Text = mAlbum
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

    Public Property CreateMKAwithNoChapters() As Boolean
        Get
            Return mCreateMKAwithNoChapters
        End Get
        Set(ByVal value As Boolean)
            mCreateMKAwithNoChapters = value
            ' Setting Checked raises the change handler, so if MediaFilehasVideoStream is already
            ' True this also unchecks the video box.
            chkCreateMKAwithNoChapters.Checked = value
        End Set
    End Property

    Public Property RemoveVideoStreamAndSaveAsMKV() As Boolean
        Get
            Return mRemoveVideoStreamAndSaveAsMKV
        End Get
        Set(ByVal value As Boolean)
            mRemoveVideoStreamAndSaveAsMKV = value
            ' Checking this box clears the no-chapters box through its handler, while
            ' mCreateMKAwithNoChapters keeps its old value until Save. When both options are set
            ' True, the order of the two property sets decides which box stays checked.
            chkRemoveVideoStreamAndSaveAsMKV.Checked = value
        End Set
    End Property

    Public ReadOnly Property SaveAsMKV() As Boolean
        Get
            ' Reads the check box rather than the field, so after Close it reports the box as the
            ' user left it, not the stored value.
            Return chkRemoveVideoStreamAndSaveAsMKV.Checked
        End Get
    End Property

    Public Property MediaFilehasVideoStream() As Boolean
        Get
            Return mMediaFilehasVideoStream
        End Get
        Set(ByVal value As Boolean)
            ' Only stored. The no-chapters handler reads it, so it must be set before the check
            ' box properties for their clearing to use it.
            mMediaFilehasVideoStream = value
        End Set
    End Property

    WriteOnly Property DialogTitle() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public WriteOnly Property CurrentFolder() As String
        Set(ByVal value As String)
            ' Doubling each ampersand makes the label show it literally instead of as an
            ' access-key marker, e.g. "Rock && Roll" displays as "Rock & Roll".
            Me.lblCurrentFolder.Text = value.Replace("&", "&&")
        End Set
    End Property

    Public Property OutputFileName() As String
        Get
            Return mOutputFileName
        End Get
        Set(ByVal value As String)
            txtOutputFileName.Text = value.Trim()
            mOutputFileName = value.Trim()
        End Set
    End Property

    Public WriteOnly Property AudioStream() As clsAudioStream
        Set(ByVal value As clsAudioStream)
            mStream = value
        End Set
    End Property

    Public ReadOnly Property ProcessingCancelled() As Boolean
        Get
            Return mCancelProcessing
        End Get
    End Property



    Private Sub btnGenre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenre.Click
        Using f As New frmSelectGenre
            f.ShowDialog(Me)
            ' The picker closes without a DialogResult; Cancel or the close box leave no genre, and
            ' then the genre box keeps its text.
            If f.SelectedGenre <> "" Then
                txtGenre.Text = f.SelectedGenre
            End If
        End Using
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Only Save copies the control values back, so getters read after Close return what the
        ' caller set.
        mArtist = txtArtist.Text.Trim()
        mAlbum = txtConcertName.Text.Trim()
        mYear = txtYear.Text.Trim()
        mGenre = txtGenre.Text.Trim()
        mOutputFileName = txtOutputFileName.Text.Trim()
        mCreateMKAwithNoChapters = chkCreateMKAwithNoChapters.Checked
        mRemoveVideoStreamAndSaveAsMKV = chkRemoveVideoStreamAndSaveAsMKV.Checked

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub chkCreateMKAwithNoChapters_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateMKAwithNoChapters.CheckedChanged
        ' Clears the other box only when the file has a video stream. Without one, both boxes can
        ' stay checked if this one was checked last.
        If chkCreateMKAwithNoChapters.Checked AndAlso mMediaFilehasVideoStream Then
            chkRemoveVideoStreamAndSaveAsMKV.Checked = False
        End If
    End Sub

    Private Sub chkRemoveVideoStreamAndSaveAsMKV_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveVideoStreamAndSaveAsMKV.CheckedChanged
        ' Unlike the handler above, this clears the no-chapters box whatever the stream flag is.
        If chkRemoveVideoStreamAndSaveAsMKV.Checked Then
            chkCreateMKAwithNoChapters.Checked = False
        End If
    End Sub


End Class
