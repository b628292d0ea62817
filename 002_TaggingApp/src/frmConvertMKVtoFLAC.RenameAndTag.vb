' Loads rows into the form's file table mdtFiles from several sources, then renames the files on
' disk and writes the grid's tag values back to them. Rows come from Matroska file tags, from
' decoded MPEG-H output files, and from rows raised by the Matroska and conversion helper objects,
' which may fire their events from worker threads. The rename handler runs a validation pass, a
' rename pass and then a tagging pass, in that order. Renaming stores the new file name in
' Original, so the tagging pass opens each file under its new name. Rows that share a
' MatroskaFileID are written back together to the file object held in _MatroskaFilesList, and each
' row's ChapterIndex picks the chapter it belongs to.
Imports System.Collections.Concurrent
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Helpers
Imports VelsaVo
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports TagLib.IFD.Tags
Imports TaggingApp.IsolatedStorage


Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Declarations "

#End Region

#Region " MPEGH File Processing"

    ''' <summary>
    ''' Builds and adds one grid row only when the file has fewer than two chapters. It returns the
    ''' added row, or Nothing when the file has two or more chapters or when an error was shown.
    ''' </summary>
    Private Function AddMatroskaChpteredFileToGrid(pOriginalFileName As String, pNewFileName As String, pType As String, pFolderName As String, pMatroskaFile As MatroskaFile) As DataRow
        Try
            ' Example: Chapters.Count = 3 skips the whole block, so no row is added and the caller
            ' receives Nothing. A count of 0 or 1 adds a row.
            If pMatroskaFile.Chapters.Count < 2 Then
                Dim dr As DataRow = mdtFiles.NewRow()
                With dr
                    .Item("Original") = pOriginalFileName
                    .Item("NewName") = pNewFileName
                    .Item("Type") = pType
                    .Item("Folder") = pFolderName
                    .Item("Artist") = pMatroskaFile.Tags("Artist")
                    .Item("Title") = pMatroskaFile.Tags("Title")
                    .Item("Track") = pMatroskaFile.Tags("Track")
                    .Item("Album") = pMatroskaFile.Tags("Album")
                    .Item("AlbumArtist") = pMatroskaFile.Tags("AlbumArtist")
                    .Item("Year") = pMatroskaFile.Tags("Date_Recorded")
                    .Item("Genre") = pMatroskaFile.Tags("Genre")
                    .Item("Comment") = pMatroskaFile.Tags("Comment")
                    ' Only TOTAL_PARTS goes through GetInt. The other tags are stored exactly as
                    ' the tag collection returns them.
                    .Item("TrackCount") = GetInt(pMatroskaFile.Tags("TOTAL_PARTS"))
                    .Item("Disc") = pMatroskaFile.Tags("Disc")
                    .Item("DiscCount") = pMatroskaFile.Tags("DiscCount")
                    .Item("DiscSubTitle") = pMatroskaFile.Tags("DiscSubTitle")
                    .Item("Remixed") = pMatroskaFile.Tags("Remixed_By")
                    .Item("MUSICBRAINZ_ARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ARTISTID")
                    .Item("MUSICBRAINZ_ALBUMARTISTID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMARTISTID")
                    .Item("MUSICBRAINZ_ALBUMID") = pMatroskaFile.Tags("MUSICBRAINZ_ALBUMID")
                    .Item("MUSICBRAINZ_RELEASEGROUPID") = pMatroskaFile.Tags("MUSICBRAINZ_RELEASEGROUPID")
                    .Item("Cover") = Nothing
                    .Item("IsChapter") = True
                    ' Only .mka and .mkv rows get a file ID. The rename handler treats a row whose
                    ' ID reads above 0 as Matroska and writes it back through
                    ' UpdateMatrokaFilefromGridData. Any other row is tagged one file at a time.
                    If pType = ".mka" Or pType = ".mkv" Then
                        .Item("MatroskaFileID") = pMatroskaFile.MatroskaFileID
                    End If
                    ' UpdateMatrokaFilefromGridData finds the row for each chapter by position, so
                    ' index 0 ties this row to the first chapter.
                    .Item("ChapterIndex") = 0
                    .Item("NoOfChapters") = pMatroskaFile.Chapters.Count
                    ' With exactly one chapter, its timing is used and its Artist, Title and Track
                    ' tags replace the file-level values set above.
                    If pMatroskaFile.Chapters.Count = 1 Then
                        .Item("StartTimeDec") = pMatroskaFile.Chapters.Item(0).StartTimeDec
                        .Item("EndTimeDec") = pMatroskaFile.Chapters.Item(0).EndTimeDec
                        .Item("Duration") = pMatroskaFile.Chapters.Item(0).DurationDec
                        .Item("Artist") = pMatroskaFile.Chapters.Item(0).ChapterTags("Artist")
                        .Item("Title") = pMatroskaFile.Chapters.Item(0).ChapterTags("Title")
                        .Item("Track") = pMatroskaFile.Chapters.Item(0).ChapterTags("Track")
                    End If
                End With
                mdtFiles.Rows.Add(dr)
                Return dr
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in AddRowToGrid for " & pOriginalFileName & vbCrLf & ex.Message)
        End Try
        ' Reached after an exception, or when the file has two or more chapters.
        Return Nothing
    End Function

    ''' <summary>
    ''' If the duration cannot be read, the error is ignored and the Duration column stays empty.
    ''' The row then takes its tags from the converted output file.
    ''' </summary>
    Private Sub frmMpegHDecoder_MPEGHFileConverted(pOutFileName As String) Handles frmMpegHDecoder.MPEGHFileConverted

        Dim strDuration As String = ""
        Try
            strDuration = GetMediaFileDurationInMMSS(pOutFileName)
        Catch
        End Try

        Dim tda As clsAlbumTrackTags = GetMusicFileTags(pOutFileName)
        Dim oFileInfo As New FileInfo(pOutFileName)
        ' Original and NewName both start as the output file's name. Type is the extension,
        ' including its dot.
        AddRowToGrid(oFileInfo.Name, oFileInfo.Name, oFileInfo.Extension, oFileInfo.Directory.FullName, strDuration, tda)
    End Sub

    ''' <summary>
    ''' Copies a tag object into a new grid row. IsChapter is set to False and MatroskaFileID is
    ''' left unset, so the rename handler tags this row through TagMediaFileFromRow. TrackNo and
    ''' DiscNo are worked out from the integer values of the number and count pairs.
    ''' </summary>
    Private Sub AddRowToGrid(pOriginalFileName As String, pNewFileName As String, pType As String, pFolderName As String, pDuration As String, pTags As clsAlbumTrackTags)
        Try
            Dim dr As DataRow = mdtFiles.NewRow()
            With dr
                .Item("Original") = pOriginalFileName
                .Item("NewName") = pNewFileName
                .Item("Type") = pType
                .Item("Folder") = pFolderName
                .Item("Artist") = pTags.Artist
                .Item("Title") = pTags.Title
                .Item("AlbumArtist") = pTags.AlbumArtist
                .Item("Year") = pTags.Year
                .Item("Genre") = pTags.Genre
                .Item("Comment") = pTags.Comment
                .Item("Duration") = pDuration
                .Item("Track") = pTags.Track
                .Item("TrackCount") = pTags.TrackCount
                .Item("Disc") = pTags.Disc
                .Item("DiscCount") = pTags.DiscCount
                .Item("DiscSubTitle") = pTags.DiscSubTitle
                .Item("Remixed") = pTags.Remixed
                .Item("MUSICBRAINZ_ARTISTID") = pTags.MUSICBRAINZ_ARTISTID
                .Item("MUSICBRAINZ_ALBUMARTISTID") = pTags.MUSICBRAINZ_ALBUMARTISTID
                .Item("MUSICBRAINZ_ALBUMID") = pTags.MUSICBRAINZ_ALBUMID
                .Item("MUSICBRAINZ_RELEASEGROUPID") = pTags.MUSICBRAINZ_RELEASEGROUPID
                .Item("Cover") = Nothing
                .Item("Info") = pTags.Info
                .Item("IsChapter") = False
                .Item("TrackNo") = GetVirtualTrackNoOrDiscNo(GetInt(pTags.Track), GetInt(pTags.TrackCount))
                .Item("DiscNo") = GetVirtualTrackNoOrDiscNo(GetInt(pTags.Disc), GetInt(pTags.DiscCount))

                ' Cover is cleared above and replaced only when the tags carry artwork.
                If pTags.CoverArt IsNot Nothing Then
                    .Item("Cover") = pTags.CoverArt
                End If
            End With
            mdtFiles.Rows.Add(dr)
        Catch ex As Exception
            XtraMessageBox.Show("Error in AddRowToGrid for: " & pOriginalFileName & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the two cancel flags. Nothing running is stopped directly here.
    ''' </summary>
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        mCancelProcessing = True
        oMatroskaHelper.CancelProcess = True
    End Sub

    Private Sub _BGWorker_RunExeInBackGround_Progress(Toggle As String) Handles _BGWorker.RunExeInBackGround_Progress
        ' BeginInvoke queues the label change on the UI thread and returns at once, so the worker
        ' is not held up.
        lblStatus.BeginInvoke(New Action(
            Sub()
                lblStatus.Text = Toggle
            End Sub))
    End Sub

    Private Sub oMatroskaHelper_ErrorEvent(pErrorMsg As String) Handles oMatroskaHelper.ErrorEvent
        XtraMessageBox.Show(pErrorMsg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub oMatroskaHelper_IncrementProgress() Handles oMatroskaHelper.IncrementProgress
        ' Invoke makes the raising thread wait until the UI thread has applied the increment.
        If Me.ProgressBar1.InvokeRequired Then
            Me.ProgressBar1.Invoke(New Action(Sub()
                                                  Me.ProgressBar1.Increment(1)
                                              End Sub))
        Else
            Me.ProgressBar1.Increment(1)
        End If
    End Sub

    Private Sub oMatroskaHelper_ProgressChanged(pProgress As Integer) Handles oMatroskaHelper.ProgressChanged
        ' Sets the absolute position. Like the increment handler, it waits for the UI thread when
        ' called from another thread.
        If Me.ProgressBar1.InvokeRequired Then
            Me.ProgressBar1.Invoke(New Action(Sub()
                                                  Me.ProgressBar1.Position = pProgress
                                              End Sub))
        Else
            Me.ProgressBar1.Position = pProgress
        End If
    End Sub

    ''' <summary>
    ''' Before the row is added, its artist, album artist, album, year and genre are overwritten
    ''' with the form-level values. AlbumArtist gets the same value as Artist.
    ''' </summary>
    Private Sub oMatroskaHelper_AddNewRow(pRow As DataRow) Handles oMatroskaHelper.AddNewRow

        pRow("Artist") = _Artist
        pRow("AlbumArtist") = _Artist
        pRow("Album") = _Album
        pRow("Year") = _Year
        pRow("Genre") = _Genre
        Try
            ' The table change is run on the grid's UI thread when the event comes from another
            ' thread. Any exception while adding is discarded, so the row is dropped without a
            ' message.
            If Me.GridControl1.InvokeRequired Then
                GridControl1.Invoke(New Action(Sub()
                                                   Me.mdtFiles.Rows.Add(pRow)
                                               End Sub))
            Else
                Me.mdtFiles.Rows.Add(pRow)
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub oFileConversions_ErrorEvent(pErrorMsg As String) Handles oFileConversions.ErrorEvent
        XtraMessageBox.Show(pErrorMsg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Same marshaling as the Matroska helper's handler, but the row is added exactly as raised.
    ''' </summary>
    Private Sub oFileConversions_AddNewRow(pRow As DataRow) Handles oFileConversions.AddNewRow
        Try
            If Me.GridControl1.InvokeRequired Then
                GridControl1.Invoke(New Action(Sub()
                                                   Me.mdtFiles.Rows.Add(pRow)
                                               End Sub))
            Else
                Me.mdtFiles.Rows.Add(pRow)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Validates every row before any file is touched. It stops on an empty table, when no row has
    ''' a new name, when a name still holds an invalid file-name character, or when names are
    ''' duplicated. It then renames files and finally tags them.
    ''' </summary>
    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click

        If mdtFiles.Rows.Count = 0 Then
            XtraMessageBox.Show("No files to rename", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim strFileName As String = ""
        Dim strNewFileName As String = ""
        Dim bolFound As Boolean = False

        Dim pErrorCount As Integer = 0

        ' One non-empty NewName is enough to go on. Rows left empty are skipped later and counted
        ' in pErrorCount.
        For Each prRow As DataRow In mdtFiles.Rows
            If Not String.IsNullOrEmpty(prRow("NewName").ToString) Then
                bolFound = True
            End If
        Next

        If bolFound = False Then
            XtraMessageBox.Show("No files can be renamed." & vbCrLf &
                                "You must manually type in a new name for each file " &
                                "or copy & paste (a list of Track/file names) using the 'Paste' button", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For Each prRow As DataRow In mdtFiles.Rows

            ' The cleaned name is written back into the row first. A character that is still
            ' invalid after cleaning aborts the whole operation at the first row where it occurs.
            prRow("NewName") = RemoveIllegalCharacters(GetString(prRow("NewName")), False)

            For Each sChar As Char In Path.GetInvalidFileNameChars
                If InStr(prRow("NewName").ToString, sChar) > 0 Then
                    XtraMessageBox.Show("Invalid character: '" & sChar & "' in new file name:" & vbCrLf &
                                        prRow("NewName").ToString & vbCrLf &
                                        "You must remove or change this character to continue.",
                                        "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next
        Next

        ' Duplicates are found by exact, case-sensitive text of NewName. The clashing rows are
        ' marked in the grid.
        If FindFileDuplicatesInGrid() Then
            XtraMessageBox.Show("Duplicate file Names. You can not rename two files to same names", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            Dim oFileInfo As FileInfo
            bolFound = False
            For Each PRow As DataRow In mdtFiles.Rows

                'File Rename Part
                If Not String.IsNullOrEmpty(PRow("NewName").ToString) Then
                    strFileName = IO.Path.Combine(CStr(PRow("folder")), PRow("Original").ToString)
                    oFileInfo = New IO.FileInfo(strFileName)
                    _InputFileExtension = oFileInfo.Extension
                    Try
                        strNewFileName = IO.Path.Combine(CStr(PRow("folder")), PRow("NewName").ToString)
                        Dim oFileInfoNew = New IO.FileInfo(strNewFileName)
                        ' Keeps the source extension. Example: Original "a.flac" with NewName
                        ' "Track 01" becomes "Track 01.flac". NewName "Track 01.mp3" becomes
                        ' "Track 01.mp3.flac", because the extensions differ.
                        If Not _InputFileExtension = oFileInfoNew.Extension Then
                            strNewFileName &= _InputFileExtension
                        End If

                        ' An identical path skips the move but still counts as success.
                        If Not strFileName = strNewFileName Then
                            Try
                                ' An existing target file is deleted first so the move can
                                ' succeed. The case-insensitive check keeps a case-only rename,
                                ' such as "song.flac" to "Song.flac", from deleting the source
                                ' itself.
                                If IO.File.Exists(strNewFileName) AndAlso Not String.Equals(strFileName, strNewFileName, StringComparison.OrdinalIgnoreCase) Then
                                    IO.File.Delete(strNewFileName)
                                End If
                                IO.File.Move(strFileName, strNewFileName)
                                ' Updating Original is what lets the tagging pass below, and later
                                ' renames, find the file under its new name.
                                PRow("Original") = IO.Path.GetFileName(strNewFileName)
                                ' From here bolFound means that at least one row was renamed or
                                ' already had its target name.
                                bolFound = True
                            Catch ex As Exception
                                XtraMessageBox.Show("File Rename failed for: " & vbCrLf &
                                                    strFileName & " to " & strNewFileName & vbCrLf & "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        Else
                            bolFound = True
                        End If
                    Catch ex As Exception
                        XtraMessageBox.Show("Rename failed for: " & strFileName & " to " & strNewFileName & vbCrLf & " Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    ' Processes pending window messages between moves so the form stays
                    ' responsive.
                    Application.DoEvents()
                Else
                    ' Counts only rows with an empty new name. Failed moves show a message but are
                    ' not counted here.
                    pErrorCount += 1
                End If
            Next


            'End Tagging and adding artwork part
            Dim lstUpdatedFiles As New List(Of Integer)
            Dim lstFileNames As New List(Of String)
            Dim counter As Integer = 0
            For Each PRow As DataRow In mdtFiles.Rows

                ' Chapter rows of one file share its ID, so lstUpdatedFiles makes each file be
                ' written back once. A failed write is not recorded, so a later row with the same
                ' ID tries again. When JRiver XML files are enabled, each Matroska row is also
                ' tagged on its own.
                Dim iMatroskaFileID As Integer = GetInt(PRow("MatroskaFileID"))
                If iMatroskaFileID > 0 Then
                    If Not lstUpdatedFiles.Contains(iMatroskaFileID) Then
                        If UpdateMatrokaFilefromGridData(iMatroskaFileID) Then
                            'add file to updated list
                            lstUpdatedFiles.Add(iMatroskaFileID)
                        End If
                    End If
                    If _UseJRiverXMLfiles = True Then
                        TagMediaFileFromRow(PRow, counter)
                    End If
                Else
                    TagMediaFileFromRow(PRow, counter)
                    lstFileNames.Add(GetString(PRow("Title")))
                End If
                ' counter is the row's position in the table and is passed to GetTagsFromRow.
                counter += 1
            Next

        Catch ex As Exception
            ' An exception here ends the handler before btnSaveCue is enabled and before any
            ' completion message is shown.
            XtraMessageBox.Show("Renaming and Tagging stopped: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        btnSaveCue.Enabled = True
        ' The success message depends only on the rename pass. Tagging errors are reported by the
        ' methods that raise them.
        If bolFound Then
            If pErrorCount > 0 Then
                ShowAutoCloseMessageBox("Renaming and Tagging Completed - " & pErrorCount & " files were Not renamed", 5000)
            Else
                ShowAutoCloseMessageBox("Renaming and Tagging Completed", 5000)
            End If
        Else
            XtraMessageBox.Show("Renaming Failed", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Tags one file at folder plus Original. For .mkv and .mka it only writes a JRiver XML file,
    ''' and only when that option is on. Other types go to TagMediaFile. A missing file shows a
    ''' message and does nothing.
    ''' </summary>
    Private Sub TagMediaFileFromRow(pRow As DataRow, i As Integer)
        Dim pPath = IO.Path.Combine(GetString(pRow("folder")),
                                    GetString(pRow("Original")))
        ' Lower-cased so that, for example, ".MKV" matches the Matroska branch.
        Dim pOrigExtension = GetString(pRow("Type")).ToLower

        If Not IO.File.Exists(pPath) Then
            XtraMessageBox.Show("Error in TagMediaFileFromRow - File does not exist:" & vbCrLf & pPath)
            Exit Sub
        End If

        Try
            Dim pTags As clsAlbumTrackTags = GetTagsFromRow(pRow, i, gUsePropercaseTags)
            If pTags IsNot Nothing Then
                If pOrigExtension = ".mkv" Or pOrigExtension = ".mka" Then
                    ' The JRiver option is saved to configuration on every Matroska row, whether
                    ' it is on or off.
                    ConfigManager.Write("UseJRiverXMLfiles", CStr(_UseJRiverXMLfiles))
                    If _UseJRiverXMLfiles Then
                        Dim oJRTags As New clsJRiverXMLfiles
                        oJRTags.UpdateXMLAudioTags(pPath, pTags.Track, pTags.AlbumArtist, pTags.Album, pTags.Artist, pTags.Title, pTags.Year, pTags.Genre, pTags.Comment)
                    End If
                Else
                    TagMediaFile(pPath, pTags, False)
                End If
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in TagMediaFileFromRow: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the file is not in the list or setting its tags fails. Otherwise it
    ''' returns whatever SaveChaptersAndTagsForMKA reports.
    ''' </summary>
    Private Function UpdateMatrokaFilefromGridData(MatroskaFileID As Integer)
        Dim pMatroskaFile As MatroskaFile = _MatroskaFilesList(MatroskaFileID)
        If pMatroskaFile IsNot Nothing Then
            ' File-level tags come from the first grid row carrying this ID. If no row has the ID,
            ' reading dr throws, and the catch below shows a message and returns False.
            Dim dr As DataRow = GetChapterRowForMatroskaFile(MatroskaFileID)
            'update pMatroskaFile then save tags/chapters
            Try
                With pMatroskaFile.Tags
                    .Item("AlbumArtist") = GetString(dr.Item("AlbumArtist"))
                    .Item("Artist") = GetString(dr.Item("Artist"))
                    .Item("Title") = GetString(dr.Item("Title"))
                    .Item("Album") = GetString(dr.Item("Album"))
                    ' Year is written under both Date_Recorded and Year.
                    ' AddMatroskaChpteredFileToGrid reads the year back from Date_Recorded.
                    .Item("Date_Recorded") = GetString(dr.Item("Year"))
                    .Item("Year") = GetString(dr.Item("Year"))
                    .Item("Genre") = GetString(dr.Item("Genre"))
                    .Item("Comment") = GetString(dr.Item("Comment"))
                    .Item("TRACK") = GetInt(dr.Item("Track"))
                    .Item("TOTAL_PARTS") = GetInt(dr.Item("TrackCount"))
                    .Item("Disc") = GetString(dr.Item("Disc"))
                    .Item("DiscCount") = GetString(dr.Item("DiscCount"))
                    .Item("DiscSubTitle") = GetString(dr.Item("DiscSubTitle"))
                    .Item("Remixed_By") = GetString(dr.Item("Remixed"))
                    .Item("MUSICBRAINZ_ARTISTID") = GetString(dr.Item("MUSICBRAINZ_ARTISTID"))
                    .Item("MUSICBRAINZ_ALBUMARTISTID") = GetString(dr.Item("MUSICBRAINZ_ALBUMARTISTID"))
                    .Item("MUSICBRAINZ_ALBUMID") = GetString(dr.Item("MUSICBRAINZ_ALBUMID"))
                End With

                Dim iCounter As Integer = 0
                ' Chapters are matched to rows by position. Example: the third chapter (iCounter
                ' 2) takes the row with ChapterIndex 2. A chapter with no matching row keeps its
                ' current title and tags.
                For Each mChapter As MatroskaChapter In pMatroskaFile.Chapters
                    dr = mdtFiles.AsEnumerable().FirstOrDefault(Function(row) GetInt(row("MatroskaFileID")) = MatroskaFileID AndAlso GetInt(row("ChapterIndex")) = iCounter)
                    If dr IsNot Nothing Then
                        ' The row's Title sets both the chapter title and its Title tag.
                        mChapter.Title = GetString(dr.Item("Title"))
                        With mChapter.ChapterTags
                            .Item("Track") = GetString(dr.Item("Track"))
                            .Item("Title") = GetString(dr.Item("Title"))
                            .Item("Artist") = GetString(dr.Item("Artist"))
                            .Item("Genre") = GetString(dr.Item("Genre"))
                            .Item("Comment") = GetString(dr.Item("Comment"))
                            .Item("MUSICBRAINZ_ARTISTID") = GetString(dr.Item("MUSICBRAINZ_ARTISTID"))
                        End With
                    End If

                    iCounter += 1
                Next
            Catch ex As Exception
                XtraMessageBox.Show("Error Saving tags MatroskaFile object - " & ex.Message)
                Return False
            End Try
            'save all tags to MatroskaFile Object
            Return pMatroskaFile.SaveChaptersAndTagsForMKA(IO.Path.Combine(GetString(dr.Item("Folder")), GetString(dr.Item("Original"))))
        End If
        Return False
    End Function

    Private Function GetChapterRowForMatroskaFile(pMatroskaFileID As Integer) As DataRow
        ' FirstOrDefault returns Nothing when no row has this ID and the first matching row when
        ' several do. GetInt reads a null ID as 0.
        Return mdtFiles.AsEnumerable().FirstOrDefault(Function(row) GetInt(row("MatroskaFileID")) = pMatroskaFileID)
    End Function

    Private Sub btnGetArtwork_Click(sender As Object, e As EventArgs) Handles btnGetArtwork.Click

        ' Needs a selected release ID. When mLastFolder is empty, nothing happens and no message
        ' is shown.
        If _SelectedReleaseID = "" Then
            XtraMessageBox.Show("No Release Selected in Release List. Unable to search for Art.")
            Exit Sub
        End If

        If Not mLastFolder = "" Then
            Using frm As New frmShowAlbumArt(_SelectedReleaseID)
                frm.Artist = mArtist
                frm.AlbumFolder = mLastFolder
                frm.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Walks the rows the grid view currently exposes, in view order, and remembers where each
    ''' NewName was first seen. On a repeat, both the first row and the repeating row get a
    ''' "Duplicate" error on column 1. Example: names A, B, A mark rows 0 and 2 and return True.
    ''' Only a first occurrence clears old errors.
    ''' </summary>
    Private Function FindFileDuplicatesInGrid() As Boolean
        Dim pResultsCtr As New Dictionary(Of String, Integer)
        Dim pDupIDs As New List(Of String)
        For intRowIndex = 0 To Me.GridView1.DataRowCount - 1
            Dim currentRow As DataRow = GridView1.GetDataRow(intRowIndex)
            Dim pSongName As String = GetString(currentRow("NewName"))
            If pResultsCtr.ContainsKey(pSongName) = False Then
                pResultsCtr.Add(pSongName, intRowIndex)
                currentRow.ClearErrors()
            Else
                Dim iDup As Integer = pResultsCtr(pSongName)
                GridView1.GetDataRow(iDup).SetColumnError(1, "Duplicate")
                pDupIDs.Add(pSongName)
                currentRow.SetColumnError(1, "Duplicate")
            End If
        Next
        Return pDupIDs.Count > 0
    End Function

    Private Sub BaBtnPreferences_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BaBtnPreferences.ItemClick

        Dim frm As New frmConvertMKVtoFLACPrefs()
        ' The form's settings change only when the dialog closes with OK.
        If frm.ShowDialog(Me) = DialogResult.OK Then
            _FLACCompressionLevel = frm.FLACLevel
            _UseJRiverXMLfiles = frm.UseJRiverXMLfiles
        End If
    End Sub

    ''' <summary>
    ''' Counts distinct track artists across all discs, using exact string matching. The release
    ''' counts as various artists only above two: two distinct artists returns False, three returns
    ''' True.
    ''' </summary>
    Private Function CheckIfVariousArtists(pCurrentRelease As clsMusicBrainzRelease) As Boolean
        If pCurrentRelease Is Nothing Then
            Return False
        End If
        Dim pArtistsInReleseList As New List(Of String)
        If CurrentRelease.Discs.Count > 0 Then
            For tCount As Integer = 0 To CurrentRelease.Discs.Count - 1
                For tCount2 As Integer = 0 To CurrentRelease.Discs(tCount).Tracks.Count - 1
                    Dim pArtist As String
                    pArtist = CurrentRelease.Discs(tCount).Tracks(tCount2).Artist
                    If Not pArtistsInReleseList.Contains(pArtist) Then
                        pArtistsInReleseList.Add(pArtist)
                    End If
                Next
            Next
        End If

        Return pArtistsInReleseList.Count > 2
    End Function

End Class
