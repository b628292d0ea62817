' Edits the chapter list of a media file, which is held in the mdtFiles DataTable and shown in
' GridView1. Rows can be added, removed, cleared, or filled from pasted text, and then turned into
' chapter objects or a Matroska chapter XML file. Opening a file sets mWorkingFile and _FileType,
' and ProcessInputFile then reloads mdtFiles through the MP4 or MKV loader and reads the audio
' streams. Grid rows are read in GridView1 display order. Each chapter ends where the next row
' starts, and the last one ends at the duration MediaInfo reports for mWorkingFile. Every row edit
' ends with EnableDisableControls, and most also renumber through ResetRowOrder or
' ReIndexChapterNos.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports FileIOHelper
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports.UI
Imports TagLib

Partial Public Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Appends as many blank chapters as nudNoOfChapters shows, and a value of zero adds nothing.
    ''' BeginUpdate and EndUpdate sit in Try/Finally so the grid repaints once and is released even
    ''' if adding a row throws.
    ''' </summary>
    Private Sub btnApplyNoOfChapters_Click(sender As Object, e As EventArgs) Handles btnAddNoOfChapters.Click
        Try
            GridView1.BeginUpdate()

            For ii As Integer = 0 To nudNoOfChapters.Value - 1
                Dim drRow As DataRow
                drRow = mdtFiles.NewRow()

                ' The count is taken before the add, so the new row gets its 1-based position:
                ' with 4 rows present, the next row gets Order and Chapter 5.
                drRow("Order") = mdtFiles.Rows.Count + 1
                drRow("Chapter") = mdtFiles.Rows.Count + 1
                drRow("Title") = ""
                mdtFiles.Rows.Add(drRow)
            Next
            ResetRowOrder()
        Finally
            GridView1.EndUpdate()
        End Try
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Deletes the selected grid rows and then renumbers the Chapter column from 1.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemoveSelected.Click
        Dim arrItems As New ArrayList
        Dim ii As Integer

        ' The DataRows are gathered before any delete, because deleting while walking selected row
        ' handles would shift the handles still to be read.
        For ii = 0 To GridView1.SelectedRowsCount - 1
            ' Negative handles are grid group rows, which have no DataRow, so they are skipped.
            If GridView1.GetSelectedRows()(ii) >= 0 Then
                arrItems.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(ii)))
            End If
        Next

        Try
            GridView1.BeginUpdate()
            For ii = 0 To arrItems.Count - 1
                CType(arrItems(ii), DataRow).Delete()
            Next
        Finally
            GridView1.EndUpdate()
        End Try

        ' This runs after EndUpdate, so the renumbering sees the table without the deleted rows.
        ReIndexChapterNos()
        EnableDisableControls()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        mdtFiles.Clear()
        EnableDisableControls()
    End Sub

    Private Sub ctnCancel_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Lets the user review pasted chapter text in a dialog and then loads it into the grid. The
    ''' text is either a chapter history list (CHAPTERnn=time / CHAPTERnnNAME=name pairs) or plain
    ''' lines of "title" or "title|start".
    ''' </summary>
    Private Sub btnPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
        Dim strText As String
        Dim frm As New frmRichTextConvertAndEdit("")

        strText = Clipboard.GetText(TextDataFormat.Text)
        If strText.Length > 0 Then
            ' The dialog starts with the clipboard text after leading numbers have been stripped;
            ' empty clipboard text leaves the memo blank.
            frm.MemoEdit1.Text = RemoveLeadingNumbersIfAllTextStartWithANumber(strText)
            frm.MemoEdit1.DeselectAll()
        End If
        Dim blnCancelled As Boolean = (frm.ShowDialog(Me) = DialogResult.Cancel)
        frm.Dispose()
        If blnCancelled Then
            Return
        End If

        ' An empty table means new rows are appended. Otherwise incoming lines overwrite the
        ' existing rows by position, starting with row 0.
        Dim blnNewList As Boolean = False
        If mdtFiles.Rows.Count = 0 Then blnNewList = True

        Dim lIdx As Integer = 0
        Dim line As String
        Dim blnFoundChapterList As Boolean = False
        ' The clipboard is read again here, so the parsing below works on whatever the clipboard
        ' holds after the dialog closes, not on the memo's text.
        If Clipboard.ContainsText() Then
            strText = Clipboard.GetText(TextDataFormat.Text)
            If strText.Length > 0 Then

                'GET NAMES FROM FILES (Expect the file to be CHAPTER01=1232334...)
                Using sr = New StringReader(Clipboard.GetText)
                    Do While sr.Peek() <> -1
                        lIdx += 1
                        line = sr.ReadLine.ToString().Trim()
                        Select Case lIdx
                            Case 1
                                If Not line.StartsWith("CHAPTER01=") Then Exit Do
                            Case 2
                                If line.StartsWith("CHAPTER01NAME=") Then
                                    'File is a chpter History file from an MKA or MP4 file
                                    blnFoundChapterList = True
                                End If
                                Exit Do
                            Case Else
                                Exit Do
                        End Select
                    Loop
                End Using

                If blnFoundChapterList Then
                    'ACTUALLY PROCESS THE CHAPTER FILE
                    lIdx = 0
                    Dim chName As String
                    Dim chTime As String

                    Using sr = New StringReader(Clipboard.GetText)

                        Do While sr.Peek() <> -1
                            Try
                                ' Each pass reads a time line and then a name line. Substring(10)
                                ' drops "CHAPTER03=" and Substring(14) drops "CHAPTER03NAME=", so
                                ' "CHAPTER03=00:04:12.000" gives "00:04:12.000".
                                chTime = sr.ReadLine.ToString().Substring(10).Trim()
                                chName = sr.ReadLine.ToString().Substring(14).Trim()
                                If blnNewList = False Then
                                    mdtFiles.Rows(lIdx).Item("Title") = chName
                                    ' Column 2 is addressed by index, not by name, when existing
                                    ' rows are overwritten.
                                    mdtFiles.Rows(lIdx).Item(2) = chTime
                                Else
                                    Dim drRow As DataRow
                                    drRow = mdtFiles.NewRow()
                                    drRow("Order") = lIdx + 1
                                    drRow("Chapter") = lIdx + 1
                                    drRow("Title") = chName
                                    drRow("StartTimeDec") = chTime

                                    mdtFiles.Rows.Add(drRow)
                                End If
                            Catch exInner As Exception
                                Exit Do
                            End Try
                            lIdx += 1
                        Loop

                        ResetRowOrder()
                    End Using

                Else
                    'NOT CHAPTER FILE - Simply a list of names (and maybe start times)
                    lIdx = 0
                    Using sr = New StringReader(Clipboard.GetText)

                        Do While sr.Peek() <> -1
                            Try
                                Dim li As String = sr.ReadLine.ToString().Trim()
                                ' For "Intro | 12.5", arr(0) becomes the Title "Intro" and arr(1)
                                ' becomes the StartTimeDec "12.5"; any text after a second "|" is
                                ' ignored.
                                If li.Contains("|") Then

                                    'Has Start Time too
                                    Dim arr() As String
                                    arr = li.Split("|")
                                    line = arr(1).Trim

                                    If blnNewList = False Then
                                        mdtFiles.Rows(lIdx).Item("Title") = arr(0).Trim
                                        mdtFiles.Rows(lIdx).Item("StartTimeDec") = line
                                    Else
                                        Dim drRow As DataRow
                                        drRow = mdtFiles.NewRow()
                                        drRow("Order") = lIdx + 1
                                        drRow("Chapter") = lIdx + 1
                                        drRow("Title") = arr(0).Trim
                                        drRow("StartTimeDec") = line

                                        mdtFiles.Rows.Add(drRow)
                                    End If
                                Else
                                    'No start time
                                    If blnNewList = False Then
                                        ' Lines without "|" change only the Title, so existing
                                        ' start times stay as they were; blank lines become rows
                                        ' with an empty title.
                                        mdtFiles.Rows(lIdx).Item("Title") = li
                                    Else
                                        Dim drRow As DataRow
                                        drRow = mdtFiles.NewRow()
                                        drRow("Order") = lIdx + 1
                                        drRow("Chapter") = lIdx + 1
                                        drRow("Title") = li

                                        mdtFiles.Rows.Add(drRow)
                                    End If
                                End If
                            Catch ex As Exception
                                ' A failed line is skipped and the loop goes on, unless the index
                                ' has already passed the row count.
                                If lIdx > mdtFiles.Rows.Count Then
                                    Exit Do
                                End If
                            End Try

                            lIdx = lIdx + 1
                            If lIdx = mdtFiles.Rows.Count Then blnNewList = True

                            If lIdx > mdtFiles.Rows.Count And blnNewList = False Then
                                Exit Do
                            End If
                        Loop

                        ResetRowOrder()
                    End Using
                End If

                GridView1.RefreshData()
            Else
                XtraMessageBox.Show("Clipboard does not contain text (expected list of chapter names)", "Error",
                                   MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Else
            XtraMessageBox.Show("Clipboard does not contain text (list of file names)", "Error",
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Returns True only when every row has a non-empty StartTimeDec and no start is earlier than
    ''' the one before it; otherwise it shows an error and returns False.
    ''' </summary>
    Private Function CheckValidChapters() As Boolean
        ' Starting at -1 lets the first row pass with any non-negative start. Equal starts are
        ' allowed: 0, 30, 30 passes, while 0, 30, 20 fails at the third row.
        Dim dec As Decimal = -1
        Dim blnError As Boolean = False
        Try
            For Each row As DataRow In mdtFiles.Rows
                If String.IsNullOrEmpty(GetString(row("StartTimeDec"))) Then
                    blnError = True
                    Exit For
                End If

                If GetDecimal(row("StartTimeDec")) < dec Then
                    blnError = True
                    Exit For
                End If
                dec = GetDecimal(row("StartTimeDec"))
            Next
        Catch ex As Exception
            ' An exception ends the check without setting blnError, so the function then returns
            ' True.
            Exit Try
        End Try

        If blnError Then
            XtraMessageBox.Show("Error: All Chapters must have a valid Start Time. (Not empty and not earlier than previous)", "Error",
                                   MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' All chapters on oMatroskaFile are replaced with the grid's chapters. Track, Title and Artist
    ''' tags are then set by matching position against grid rows. This returns True only when
    ''' oMatroskaFile exists and tagging finished without error.
    ''' </summary>
    Private Function UpdateMatrokaChaptersfromGridData()

        If Not oMatroskaFile Is Nothing Then
            Dim dgChapters As List(Of VelsaVo.MatroskaChapter) = GetChapterMatroskaChaptersFromGridRows()

            ' Clearing before adding makes the grid the only source of the file's chapter list.
            oMatroskaFile.Chapters.Clear()
            For Each ch In dgChapters
                oMatroskaFile.Chapters.Add(ch)
            Next

            Try
                Dim dtRow As DataRow
                Dim lIdx As Integer = 0
                For Each ch In oMatroskaFile.Chapters
                    ' When there are fewer grid rows than chapters, this is Nothing and the extra
                    ' chapters keep no tags.
                    dtRow = If(lIdx < GridView1.RowCount, GridView1.GetDataRow(lIdx), Nothing)

                    If Not dtRow Is Nothing Then
                        With ch.ChapterTags
                            ' Track numbers are 1-based and follow chapter position, not the
                            ' grid's Chapter column.
                            .Item("Track") = lIdx + 1
                            .Item("Title") = GetString(dtRow("Title"))
                            .Item("Artist") = GetString(dtRow("TrackArtist"))

                        End With
                    End If
                    lIdx += 1
                Next

                Return True
            Catch ex As Exception
                XtraMessageBox.Show("Error in UpdateMatrokaChaptersfromGridData - " & ex.Message)
            End Try

        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one MatroskaChapter per grid row in display order, with start and end times in
    ''' decimal seconds.
    ''' </summary>
    Private Function GetChapterMatroskaChaptersFromGridRows() As List(Of VelsaVo.MatroskaChapter)
        Dim lst As New List(Of VelsaVo.MatroskaChapter)

        Dim r As New System.Random()
        Dim arrGridData As New ArrayList
        Dim ii As Integer
        Dim dceStartTime As Decimal
        Dim dceEndTime As Decimal
        Dim strChapterUID As String

        For ii = 0 To GridView1.RowCount - 1
            ' Row handles 0 to RowCount-1 follow the grid's current sort and filter, so hidden
            ' rows are left out and sorting changes the chapter order.
            arrGridData.Add(GridView1.GetDataRow((ii)))
        Next

        For ii = 0 To arrGridData.Count - 1
            dceStartTime = arrGridData(ii)("StartTimeDec")

            ' The end time is the next row's start. For starts 0, 95.5 and 210 with a 300 s file,
            ' the chapters are 0 to 95.5, 95.5 to 210 and 210 to 300.
            If ii < arrGridData.Count - 1 Then
                dceEndTime = arrGridData(ii + 1)("StartTimeDec")
            Else
                dceEndTime = GetMediaFileDurationInSeconds(mWorkingFile)
            End If
            strChapterUID = GetString(arrGridData(ii)("ChapterUID")).Trim
            ' A blank UID gets a random integer from 10,000,000 up to but not including
            ' 1,000,000,000, stored as text; the grid row itself is not updated with it.
            If strChapterUID = "" Then strChapterUID = r.Next(10000000, 1000000000)

            Dim mc As New VelsaVo.MatroskaChapter(False)
            mc.ChapterUID = strChapterUID
            mc.StartTimeDec = dceStartTime
            mc.EndTimeDec = dceEndTime
            mc.Title = GetString(arrGridData(ii).Item("Title"))

            lst.Add(mc)
        Next

        Return lst
    End Function


    ''' <summary>
    ''' Same walk over the grid as GetChapterMatroskaChaptersFromGridRows, but the times are
    ''' TimeSpan strings for the XML file, and Index is zero-based.
    ''' </summary>
    Private Function GetChapterFromGridRows() As List(Of MediaFileChapter)
        Dim lst As New List(Of MediaFileChapter)

        Dim r As New System.Random()

        Dim arrGridData As New ArrayList
        Dim ii As Integer
        Dim strStartTime As String
        Dim strEndTime As String
        Dim strChapterUID As String

        For ii = 0 To GridView1.RowCount - 1
            arrGridData.Add(GridView1.GetDataRow((ii)))
        Next

        For ii = 0 To arrGridData.Count - 1
            ' TimeSpan.ToString gives hh:mm:ss with seven fractional digits when there is a
            ' fraction: 95.5 s becomes "00:01:35.5000000" and 0 becomes "00:00:00".
            strStartTime = TimeSpan.FromSeconds(arrGridData(ii)("StartTimeDec")).ToString
            If ii < arrGridData.Count - 1 Then
                strEndTime = TimeSpan.FromSeconds(arrGridData(ii + 1)("StartTimeDec")).ToString
            Else
                strEndTime = TimeSpan.FromSeconds(GetMediaFileDurationInSeconds(mWorkingFile)).ToString
            End If
            strChapterUID = GetString(arrGridData(ii)("ChapterUID")).Trim
            If strChapterUID = "" Then strChapterUID = r.Next(10000000, 1000000000)

            Dim m As MediaFileChapter
            m.ChapterUID = strChapterUID
            m.StartTime = strStartTime
            m.EndTime = strEndTime
            m.Title = arrGridData(ii).Item("Title").ToString
            m.Index = ii
            lst.Add(m)
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Writes the grid's chapters as Matroska chapter XML next to pWorkingFile, named Chapters.xml
    ''' unless pFileName is given. It returns False, after showing a message, when the old file
    ''' cannot be deleted or the write fails.
    ''' </summary>
    Private Function CreateTemporaryMKVChapterFileFromGrid(pWorkingFile As FileInfo, Optional pFileName As String = "") As Boolean
        Dim lstChapters As List(Of MediaFileChapter) = GetChapterFromGridRows()

        Dim tempEmptyChapterFile As String = System.IO.Path.Combine(pWorkingFile.Directory.FullName, "Chapters.xml")
        If Not pFileName = "" Then
            tempEmptyChapterFile = System.IO.Path.Combine(pWorkingFile.Directory.FullName, pFileName)
        End If

        Try
            ' The old file is deleted first because AppendText would otherwise add a second
            ' document to its end.
            If System.IO.File.Exists(tempEmptyChapterFile) Then
                System.IO.File.Delete(tempEmptyChapterFile)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Can Not Delete the temporary Chapter file: " & tempEmptyChapterFile & " - " & ex.Message)
            Return False
        End Try

        Try
            ' AppendText creates the file and writes UTF-8 without a byte order mark, which
            ' matches the declaration on the first line.
            Using tw As StreamWriter = System.IO.File.AppendText(tempEmptyChapterFile)
                If System.IO.File.Exists(tempEmptyChapterFile) Then
                    With tw
                        .WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                        .WriteLine(" <Chapters>")
                        .WriteLine("   <EditionEntry>")
                        For Each lstItem In lstChapters
                            .WriteLine("    <ChapterAtom>")
                            .WriteLine("      <ChapterUID>" & lstItem.ChapterUID & "</ChapterUID>")
                            .WriteLine("      <ChapterTimeStart>" & lstItem.StartTime & "</ChapterTimeStart>")
                            .WriteLine("      <ChapterTimeEnd>" & lstItem.EndTime & "</ChapterTimeEnd>")
                            .WriteLine("      <ChapterDisplay>")
                            ' Only the title is XML-escaped; UID and times go in as they are.
                            ' Every chapter is tagged with the language eng.
                            .WriteLine("         <ChapterString>" & GetEscapedXMLstring(lstItem.Title) & "</ChapterString>")
                            .WriteLine("         <ChapterLanguage>eng</ChapterLanguage>")
                            .WriteLine("      </ChapterDisplay>")
                            .WriteLine("    </ChapterAtom>")
                        Next
                        .WriteLine("   </EditionEntry>")
                        .WriteLine(" </Chapters>")
                    End With
                End If
            End Using
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error writing temporary Chapter file: " & tempEmptyChapterFile & " - " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the duration in seconds, reading MediaInfo's millisecond Duration from audio stream
    ''' 0 first and from the general stream when the audio value is zero. Any failure returns 0.
    ''' </summary>
    Friend Function GetMediaFileDurationInSeconds(pMusicFile As String) As Decimal
        Dim lDurationMs As Decimal = 0
        Try
            Using oMediaInfo = New MediaInfo(pMusicFile)
                lDurationMs = GetDecimal(oMediaInfo.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))

                If lDurationMs = 0 Then
                    lDurationMs = GetDecimal(oMediaInfo.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))
                End If
            End Using

            ' Milliseconds become seconds, so 215432 gives 215.432.
            Return lDurationMs * 0.001
        Catch exINner As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Checks in the opposite order to GetMediaFileDurationInSeconds (general stream first, then
    ''' audio), reads whole milliseconds, and formats them with hours. Any failure returns
    ''' "00:00:00.000000".
    ''' </summary>
    Friend Function GetMediaFileDurationInMMSS(pMusicFile As String) As String
        Dim lDurationMs As Long = 0
        Try
            Using oMediaInfo = New MediaInfo(pMusicFile)

                lDurationMs = GetInt(oMediaInfo.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))
                If lDurationMs = 0 Then lDurationMs = GetInt(oMediaInfo.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))
            End Using
            Return ConvertStartTimeToStringWithHours(TimeSpan.FromMilliseconds(CDec(lDurationMs)))
        Catch exINner As Exception
        End Try
        Return "00:00:00.000000"
    End Function

    ''' <summary>
    ''' Numbers the Chapter column 1, 2, 3 in mdtFiles.Rows order, which can differ from the grid's
    ''' sorted display order.
    ''' </summary>
    Private Sub ReIndexChapterNos()
        Dim lCount As Integer = 1
        For Each dr In mdtFiles.Rows
            dr.Item("Chapter") = lCount
            lCount = lCount + 1
        Next

        ResetRowOrder()
    End Sub

    Private Sub btnOpenMKVFile_Click(sender As Object, e As EventArgs) Handles btnOpenMKVFile.Click

        OpenMKVFile()
    End Sub

    ''' <summary>
    ''' Asks for one MKV, MP4, MKA or M4A file, starting in the last folder used if it still exists,
    ''' and loads it.
    ''' </summary>
    Private Sub OpenMKVFile()
        Dim strFileNameNoExtension As String = ""
        Try

            If Not _LastFolderSelected = "" Then
                If System.IO.Directory.Exists(_LastFolderSelected) Then
                    XtraOpenMKVFile.InitialDirectory = _LastFolderSelected
                End If
            End If

            XtraOpenMKVFile.Multiselect = False
            XtraOpenMKVFile.Title = "Please select your MKV, MP4, MKA or M4A file to add/edit chapters"
            XtraOpenMKVFile.Filter = "MKV;MP4;MKA;M4A|*.mkv;*.mp4;*.mka;*.m4a"

            If XtraOpenMKVFile.ShowDialog = DialogResult.OK Then
                If Not XtraOpenMKVFile.FileName = "" Then

                    ' mWorkingFile and _FileType are set before the supported-type check. An
                    ' unsupported extension therefore leaves them pointing at the new file while
                    ' the grid keeps the old chapters.
                    mWorkingFile = XtraOpenMKVFile.FileName

                    Dim fiMusicFile As FileInfo
                    fiMusicFile = New FileInfo(mWorkingFile)
                    ' The extension keeps its dot and is lower-cased, for example ".mkv", which is
                    ' the form ProcessInputFile compares against.
                    _FileType = fiMusicFile.Extension.ToLower()

                    If mSupportedFileMediaTypesForProcessing.Contains(_FileType) Then

                        _LastFolderSelected = fiMusicFile.Directory.FullName
                        strFileNameNoExtension = System.IO.Path.GetFileNameWithoutExtension(fiMusicFile.Name)
                        Me.Text = "Create/Edit Chapters (" + fiMusicFile.FullName + ")"

                        ProcessInputFile(mWorkingFile, strFileNameNoExtension)
                    End If
                    EnableDisableControls()
                    btnSetAudioStream.Enabled = True
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Import Error. Opening file: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads mdtFiles from pWorkingFile and refreshes the album tags and audio stream state. An
    ''' empty path does nothing, and the result is True either way.
    ''' </summary>
    Private Function ProcessInputFile(pWorkingFile As String, pFileNameNoExtension As String) As Boolean
        If Not pWorkingFile = "" Then

            mWorkingFile = pWorkingFile
            mdtFiles.Clear()
            _AlbumTags = New VelsaVo.clsMKVAlbumTags

            ' Only MP4 and M4A read the artist and album names here; every other extension goes to
            ' the MKV loader.
            If _FileType = ".mp4" Or _FileType = ".m4a" Then
                GetArtistAndAlbumNames(New FileInfo(mWorkingFile))
                LoadChaptersFromOriginalMP4(pWorkingFile)
            Else
                LoadChaptersFromOriginalMKV(pWorkingFile)
            End If

            ' The MBZ lookup button is enabled only when the file gave fewer than two chapters.
            If mdtFiles.Rows.Count < 2 Then
                btnGetChaptersFromMBZ.Enabled = True
            Else
                btnGetChaptersFromMBZ.Enabled = False
            End If

            ' The folder is saved as MKVChapterFolder and persisted, so it outlasts the session.
            ConfigManager.Write("MKVChapterFolder", _LastFolderSelected)
            ConfigManager.Persist()

            _AudioStreams = GetMediaAudioStreamInfo(mWorkingFile)
            ' The stream marked "(Default)" sets the label and _CurrentFefaultAudioStream; if
            ' several are marked, the last one wins, and if none is, the label stays unchanged.
            For Each a In _AudioStreams
                If a.StreamInfo.Contains("(Default)") Then
                    lblAudioStream.Enabled = True
                    _CurrentFefaultAudioStream = a.StreamNo
                    lblAudioStream.Text = "Default Audio Stream: " & a.StreamInfo.Replace("(Default)", "")
                End If
            Next

            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reports chapters from the range of MediaInfo's first Menu stream. An empty
    ''' Chapters_Pos_Begin means no menu, so the result is False.
    ''' </summary>
    Private Function DoesMKVHaveChapters(pFilePath As String) As Boolean

        Try
            Using MI As New MediaInfo(pFilePath)
                If MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name) = "" Then
                    Return False
                End If

                Dim lBegin As Integer = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                Dim lEnd As Integer = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)

                ' The gap must be more than 1: begin 2 and end 5 gives True, while begin 2 and end
                ' 3 gives False.
                If (lEnd - lBegin) > 1 Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            ' A failure, such as a position that is not a number, falls through to False.
            Exit Try
        End Try
        Return False
    End Function
End Class
