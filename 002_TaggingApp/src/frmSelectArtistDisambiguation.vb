''' <summary>
''' A modal picker that lists ArtistMBInfo entries by their ArtistName and hands back the one
''' chosen. The caller sets ArtistsList, shows the form, and on an OK result reads SelectedArtsist.
''' Double-clicking a row or pressing Select stores the entry at the list box's selected index and
''' closes with OK. Cancel closes with Cancel.
''' </summary>
Public Class frmSelectArtistDisambiguation
    Private _ArtistsList As New List(Of ArtistMBInfo)
    Public Sub New()
        InitializeComponent()
        lbxArtists.MultiColumn = False
        lbxArtists.AllowHtmlDraw = True
        lbxArtists.ItemAutoHeight = True
    End Sub


    ''' <summary>
    ''' Binds the given list directly. SelectedIndex therefore maps one-to-one onto _ArtistsList
    ''' positions.
    ''' </summary>
    Public WriteOnly Property ArtistsList As List(Of ArtistMBInfo)
        Set(value As List(Of ArtistMBInfo))
            _ArtistsList = value
            lbxArtists.DataSource = _ArtistsList
            lbxArtists.DisplayMember = "ArtistName"
        End Set
    End Property
    Private _SelectedArtsist As ArtistMBInfo
    Public ReadOnly Property SelectedArtsist() As ArtistMBInfo
        Get
            Return _SelectedArtsist
        End Get
    End Property
    Private Sub lbxTags_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbxArtists.MouseDoubleClick
        Try
            ' Selects the row under the pointer first, so the stored entry matches what was
            ' clicked. If the index falls outside the list, ElementAt throws, the Catch swallows
            ' it, and the dialog stays open with SelectedArtsist unchanged.
            lbxArtists.SelectedIndex = lbxArtists.IndexFromPoint(New System.Drawing.Point(e.X, e.Y))
            _SelectedArtsist = _ArtistsList.ElementAt(lbxArtists.SelectedIndex)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            ' Uses the current selection. With no valid selection, the same swallowed exception
            ' keeps the form open.
            _SelectedArtsist = _ArtistsList.ElementAt(lbxArtists.SelectedIndex)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
