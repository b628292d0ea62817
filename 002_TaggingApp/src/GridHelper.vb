' Wraps a DevExpress grid view whose rows are DataRows of a bound DataTable, and provides the
' tag-editing actions a form runs on it. Methods that change rows first turn the selected row
' handles into DataRow objects. They then change those rows between BeginUpdate and EndUpdate, so
' the view redraws once and is released even when an error occurs. The two edit dialogs write back
' only fields whose value changed and is not a multiple-value placeholder, and they call
' UpdateTrackNewName when a title, artist, track or disc value changes. The MusicBrainz method
' copies a chosen release onto the given rows, onto an optional MKV album tag object and into
' artwork files in the album folder.
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports System.IO

Public Class GridHelper
    ''' <summary>
    ''' This is the view every member reads selections from and wraps its updates around; only the
    ''' constructor sets it.
    ''' </summary>
    Private _GridView As DevExpress.XtraGrid.Views.Grid.GridView
    Public Event ErrorEvent(ByVal pErrorMsg As String)

    Public Sub New(ByRef pGridView As DevExpress.XtraGrid.Views.Grid.GridView)
        _GridView = pGridView
    End Sub

    ''' <summary>
    ''' Deletes the DataRows behind the current selection. Rows are gathered into a list first and
    ''' deleted afterwards, so a deletion cannot shift the handles the selection loop is still
    ''' reading.
    ''' </summary>
    Public Sub RemoveSelectedRows()
        Dim lRowsToDelete As ArrayList = New ArrayList()
        Dim i As Integer
        For i = 0 To _GridView.SelectedRowsCount - 1
            ' Negative handles do not map to a data row, so only handles of zero or above are
            ' collected.
            If _GridView.GetSelectedRows(i) >= 0 Then
                lRowsToDelete.Add(_GridView.GetDataRow(_GridView.GetSelectedRows(i)))
            End If
        Next
        'Now delete the Rows :)
        Try
            _GridView.BeginUpdate()
            For i = 0 To lRowsToDelete.Count - 1
                ' Delete removes a row that was added since the table's last AcceptChanges and
                ' marks any other row as Deleted, so later table updates can still see those rows.
                CType(lRowsToDelete.Item(i), DataRow).Delete()
            Next
        Finally
            _GridView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Empties the bound DataTable. If the data source is missing or is not a DataTable, the cast
    ''' fails, the exception is swallowed and the grid stays as it was.
    ''' </summary>
    Public Sub ClearGridRows()
        Try
            CType(_GridView.GridControl.DataSource, DataTable).Clear()
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Flags rows that share a value in pFieldNameToCheck and returns True if at least one repeat
    ''' was found. The dictionary keeps the index of the first row holding each value, so a repeat
    ''' marks both that first row and the current row with a "Duplicate" error on column index 1.
    ''' For values A, B, A, the third row finds A at index 0, so rows 0 and 2 are marked.
    ''' </summary>
    Public Function FindDuplicatesInGrid(ByVal pRows As ArrayList, ByVal pFieldNameToCheck As String) As Boolean

        Dim pFieldValue As String ' to Store the value of the checked field
        Dim dict As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        ' for Storing field values and the rows where they were found

        Dim pFoundErrors As New List(Of String)
        For i As Integer = 0 To pRows.Count - 1
            Dim dr = CType(pRows(i), DataRow)  'This is the current row
            pFieldValue = GetString(dr(pFieldNameToCheck))  ''This is the single cell that the Loop is processing at the moment
            If Not dict.ContainsKey(pFieldValue) Then
                dict.Add(pFieldValue, i)
                ' Errors are cleared only the first time a value is met, so a row flagged by an
                ' earlier run loses its flag here unless a later repeat sets it again.
                dr.ClearErrors()
            Else
                Dim foundRow As Integer = CInt((dict.Item(pFieldValue).ToString))
                CType(pRows(foundRow), DataRow).SetColumnError(1, "Duplicate")
                pFoundErrors.Add(pFieldValue)
                dr.SetColumnError(1, "Duplicate")
            End If
        Next
        If pFoundErrors.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Edits the one given row through the multi-edit form and hides the fields the caller lists.
    ''' The title always reads "1 of" the view's row count, whichever row pRow is.
    ''' </summary>
    Public Sub ShowTagEditDialog(ByVal pRow As DataRow, ByVal pFieldsToHide As List(Of String), ByVal pUseArtistInFileName As Boolean, ByVal pForm As Object)
        Using frmTagEdit = New frmTagMultiEdit
        'Hide readonly columns i.e. Original and NewName
        frmTagEdit.FieldsToHide = pFieldsToHide
        'Load edit controls from grid
        frmTagEdit.LoadGridFields(_GridView)
        frmTagEdit.FormTitle = "Single Edit (Editing 1 of " & _GridView.RowCount & " files)"
        frmTagEdit.ShowDialog(pForm)
        If frmTagEdit.DialogResult = DialogResult.OK Then
            Dim updateableFields As List(Of TaggingApp.uctrlDropdownTextboxWithLabel) = frmTagEdit.UpdatableFieldsList
            If updateableFields IsNot Nothing Then
                'Check user got the edit controls from grid
                Try
                    _GridView.BeginUpdate()
                    For Each lEditControl As TaggingApp.uctrlDropdownTextboxWithLabel In updateableFields
                        ' The values "[multiple values]" and "[mv]" are skipped because they mean
                        ' the control held no single value to apply. Comparing through GetString
                        ' also skips the write when the new text equals the cell's current value.
                        If lEditControl.Value <> "[multiple values]" _
                        And lEditControl.Value <> "[mv]" _
                        And GetString(pRow(lEditControl.FieldName)) <> GetString(lEditControl.Value) Then
                            pRow(lEditControl.FieldName) = lEditControl.Value
                            Select Case lEditControl.FieldName
                                ' A change to any of these four fields calls UpdateTrackNewName
                                ' for the row, once for each such field that changed.
                                Case "Title", "Artist", "Track", "Disc"
                                    'if any one of Tags in file name, then update file name
                                    UpdateTrackNewName(pRow, pUseArtistInFileName, "")
                            End Select
                        End If
                    Next
                Finally
                    _GridView.EndUpdate()
                End Try
            End If
        End If
        End Using
    End Sub


        ''' <summary>
        ''' Follows the same flow as ShowTagEditDialog but applies it to every selected row. Any
        ''' exception inside is shown in a message box rather than passed to the caller.
        ''' </summary>
        Public Sub ShowTagEditDialogForSelectedRows(ByVal pUseArtistInFileName As Boolean, ByVal pForm As Object)
        Try
            Dim i As Integer
            'Get selected Rows into ArrayList
            Dim lTracksToUpdate As ArrayList = New ArrayList()
            For i = 0 To _GridView.SelectedRowsCount - 1
                If _GridView.GetSelectedRows(i) >= 0 Then
                    lTracksToUpdate.Add(_GridView.GetDataRow(_GridView.GetSelectedRows(i)))
                End If
            Next
            ' After the loop, i equals SelectedRowsCount, so 0 here means nothing is selected and
            ' the dialog is never opened.
            If i = 0 Then
                XtraMessageBox.Show("Click on any row to select one. Use 'CTRL + A' keys to select All." + vbNewLine _
                                    + "Use 'CTRL' or 'SHIFT' keys and 'click' for selected multiple rows or range", "No files selected",
                                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Original, NewName and StartTime are always hidden, and any column marked read-only
            ' in the view is added to them.
            Dim lHiddenFields As List(Of String) = New List(Of String) From {
                "Original", "NewName", "StartTime"
            }
            'Collect Readonly fields
            For Each col In _GridView.Columns
                If col.OptionsColumn.ReadOnly Then lHiddenFields.Add(col.FieldName)
            Next

            Using frmTagEdit = New frmTagMultiEdit
            frmTagEdit.FieldsToHide = lHiddenFields
            frmTagEdit.NumericFields = New List(Of String) From {
                "Disc",
                "DiscCount",
                "Track",
                "TrackCount",
                "Year"
            }
            'Load edit controls from grid
            frmTagEdit.LoadGridFields(_GridView)
            ' Here i still holds the selection count; for example, 3 selected out of 12 rows gives
            ' "Bulk Edit (Editing 3 of 12 files)".
            If i = 1 Then
                frmTagEdit.FormTitle = "Single Edit (Editing " & i & " of " & _GridView.RowCount & " files)"
            Else
                frmTagEdit.FormTitle = "Bulk Edit (Editing " & i & " of " & _GridView.RowCount & " files)"
            End If
            frmTagEdit.ShowDialog(pForm)
            If frmTagEdit.DialogResult = DialogResult.OK Then
                Dim updateableFields As List(Of TaggingApp.uctrlDropdownTextboxWithLabel) = frmTagEdit.UpdatableFieldsList
                If updateableFields Is Nothing Then Exit Sub
                'Check user got the edit controls from grid
                Try
                    _GridView.BeginUpdate()
                    ' i is reused as the row index, and every selected row gets the same filtered
                    ' set of changes.
                    For i = 0 To lTracksToUpdate.Count - 1
                        Dim drow As DataRow = lTracksToUpdate.Item(i)
                        For Each EditControl As uctrlDropdownTextboxWithLabel In updateableFields
                            If EditControl.Value <> "[multiple values]" _
                            And EditControl.Value <> "[mv]" _
                            And GetString(drow(EditControl.FieldName)) <> GetString(EditControl.Value) Then
                                drow(EditControl.FieldName) = EditControl.Value
                                Select Case EditControl.FieldName
                                    Case "Title", "Artist", "Track", "Disc"
                                        'If any one of Tags in file name, then update file name
                                        UpdateTrackNewName(drow, pUseArtistInFileName, "")
                                End Select
                            End If
                        Next
                    Next
                Finally
                    _GridView.EndUpdate()
                End Try
            End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error loading grid rows into Edit dialog: " + Chr(13) + Chr(10) + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the MusicBrainz tagging form seeded with the artist, album and folder, plus the stored
    ''' release id when MKV tags are given. On OK with a release chosen, album-level values go to
    ''' the MKV tag object and to every row, while track-level values come from the release's first
    ''' disc.
    ''' </summary>
    Public Sub GetMusicBrainzReleaseAndUpdateGridTags(ByVal pRows As ArrayList,
                                                      ByVal pAlbumArtist As String,
                                                       ByVal pAlbum As String,
                                                       ByVal pCurrentAlbumFolder As String,
                                                       ByVal pUseArtistInFileName As Boolean,
                                                       ByVal pForm As Object,
                                                       Optional ByVal pMKVAlbumTags As clsMKVAlbumTags = Nothing)
        Dim frmMusicBrainz As frmMusicBrainzTagging
        frmMusicBrainz = New frmMusicBrainzTagging(True, True)
        frmMusicBrainz.Artist = pAlbumArtist
        frmMusicBrainz.Album = pAlbum
        frmMusicBrainz.CurrentAlbumFolder = pCurrentAlbumFolder
        If pMKVAlbumTags IsNot Nothing Then frmMusicBrainz.MUSICBRAINZ_RELEASEID = pMKVAlbumTags.MUSICBRAINZ_ALBUMID
        Dim lSelectedrelease As clsMusicBrainzRelease
        Dim lAlbumArtist As String
        Dim lAlbumname As String
        Dim lYear As String
        Dim lGenre As String
        Dim lAlbumFolder As String = ""
        Dim lMusicbrainzreleaseGroupid As String
        Dim lMusicbrainzArtistID As String
        Dim lMusicbrainzAlbumArtistID As String
        Dim lMusicbrainzAlbumID As String
        Dim lTrackArtist As String = ""
        Try
            If frmMusicBrainz.ShowDialog(pForm) = System.Windows.Forms.DialogResult.OK Then
                lSelectedrelease = frmMusicBrainz.SelectedRelease
                If lSelectedrelease IsNot Nothing Then
                    lAlbumArtist = lSelectedrelease.AlbumArtist
                    lAlbumname = lSelectedrelease.AlbumName
                    lYear = lSelectedrelease.Year
                    lGenre = lSelectedrelease.Genre
                    lMusicbrainzreleaseGroupid = GetString(frmMusicBrainz.SelectedRelease.Musicbrainz_ReleaseGroupID)
                    lMusicbrainzArtistID = GetString(frmMusicBrainz.SelectedRelease.Musicbrainz_ArtistID)
                    lMusicbrainzAlbumArtistID = GetString(frmMusicBrainz.SelectedRelease.Musicbrainz_AlbumArtistID)
                    lMusicbrainzAlbumID = GetString(frmMusicBrainz.SelectedRelease.Musicbrainz_ReleaseID)

                    'UPDATE PRMKV objects
                    If pMKVAlbumTags IsNot Nothing Then
                        pMKVAlbumTags.Artist = lAlbumArtist
                        pMKVAlbumTags.Title = lAlbumname
                        pMKVAlbumTags.Year = lYear
                        pMKVAlbumTags.Genre = lGenre
                        pMKVAlbumTags.MUSICBRAINZ_ALBUMARTISTID = lMusicbrainzAlbumArtistID
                        pMKVAlbumTags.MUSICBRAINZ_ARTISTID = lMusicbrainzArtistID
                        pMKVAlbumTags.MUSICBRAINZ_ALBUMID = lMusicbrainzAlbumID
                        pMKVAlbumTags.MUSICBRAINZ_RELEASEGROUPID = lMusicbrainzreleaseGroupid
                    End If
                    'Loop thru rows and update changes
                    Dim i As Integer = 0
                    For i = 0 To pRows.Count - 1
                        Dim drow As DataRow = pRows.Item(i)
                        ' Only the first row's Folder is used as the album folder for the artwork
                        ' files written below.
                        If i = 0 Then
                            'folder of the album
                            lAlbumFolder = CStr(drow("Folder"))
                        End If
                        drow("Album") = lAlbumname
                        drow("AlbumArtist") = lAlbumArtist
                        drow("Year") = lYear
                        drow("Genre") = lGenre
                        drow("MUSICBRAINZ_AlbumArtistID") = lMusicbrainzAlbumArtistID
                        drow("MUSICBRAINZ_ReleaseGroupID") = lMusicbrainzreleaseGroupid
                        drow("MUSICBRAINZ_AlbumID") = lMusicbrainzAlbumID
                        ' Row i takes track i of the first disc, so rows beyond that disc's track
                        ' count keep their artist, title, number and cover. With 12 rows and 10
                        ' tracks, rows 10 and 11 keep those values unchanged.
                        If i < lSelectedrelease.Discs(0).Tracks.Count Then
                            lTrackArtist = lSelectedrelease.Discs(0).Tracks(i).Artist
                            ' A track with an empty artist falls back to the release's album
                            ' artist.
                            If lTrackArtist = "" Then lTrackArtist = lAlbumArtist
                            drow("Artist") = lTrackArtist
                            drow("MUSICBRAINZ_ArtistID") = GetString(lSelectedrelease.Discs(0).Tracks(i).Musicbrainz_ArtistID)
                            drow("Title") = lSelectedrelease.Discs(0).Tracks(i).Title
                            ' Track numbers come from row order, so row 0 gets track 1 and row 9
                            ' gets track 10.
                            drow("Track") = i + 1
                            If lSelectedrelease.CovertArt IsNot Nothing Then drow("Cover") = GetByteArrayFromImage(lSelectedrelease.CovertArt)
                            'if Artist in TAB is in file name, then update track in file name
                            UpdateTrackNewName(drow, pUseArtistInFileName, "")
                        End If
                    Next
                    'Select the top grid row to force refresh on Selected Row
                    Try
                        ' Selecting the top row makes the view refresh its selected-row state
                        ' after the bulk changes; any error while doing so is ignored.
                        If _GridView.RowCount > 0 Then
                            _GridView.SelectRow(_GridView.TopRowIndex)
                        End If
                    Catch ex As Exception

                    End Try
                End If
                Try
                    ' An existing folder.jpg is deleted before the cover is saved. Any failure
                    ' while writing artwork is ignored, and the rows keep their new values.
                    If lSelectedrelease.CovertArt IsNot Nothing Then
                        Using lImage As Image = lSelectedrelease.CovertArt
                            If File.Exists(Path.Combine(lAlbumFolder, "folder.jpg")) Then File.Delete(Path.Combine(lAlbumFolder, "folder.jpg"))
                            lImage.Save(Path.Combine(lAlbumFolder, "folder.jpg"))
                        End Using
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Disc art is saved as discart.png in the same folder, using the same
                    ' delete-then-save order.
                    If lSelectedrelease.DiscArt IsNot Nothing Then
                        Using lImage As Image = lSelectedrelease.DiscArt
                            If File.Exists(Path.Combine(lAlbumFolder, "discart.png")) Then File.Delete(Path.Combine(lAlbumFolder, "discart.png"))
                            lImage.Save(Path.Combine(lAlbumFolder, "discart.png"))
                        End Using
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch exc As Exception
            ' Errors from the dialog or from writing the rows are shown to the user instead of
            ' being passed on, and rows updated before the error keep their changes.
            XtraMessageBox.Show("Error applying the selected release: " + Chr(13) + Chr(10) + exc.Message.ToString)
        End Try
    End Sub

End Class
