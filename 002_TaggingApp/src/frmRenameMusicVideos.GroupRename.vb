' Renames the files listed in the grouped grid, renumbers selected tracks, fills album track data
' from MusicBrainz, and reads audio-stream and chapter details from media files through MediaInfo.
' Group rows in GridView1 have negative handles that count down from -1, and data rows have
' non-negative handles. The group helpers walk those negative handles to turn a row or group
' handle into the DataRows that the rename, renumber and lookup actions edit in place. Because the
' edits go straight into the bound table's rows, the grid shows the new values. After most actions
' the tag editor is reloaded from the current selection and EnableDisableControls refreshes the
' buttons.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports VelsaVo
Imports VelsaVo.Utilities
Imports TaggingApp.IsolatedStorage

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variables & Form New, Load & Closing Events "

#End Region

#Region "Rename Files Functions"

    ''' <summary>
    ''' Renames on disk the files of the group that holds the given handle. The rows come from
    ''' GetGroupGridRowsToProcessFromRowHandle with True, so with several groups one selected row
    ''' pulls in its whole group, and with one group every row is taken. No file is moved if no row
    ''' has a new name, if a name still holds an invalid character, or if two rows share a new name.
    ''' </summary>
    Private Sub RenameFilesByGroupHandle(ByVal pGroupHandle As Object)
        Dim lOriginalFilePath As String = ""
        Dim lNewFilePath As String = ""
        Dim lFileType As String = ""
        Dim lIsMkvFile As Boolean = False
        Dim lRenameSuccessful As Boolean = False
        Dim lNoOfNotRenamed As Integer = 0
        Dim lRenameFailure As Boolean = False
        Dim lErrorStr As String = ""

        Dim lGridRowsAL As ArrayList = GetGroupGridRowsToProcessFromRowHandle(pGroupHandle, True)

        ' This scan only asks whether at least one row has a NewName. lRenameSuccessful serves as
        ' that flag here and is reset before the rename loop.
        For Each row As DataRow In lGridRowsAL
            If Not String.IsNullOrEmpty(row("NewName").ToString) Then
                lRenameSuccessful = True
                Exit For
            End If
        Next

        If lRenameSuccessful = False Then
            XtraMessageBox.Show("No files can be renamed." & vbNewLine & "You must manually type in a new name for each file or copy & paste (a list of Track/file names) using the 'Paste' button",
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        '---------- Check Invalid Characters in new file names -------- '
        For Each row As DataRow In lGridRowsAL
            ' The cleaned name is written back into the row before the check. The inner loop then
            ' catches any invalid file-name character still present, and the first hit aborts the
            ' whole batch before anything is moved.
            row("NewName") = RemoveIllegalCharacters(GetString(row("NewName")), False)
            For Each c As Char In System.IO.Path.GetInvalidFileNameChars
                If InStr(row("NewName").ToString, c) > 0 Then
                    XtraMessageBox.Show("Invalid character '" & c & "' in new file name:" & vbNewLine _
                                        & row("NewName").ToString & vbNewLine _
                                        & "You must remove or change this character to continue.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
            Next

        Next

        '---- Check DUPLICATE new names in new file names -------------- '

        If oGridHelper.FindDuplicatesInGrid(lGridRowsAL, "NewName") = True Then
            ' The check covers the full row list before any move, so a name clash inside the batch
            ' never leaves half the files renamed.
            XtraMessageBox.Show("Duplicate file Names. You can not rename two files in same folder to same file names", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        '---------- Rename files in each row ----------------------------- '
        Try
            ' From here on, lRenameSuccessful means at least one row was moved or already had its
            ' target name.
            lRenameSuccessful = False
            For Each rowSelected As DataRow In lGridRowsAL
                If Not String.IsNullOrEmpty(rowSelected("NewName").ToString) Then
                    lFileType = rowSelected("Type").ToString
                    ' Any row with one of these extensions sets the flag for the whole batch. The
                    ' comparison is exact and case-sensitive, so ".MKV" does not match.
                    If lFileType = ".mkv" Or lFileType = ".m2ts" Or lFileType = ".vob" Or lFileType = ".mp4" Or lFileType = ".avi" Or lFileType = ".ts" Then
                        lIsMkvFile = True
                    End If
                    ' Both paths are built from the row's own folder, so only the file name
                    ' changes and the file never changes folder.
                    lOriginalFilePath = Path.Combine(rowSelected("folder"), rowSelected("Original").ToString)
                    lNewFilePath = Path.Combine(rowSelected("folder"), rowSelected("NewName").ToString)
                    ' Equal paths need no move and count as success. The test is case-sensitive,
                    ' so "a.mkv" to "A.mkv" still reaches File.Move. The case-insensitive test
                    ' inside keeps that case from being refused as a clash with itself.
                    If lOriginalFilePath <> lNewFilePath Then
                        Try
                            ' An existing file with the new name (such as another row's file when
                            ' names are swapped) is kept: this row is reported and not renamed.
                            If File.Exists(lNewFilePath) AndAlso Not String.Equals(lOriginalFilePath, lNewFilePath, StringComparison.OrdinalIgnoreCase) Then
                                Throw New IOException("A file with the new name already exists")
                            End If
                            File.Move(lOriginalFilePath, lNewFilePath)
                            ' Original is updated only after the move succeeds, which keeps the
                            ' row in step with the disk. A second run then sees equal names and
                            ' skips the row.
                            rowSelected("Original") = rowSelected("NewName").ToString
                            lRenameSuccessful = True
                        Catch ex As Exception
                            ' A failed move is reported for that row and the loop goes on with the
                            ' next row. The count later holds back the sidecar prompt.
                            lNoOfNotRenamed += 1
                            XtraMessageBox.Show("File Rename failed for: " & vbNewLine & lOriginalFilePath & " to " & lNewFilePath _
                                                & vbNewLine & "Error: " & ex.Message,
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        lRenameSuccessful = True
                    End If
                Else
                    ' Rows without a new name are skipped but counted, so a partly named group
                    ' still renames the named files.
                    lNoOfNotRenamed += 1
                End If
            Next
        Catch ex As Exception
            ' Only errors outside the per-row Try land here. The two path variables then hold the
            ' last row attempted, and the message below shows them.
            lRenameFailure = True
            lErrorStr = ex.Message
        End Try
        ' The setting is saved and persisted after every attempt that passed validation, whether
        ' or not any moves failed.
        ConfigManager.Write("UseJRiverXMLfiles", _UseJRiverXMLfiles)
        ConfigManager.Persist()

        If lRenameFailure = True Then
            XtraMessageBox.Show("Rename failed for: " & lOriginalFilePath & " to " & lNewFilePath _
                                & vbNewLine & " Error: " & lErrorStr,
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' A False value here means no row was moved or already matched, for example because every
        ' move failed.
        If lRenameSuccessful Then
            ' The sidecar prompt appears only when every row had a new name and was moved; rows
            ' left blank or whose move failed are counted and suppress it.
            If lNoOfNotRenamed = 0 Then
                ' The sidecar prompt appears only when the batch held at least one of the listed
                ' video types. _UseJRiverXMLfiles chooses between XML sidecar files and NFO files.
                If lIsMkvFile Then

                    If _UseJRiverXMLfiles Then
                        Dim lResult As DialogResult = XtraMessageBox.Show("Renaming Completed Succesfully." & vbNewLine _
                                    & "Do You want to Create XML files for JRiver now?", "Question",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                        If lResult = System.Windows.Forms.DialogResult.Yes Then
                            Dim lJRXMLDetails As New clsJRiverXMLfiles
                            ' The first row's folder, not the row list, goes to the processor, so
                            ' the whole directory is handled.
                            Dim lDirInfo As New DirectoryInfo(GetString(lGridRowsAL(0).Item("Folder")))

                            Try
                                ' Album-level fields are copied only when the first row has both
                                ' an album artist and an album. A failure while reading the
                                ' columns is ignored, and the directory is still processed.
                                If GetString(lGridRowsAL(0).Item("AlbumArtist")) <> "" And GetString(lGridRowsAL(0).Item("Album")) <> "" Then
                                    lJRXMLDetails.Artist = GetString(lGridRowsAL(0).Item("AlbumArtist"))
                                    lJRXMLDetails.ConcertName = GetString(lGridRowsAL(0).Item("Album"))
                                    lJRXMLDetails.Year = GetString(lGridRowsAL(0).Item("Year"))
                                    lJRXMLDetails.Genre = GetString(lGridRowsAL(0).Item("Genre"))
                                End If
                            Catch
                            End Try

                            lJRXMLDetails.ProcessMusicDirectory(lDirInfo)
                            XtraMessageBox.Show("Done - JRiver sidecar XML files created for all MKV files in folder: " & vbNewLine & lDirInfo.FullName)
                            Return
                        End If
                    Else
                        Dim lResult As DialogResult = XtraMessageBox.Show("Renaming Completed Succesfully." & vbNewLine & vbNewLine _
                               & "Do You want to Create NFOs files for Kodi now?", "Question",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If lResult = System.Windows.Forms.DialogResult.Yes Then
                            ' The Handles clause below requires objNFOs to be a WithEvents field.
                            ' Assigning a new instance here therefore connects its warnings to
                            ' objNFOs_NFOWarningMessage.
                            objNFOs = New clsMusicVideoNFOs
                            Dim lDirInfo As New DirectoryInfo(GetString(lGridRowsAL(0).Item("Folder")))
                            Try
                                If GetString(lGridRowsAL(0).Item("AlbumArtist")) <> "" And GetString(lGridRowsAL(0).Item("Album")) <> "" Then
                                    objNFOs.Artist = GetString(lGridRowsAL(0).Item("AlbumArtist"))
                                    objNFOs.ConcertName = GetString(lGridRowsAL(0).Item("Album"))
                                    objNFOs.Year = GetString(lGridRowsAL(0).Item("Year"))
                                    objNFOs.Genre = GetString(lGridRowsAL(0).Item("Genre"))
                                End If
                            Catch
                            End Try
                            objNFOs.ProcessMusicDirectoryNew(lDirInfo, False)
                            XtraMessageBox.Show("Done - NFO files created for all video files in the folder: " & vbNewLine & lDirInfo.FullName)
                            Return
                        End If

                    End If
                End If
            End If
        Else
            XtraMessageBox.Show("Renaming Failed", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

#End Region

#Region "General Code"

    ''' <summary>
    ''' Shows each warning raised by the current objNFOs instance while NFO files are generated.
    ''' </summary>
    Private Sub objNFOs_NFOWarningMessage(pWarningMessage As String) Handles objNFOs.NFOWarningMessage
        XtraMessageBox.Show("Warning: " & pWarningMessage)
    End Sub


    ''' <summary>
    ''' When removal empties the grid, the tag editor and the Matroska file list are cleared too, so
    ''' no data from removed rows stays behind.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim lNewSelectedRowIndex As Integer
        oGridHelper.RemoveSelectedRows()
        If GridView1.DataRowCount = 0 Then
            UcntrlTagEditor1.ClearData()
            _MatroskaFilesList.Clear()
        End If
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Does nothing on an empty grid. Otherwise it clears the rows, the tag editor and the file
    ''' list together, then refreshes the control states.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        If GridView1.DataRowCount = 0 Then
            Exit Sub
        End If
        oGridHelper.ClearGridRows()
        UcntrlTagEditor1.ClearData()
        _MatroskaFilesList.Clear()
        EnableDisableControls()
    End Sub

#End Region

#Region "barBtnReNumberFiles_ItemClick"

    ''' <summary>
    ''' Numbers the selected rows one after another, starting from the first selected row's track.
    ''' The action needs at least two selected rows, all inside one group. It also rebuilds each
    ''' row's new file name.
    ''' </summary>
    Private Sub barBtnReNumberFiles_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnReNumberFiles.ItemClick
        Dim l As Integer

        Dim lAllGroupHandles As List(Of Integer) = GetAllGroupRowHandles()
        Dim lSelectedRowHandles As List(Of Integer) = GridView1.GetSelectedRows.ToList

        ' An empty group list means no group row exists, which this action treats the same as
        ' having nothing selected.
        If lAllGroupHandles.Count = 0 Or lSelectedRowHandles.Count = 0 Then
            XtraMessageBox.Show("No files (rows) selected" & vbNewLine & vbNewLine _
                                & "Click on any row to select one. Use 'CTRL + A' keys to select All." & vbNewLine _
                                & "Use 'CTRL' or 'SHIFT' keys and 'click' for selected multiple rows or range", "No files (rows) selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If lSelectedRowHandles.Count = 1 Then
            XtraMessageBox.Show("Only 1 file (row) selected. You should select more than one row OR " _
                                & "select ALL rows to ren-number the selected files", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        '---  Now check which 'root' group (handle) has any selected files   -- '

        Dim lGroupHandlesWithSelectedChildRows As New List(Of Integer)

        ' With several groups, the children of each group are scanned. A group is recorded once,
        ' at its first selected child, because of the Exit For.
        If lAllGroupHandles.Count > 1 Then 'Multiple groups
            For Each rootRowHandle In lAllGroupHandles
                Dim lnoOfChildRow As Integer = GridView1.GetChildRowCount(rootRowHandle) - 1
                For n = 0 To lnoOfChildRow
                    Dim lChildRowHandle As Integer = GridView1.GetChildRowHandle(rootRowHandle, n)
                    '--now get the custom property in the child row from it's handle
                    If lSelectedRowHandles.Contains(lChildRowHandle) Then
                        lGroupHandlesWithSelectedChildRows.Add(rootRowHandle)
                        Exit For
                    End If
                Next n
            Next rootRowHandle
        Else 'Only one group
            ' With one group, it is taken without scanning, since the selection count was already
            ' checked above.
            lGroupHandlesWithSelectedChildRows.Add(lAllGroupHandles(0))
        End If

        ' Example: selected rows under groups -1 and -2 give two entries, and the action stops
        ' without changing anything.
        If lGroupHandlesWithSelectedChildRows.Count > 1 Then  'Do not allow renumbering of multiple albums
            XtraMessageBox.Show("Rows (files) from multiple folders (albums) are selected. " _
                                & "Renumber files only works with files from one folder", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim lSelectedDiscNumber As String = ""
        ' Disc is overwritten only when the bar editor holds a value above zero. Otherwise the
        ' rows keep their disc numbers.
        If beditDiscNumber.EditValue > 0 Then
            lSelectedDiscNumber = beditDiscNumber.EditValue.ToString
        End If

        For Each groupHandlesWithSelectedChildRow In lGroupHandlesWithSelectedChildRows

            Try
                ' BeginUpdate and EndUpdate sit in Try/Finally, so the grid redraws once and is
                ' unlocked even if an edit throws.
                GridView1.BeginUpdate()
                Dim lTempAL As New ArrayList

                For l = 0 To GridView1.SelectedRowsCount - 1
                    ' Negative handles are group rows and are skipped, so only data rows are
                    ' collected, in selection order.
                    If GridView1.GetSelectedRows(l) >= 0 Then 'Get only the selected rows one by one and add to tempAL
                        lTempAL.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(l)))
                    End If
                Next 'row count

                '-------- Now renumber the tracks ---- '

                Dim drFirst As DataRow = CType(lTempAL(0), DataRow) 'First selected row
                ' Numbering starts at the first selected row's track. A missing or zero track
                ' starts at 1.
                Dim lStartWithNumber As Integer = GetInt(drFirst.Item("Track"))

                If lStartWithNumber = 0 Then lStartWithNumber = 1

                ' Example: three rows selected with the first at track 5 give tracks 5, 6 and 7
                ' and a TrackCount of 3 + 5 - 1 = 7.
                Dim lTotalTracks As Integer = lTempAL.Count + lStartWithNumber - 1 'In case some random track no has been selected 
                'instead of whole range from 1 ... So that setttrackcount works on whole lot

                Dim dr As DataRow
                For l = 0 To lTempAL.Count - 1
                    dr = CType(lTempAL(l), DataRow)
                    If lSelectedDiscNumber <> "" Then
                        dr("Disc") = lSelectedDiscNumber
                    End If
                    dr.Item("Track") = lStartWithNumber
                    dr.Item("TrackCount") = lTotalTracks
                    Try
                        ' Rebuilds the row's new name from the updated track. An error here is
                        ' ignored so the remaining rows are still numbered.
                        modTagging.UpdateTrackNewName(dr, _UseArtistInFileName, "")
                    Catch ex As Exception
                    End Try
                    lStartWithNumber += 1
                Next 'row count
            Finally
                GridView1.EndUpdate()

            End Try
        Next 'groupHandlesWithSelectedChildRow

        ' A multiple selection loads the combined "All" view into the tag editor, and a single
        ' selection loads that one row.
        If GridView1.GetSelectedRows.Count > 1 Then
            UcntrlTagEditor1.LoadTagFromGrid("All")
        ElseIf GridView1.GetSelectedRows.Count = 1 Then
            Dim lSelectedRow() As Integer = GridView1.GetSelectedRows
            UcntrlTagEditor1.LoadTagsFromGridRow(lSelectedRow(0))
        End If
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Counts groups by stepping down from handle -1 until a handle is invalid. Example: if -1 and
    ''' -2 are valid and -3 is not, the result is 2. An ungrouped grid gives 0.
    ''' </summary>
    Private Function NoOfGroupsInGrid() As Integer
        Dim RowHandle As Integer = -1
        Dim lNoOfGroups As Integer = 0
        While GridView1.IsValidRowHandle(RowHandle)
            ' Count groups
            lNoOfGroups += 1

            ' Get the next group
            RowHandle -= 1
        End While
        Return lNoOfGroups
    End Function

    ''' <summary>
    ''' Uses the same walk as NoOfGroupsInGrid but returns the handles, giving -1, -2 and so on in
    ''' order.
    ''' </summary>
    Private Function GetAllGroupRowHandles() As List(Of Integer)
        Dim RowHandle As Integer = -1
        Dim lGroupHandlesList As New List(Of Integer)

        ' Loop through all groups in the grid view
        While GridView1.IsValidRowHandle(RowHandle)

            lGroupHandlesList.Add(RowHandle)

            ' Get the next group
            RowHandle -= 1
        End While
        Return lGroupHandlesList
    End Function

    ''' <summary>
    ''' A group handle is used as it is, and a data row handle is replaced by its parent group. With
    ''' one group in the grid, every child row is returned whatever the selection. With several
    ''' groups, only the selected children are returned, or all children when the flag is set and at
    ''' least one is selected. Example: in a group of 5 rows with 2 selected, False gives 2 rows,
    ''' True gives 5, and with none selected the list is empty.
    ''' </summary>
    Private Function GetGroupGridRowsToProcessFromRowHandle(ByVal pHandle As Integer, Optional ByVal pGetAllGroupRowsIfAtLeastOneSelected As Boolean = False) As ArrayList
        Dim lAllGroupRows As New ArrayList
        Dim lSelectedGroupRows As New ArrayList
        Dim lGroupHandle As Integer
        Dim lHasSelectedRow As Boolean = False

        lGroupHandle = If(GridView1.IsGroupRow(pHandle), pHandle, GridView1.GetParentRowHandle(pHandle))
        Dim lChildRowHandle As Integer

        If NoOfGroupsInGrid() = 1 Then 'Only one group, take all its rows
            For n As Integer = 0 To GridView1.GetChildRowCount(lGroupHandle) - 1
                lAllGroupRows.Add(GridView1.GetDataRow(GridView1.GetChildRowHandle(lGroupHandle, n)))
            Next
        Else 'Multiple groups, take the selected rows of this group
            Dim lSelectedRowHandles As List(Of Integer) = GridView1.GetSelectedRows.ToList
            For n As Integer = 0 To GridView1.GetChildRowCount(lGroupHandle) - 1
                lChildRowHandle = GridView1.GetChildRowHandle(lGroupHandle, n)
                If lSelectedRowHandles.Contains(lChildRowHandle) Then
                    lHasSelectedRow = True
                    lSelectedGroupRows.Add(GridView1.GetDataRow(GridView1.GetChildRowHandle(lGroupHandle, n)))
                End If
            Next

            If pGetAllGroupRowsIfAtLeastOneSelected And lHasSelectedRow Then
                For n As Integer = 0 To GridView1.GetChildRowCount(lGroupHandle) - 1
                    lAllGroupRows.Add(GridView1.GetDataRow(GridView1.GetChildRowHandle(lGroupHandle, n)))
                Next
                Return lAllGroupRows
            End If
            Return lSelectedGroupRows
        End If
        Return lAllGroupRows
    End Function

#End Region

#Region "Get Track numbers and Titles from MusicBrainz for Album"

    ''' <summary>
    ''' Updates one album's rows with track numbers and titles from MusicBrainz. It takes the only
    ''' group, or, with several groups, the focused row's group provided one of its rows is
    ''' selected.
    ''' </summary>
    Private Sub bbGetTracksFromMusicBrainz_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbGetTracksFromMusicBrainz.ItemClick
        Dim lFolder As String = ""
        Dim lAlbumName As String = ""
        Dim lArtist As String = ""
        Dim lYear As String = ""

        If mdtFiles.Rows.Count = 0 Then Return

        Dim drUpdateFrom As DataRow
        Dim lGroupGridRowsToProcessFromRowHandle As ArrayList

        If NoOfGroupsInGrid() = 1 Then 'Only one album
            ' Handle 0 is the first data row. Its parent group is resolved inside the call, and
            ' all rows of the single group are taken.
            lGroupGridRowsToProcessFromRowHandle = GetGroupGridRowsToProcessFromRowHandle(0, False)
        Else 'Multiple albums, get current one
            If GridView1.GetFocusedRow Is Nothing Then
                XtraMessageBox.Show("No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Try
                Dim lStartingRow As Integer = Me.GridView1.FocusedRowHandle
                lGroupGridRowsToProcessFromRowHandle = GetGroupGridRowsToProcessFromRowHandle(lStartingRow, True)
            Catch ex As Exception
                XtraMessageBox.Show("No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
        End If

        drUpdateFrom = Nothing

        '------- Get Tag of selected row '
        If lGroupGridRowsToProcessFromRowHandle.Count > 0 Then
            ' The list can be empty in the several-groups case, when none of the focused group's
            ' rows is selected.
            drUpdateFrom = lGroupGridRowsToProcessFromRowHandle(0)
        Else
            XtraMessageBox.Show("Unable to get current Album files. No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Artist is taken from the first row's AlbumArtist, then from the editor unless it shows
        ' "[multiple values]", then from the row's Artist. Album is taken from the row, then from
        ' the editor. Any error while reading keeps whatever was found so far, and the lookup
        ' still runs.
        Try
            If GetString(drUpdateFrom("AlbumArtist")) <> "" Then
                lArtist = GetString(drUpdateFrom("AlbumArtist"))
            ElseIf UcntrlTagEditor1.ddtbAlbumArtist.Text <> "[multiple values]" Then
                lArtist = UcntrlTagEditor1.ddtbAlbumArtist.Text
            End If
            If lArtist = "" Then
                lArtist = GetString(drUpdateFrom("Artist"))
            End If

            If GetString(drUpdateFrom("Album")) <> "" Then
                lAlbumName = GetString(drUpdateFrom("Album"))
            ElseIf UcntrlTagEditor1.ddtbAlbum.Text <> "[multiple values]" Then
                lAlbumName = UcntrlTagEditor1.ddtbAlbum.Text
            End If

            lFolder = GetString(drUpdateFrom("Folder"))
            ' The folder name is parsed only when both artist and album are still empty.
            If lArtist = "" And lAlbumName = "" Then
                Dim DI As New IO.DirectoryInfo(lFolder)
                Dim lName As String = DI.Name
                Dim lAlbumFolder As String = ""
                Call GetArtistTitleAndYearFromFileFolderName(lName, lArtist, lAlbumName, lYear, lAlbumFolder)
            End If
        Catch
        End Try

        ' The helper receives the whole row list, so every row of the album is updated together.
        ' Afterwards the tag editor is reloaded from the selection.
        oGridHelper.GetMusicBrainzReleaseAndUpdateGridTags(lGroupGridRowsToProcessFromRowHandle, lArtist, lAlbumName, lFolder, _UseArtistInFileName, Me, Nothing)

        If GridView1.GetSelectedRows.Count > 1 Then
            UcntrlTagEditor1.LoadTagFromGrid("All")
        ElseIf GridView1.GetSelectedRows.Count = 1 Then
            Dim lSelectedRow() As Integer = GridView1.GetSelectedRows
            UcntrlTagEditor1.LoadTagsFromGridRow(lSelectedRow(0))
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Reads a file's audio streams into _AudioStreams and records the user's choice in
    ''' _SelectedAudioStream. That field is -1 when no stream was chosen or found, -2 when a FLAC
    ''' stream blocks splitting, and otherwise the stream number returned by the dialog.
    ''' </summary>
    Private Sub DisplayAudioStreams(pFileName As String)

        ' Both fields are reset before each read, so a choice made for an earlier file does not
        ' carry over.
        _SelectedAudioStream = -1
        _CurrentDefaultAudioStream = -1
        Dim lHasFlacStream As Boolean = False
        _AudioStreams = GetMediaAudioStreamInfo(pFileName)

        For Each ls In _AudioStreams
            If ls.StreamInfo.Contains("(Default)") Then
                ' If several streams are marked "(Default)", the last one in the list is the one
                ' kept.
                _CurrentDefaultAudioStream = ls.StreamNo
            End If
            If ls.StreamInfo.Contains("FLAC") Then
                lHasFlacStream = True
            End If
        Next

        If lHasFlacStream Then
            XtraMessageBox.Show("Your Matroska file contains a FLAC stream. Matroska files with FLAC streams cannot be split into mkv files." & vbNewLine & vbNewLine _
                                & "Please remove all FLAC streams before splitting. Use MMH Chapter Editor tool to 'Save As MKA' and select" & vbNewLine _
                                & "the Option to save As mkv (Or use MKVToolNix to remove all FLAC streams before splitting).", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' -2 keeps the FLAC case apart from the -1 reset value, and the stream dialog is never
            ' shown.
            _SelectedAudioStream = -2
            Exit Sub
        End If

        If _AudioStreams.Count > 0 Then
            ' The dialog opens only when at least one stream exists. Otherwise the selection stays
            ' -1.
            Using lfrm As New frmSelectAudioStream("")
            lfrm.FileName = ""
            lfrm.AudioStreams = _AudioStreams
            lfrm.OutputFormat = "MKV"
            lfrm.ShowDialog(Me)
            _SelectedAudioStream = lfrm.SelectedStreamNo
            _SelectedAudioStreamType = lfrm.SelectedStreamInfo
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns Chapters_Pos_End minus Chapters_Pos_Begin from the first menu stream. Example: a
    ''' begin of 3 and an end of 8 give 5. It returns 0 when there is no chapter data or when any
    ''' read or conversion fails.
    ''' </summary>
    Private Function GetNumberOfChapters(ByVal pFilePath As String) As Integer

        Try
            Using MI As New MediaInfo(pFilePath)
                If MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then
                    Return 0
                Else
                    Dim lChapterPosBegin = CType(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name), Integer)
                    Return (CType(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name), Integer) - lChapterPosBegin)
                End If
            End Using
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Writes chapter names from the first menu stream, in order, into column 1 of the file table's
    ''' rows, one row per chapter position. If at least one name was written, the titles are
    ''' renumbered. Errors are ignored silently, including the failed Integer conversion when a file
    ''' has no chapter data.
    ''' </summary>
    Private Sub UpdateChapterNamesFromOriginalMKV(ByVal pFilePath As String)
        Dim lRenumberTitles As Boolean = False
        Try
            Using MI As New MediaInfo(pFilePath)
                Dim StartChapters As Integer = CType(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name), Integer)
                Dim EndChapters As Integer = CType(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name), Integer)

                Dim m As Integer = 0
                ' The range is inclusive. Example: a begin of 3 and an end of 5 read positions 3,
                ' 4 and 5 into rows 0, 1 and 2.
                For i = StartChapters To EndChapters
                    Dim lChapterName As String = MI.Get_(StreamKind.Menu, 0, i, InfoKind.Text).ToString
                    ' The loop stops once every table row has been used, so extra chapters are
                    ' ignored.
                    If m = mdtFiles.Rows.Count Then Exit For

                    lChapterName = StripLanguagePrefix(lChapterName).Trim
                    ' A name that is blank after the prefix is stripped leaves its row unchanged,
                    ' but it still uses up that row, because m is advanced anyway.
                    If lChapterName.Length > 0 Then
                        mdtFiles.Rows(m).Item(1) = lChapterName
                        lRenumberTitles = True
                    End If
                    m += 1
                Next
            End Using
            If lRenumberTitles Then
                RenumberAllTitles()
            End If
        Catch
        End Try
    End Sub

End Class
