' Ties the file table mdtFiles to GridView1, the tag editor control and the toolbar. Cell events
' hide zero years, draw cover thumbnails, filter Year keystrokes and propercase typed text. Edits
' to name-related cells rebuild the row's new file name. Selection changes reload UcntrlTagEditor1
' with either one row or the "All" aggregate. Paste, remove and clear change the rows directly and
' then call EnableDisableControls, so button states follow the table.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection.Emit
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.StyleFormatConditions
Imports Microsoft.VisualBasic.Logging
Imports VelsaVo
Imports NAudio.Wave.SampleProviders
Imports TagLib.Mpeg

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Button states come only from whether mdtFiles has rows, plus a few checks once it does. With
    ''' no rows, the editing actions are turned off and the tag editor is disabled and emptied, so
    ''' stale tags from removed files are not shown.
    ''' </summary>
    Private Sub EnableDisableControls()

        If mdtFiles.Rows.Count = 0 Then  'there are no files

            btnPaste.Enabled = False

            btnPlay.Enabled = False
            btnRename.Enabled = False
            btnStop.Enabled = False
            btnSaveCue.Enabled = False
            btnReplayGain.Enabled = False

            bbGetTracksFromMusicBrainz.Enabled = False
            bbtnEditSelctedTags.Enabled = False
            bbFindReplace.Enabled = False

            bbtnClearList.Enabled = False
            bbtnRemoveTrack.Enabled = False

            btnPlay.Enabled = False

            UcntrlTagEditor1.Enabled = False
            UcntrlTagEditor1.ClearData()

        Else


            btnPaste.Enabled = True

            btnPlay.Enabled = True

            bbGetTracksFromMusicBrainz.Enabled = True
            bbtnEditSelctedTags.Enabled = True
            bbFindReplace.Enabled = True

            bbtnClearList.Enabled = True
            bbtnRemoveTrack.Enabled = True

            btnPlay.Enabled = True

            UcntrlTagEditor1.Enabled = True

            btnSaveCue.Enabled = True

            ' Rename is offered only when at least one row has a non-empty NewName, and the loop
            ' stops at the first one found. If reading NewName throws, the exception is swallowed
            ' and the flag stays False, so Rename stays disabled.
            Dim HasAtLeastOneNewName As Boolean = False
            Try
                For Each dr As DataRow In mdtFiles.Rows
                    If Not String.IsNullOrEmpty(dr("NewName").ToString) Then
                        HasAtLeastOneNewName = True
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            If HasAtLeastOneNewName Then
                btnRename.Enabled = True
            Else
                btnRename.Enabled = False

            End If

            ' ReplayGain is switched on only for the FLAC, WAV and M4A output modes; this branch
            ' does not switch it off.
            If _OutputMode = "FLAC" Or _OutputMode = "WAV" Or _OutputMode = "M4A" Then
                btnReplayGain.Enabled = True
            End If

            ' Artwork lookup needs a release chosen in the release list, and an empty
            ' _SelectedReleaseID explains why through the tooltip.
            If _SelectedReleaseID = "" Then
                btnGetArtwork.Enabled = False
                btnGetArtwork.ToolTip = "No Release Selected in the Release list"
            Else
                btnGetArtwork.Enabled = True
                btnGetArtwork.ToolTip = ""
            End If

        End If

        ' DoEvents lets the form repaint the new enabled states at once, even when this runs
        ' inside a longer operation.
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Only Year changes its display: a value that GetInt turns into 0 is shown as a blank cell
    ''' instead of "0". The other listed columns fall through and keep the grid's default text.
    ''' </summary>
    Private Sub gridView1_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        Try
            Dim fieldName As String = e.Column.FieldName
            Select Case fieldName
                Case "Year"
                    If GetInt(e.Value) = 0 Then e.DisplayText = String.Empty

                Case "Track"
                Case "Disc"
                Case "TrackNo"
                Case "DiscNo"
                Case "TrackCount"
                Case "DiscCount"

                Case Else

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' e is typed Object, so Column, IsGetData, Value and row are resolved late-bound at run time.
    ''' TrackNo and DiscNo are computed on read from Track/TrackCount and Disc/DiscCount through
    ''' GetVirtualTrackNoOrDiscNo. Values written into them are ignored, and any error leaves the
    ''' cell without a value.
    ''' </summary>
    Private Sub UpdateUnboundColumn(ByVal sender As Object, ByVal e As Object)
        Try

            Select Case e.Column.FieldName
                Case "TrackNo"
                    If e.IsGetData Then e.Value = GetVirtualTrackNoOrDiscNo(GetInt(e.row("Track")), GetInt(e.row("TrackCount")))
                    If e.IsSetData AndAlso e.Value IsNot Nothing Then
                        'don't do anything for now we only do get
                    End If
                Case "DiscNo"

                    If e.IsGetData Then e.Value = GetVirtualTrackNoOrDiscNo(GetInt(GetInt(e.row("Disc"))), GetInt(e.row("DiscCount")))
                    If e.IsSetData AndAlso e.Value IsNot Nothing Then
                        'don't do anything for now we only do get
                    End If
                Case Else

            End Select

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' For the Icon column, the grid's normal content is drawn first and the row's Cover bytes are
    ''' painted over it. The image is a square whose side equals the cell height, placed at the
    ''' cell's left edge. Using disposes the image once it has been drawn, and any failure leaves
    ''' just the default drawing.
    ''' </summary>
    Private Sub GridView1_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridView1.CustomDrawCell
        Try
            If e.Column.FieldName = "Icon" Then

                Dim dr As DataRow = TryCast(sender, DevExpress.XtraGrid.Views.Base.ColumnView).GetDataRow(e.RowHandle)

                e.DefaultDraw()
                If GetByteArray(dr.Item("Cover")) IsNot Nothing Then

                    Using img As Image = GetImageFromByteArray(dr.Item("Cover"))

                        e.Cache.DrawImage(img, e.Bounds.X, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height)
                    End Using

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub GridView1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GridView1.KeyPress

        Dim oGrid As DevExpress.XtraGrid.Views.Grid.GridView
        oGrid = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' The Year column accepts only digits, spaces and Backspace. Handled = True discards any other key.
        Dim AllowableTextCharacters As String = " 0123456789"

        ' KeyPress belongs to the view rather than to a cell, so the filter looks at the focused
        ' column to decide which rule applies.
        Dim fieldName As String = oGrid.FocusedColumn.FieldName

        Select Case fieldName
            Case "Year"
                If AllowableTextCharacters.IndexOf(e.KeyChar) < 0 AndAlso e.KeyChar <> ControlChars.Back Then
                    e.Handled = True
                    Exit Select
                End If
            Case Else

        End Select

    End Sub
    Private Sub GridControl1_EditorKeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl1.EditorKeyPress
        Dim oGrid As GridControl
        oGrid = CType(sender, GridControl)

        ' Keys typed inside an open in-place editor arrive on the GridControl, so they go through
        ' the same filter. FocusedView is cast to GridView there, and a different view type would
        ' throw.
        GridView1_KeyPress(oGrid.FocusedView, e)
    End Sub

    ''' <summary>
    ''' While gUsePropercaseTags is on, each string cell is rewritten with ToProper as it changes.
    ''' MUSICBRAINZ* fields and the numeric, file and icon columns listed below are left as typed,
    ''' and a failed rewrite keeps the typed value.
    ''' </summary>
    Private Sub GridView1_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        If gUsePropercaseTags Then
            If e.Column.ColumnType = GetType(String) Then
                Dim fieldName As String = e.Column.FieldName
                If Not fieldName.StartsWith("MUSICBRAINZ") Then
                    Select Case fieldName
                        Case "Track", "Disc", "TrackNo", "DiscNo", "TrackCount", "DiscCount", "Year", "Duration", "Original", "Folder", "Type", "Icon"
                        Case Else
                            Try
                                GridView1.SetRowCellValue(e.RowHandle, fieldName, GetString(e.Value).ToProper)
                            Catch ex As Exception

                            End Try
                    End Select
                End If
            End If
        End If
    End Sub
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged

        Dim fieldName As String = e.Column.FieldName
        ' And binds tighter than Or, so this reads Title or Track or Disc or (Artist and
        ' _UseArtistInFileName). A Title change always rebuilds the new name, while an Artist
        ' change does so only when the artist is part of the file name.
        If fieldName = "Title" Or fieldName = "Track" Or fieldName = "Disc" Or fieldName = "Artist" And _UseArtistInFileName Then
            UpdateTrackNewName(GridView1, e.RowHandle, _UseArtistInFileName, "")
        End If

        ' The side editor follows the edited row only when exactly one row is selected, so a
        ' multi-row "All" view is not replaced.
        If GridView1.SelectedRowsCount = 1 Then
            UcntrlTagEditor1.LoadTagsFromGridRow(e.RowHandle)
        End If
    End Sub

    Private Sub GridView1_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        ' More than one selected row loads the aggregate "All" view and exactly one loads that
        ' row. With no selection the editor keeps whatever it showed before.
        If GridView1.GetSelectedRows().Count > 1 Then
            UcntrlTagEditor1.LoadTagFromGrid("All")
        ElseIf GridView1.GetSelectedRows().Count = 1 Then
            Dim rows() As Integer
            rows = GridView1.GetSelectedRows()
            UcntrlTagEditor1.LoadTagsFromGridRow(rows(0))
        End If
    End Sub

    Private Sub gridView1_RowCellClick(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        If e.Button = MouseButtons.Left Then
            'left button
            'check for double click
            If (e.RowHandle >= 0 AndAlso e.Clicks = 2) Then
                Try
                    Dim hitInfo = GridView1.CalcHitInfo(e.Location)
                    If hitInfo.InRow OrElse hitInfo.InRowCell Then
                        Dim rowHandle As Integer = hitInfo.RowHandle
                        Dim dr As DataRow = GridView1.GetDataRow(rowHandle)
                        ' Original, NewName and every read-only grid column are collected and
                        ' passed to the dialog along with the row.
                        Dim columnList As New List(Of String)({"Original", "NewName"})
                        For Each c In GridView1.Columns
                            If c.OptionsColumn.ReadOnly Then
                                columnList.Add(c.FieldName)
                            End If
                        Next

                        oGridHelper.ShowTagEditDialog(dr, columnList, _UseArtistInFileName, Me)
                        ' After the dialog closes, the side editor reloads the row so it shows any
                        ' changes made in the dialog.
                        UcntrlTagEditor1.LoadTagsFromGridRow(rowHandle)
                        Exit Sub
                    End If

                Catch ex As Exception

                End Try


            End If
        End If
    End Sub

    ''' <summary>
    ''' Clipboard lines are applied in order to the rows in table order, as new names and titles.
    ''' The text is first shown in an editing dialog, preloaded with leading numbers stripped when
    ''' every line has one. The clipboard is read again after the dialog closes, so what gets
    ''' applied is whatever text it holds at that point.
    ''' </summary>
    Private Sub btnIPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
        'open a rich text GUI that will remove leading numbers
        If mdtFiles.Rows.Count = 0 Then
            XtraMessageBox.Show("Can Not Paste New file names until after you add tracks/files", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'get the clip board text into a stringreader line by line
        Dim oForm As New frmRichTextConvertAndEdit("")

        ' GetText gives an empty string rather than Nothing when there is no Unicode text, so the
        ' Length test is enough to skip preloading.
        Dim TextFromClipboard As String = Clipboard.GetText(TextDataFormat.UnicodeText)

        If TextFromClipboard.Length > 0 Then
            oForm.MemoEdit1.Text = RemoveLeadingNumbersIfAllTextStartWithANumber(TextFromClipboard)
            oForm.MemoEdit1.DeselectAll()
        End If
        oForm.ShowDialog(Me)
        oForm.Dispose()


        Dim i As Integer = 0
        ' hasNumber starts True, and the first pass sets it to False at the first trimmed line
        ' that does not start with a number.
        Dim hasNumber As Boolean = True

        If Clipboard.ContainsText() Then

            TextFromClipboard = Clipboard.GetText(TextDataFormat.UnicodeText)
            If TextFromClipboard.Length > 0 Then
                Using sr As New StringReader(TextFromClipboard)
                    While sr.Peek <> -1
                        If Not DoesStringStartWithANumber(sr.ReadLine.Trim) Then
                            hasNumber = False
                            Exit While
                        End If
                    End While
                End Using

                i = 0
                Using stringReader As New StringReader(TextFromClipboard)
                    While stringReader.Peek <> -1
                        Try
                            Dim clipBoardLine As String = stringReader.ReadLine.Trim
                            ' When every line is numbered, the line is kept as the name with the
                            ' row's Type appended. Otherwise its 1-based position is padded to two
                            ' digits as a prefix: the third line "Song" becomes "03. Song" plus
                            ' Type. PadLeft never truncates, so row 100 gets "100. ".
                            If hasNumber Then
                                mdtFiles.Rows(i).Item("NewName") = clipBoardLine & mdtFiles.Rows(i).Item("Type")
                                mdtFiles.Rows(i).Item("Title") = RemoveLeadingNumbers(clipBoardLine)
                            Else

                                mdtFiles.Rows(i).Item("NewName") = (i + 1).ToString.PadLeft(2, "0"c) & ". " & clipBoardLine & mdtFiles.Rows(i).Item("Type")
                                mdtFiles.Rows(i).Item("Title") = RemoveLeadingNumbers(clipBoardLine)

                            End If
                            ' Each pasted row also gets mArtist as its artist and its 1-based
                            ' position as its track number, replacing earlier values.
                            mdtFiles.Rows(i).Item("Artist") = mArtist
                            mdtFiles.Rows(i).Item("Track") = (i + 1)

                        Catch ex As Exception
                            ' With 10 rows and 12 lines, the eleventh line hits Rows(10), which
                            ' throws and is caught. i then becomes 11, which exceeds 10, and the
                            ' loop ends. Surplus lines are ignored, and rows beyond the last line
                            ' keep their values.
                            If i > mdtFiles.Rows.Count Then

                                Exit While

                            End If
                        End Try
                        i = i + 1
                        If i > mdtFiles.Rows.Count Then

                            Exit While

                        End If
                    End While
                End Using

                ' The rows were changed directly in the DataTable, so the view is refreshed and
                ' the editor reloaded the same way SelectionChanged does it.
                GridView1.RefreshData()

                If GridView1.GetSelectedRows().Count > 1 Then
                    UcntrlTagEditor1.LoadTagFromGrid("All")
                ElseIf GridView1.GetSelectedRows().Count = 1 Then
                    Dim rows() As Integer
                    rows = GridView1.GetSelectedRows()
                    UcntrlTagEditor1.LoadTagsFromGridRow(rows(0))
                End If

            Else
                XtraMessageBox.Show("Clipboard does Not contain text (list Of file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Else
            XtraMessageBox.Show("Clipboard does Not contain text (list Of file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        EnableDisableControls()

    End Sub

    ''' <summary>
    ''' Once the last row is gone, the editor and _MatroskaFilesList are cleared as well, so nothing
    ''' refers to files that are no longer listed.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bbtnRemoveTrack.ItemClick
        If GridView1.DataRowCount = 0 Then Exit Sub

        oGridHelper.RemoveSelectedRows()
        If GridView1.DataRowCount = 0 Then
            UcntrlTagEditor1.ClearData()
            _MatroskaFilesList.Clear()
        End If
        EnableDisableControls()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bbtnClearList.ItemClick
        If GridView1.DataRowCount = 0 Then Exit Sub

        ' Clearing the grid, the editor and the Matroska list is attempted as one block. An
        ' exception stops the remaining steps silently, but the button states are still refreshed
        ' afterwards.
        Try
            oGridHelper.ClearGridRows()

            UcntrlTagEditor1.ClearData()
            _MatroskaFilesList.Clear()
        Catch ex As Exception

        End Try
        EnableDisableControls()

    End Sub

    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        Dim selRow As Integer = -1
        If GridView1.GetFocusedRow Is Nothing Then
            XtraMessageBox.Show("No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        selRow = GridView1.FocusedRowHandle
        Try
            Dim dr As DataRow = GridView1.GetDataRow(selRow)
            ' The playback path is the row's Folder joined with its Original file name, not its
            ' NewName, because the file has not been renamed yet.
            PlayFile(Path.Combine(GetString(dr.Item("Folder")), GetString(dr.Item("Original"))))
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  ffplay.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Resets _Artist, _Album, _Year and _Genre, then fills them from the container's tags for .mkv
    ''' and .mka files, matched without regard to case. The Title tag is used as the album.
    ''' </summary>
    Private Sub GetArtistAndAlbumNames(pFile As FileInfo)
        _Artist = ""
        _Album = ""
        _Year = ""
        _Genre = ""

        'get from the Matroska file tags if they exist
        If pFile.Extension.ToLower = ".mkv" Or pFile.Extension.ToLower = ".mka" Then
            Dim rMKVFile As New VelsaVo.MatroskaFile(pFile)
            rMKVFile.GetMetadata()
            _Artist = rMKVFile.Tags("Artist")
            _Album = rMKVFile.Tags("Title")
            _Year = rMKVFile.Tags("Year")
            _Genre = rMKVFile.Tags("Genre")
        End If


        ' If the artist or the album is still blank, the file name without its extension is parsed
        ' first and then the parent folder name. The same fields are passed to both calls.
        If _Artist.Trim = "" Or _Album.Trim = "" Then
            'try by the parent folder name and if not get it from the file name
            GetArtistTitleAndYearFromFileFolderName(Path.GetFileNameWithoutExtension(pFile.Name), _Artist, _Album, _Year, "")
            GetArtistTitleAndYearFromFileFolderName(pFile.Directory.Name, _Artist, _Album, _Year, "")
        End If
    End Sub

End Class
