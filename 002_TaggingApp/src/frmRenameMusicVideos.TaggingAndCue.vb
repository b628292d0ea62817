' Renumbers tracks, writes tags and exports CUE sheets, all driven by the rows of mdtFiles as
' shown through GridView1, so row handles must match the grid's current grouping and sorting. Tag
' saving gathers rows group by group. Plain files are then tagged one row at a time, while rows
' backed by a Matroska file update that file's shared MatroskaFile object, which is saved once per
' file ID. CUE export picks the groups that hold a selected row and writes a header, which
' recreates the file, followed by one track entry per row. The disc number editor supplies the
' disc prefix used when renumbering.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports VelsaVo

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Numbers rows 1..n in the order their handles are collected. With fewer than two groups every
    ''' data row is numbered in view order; otherwise only the selected rows are. Every processed
    ''' row gets TrackCount set to n.
    ''' </summary>
    Private Sub RenumberAllTitles()
        Dim i As Integer = 1
        Dim pDisc As String = ""
        Dim pTrackNumber As Integer

        ' An empty table exits before the Try, so EnableDisableControls is not called in that
        ' case.
        If mdtFiles.Rows.Count = 0 Then Exit Sub

        Try
            Dim pSelectedRows As New List(Of Integer)
            Dim pRowHandle As Integer
            Dim pRow As DataRow

            If NoOfGroupsInGrid() < 2 Then
                ' GetRowHandle turns a visible index into a row handle, so the numbering follows
                ' the grid's current sort and filter rather than the table order.
                For i = 0 To GridView1.DataRowCount - 1
                    pSelectedRows.Add(GridView1.GetRowHandle(i))
                Next
            Else
                pSelectedRows = GridView1.GetSelectedRows.ToList
            End If

            If pSelectedRows.Count = 0 Then Exit Sub

            ' The disc prefix is only taken when the editor value is above zero; otherwise pDisc
            ' stays empty and no prefix is used.
            If beditDiscNumber.EditValue > 0 Then
                pDisc = beditDiscNumber.EditValue.ToString
            End If

            ' Below 100 rows, only Track and the name built by UpdateTrackNewName change. From 100
            ' rows on, each row also gets Disc, and NewName is rebuilt here, overwriting that
            ' result. For example, disc 2 and track 3 titled "Song" give "2.03. Song", and with no
            ' disc "03. Song". PadLeft only pads to two digits, so track 123 stays "123".
            If pSelectedRows.Count < 100 Then
                i = 1
                For Each pRowHandle In pSelectedRows
                    pRow = GridView1.GetDataRow(pRowHandle)
                    ' TrackCount is written straight into the DataRow, while Track goes through
                    ' the grid view.
                    pRow("TrackCount") = pSelectedRows.Count
                    GridView1.SetRowCellValue(pRowHandle, "Track", i)

                    UpdateTrackNewName(GridView1, pRowHandle, _UseArtistInFileName, "")

                    i += 1
                Next
            Else
                i = 1
                For Each pRowHandle In pSelectedRows
                    pRow = GridView1.GetDataRow(pRowHandle)
                    pRow("TrackCount") = pSelectedRows.Count

                    GridView1.SetRowCellValue(pRowHandle, "Track", i)

                    UpdateTrackNewName(GridView1, pRowHandle, _UseArtistInFileName, "")

                    If GetInt(pDisc) > 0 Then
                        pRow("Disc") = pDisc
                    End If

                    Dim Title = GetString(pRow("Title")).Trim
                    ' A blank Title falls back to the NewName just produced by UpdateTrackNewName,
                    ' with its leading numbers stripped.
                    If Title = "" Then Title = RemoveLeadingNumbers(GetString(pRow("NewName")))
                    pTrackNumber = i
                    pRow("NewName") = If(GetInt(pDisc) = 0, $"{pTrackNumber.ToString.PadLeft(2, "0"c)}. {Title}", $"{pDisc}.{pTrackNumber.ToString.PadLeft(2, "0"c)}. {Title}")

                    i += 1
                Next
            End If

        Catch ex As Exception
            ' An exception stops the loop part way, and rows already renumbered keep their new
            ' values.
            XtraMessageBox.Show("Error in RenumberAllTitles: " + ex.Message)
        End Try

        EnableDisableControls()
    End Sub


    ''' <summary>
    ''' Starts the executable with no window and blocks the calling thread until it exits. The exit
    ''' code is not read, and the function returns no value.
    ''' </summary>
    Private Function RunExeBG(pExePathAndName As String, pCommandLineArgs As String)

        Try

            Dim psi As New System.Diagnostics.ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            ' do not create a command prompt
            psi.CreateNoWindow = True
            ' do not show the window
            psi.WindowStyle = ProcessWindowStyle.Hidden

            Using lProcess As New Process
                lProcess.StartInfo = psi
                lProcess.Start()
                lProcess.WaitForExit()
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  mkvpropedit " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Sub objRunMKVMergeWithProgress_ProgressChanged(pProgress As Integer) Handles objRunMKVMergeWithProgress.ProgressChanged
        ' Invoke runs the assignment on the progress bar's own thread, so the event can be raised
        ' from another thread without touching the control directly.
        ProgressBarControl1.Invoke(Sub() ProgressBarControl1.Position = pProgress)
    End Sub


    ''' <summary>
    ''' Builds the full path from the Folder and Original columns. The row is tagged only when it
    ''' has no MatroskaFileID. For .mkv/.mka files, when the JRiver option is on, the row is tagged
    ''' again and the same values are passed to the JRiver XML updater. The setting is then saved
    ''' and persisted. The extension test is case-sensitive, so ".MKV" skips that branch.
    ''' </summary>
    Private Sub TagMediaFileFromRow(pRow As DataRow, i As Integer)
        Dim pFileName As String = Path.Combine(GetString(pRow("folder")), GetString(pRow("Original")))
        Dim pExtension As String = New FileInfo(pFileName).Extension

        If Not File.Exists(pFileName) Then
            XtraMessageBox.Show("Error in TagMediaFileFromRow - File does not exist:" + vbCrLf + pFileName)
            Exit Sub
        End If

        Dim pMatroskaFileID As String = GetInt(pRow("MatroskaFileID"))
        Try
            ' SaveAllGridTagsToFiles calls this only for rows whose MatroskaFileID is not above
            ' zero, so from there this branch is the normal tagging path.
            If pMatroskaFileID = 0 Then
                Dim lAlbumTrackTags As clsAlbumTrackTags = GetTagsFromRow(pRow, i, gUsePropercaseTags)
                TagMediaFile(pFileName, lAlbumTrackTags, False)
            End If

            If pExtension = ".mkv" Or pExtension = ".mka" Then
                If _UseJRiverXMLfiles Then
                    Dim lAlbumTrackTags As clsAlbumTrackTags = GetTagsFromRow(pRow, i, gUsePropercaseTags)
                    TagMediaFile(pFileName, lAlbumTrackTags, False)

                    ConfigManager.Write("UseJRiverXMLfiles", _UseJRiverXMLfiles)

                    Dim pJRiverXMLfiles As New clsJRiverXMLfiles
                    pJRiverXMLfiles.UpdateXMLAudioTags(pFileName, lAlbumTrackTags.Track, lAlbumTrackTags.AlbumArtist, lAlbumTrackTags.Album, lAlbumTrackTags.Artist, lAlbumTrackTags.Title, lAlbumTrackTags.Year, lAlbumTrackTags.Genre, lAlbumTrackTags.Comment)

                End If

                ' Runs for every .mkv/.mka row whatever the option's value, so the configuration
                ' is written and persisted once per such file.
                ConfigManager.Write("UseJRiverXMLfiles", _UseJRiverXMLfiles)

                ConfigManager.Persist()

            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in TagMediaFileFromRow: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' SaveAllGridTagsToFiles returns -1 when the user declined at the track-number prompt, and
    ''' that case shows no message. Other counts are reported as one row, all rows, or n of the
    ''' total.
    ''' </summary>
    Private Sub btnTag_Click(sender As Object, e As EventArgs) Handles btnTag.Click

        If mdtFiles.Rows.Count = 0 Then Exit Sub

        Dim pGridRowsUpdated As Integer = SaveAllGridTagsToFiles()

        If pGridRowsUpdated = 1 Then
            XtraMessageBox.Show("Tagging Saved for selected row (file) only")
        ElseIf pGridRowsUpdated = mdtFiles.Rows.Count Then
            XtraMessageBox.Show("Tagging Saved for all rows")
        ElseIf pGridRowsUpdated <> -1 Then
            XtraMessageBox.Show("Tagging Saved for " & pGridRowsUpdated & " selected rows (files) of " & mdtFiles.Rows.Count & " rows (files) in the grid")
        End If

    End Sub

    ''' <summary>
    ''' An empty list returns True. Any row whose Track value GetInt turns into 0 makes the whole
    ''' check fail.
    ''' </summary>
    Private Function CheckIfAllTrackNumbersSet(pRows As ArrayList) As Boolean
        'Return True if every row has a track number, otherwise False

        For Each lrow As DataRow In pRows
            If GetInt(lrow("Track")) = 0 Then Return False
        Next

        Return True
    End Function


    Private Function SaveAllGridTagsToFiles() As Integer
        Dim i As Integer
        Dim pRows As ArrayList = New ArrayList
        For i = 0 To GridView1.SelectedRowsCount - 1
            If GridView1.GetSelectedRows()(i) >= 0 Then
                pRows.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(i)))
            End If
        Next i


        pRows = New ArrayList
        ' Rows are gathered per grid group and concatenated in group order. A single group is read
        ' with the flag False; with several groups each is read with the flag True and empty
        ' results are skipped.
        Dim pGroupRowHandles As List(Of Integer) = GetAllGroupRowHandles()

        If pGroupRowHandles.Count = 1 Then
            pRows = GetGroupGridRowsToProcessFromRowHandle(pGroupRowHandles(0), False)
        Else
            For Each pGroupRowHandle As Integer In pGroupRowHandles
                Dim pRows2 As ArrayList = New ArrayList
                pRows2 = GetGroupGridRowsToProcessFromRowHandle(pGroupRowHandle, True)
                If pRows2.Count > 0 Then
                    pRows.AddRange(pRows2)
                End If
            Next
        End If


        If pRows.Count = 0 Then
            XtraMessageBox.Show("No Rows (Tracks) selected. Tags are saved for Selected Rows (tracks) only")
            Return 0
        End If

        With ProgressBarControl2
            .Properties.Minimum = 0
            .Properties.Maximum = 100
            .Position = 0
            ' The progress bar is only shown for more than four rows, though its position is
            ' updated either way.
            If pRows.Count > 4 Then
                .Visible = True
            End If
        End With

        ' Any answer but Yes, Cancel included, returns -1 before a single file is written.
        If Not CheckIfAllTrackNumbersSet(pRows) Then
            If XtraMessageBox.Show("Not all files have Track Numbers. You should add Track Numbers to all files" + vbCrLf + "Do You want to continue without all tracks numbered?", "Question", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return -1
            End If
        End If

        ' One Matroska file can back several rows, one per chapter. Saved IDs are remembered so
        ' each file is written once. A failed save is not recorded, so a later row with the same
        ' ID tries again.
        Dim pMKVFilesProcessed As New List(Of Integer)

        i = 1
        For Each lrow As DataRow In pRows

            Dim pMatroskaFileID As Integer = GetInt(lrow("MatroskaFileID"))

            If pMatroskaFileID > 0 Then
                If Not pMKVFilesProcessed.Contains(pMatroskaFileID) Then
                    If UpdateMatrokaFilefromGridData(pMatroskaFileID) Then
                        pMKVFilesProcessed.Add(pMatroskaFileID)
                    End If
                End If
            Else
                TagMediaFileFromRow(lrow, i)
            End If

            ' The division is floating point and the result is rounded into the integer position.
            ' With 3 rows, the first row gives 33.33, shown as 33, and the last gives 100.
            ProgressBarControl2.Position = i / pRows.Count * 100
            ProgressBarControl2.Invalidate()
            i += 1
        Next

        ProgressBarControl2.Visible = False

        ' Returns the number of rows visited, not the number of files actually written.
        Return pRows.Count

    End Function

    ''' <summary>
    ''' File-level tags come from the row with ChapterIndex 0, and the file Title tag is filled from
    ''' the Album column. Each chapter then takes its title and tags from the row whose ChapterIndex
    ''' matches its position in enumeration order. Nothing reaches disk until SaveChaptersAndTags,
    ''' whose result is returned. A missing file object or any exception while setting values
    ''' returns False instead.
    ''' </summary>
    Private Function UpdateMatrokaFilefromGridData(MatroskaFileID As Integer)
        Dim pMatroskaFile As MatroskaFile = _MatroskaFilesList(MatroskaFileID)

        If pMatroskaFile Is Nothing Then Return False

        ' If no row has ChapterIndex 0, pRow is Nothing and the first column read throws, which
        ' the Catch turns into False.
        Dim pRow As DataRow = GetChapterRowForMatroskaFile(MatroskaFileID, 0)

        Try
            With pMatroskaFile.Tags
                .Item("AlbumArtist") = GetString(pRow("AlbumArtist"))
                .Item("Artist") = GetString(pRow("Artist"))
                .Item("Title") = GetString(pRow("Album"))
                .Item("Album") = GetString(pRow("Album"))
                .Item("Date_Recorded") = GetString(pRow("Year"))
                .Item("Year") = GetString(pRow("Year"))
                .Item("Genre") = GetString(pRow("Genre"))
                .Item("Comment") = GetString(pRow("Comment"))
                .Item("TRACK") = GetInt(pRow("Track"))
                .Item("TOTAL_PARTS") = GetInt(pRow("TrackCount"))
                .Item("Disc") = GetString(pRow("Disc"))
                .Item("DiscCount") = GetString(pRow("DiscCount"))
                .Item("DiscSubTitle") = GetString(pRow("DiscSubTitle"))
                .Item("Remixed_By") = GetString(pRow("Remixed"))
                .Item("MUSICBRAINZ_ARTISTID") = GetString(pRow("MUSICBRAINZ_ARTISTID"))
                .Item("MUSICBRAINZ_ALBUMARTISTID") = GetString(pRow("MUSICBRAINZ_ALBUMARTISTID"))
                .Item("MUSICBRAINZ_ALBUMID") = GetString(pRow("MUSICBRAINZ_ALBUMID"))
                .Item("MUSICBRAINZ_RELEASEGROUPID") = GetString(pRow("MUSICBRAINZ_RELEASEGROUPID"))
            End With

            Dim i As Integer = 0
            For Each pChapter As MatroskaChapter In pMatroskaFile.Chapters

                pRow = GetChapterRowForMatroskaFile(MatroskaFileID, i)

                ' A chapter with no matching row keeps its existing title and tags.
                If Not pRow Is Nothing Then

                    pChapter.Title = GetString(pRow("Title"))

                    With pChapter.ChapterTags
                        .Item("Track") = GetString(pRow("Track"))
                        .Item("Title") = GetString(pRow("Title"))
                        .Item("Artist") = GetString(pRow("Artist"))
                        .Item("Genre") = GetString(pRow("Genre"))
                        .Item("Comment") = GetString(pRow("Comment"))
                        .Item("MUSICBRAINZ_ARTISTID") = GetString(pRow("MUSICBRAINZ_ARTISTID"))
                    End With
                End If

                i += 1
            Next

        Catch ex As Exception
            XtraMessageBox.Show("Error Saving tags MatroskaFile object - " + ex.Message)
            Return False

        End Try

        Return pMatroskaFile.SaveChaptersAndTags

    End Function

    ''' <summary>
    ''' SingleOrDefault throws if two rows share the same file ID and chapter index. Field(Of
    ''' Integer) throws on DBNull, so every row scanned needs both columns set.
    ''' </summary>
    Private Function GetChapterRowForMatroskaFile(pMatroskaFileID As Integer, pChapterIndex As Integer) As DataRow
        'Return the row with matching MatroskaFileID and ChapterIndex
        Return mdtFiles.AsEnumerable.SingleOrDefault(Function(r) r.Field(Of Integer)("MatroskaFileID") = pMatroskaFileID AndAlso r.Field(Of Integer)("ChapterIndex") = pChapterIndex)
    End Function


    Private Sub bbCopyTitleTagToNewName_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbCopyTitleTagToNewName.ItemClick

        Dim selectedRows() As Integer = GridView1.GetSelectedRows()

        For Each rowHandle As Integer In selectedRows
            ' Multi-chapter Matroska rows (a file ID and two or more chapters) are skipped. Or
            ' evaluates both cell reads every time.
            If GetInt(GridView1.GetRowCellValue(rowHandle, "MatroskaFileID")) = 0 Or GetInt(GridView1.GetRowCellValue(rowHandle, "NoOfChapters")) < 2 Then
                UpdateTrackNewName(GridView1, rowHandle, _UseArtistInFileName, "")
            End If
        Next

    End Sub

    Private Sub bbtnGetInfofromFileName_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGetInfofromFileName.ItemClick

        ' The artist-order question is asked at most once, on the first eligible row whose name
        ' still contains " - " after its leading numbers are removed. Rows handled before that use
        ' the default of artist first.
        Dim pPromptToContinue As Boolean = False 'Ask the question only ones

        Dim pArtistsFirst As Boolean = True

        Dim pOrignal As String

        Dim selectedRows() As Integer = GridView1.GetSelectedRows()

        For Each rowHandle As Integer In selectedRows
            If GetInt(GridView1.GetRowCellValue(rowHandle, "MatroskaFileID")) = 0 Or GetInt(GridView1.GetRowCellValue(rowHandle, "NoOfChapters")) < 2 Then
                If pPromptToContinue = False Then
                    pOrignal = GetString(GridView1.GetDataRow(rowHandle)("Original")).Trim
                    pOrignal = RemoveLeadingNumbers(pOrignal).Trim

                    If pOrignal.Contains(" - ") Then
                        pArtistsFirst = XtraMessageBox.Show("Do Artist Names comes first in the file name? (" + pOrignal + ")", "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                        pPromptToContinue = True
                    End If

                End If

                UpdateArtistAndTitleFromFileName(GridView1, rowHandle, pArtistsFirst)
            End If
        Next

    End Sub


    Private Sub btnSaveCue_Click_1(sender As Object, e As EventArgs) Handles btnSaveCue.Click
        Dim pGroupRowHandles As List(Of Integer) = GetAllGroupRowHandles()
        Dim pSelectedRows As List(Of Integer) = New List(Of Integer)
        pSelectedRows = GridView1.GetSelectedRows().ToList

        ' Either no groups or no selected rows stops the export with a hint on how to select rows.
        If pGroupRowHandles.Count = 0 Or pSelectedRows.Count = 0 Then
            XtraMessageBox.Show("No files (rows) selected" + vbCrLf + vbCrLf +
                                "Click on any row to select one. Use 'CTRL + A' keys to select All." + vbCrLf +
                                "Use 'CTRL' or 'SHIFT' keys and 'click' for selected multiple rows or range", "No files (rows) selected",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim pGroupRowGridHandlesToProcess As List(Of Integer) = New List(Of Integer)

        ' With several groups, only groups containing at least one selected row are exported. A
        ' single group is exported without checking the selection, and its rows are still chosen
        ' by SaveCueFileForGroupHandle.
        If pGroupRowHandles.Count > 1 Then
            'Multiple Artist and album groups tags to be saved
            For Each pGroupHandle As Integer In pGroupRowHandles
                For i As Integer = 0 To GridView1.GetChildRowCount(pGroupHandle) - 1
                    Dim lrowHandle As Integer = GridView1.GetChildRowHandle(pGroupHandle, i)
                    If pSelectedRows.Contains(lrowHandle) Then
                        pGroupRowGridHandlesToProcess.Add(pGroupHandle)
                        ' Stops scanning this group at the first selected child, so each group is
                        ' added only once.
                        Exit For
                    End If
                Next
            Next
        Else
            pGroupRowGridHandlesToProcess.Add(pGroupRowHandles(0))
        End If

        Dim pDisc As String = ""
        If beditDiscNumber.EditValue > 0 Then
            pDisc = beditDiscNumber.EditValue.ToString
        End If

        For Each pGroupHandle As Integer In pGroupRowGridHandlesToProcess
            SaveCueFileForGroupHandle(pGroupHandle)
        Next

        ' Counts groups attempted, including any where SaveCueFileForGroupHandle stopped early.
        If pGroupRowGridHandlesToProcess.Count = 1 Then
            XtraMessageBox.Show("One Cue file Saved")
        Else
            XtraMessageBox.Show(pGroupRowGridHandlesToProcess.Count & " Cue files Saved")
        End If

    End Sub

    ''' <summary>
    ''' The parameter has no type, so it is passed as Object. The first row creates the file with
    ''' its header and track 01, and later rows add tracks numbered by position. A Matroska row
    ''' aborts the group, and any lines already written stay in the file.
    ''' </summary>
    Private Sub SaveCueFileForGroupHandle(pGroupHandle)
        Dim pAlbum As String = ""
        Dim pTitle As String = ""
        Dim pArtist As String = ""

        Dim pNewFileName As String = ""
        Dim pCUEFileName As String = ""

        Dim pAlbumArtist As String = ""
        Dim pYear As String = ""
        Dim pGenre As String = ""
        Dim pComment As String = ""

        Dim pRows As ArrayList = GetGroupGridRowsToProcessFromRowHandle(pGroupHandle, True)
        If pRows.Count = 0 Then
            XtraMessageBox.Show("Unable to get current Album files. No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            Dim pGridRowHandle As Integer
            For pGridRowHandle = 0 To pRows.Count - 1
                Dim lDataRow As DataRow = pRows(pGridRowHandle)

                If GetInt(lDataRow("MatroskaFileID")) > 0 Then
                    XtraMessageBox.Show("Writing CUE file for a Matroska file not yest implented in MMH 9: Please the Chapter Editor tool")
                    Exit Sub
                End If

                pNewFileName = GetString(lDataRow("NewName"))

                If pGridRowHandle = 0 Then
                    'First file in group

                    Dim pFolder = New System.IO.DirectoryInfo(lDataRow("Folder"))
                    ' The default name is the folder name plus ".cue", so folder "Live" gives
                    ' "Live\Live.cue". When cleaned AlbumArtist plus Album is non-blank,
                    ' "AlbumArtist - Album.cue" in the same folder is used instead.
                    pCUEFileName = Path.Combine(pFolder.FullName, pFolder.Name & ".cue")

                    If RemoveIllegalCharacters(GetString(lDataRow("AlbumArtist")), False).Trim() + RemoveIllegalCharacters(GetString(lDataRow("Album")), False).Trim() <> "" Then
                        pCUEFileName = Path.Combine(GetString(lDataRow("Folder")), RemoveIllegalCharacters(GetString(lDataRow("AlbumArtist")), False) + " - " + RemoveIllegalCharacters(GetString(lDataRow("Album")), False) + ".cue")
                    End If

                    pArtist = GetString(lDataRow("Artist"))
                    pTitle = GetString(lDataRow("Title"))
                    pAlbum = GetString(lDataRow("Album"))
                    pAlbumArtist = GetString(lDataRow("AlbumArtist"))
                    pYear = GetString(lDataRow("Year"))
                    pGenre = GetString(lDataRow("Genre"))
                    pComment = GetString(lDataRow("Comment"))

                    WriteHeaderToCUEFile(pCUEFileName, pGenre, pYear, pAlbumArtist, pAlbum, pComment)
                    ' The first track number is the literal "01", while later ones are CStr of the
                    ' 1-based position, such as "2" and "3". The last argument is always the
                    ' 1-based position.
                    WriteTrackToCUEFile(pCUEFileName, pNewFileName, "01", pTitle, pArtist, (pGridRowHandle + 1))

                Else

                    'Write Track in CUE file
                    WriteTrackToCUEFile(pCUEFileName, pNewFileName, CStr(pGridRowHandle + 1), GetString(lDataRow("Title")), GetString(lDataRow("Artist")), (pGridRowHandle + 1))

                End If
            Next


        Catch ex As Exception
            XtraMessageBox.Show("Error writing CUE file: " + pCUEFileName + " - " + ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Wraps the text in double quotes without escaping any quotes already inside it.
    ''' </summary>
    Private Function AddQuotes(pIn As String) As String
        Return """" + pIn + """"
    End Function

    ''' <summary>
    ''' Deletes any existing file so AppendText starts a fresh one, then writes five header lines:
    ''' genre, date, comment, performer and album title. Only the date is left unquoted. It must run
    ''' before the track writes for that file, since it wipes whatever is there.
    ''' </summary>
    Private Sub WriteHeaderToCUEFile(pCUEFileName As String, pGenre As String, pYear As String, pArtist As String, pAlbum As String, pComment As String)
        Try
            If File.Exists(pCUEFileName) Then
                File.Delete(pCUEFileName)
            End If

            Using objWriter As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    objWriter.Write("REM GENRE " + AddQuotes(pGenre))
                    objWriter.Write(Environment.NewLine)

                    objWriter.Write("REM DATE " + pYear)
                    objWriter.Write(Environment.NewLine)

                    objWriter.Write("REM COMMENT " + AddQuotes(pComment))
                    objWriter.Write(Environment.NewLine)

                    objWriter.Write("PERFORMER " + AddQuotes(pArtist))
                    objWriter.Write(Environment.NewLine)

                    objWriter.Write("TITLE " + AddQuotes(pAlbum))
                    objWriter.Write(Environment.NewLine)

                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " + pCUEFileName + " file - " + ex.Message)
        End Try

    End Sub


End Class
