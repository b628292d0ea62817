' Drives the rename grid's cell behaviour. It computes the TrackNo and DiscNo columns from each
' row's stored numbers and counts, paints cover art into the Icon column and filters Year
' keystrokes. It can also proper-case typed text and rebuilds a row's new name when naming fields
' change. Clicking a group row's button selects that group's rows. The NoSpltMKVOption setter
' switches the form between an audio tag-and-rename layout and a video split layout, picking the
' grid layout file, the visible controls and the supported file types.
Imports DevExpress.Utils.Controls
Imports DevExpress.XtraBars.Helpers
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Because e is typed as Object, every member access here is late-bound, and any failure, such
    ''' as a missing field, is swallowed by the empty Catch. Only reads are answered: each read
    ''' recomputes the value from the row's Track/TrackCount or Disc/DiscCount fields.
    ''' </summary>
    Private Sub UpdateUnboundColumn(sender As Object, e As Object)
        Try
            If e.Column.FieldName = "TrackNo" Then
                If e.IsGetData Then
                    e.Value = GetVirtualTrackNoOrDiscNo(GetInt(e.row("Track")), GetInt(e.row("TrackCount")))
                End If
                If e.IsSetData AndAlso e.Value IsNot Nothing Then
                End If
            ElseIf e.Column.FieldName = "DiscNo" Then
                If e.IsGetData Then
                    e.Value = GetVirtualTrackNoOrDiscNo(GetInt(e.row("Disc")), GetInt(e.row("DiscCount")))
                End If
                If e.IsSetData AndAlso e.Value IsNot Nothing Then
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GridView1_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles GridView1.CustomDrawCell
        ' While _Resizing is set, the handler returns at once and the grid draws the cell with its
        ' normal painting.
        If _Resizing Then Return
        If e.Column.FieldName = "Icon" Then
            Dim lView = TryCast(sender, ColumnView)
            Try
                Dim lRow = lView.GetDataRow(e.RowHandle)
                ' The default content is drawn first so the cover image lands on top of it.
                e.DefaultDraw()
                If GetByteArray(lRow("Cover")) IsNot Nothing Then
                    Using lImg = GetImageFromByteArray(lRow("Cover"))
                        ' The cover is drawn as a square whose side is the cell height minus 2,
                        ' shifted one pixel up and left. A 20-pixel-high row gives an 18×18 image.
                        ' Using disposes the image after each paint, so it is rebuilt from the
                        ' bytes every time the cell is drawn.
                        e.Cache.DrawImage(lImg, e.Bounds.X - 1, e.Bounds.Y - 1, e.Bounds.Height - 2, e.Bounds.Height - 2)
                    End Using
                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub GridView1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridView1.KeyPress
        Dim lGridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim lAcceptedKeys As String = " 0123456789"

        Select Case lGridView.FocusedColumn.FieldName
            Case "Year"
                ' Any character other than a digit, a space or Backspace is dropped before it
                ' reaches the cell.
                If Not lAcceptedKeys.Contains(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Editor key presses are sent through the same filter with the focused view, so Year input is
    ''' restricted both while the grid has focus and while an in-place editor is open.
    ''' </summary>
    Private Sub GridControl1_EditorKeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl1.EditorKeyPress
        Dim lgridControl = CType(sender, DevExpress.XtraGrid.GridControl)
        GridView1_KeyPress(lgridControl.FocusedView, e)

    End Sub
    ''' <summary>
    ''' Proper-casing happens as the user types. It applies only when the global setting is on and
    ''' only to string columns. Numeric, file and layout fields and MUSICBRAINZ fields are left as
    ''' typed.
    ''' </summary>
    Private Sub GridView1_CellValueChanging(sender As Object, e As CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        If gUsePropercaseTags = False Then Return
        If e.Column.ColumnType <> GetType(String) Then Return
        Select Case e.Column.FieldName
            Case "Track", "Disc", "TrackNo", "DiscNo", "TrackCount", "DiscCount", "Year", "Duration", "Original", "Folder", "Type", "Icon"
                Return
        End Select

        If e.Column.FieldName.StartsWith("MUSICBRAINZ") Then Return

        Try
            ' The converted text is written back to the same cell, and any error from the write is
            ' ignored.
            GridView1.SetRowCellValue(e.RowHandle, e.Column.FieldName, GetString(e.Value).ToProper)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub GridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        Select Case e.Column.FieldName
            ' Title, Track and Disc always feed the new name. Artist feeds it only when
            ' _UseArtistInFileName is set.
            Case "Title", "Track", "Disc"
                UpdateTrackNewName(GridView1, e.RowHandle, _UseArtistInFileName, "")
            Case "Artist"
                If _UseArtistInFileName Then UpdateTrackNewName(GridView1, e.RowHandle, _UseArtistInFileName, "")
        End Select

        ' The tag editor shows a row only when exactly one row is selected, so a multi-row
        ' selection keeps its current contents.
        If GridView1.SelectedRowsCount = 1 Then UcntrlTagEditor1.LoadTagsFromGridRow(e.RowHandle)
    End Sub

    Private Sub GridView1_RowLoaded(sender As Object, e As RowEventArgs) Handles GridView1.RowLoaded
        ' Holds the handle of the most recently loaded row for use elsewhere in the form.
        _LastRowHandleAdded = e.RowHandle
    End Sub

    Private Sub _GroupRowButtonHelper_GroupRowSelectButtonClicked(pGroupHandle As Integer) Handles _GroupRowButtonHelper.GroupRowSelectButtonClicked
        With GridView1
            ' ReSharper disable once RedundantCast
            CType(GridView1, DevExpress.XtraGrid.Views.Base.ColumnView).ClearSelection()
            ' Child indexes run from 0 to count minus 1. A group with 3 children selects the rows
            ' at indexes 0, 1 and 2.
            For lChildRowRow As Integer = 0 To .GetChildRowCount(pGroupHandle) - 1
                .SelectRow(.GetChildRowHandle(pGroupHandle, lChildRowRow))
            Next

        End With
    End Sub

    Public WriteOnly Property NoSpltMKVOption() As Boolean
        Set(ByVal Value As Boolean)
            _NoSpltMKVOption = Value
            ' True selects audio tag-and-rename mode, with grid layout TagAndRenameV9.xml and the
            ' rename mode box set to Audio.
            If Value Then
                Me.Text = "Tag & Rename Files (from Clipboard, Manual Edit Or from MusicBrainz) Then"
                With btnSplitMKVFile
                    .Visible = False
                End With
                _GridSetupFile = "TagAndRenameV9.xml"
                PanelControlTagRenameMode.Visible = True
                PanelControlSplitMode.Visible = False
                With lblRenameMode
                    .Visible = True
                End With
                With cboRenameMode
                    .Visible = True
                    .Text = "Audio"
                    _AudioOrVideoFileContext = "Audio"
                End With

                barBtnSplitMKVFile.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                bbGetTracksFromMusicBrainz.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbtnEditSelctedTags.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbCopyTitleTagToNewName.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbtnGetInfofromFileName.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                btnTag.Visible = True
                SetUpGridForContext("Audio")
                mSupportedFileMediaTypesForProcessing = mSupportedAudioFileTypesForProcessing
            Else

                ' False selects video split mode, with layout SplitAndRename.xml. The output
                ' format controls are shown and the add-files buttons are hidden.
                Me.Text = "Split MKV File into Chapter Files Or Add MKV files To Tag & Rename"
                _GridSetupFile = "SplitAndRename.xml"
                PanelControlSplitMode.Visible = True
                PanelControlTagRenameMode.Visible = False
                bbGetTracksFromMusicBrainz.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbtnEditSelctedTags.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbCopyTitleTagToNewName.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                bbtnGetInfofromFileName.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                btnRename.Text = "Rename"
                SetUpGridForContext("Video")
                _AudioOrVideoFileContext = "Video"
                mSupportedFileMediaTypesForProcessing = mSupportedVideoFileTypesForProcessing
                lblOutput.Visible = True
                cboOutputFormat.Visible = True
                btnSaveCue.Visible = False
                btnAddSubFoldersFiles.Visible = False
                btnAddFolderFiles.Visible = False
                btnAddFiles.Visible = False
                chkJRiverXMLFiles.Visible = True
            End If
            ' _IsLoading is cleared after either branch, so assigning this property marks the
            ' form's setup as finished.
            _IsLoading = False
        End Set
    End Property
End Class
