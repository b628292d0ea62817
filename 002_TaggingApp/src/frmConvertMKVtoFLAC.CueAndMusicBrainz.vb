' Builds CUE sheets from the rows of the form's file table, and splits a CUE-described album into
' separate tracks by start time. btnSaveCue_Click_1 writes the header once through
' WriteHeaderToCUEFile, which recreates the file, and then appends one track block per row through
' WriteTrackToCUEFile. LoadCUEFileInfo fills mdtFiles from a parsed CUE sheet, and
' ConvertCueTracks later reads each row's StartTime back to cut the audio. The MusicBrainz lookup,
' renumbering, tag-editor refresh, grid shortcuts and drag handling all work on the same mdtFiles
' rows and GridView1 selection.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports TaggingApp.IsolatedStorage
Imports MMHDatabase
Imports VelsaVo

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Shortcut Keys "
#End Region

    ''' <summary>
    ''' The first row decides the CUE file name and supplies the album-level tags, and it also
    ''' triggers the header write that replaces any existing file. Every later row only appends a
    ''' track block, so the rows must stay in track order.
    ''' </summary>
    Private Sub btnSaveCue_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveCue.Click
        Dim sCUEFileName As String = ""
        Dim sFileName As String = ""
        Dim sArtist As String = ""
        Dim sTitle As String = ""
        Dim albumName As String = ""
        Dim albumArtist As String = ""
        Dim year As String = ""
        Dim genre As String = ""
        Dim comments As String = ""
        Dim iFirstStart As Integer = 0
        If mdtFiles.Rows.Count = 0 Then
            XtraMessageBox.Show("Cannot create CUE. No files in list")
            Exit Sub
        End If

        Dim iTrackNo As Integer = 1
        Try
            For Each oRow As DataRow In mdtFiles.Rows
                Application.DoEvents()
                If iTrackNo = 1 Then
                    Dim sAlbumPart As String = RemoveIllegalCharacters(GetString(oRow("AlbumArtist")), False) & " - " & RemoveIllegalCharacters(GetString(oRow("Album")), False)
                    ' When both cleaned parts come out empty, the name is just " - ", which trims
                    ' to "-". In that case the file falls back to "Cuefile.cue".
                    If sAlbumPart.Trim = "-" Then sAlbumPart = "Cuefile"
                    sCUEFileName = Path.Combine(mLastFolder, sAlbumPart & ".cue")
                    sFileName = GetString(oRow("Original"))
                    sArtist = GetString(oRow("Artist"))
                    sTitle = GetString(oRow("Title"))
                    albumName = GetString(oRow("Album"))
                    albumArtist = GetString(oRow("AlbumArtist"))
                    year = GetString(oRow("Year"))
                    genre = GetString(oRow("Genre"))
                    comments = GetString(oRow("Comment"))


                    WriteHeaderToCUEFile(sCUEFileName, genre, year, albumArtist, albumName, comments)
                    ' Each row gets its own FILE line with INDEX 01 at 00:00:00. The sheet
                    ' therefore describes one file per track rather than offsets into a single
                    ' image.
                    WriteTrackToCUEFile(sCUEFileName, sFileName, "01", sTitle, sArtist, iTrackNo)


                Else

                    sFileName = GetString(oRow("Original"))
                    WriteTrackToCUEFile(sCUEFileName, sFileName, iTrackNo.ToString, GetString(oRow("Title")), GetString(oRow("Artist")), iTrackNo)
                End If
                iTrackNo += 1
            Next


            XtraMessageBox.Show("Cue file Saved:  " & sCUEFileName)

        Catch ex As Exception
            ' Errors from WriteTrackToCUEFile are shown there and then rethrown, so they land here
            ' as well and stop the loop. A header failure is only reported and does not stop the
            ' loop.
            XtraMessageBox.Show("Error writing CUE file " & sCUEFileName & " - " & ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Wraps the value in double quotes. Quote characters inside the value are passed through
    ''' unchanged.
    ''' </summary>
    Private Function AddQuotes(ByVal pIn As String) As String
        Return Chr(34) & pIn & Chr(34)
    End Function

    ''' <summary>
    ''' Produces a CUE "MM:SS:FF" time. Hours are folded into the minutes, so 1:02:03.500 becomes
    ''' "62:03:38". Under an hour, 0:03:05.250 gives "03:05:19", because 250 ms / 13.3333 = 18.75,
    ''' which rounds to 19.
    ''' </summary>
    Private Function ConvertStartTimeToString(ByVal pStartTime As TimeSpan) As String
        Dim s As String = ""
        If pStartTime.Hours < 1 Then
            s = pStartTime.Minutes.ToString.PadLeft(2, "0") & ":" & pStartTime.Seconds.ToString.PadLeft(2, "0") & ":" &
                ConvertToFrames(pStartTime.Milliseconds).ToString.PadLeft(2, "0").Substring(0, 2)
        Else
            s = ((pStartTime.Hours * 60) + pStartTime.Minutes).ToString & ":" & pStartTime.Seconds.ToString.PadLeft(2, "0") & ":" & ConvertToFrames(pStartTime.Milliseconds).ToString.PadLeft(2, "0").Substring(0, 2)

        End If

        Return s

    End Function

    ''' <summary>
    ''' A CUE frame is 1/75 second, about 13.3333 ms. The implicit Double-to-Integer conversion
    ''' rounds to the nearest value, so 999 ms gives 75 and 500 ms gives 38.
    ''' </summary>
    Private Function ConvertToFrames(ByVal pMilliSecs As Integer) As Integer
        Return pMilliSecs / 13.3333

    End Function

    Private Sub WriteHeaderToCUEFile(ByVal pCUEFileName As String, ByVal pGenre As String, ByVal pYear As String, ByVal pArtist As String, ByVal pAlbum As String, ByVal pComment As String)
        Try
            ' The file is deleted first so that the appends in this method and WriteTrackToCUEFile
            ' start from an empty sheet.
            If File.Exists(pCUEFileName) Then File.Delete(pCUEFileName)

            ' File.AppendText creates the file when it is missing, so the following File.Exists
            ' check passes once the writer is open.
            Using sw As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    sw.Write("REM GENRE " & AddQuotes(pGenre))
                    sw.Write(Environment.NewLine)
                    ' The DATE line is left out when the year is blank. GENRE and COMMENT are
                    ' always written, even when empty.
                    If pYear.Trim <> "" Then
                        sw.Write("REM DATE " & pYear)
                        sw.Write(Environment.NewLine)
                    End If
                    sw.Write("REM COMMENT " & AddQuotes(pComment))
                    sw.Write(Environment.NewLine)
                    sw.Write("PERFORMER " & AddQuotes(pArtist))
                    sw.Write(Environment.NewLine)
                    sw.Write("TITLE " & AddQuotes(pAlbum))
                    sw.Write(Environment.NewLine)
                End If
            End Using



        Catch ex As Exception
            ' The error is only reported here, so btnSaveCue_Click_1 goes on appending tracks.
            XtraMessageBox.Show("Error writing: " & pCUEFileName & " file - " & ex.Message)

        End Try
    End Sub

    Private Sub WriteTrackToCUEFile(ByVal pCUEFileName As String, ByVal pFileName As String, ByVal pTrackNo As String, ByVal pTitle As String, ByVal pArtist As String, ByVal pIndex As String)
        'Format

        'FILE "AUDIO DISC 01-3.flac" WAVE
        '  TRACK 03 AUDIO
        '    TITLE "Crawling Babies"
        '    PERFORMER "Emerson, Lake & Palmer"
        '    INDEX 01 00:00:00
        Try
            ' Opens in append mode, which places this block after the header and any earlier
            ' tracks.
            Using sw As StreamWriter = File.AppendText(pCUEFileName)
                If File.Exists(pCUEFileName) Then
                    sw.Write("FILE " & AddQuotes(pFileName) & " WAVE")
                    sw.Write(Environment.NewLine)
                    ' A track number such as "3" is padded to "03". Numbers of three or more
                    ' digits are left as they are.
                    sw.Write("  TRACK " & pTrackNo.PadLeft(2, "0") & " AUDIO")
                    sw.Write(Environment.NewLine)
                    sw.Write("    TITLE " & AddQuotes(pTitle))
                    sw.Write(Environment.NewLine)
                    sw.Write("    PERFORMER " & AddQuotes(pArtist))
                    sw.Write(Environment.NewLine)
                    sw.Write("    INDEX 01 00:00:00")
                    sw.Write(Environment.NewLine)
                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error writing cue file: " & pCUEFileName & vbNewLine & ex.Message)
            ' Rethrows after the message so the caller's loop stops.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' After the tag dialog closes, the editor panel is reloaded. With several rows selected it
    ''' uses the "All" view; with one row it shows that row. With nothing selected it is left
    ''' unchanged.
    ''' </summary>
    Private Sub bbtnEditSelctedTags_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnEditSelctedTags.ItemClick
        Try
            oGridHelper.ShowTagEditDialogForSelectedRows(_UseArtistInFileName, Me)
            If GridView1.GetSelectedRows.Count > 1 Then
                UcntrlTagEditor1.LoadTagFromGrid("All")
            ElseIf GridView1.GetSelectedRows.Count = 1 Then
                Dim iRow As Integer = GridView1.GetSelectedRows(0)
                UcntrlTagEditor1.LoadTagsFromGridRow(iRow)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

#Region " Shortcut Keys "
    ''' <summary>
    ''' Ctrl+A selects every grid row. The handled state is kept in IsShortCut because a KeyPress
    ''' for the same keystroke follows this event.
    ''' </summary>
    Private Sub gridControl1_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles GridControl1.ProcessGridKey
        If e.Control AndAlso TypeOf GridControl1.FocusedView Is GridView Then
            If e.KeyCode = Keys.A And e.Modifiers = Keys.Control Then
                GridView1.SelectAll()
                e.Handled = True
            End If
            IsShortCut = e.Handled
        End If
    End Sub

    ''' <summary>
    ''' Swallows the character generated by the Ctrl+A handled above, so it does not reach an
    ''' in-place editor. The flag is cleared so that only one KeyPress is consumed.
    ''' </summary>
    Private Sub gridControl1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl1.KeyPress
        If IsShortCut Then
            IsShortCut = False
            e.Handled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Signals any running extraction to stop before saving the layout and settings. Failures of
    ''' the cancel call or of the layout save are ignored, so the settings are still written and the
    ''' form can still close.
    ''' </summary>
    Private Sub frmConvertMKVtoFLAC_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        mCancelProcessing = True
        Try
            oMatroskaHelper.CancelProcess = True
        Catch ex As Exception
        End Try
        Try
            GridView1.SaveLayoutToXml(Path.Combine(gAppDataPath, "frmExtractAudio1.xml"))
        Catch ex As Exception
        End Try
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Write("LastMVKVAudioExtractOutput", cboOutputFormat.Text.Trim)
        ConfigManager.Persist()

    End Sub

#Region "GetMusicBrainz"

    ''' <summary>
    ''' Clears the stored artist ID so it no longer pairs with artist text that has changed.
    ''' </summary>
    Private Sub txtArtist_EditValueChanged(sender As Object, e As EventArgs)
        _LastArtistID = ""
    End Sub

#End Region

    ''' <summary>
    ''' Only file-list drops are accepted. Any other data leaves the effect unset, so the drop is
    ''' refused.
    ''' </summary>
    Private Sub grid_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub gridView1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridView1.MouseMove
        Dim view As GridView = TryCast(sender, GridView)

        ' A drag starts only once the pointer leaves a SystemInformation.DragSize rectangle
        ' centred on the mouse-down point. With a 4x4 size, that means moving more than 2 pixels
        ' from where the button was pressed.
        If e.Button = MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            Dim dragRect As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)

            If Not dragRect.Contains(New Point(e.X, e.Y)) Then

                ' Begin dragging.
                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)

                ' Mouse button is not pressed.
                downHitInfo = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the CUE sheet and appends one row per track. The StartTime column is shown instead of
    ''' Duration because the value stored for each row is the track's start offset.
    ''' </summary>
    Private Sub LoadCUEFileInfo(ByVal pCueFile As String)
        Dim oCUEFile As New clsCUEfile
        oCUEFile.ProcessCUEtoGetTracks(pCueFile)
        Dim oFileinf As New FileInfo(oCUEFile.File)
        Dim sFileName As String = oFileinf.Name
        Dim sFileExt As String = oFileinf.Extension


        GridView1.Columns("StartTime").Visible = True
        GridView1.Columns("Duration").Visible = False
        Try
            For Each oTrack As clsCUETrack In oCUEFile.TrackList

                ' The parsed start is converted from milliseconds to seconds and rounded to 2
                ' places. For example, 123456 ms becomes 123.456 s, then 123.46 s, giving a
                ' TimeSpan of 00:02:03.46.
                Dim duration As TimeSpan = TimeSpan.FromSeconds(Math.Round(GetMilliSecondsFromHHMMSSFF(oTrack.StartTime) * 0.001, 2, MidpointRounding.AwayFromZero))
                mdtFiles.Rows.Add(
                    oTrack.FileName,
                    oTrack.TrackName, oFileinf.Directory.FullName,
                    oTrack.Artist,
                    oTrack.TrackName,
                    oCUEFile.AlbumArtist,
                    oCUEFile.AlbumName,
                    oCUEFile.Year,
                    "", "", "", "", "", "", "", "",
                    duration)

            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Splits audio per row. Each track runs from its own StartTime to the next row's StartTime, so
    ''' the rows must be sorted by start time.
    ''' </summary>
    Private Sub ConvertCueTracks()
        Dim sCUEFileName As String = ""
        Dim sOutputFileName As String = ""
        Dim sArtist As String = ""
        Dim sTitle As String = ""
        Dim albumName As String = ""
        Dim albumArtist As String = ""
        Dim year As String = ""
        Dim genre As String = ""
        Dim type As String = ""
        Dim iFirstStart As Integer = 0
        Dim mStartTime As New TimeSpan
        Dim mEndTime As New TimeSpan


        Dim iTrackNo As Integer = 1
        ProgressBar1.Visible = True
        ProgressBar1.Position = -1
        ProgressBar1.Properties.Maximum = mdtFiles.Rows.Count
        Dim iCount As Integer = 0
        Dim startTime As Single = 0
        Dim endtime As Single = 0
        Dim duration As Single = 0
        For Each oRow As DataRow In mdtFiles.Rows
            Application.DoEvents()

            sArtist = GetString(oRow("Artist"))
            sTitle = GetString(oRow("Title"))
            albumName = GetString(oRow("Album"))
            albumArtist = GetString(oRow("AlbumArtist"))
            year = GetString(oRow("Year"))
            type = GetString(oRow("Type"))
            ' This name, built from the number, separator, title and type, is replaced further
            ' down before it is used.
            sOutputFileName = Path.Combine(oRow("Folder").ToString, (iCount + 1).ToString.PadLeft(2, "0") & gFilenameTrackSeparator & sTitle & type)
            Try

                ' The StartTime cell is parsed from text, so it must be in a form TimeSpan.Parse
                ' accepts, such as "00:03:10.5".
                startTime = TimeSpan.Parse(oRow("StartTime").ToString).TotalSeconds
                If iCount < mdtFiles.Rows.Count - 1 Then
                    ' Example: a start of 00:03:10.5 (190.5 s) and a next start of 00:07:02.25
                    ' (422.25 s) give a duration of 231.75 s.
                    endtime = TimeSpan.Parse(mdtFiles.Rows.Item(iCount + 1).Item("StartTime").ToString).TotalSeconds
                Else
                    ' The last row has no following start, so it gets an end of 0, which makes its
                    ' duration 0.
                    endtime = 0
                End If
                duration = If(endtime = 0, 0, Math.Round(endtime - startTime, 2, MidpointRounding.AwayFromZero))


                ' The output name used for the split is the folder plus the two-digit position
                ' only, for example "01".
                sOutputFileName = Path.Combine(oRow("Folder").ToString, (iCount + 1).ToString.PadLeft(2, "0"))
                If File.Exists(sOutputFileName) Then File.Delete(sOutputFileName)

                startTime = Math.Round(startTime, 2, MidpointRounding.AwayFromZero)
                SplitAudioIntoTracks(sCUEFileName, sOutputFileName, startTime, duration)
            Catch ex As Exception
                ' A failure on one track is reported, and the loop continues with the next row.
                XtraMessageBox.Show("Error in Split: " & ex.Message)
            End Try
            Try
                ProgressBar1.Increment(1)
            Catch ex As Exception
            End Try

            iCount += 1
        Next
        ' Only the last output name is shown.
        XtraMessageBox.Show("Conversion complete: " & sOutputFileName)
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Sends every row in the table, not just the selection, to the MusicBrainz lookup. The first
    ''' row supplies the artist, album and folder.
    ''' </summary>
    Private Sub bbGetTracksFromMusicBrainz_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbGetTracksFromMusicBrainz.ItemClick
        Dim sFolder As String = ""
        Dim sAlbum As String = ""
        Dim sArtist As String = ""

        If mdtFiles.Rows.Count = 0 Then Exit Sub

        Dim rowList As ArrayList = New ArrayList
        Dim iCount As Integer
        For iCount = 0 To mdtFiles.Rows.Count - 1
            rowList.Add(mdtFiles.Rows(iCount))
        Next

        Dim row As DataRow = Nothing
        If rowList.Count > 0 Then
            row = rowList(0)
        Else
            XtraMessageBox.Show("Unable to get current Album files. No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The artist is chosen in this order: the row's AlbumArtist, then the tag editor's
        ' album-artist text unless it reads "[multiple values]", then the row's Artist.
        If GetString(row("AlbumArtist")) <> "" Then
            sArtist = GetString(row("AlbumArtist"))
        ElseIf UcntrlTagEditor1.ddtbAlbumArtist.Text <> "[multiple values]" Then
            sArtist = UcntrlTagEditor1.ddtbAlbumArtist.Text
        End If

        If sArtist = "" Then sArtist = GetString(row("Artist"))


        If GetString(row("Album")) <> "" Then
            sAlbum = GetString(row("Album"))
        ElseIf UcntrlTagEditor1.ddtbAlbum.Text <> "[multiple values]" Then
            sAlbum = UcntrlTagEditor1.ddtbAlbum.Text
        End If
        sFolder = GetString(row("Folder"))

        ' When the MKV album tags hold both an artist and a title, they are used for the search
        ' instead of the values taken from the row or the editor.
        If _MKVAlbumTags.Artist <> "" And _MKVAlbumTags.Title <> "" Then
            oGridHelper.GetMusicBrainzReleaseAndUpdateGridTags(rowList, _MKVAlbumTags.Artist, _MKVAlbumTags.Title, _
                sFolder, _UseArtistInFileName, _
                Me, _MKVAlbumTags)
        Else
            oGridHelper.GetMusicBrainzReleaseAndUpdateGridTags(rowList, sArtist, sAlbum, sFolder, _UseArtistInFileName, _
                  Me, _MKVAlbumTags)
        End If
        ' Takes the release-group ID from the tag object that was passed to the lookup, then
        ' refreshes the control states and the editor from the updated grid.
        _SelectedReleaseID = _MKVAlbumTags.MUSICBRAINZ_RELEASEGROUPID
        EnableDisableControls()




        If GridView1.GetSelectedRows.Count > 1 Then
            UcntrlTagEditor1.LoadTagFromGrid("All")
        ElseIf GridView1.GetSelectedRows.Count = 1 Then
            Dim iRow As Integer = GridView1.GetSelectedRows(0)
            UcntrlTagEditor1.LoadTagsFromGridRow(iRow)
        End If


    End Sub


    ''' <summary>
    ''' Fills missing track numbers from each row's position and rebuilds NewName as the padded
    ''' number, the separator, a space and the title. Tracks that are already numbered keep their
    ''' numbers, and every row's TrackCount is set to the table size.
    ''' </summary>
    Private Sub RenumberAllTitles()
        Dim iCounter As Integer = 1
        Dim iTrackNo As Integer
        Dim sPrefix As String = ""
        ' Under 100 rows the numbers are padded to 2 digits, so track 3 becomes "03". From 100
        ' rows up they are padded to 3 digits, so the same track becomes "003".
        If mdtFiles.Rows.Count < 100 Then
            For Each oRow In mdtFiles.Rows
                iTrackNo = GetInt(oRow.item("Track"))
                ' A Track value of 0 or blank takes the row's 1-based position. For example, the
                ' third row becomes track 3.
                If iTrackNo = 0 Then
                    iTrackNo = iCounter
                    oRow.Item("Track") = iCounter

                End If

                oRow.item("NewName") = If(sPrefix = "", String.Format("{0} {1}", (iTrackNo.ToString.PadLeft(2, "0") & gFilenameTrackSeparator), oRow.item("Title")), String.Format("{0}.{1} {2}", sPrefix, (iTrackNo.ToString.PadLeft(2, "0") & gFilenameTrackSeparator), oRow.item("Title")))
                oRow.Item("TrackCount") = mdtFiles.Rows.Count
                iCounter += 1
            Next
        Else
            For Each oRow In mdtFiles.Rows
                iTrackNo = GetInt(oRow.item("Track"))
                If iTrackNo = 0 Then
                    iTrackNo = iCounter
                    oRow.Item("Track") = iCounter

                End If
                oRow.item("NewName") = If(sPrefix = "", String.Format("{0} {1}", (iTrackNo.ToString.PadLeft(3, "0") & gFilenameTrackSeparator), oRow.item("Title")), String.Format("{0}.{1} {2}", sPrefix, (iTrackNo.ToString.PadLeft(3, "0") & gFilenameTrackSeparator), oRow.item("Title")))
                oRow.Item("TrackCount") = mdtFiles.Rows.Count
                ' The disc number is set only when a prefix is present, and only in the branch for
                ' 100 or more rows.
                If sPrefix <> "" Then
                    oRow.Item("Disc") = GetInt(sPrefix)
                End If
                iCounter += 1

            Next
        End If
        EnableDisableControls()
    End Sub

    Private Sub bbFindReplace_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbFindReplace.ItemClick
        ' The find-and-replace form works directly on GridView1. It is shown modeless and owned by
        ' this form.
        Dim oGridFind As frmGridFindAndReplace = New frmGridFindAndReplace(GridView1)
        oGridFind.Show(Me)
    End Sub



    Private Sub UcntrlTagEditor1_Load(sender As Object, e As EventArgs) Handles UcntrlTagEditor1.Load

    End Sub
End Class
