' Builds a list of audio tracks in a grid backed by a DataTable, then either joins separate files
' into one or cuts one file into tracks at each row's start time. Rows come from picked or dropped
' files, with start times summed from MediaInfo durations, from a CUE sheet parsed by clsCUEfile,
' or from ffmpeg silence detection, whose stderr lines are raised as SilenceFound events and
' gathered in _ListOfSilences. The hidden Order column sets the display order, and ResetRowOrder
' renumbers it after every reorder. The shared _SplitiingCUEfile flag decides whether start times
' are rebuilt from durations or kept as loaded, and how split outputs are named. Splitting runs
' ffmpeg once per row and tags each output with TagLib, while merging hands the list to
' clsConversion and then writes a CUE sheet for the result.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Hqub.MusicBrainz.API.Entities
Imports Hqub.MusicBrainz.API


Public Class frmMergeSplitAudio

    ''' <summary>
    ''' Runs each ffmpeg cut built by SplitAudioIntoTracks; every call is awaited, so cuts run one
    ''' after another.
    ''' </summary>
    Private WithEvents _BGWorker As New clsBGWorker
    ''' <summary>
    ''' Exists only while a merge is running and is set back to Nothing afterwards; while it exists,
    ''' its Progress event drives ProgressBar1.
    ''' </summary>
    Private WithEvents _Conversion As clsConversion
    ''' <summary>
    ''' Obtained in the constructor for this product name; holds the last folder, the silence
    ''' settings and the form layout.
    ''' </summary>
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private _LastFolderSelected As String = ""
    ''' <summary>
    ''' Tested with String.Contains against a lower-cased extension such as ".flac", so membership
    ''' is a substring match on this one space-separated string rather than a lookup in a parsed
    ''' set.
    ''' </summary>
    Private mSupportedFileMediaTypesForProcessing = "*.flac *.wav *.w64 *.m4a *.mka *.mkv"
    Private _MergedFileName As String = ""
    ''' <summary>
    ''' When True, rows carry their own start times (from a CUE sheet or from detected silences).
    ''' ResetRowOrder then leaves StartTime alone, and btnSplit reads its input from each row's
    ''' Folder and FileName and names outputs by track number and title.
    ''' </summary>
    Private _SplitiingCUEfile As Boolean = False  'Set to true if CUE file being processed
    ''' <summary>
    ''' Silence length in seconds passed to ffmpeg as silencedetect d=; the level is sent as its
    ''' negative absolute value and the interval is the minimum gap in seconds between accepted
    ''' track starts.
    ''' </summary>
    Private _SilenceDuration As Single = 1.2     'Default values
    Private _SilenceLeveldB As Integer = -42
    Private _TimeBetweenSilence As Single = 6

    ''' <summary>
    ''' Column order set in Load matters: btnApplyNoOfChapters and LoadFileAndFindSilence add rows
    ''' with positional values. Table order can differ from the grid's display order, which follows
    ''' Order.
    ''' </summary>
    Private mdtFileData As DataTable

    ''' <summary>
    ''' Recreated before each detection run; each entry is the text after "silence_end: " in one
    ''' ffmpeg line, in the form "end | duration" in seconds.
    ''' </summary>
    Private _ListOfSilences As List(Of String)
    ''' <summary>
    ''' Remembered so the preferences dialog can run detection again with new settings.
    ''' </summary>
    Private _SilenceInputFile As String = ""

    ''' <summary>
    ''' Set only by a plain left press on a data row, and cleared when a drag starts or a new press
    ''' begins.
    ''' </summary>
    Private downHitInfo As GridHitInfo = Nothing
    Private OrderFieldName As String = "Order"
    ''' <summary>
    ''' One past the largest Order handed out so far. Rows added without an explicit Order take this
    ''' value, and it is reset to 0 whenever the grid empties.
    ''' </summary>
    Private _LastIndex As Decimal = 0

    ''' <summary>
    ''' Opens the isolated-storage settings store after InitializeComponent, so Load can read saved
    ''' values from it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

    End Sub

    ''' <summary>
    ''' Tells the DevExpress form to appear only after its initialization has finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' Restores the saved layout and preferences, builds the table schema, binds it, and only then
    ''' styles the columns, because the grid's column objects exist only after binding.
    ''' </summary>
    Private Sub frmConvertMKVtoFLAC_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()
        mdtFileData = New DataTable
        With mdtFileData.Columns
            .Add("FileName", GetType(String))
            .Add("Folder", GetType(String))
            .Add("Title", GetType(String))
            .Add("Artist", GetType(String))
            ' Stored as TimeSpan so the grid edits it through the time-span editor and btnSplit
            ' can parse it back with TimeSpan.Parse.
            .Add("StartTime", GetType(TimeSpan))
            .Add("Album", GetType(String))
            .Add("AlbumArtist", GetType(String))
            .Add("Year", GetType(String))
            .Add("Type", GetType(String))
            .Add("Genre", GetType(String))
            ' Decimal so dropped or moved rows can take values such as 2.11 or 1.95 between whole
            ' numbers until ResetRowOrder renumbers them to 0..n−1.
            .Add("Order", GetType(Decimal))
            ' Milliseconds from MediaInfo for added files; CUE rows get 0 and silence rows leave
            ' it empty, so they add no time when start times are rebuilt.
            .Add("Duration", GetType(Integer))
        End With
        GridControl1.DataSource = mdtFileData

        With GridView1
            ' Right after binding, the first visible column is FileName.
            .VisibleColumns(0).Width = 40
            .Columns("FileName").Width = 120 : .Columns("FileName").Caption = "Filename" : .Columns("FileName").OptionsColumn.ReadOnly = True
            .Columns("Folder").Width = 210
            .Columns("Title").Caption = "Title (Tag)" : .Columns("Title").Width = 210
            .Columns("Artist").Caption = "Artist (Tag)" : .Columns("Artist").Width = 170
            .Columns("StartTime").Caption = "Start (h:mm:ss.sss)"
            .Columns("StartTime").Width = 110
            .Columns("StartTime").ColumnEdit = RepositoryItemTimeSpanEdit1

            .Columns("Album").OptionsColumn.ReadOnly = True
            .Columns("AlbumArtist").OptionsColumn.ReadOnly = True
            .Columns("Year").OptionsColumn.ReadOnly = True
            .Columns("Type").OptionsColumn.ReadOnly = True
            .Columns("Genre").OptionsColumn.ReadOnly = True
            .Columns("Order").Visible = False
            .Columns("Duration").Visible = False
        End With

        ' The display order comes only from the hidden Order column. Turning off user sorting
        ' keeps a header click from overriding it.
        GridView1.Columns("Order").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        GridView1.OptionsCustomization.AllowSort = False
        GridControl1.AllowDrop = True

        GridControl1.MainView = GridView1
        ' The grid takes no direct edits, so titles, artists and start times change only through
        ' paste, MusicBrainz, drag-and-drop and reloads.
        GridView1.OptionsBehavior.ReadOnly = True
        GridView1.OptionsBehavior.Editable = False
        GridView1.OptionsSelection.MultiSelect = True

        ' Lets the form paint before the buttons are set.
        Application.DoEvents()

        EnableDisableControls()

    End Sub

    ''' <summary>
    ''' Each value is read in its own Try, so one bad stored value falls back to its default without
    ''' losing the others. The single and interval values are converted from text implicitly, using
    ''' the current culture, which is also how the default was written.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)
        _LastFolderSelected = ConfigManager.Read("LastMergeSplitAudioFolder", "")

        Try
            _SilenceDuration = ConfigManager.Read("sSilenceDuration", CStr(1.2))  'default 1.2 seconds, written as the culture writes it
        Catch ex As Exception
            _SilenceDuration = 1.2
        End Try
        Try
            _SilenceLeveldB = Integer.Parse(ConfigManager.Read("sSilenceLeveldB", "-42"))  'Default = -42 dB
        Catch ex As Exception
            _SilenceLeveldB = -42
        End Try
        Try
            ' Implicit text-to-Single conversion; unreadable text falls back to 6 seconds.
            _TimeBetweenSilence = ConfigManager.Read("sSilenceInterval", "6")  'Default = 6 secs. Skip silence if gap less than this time
        Catch ex As Exception
            _TimeBetweenSilence = 6
        End Try

    End Sub

    ''' <summary>
    ''' With an empty table, only split can be on, and only when an input path is typed. Otherwise
    ''' remove and clear are on, and merge and save-CUE need every row to have a StartTime. A row
    ''' without one turns merge off but leaves split on. A typed input path always enables split at
    ''' the end.
    ''' </summary>
    Private Sub EnableDisableControls()
        Dim lNoStartTimes As Boolean = True
        If mdtFileData.Rows.Count = 0 Then
            btnSplit.Enabled = False
            btnMerge.Enabled = False
            LabelControl3.Enabled = False
            btnSaveCue.Enabled = False

            btnRemoveSelected.Enabled = False
            btnClear.Enabled = False
            lblStartTrackNo.Visible = False
            spinEditTrackStart.Visible = False
            If txtInputFileToSplit.Text.Trim <> "" Then
                btnSplit.Enabled = True
            End If
            Exit Sub
        End If

        If mdtFileData.Rows.Count > 0 Then
            btnRemoveSelected.Visible = True
            btnRemoveSelected.Enabled = True
            btnClear.Enabled = True
            lblStartTrackNo.Visible = True
            spinEditTrackStart.Visible = True

            'Check to see if all file(s) that where dragged\dropped into the form have been processed
            Try
                For Each ldr As DataRow In mdtFileData.Rows
                    ' An empty StartTime is DBNull, whose ToString is "". Placeholder rows from
                    ' btnApplyNoOfChapters therefore count as missing a start time.
                    If String.IsNullOrEmpty(ldr("StartTime").ToString) Then
                        lNoStartTimes = False
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            If lNoStartTimes = True Then
                btnMerge.Enabled = True
                btnSaveCue.Visible = True
                btnSaveCue.Enabled = True
                If txtInputFileToSplit.Text.Trim <> "" Then
                    btnSplit.Enabled = True
                Else
                    btnSplit.Enabled = False
                End If
            Else
                btnSplit.Enabled = False
                btnMerge.Enabled = False
                btnSplit.Enabled = True
            End If

        End If
        If txtInputFileToSplit.Text.Trim <> "" Then
            btnSplit.Enabled = True
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Starts the dialog in the remembered folder if it still exists. Each supported file is read
    ''' for tags and duration and appended. Start times run from 0 within this batch: each is the
    ''' sum of the durations of the files before it in the same selection.
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        Try
            If _LastFolderSelected <> "" Then
                If Directory.Exists(_LastFolderSelected) = True Then
                    XtraOpenFileDialog1.InitialDirectory = _LastFolderSelected
                Else
                    _LastFolderSelected = ""
                End If
            End If
        Catch ex As Exception
            _LastFolderSelected = ""
        End Try
        Try
            XtraOpenFileDialog1.Filter = "Audio Files (*.flac;*.wav;*.w64;*.m4a;*.mka)|*.flac;*.wav;*.w64;*.m4a;*.mka"
            XtraOpenFileDialog1.Multiselect = True
            If XtraOpenFileDialog1.ShowDialog() = DialogResult.OK Then
                If XtraOpenFileDialog1.FileNames.Count = 0 Then
                    XtraMessageBox.Show("No files selected")
                    Exit Sub
                End If

                _SplitiingCUEfile = False  'Not CUE as files are selected by user

                ' The folder stored is the parent of the first file's folder, so the next dialog
                ' opens one level above the album folder. For a file at a drive root, Parent is
                ' Nothing, this line throws, and the outer Catch reports it before any row is
                ' added.
                Dim lDirectoryInfo As New DirectoryInfo(Path.GetDirectoryName(XtraOpenFileDialog1.FileNames(0)))
                _LastFolderSelected = lDirectoryInfo.Parent.FullName

                ConfigManager.Write("LastMergeSplitAudioFolder", _LastFolderSelected)
                ConfigManager.Persist()

                Dim lcount As Integer = 0
                Dim lArtist = ""
                Dim lTitle = ""
                Dim lAlbum = ""
                Dim lAlbumArtist = ""
                Dim lYear = ""
                Dim lGenre = ""
                Dim lNewSongTime As String
                Dim lTotalSongPlayTime As Long = 0
                Dim ltype As String = ""

                ' New rows take Order values after the current rows, so they are listed at the
                ' end.
                Dim lOrder As Integer = GridView1.RowCount + 1

                For Each lFilename In XtraOpenFileDialog1.FileNames
                    Application.DoEvents()
                    Dim lFileinfo = New FileInfo(lFilename)

                    If mSupportedFileMediaTypesForProcessing.Contains(lFileinfo.Extension.ToLower) Then

                        lcount += 1

                        Dim lFileWithoutExtension = Path.GetFileNameWithoutExtension(lFileinfo.Name)

                        ltype = lFileinfo.Extension

                        GetMusicFileTags(lFilename, lArtist, lTitle, lAlbum, lAlbumArtist, lYear, lGenre)

                        ' Only the first supported file in the selection sets the merged output
                        ' name.
                        If lcount = 1 Then 'For the first file loaded
                            GetMergedFileName(lArtist, lAlbumArtist, lAlbum, lFileinfo.Directory.Name)
                        End If

                        lNewSongTime = GetSongPlayTime(lFilename)
                        ' Converts the running total from milliseconds to seconds rounded to 3
                        ' places. With durations of 215000 and 184500 ms, the first file starts at
                        ' 0 and the second at 215.000 s; the total grows only after each row is
                        ' added.
                        Dim ltimespan As TimeSpan = TimeSpan.FromSeconds(Math.Round((lTotalSongPlayTime * 0.001), 3, MidpointRounding.AwayFromZero))
                        AddFileInfoToGrid(lFileinfo.Name, lFileinfo.DirectoryName, lTitle, lArtist, ltimespan, lAlbum, lAlbumArtist, lYear, lGenre, ltype, CType(lNewSongTime, Integer), lOrder)
                        lTotalSongPlayTime += lNewSongTime
                        lOrder += 1
                    End If
                Next

            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' An explicit positive pOrder is used as given and raises _LastIndex to at least that value;
    ''' otherwise the row takes _LastIndex. Either way _LastIndex then grows by 1. For example, with
    ''' _LastIndex 6, pOrder 0 gives Order 6 and leaves 7, while pOrder 3.11 gives Order 3.11 and
    ''' also leaves 7. It returns Nothing after showing a message if the row cannot be added.
    ''' </summary>
    Private Function AddFileInfoToGrid(pFileName As String, pFolder As String, pTitle As String, pArtist As String, pStartTime As TimeSpan, pAlbum As String, pAlbumArtist As String, pYear As String, pGenre As String, pType As String, pDuration As Integer, Optional pOrder As Decimal = 0) As DataRow
        Try
            Dim lNewRow As DataRow = mdtFileData.NewRow
            If pOrder > 0 Then
                lNewRow("Order") = pOrder
                _LastIndex = Math.Max(_LastIndex, pOrder)
            Else
                lNewRow("Order") = _LastIndex
            End If
            lNewRow("FileName") = pFileName
            lNewRow("Folder") = pFolder
            lNewRow("Title") = pTitle
            lNewRow("Artist") = pArtist
            lNewRow("StartTime") = pStartTime
            lNewRow("Album") = pAlbum
            lNewRow("AlbumArtist") = pAlbumArtist
            lNewRow("Year") = pYear
            lNewRow("Type") = pType
            lNewRow("Genre") = pGenre
            lNewRow("Duration") = pDuration
            mdtFileData.Rows.Add(lNewRow)
            _LastIndex += 1

            Application.DoEvents()

            ' Makes the grid redraw with the new row in place.
            GridView1.LayoutChanged()

            Return lNewRow
        Catch ex As Exception
            XtraMessageBox.Show("Error adding new file to grid folder info: " & pFileName & " - " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Prefers "AlbumArtist - Album", then "Artist - Album". A blank artist drops the "- " prefix
    ''' and leaves just the album. When artist and album are both blank, the text trims to "-" and
    ''' the folder name is used. For example, artist "" and album "Live" give "Live", while album
    ''' artist "A" and a blank album give "A - ".
    ''' </summary>
    Private Sub GetMergedFileName(pArtist As String, pAlbumArtist As String, pAlbum As String, pDirectotyName As String)
        Dim lFileName As String
        If pAlbumArtist.Trim <> "" Then
            lFileName = pAlbumArtist & " - " & pAlbum.Trim
        Else
            lFileName = pArtist.Trim & " - " & pAlbum.Trim
            If lFileName.Trim.StartsWith("- ") Then
                lFileName = pAlbum.Trim
            End If
        End If

        If lFileName.Trim = "-" Then
            _MergedFileName = pDirectotyName
            txtMergedFileName.Text = _MergedFileName
        Else
            _MergedFileName = lFileName
            txtMergedFileName.Text = _MergedFileName
        End If

    End Sub

    ''' <summary>
    ''' Reads the Duration field of the first audio stream through MediaInfo as milliseconds. Any
    ''' failure to open or read the file gives 0, which then adds no time to later start times.
    ''' </summary>
    Private Function GetSongPlayTime(pFullName As String) As Integer

        Try
            Using Analyzer As New MediaInfo(pFullName)
                Return GetInt(Analyzer.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name)) 'in milliseconds
            End Using
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Only .flac, .wav, .w64 and .m4a are opened with TagLib; other types, .mka included, get
    ''' empty values. Artist falls back from the first performer to the first album artist. Every
    ''' path assigns all six outputs, so values from the previous file in a loop never carry over.
    ''' </summary>
    Private Sub GetMusicFileTags(pFullFilePathName As String, ByRef pArtist As String, ByRef pTitle As String, ByRef pAlbum As String, ByRef pAlbumArtist As String, ByRef pYear As String, ByRef pGenre As String)
        Dim lExtension = Path.GetExtension(pFullFilePathName).ToLower

        If lExtension = ".flac" Or lExtension = ".wav" Or lExtension = ".w64" Or lExtension = ".m4a" Then
            Try
                Using file As TagLib.File = TagLib.File.Create(pFullFilePathName)
                    If file.Tag.Performers.Length > 0 Then
                        pArtist = file.Tag.Performers(0).ToString
                    ElseIf file.Tag.AlbumArtists.Length > 0 Then
                        pArtist = file.Tag.AlbumArtists(0).ToString
                    Else
                        pArtist = ""
                    End If
                    pTitle = GetString(file.Tag.Title)
                    pAlbum = GetString(file.Tag.Album)
                    pYear = GetString(file.Tag.Year)
                    If file.Tag.AlbumArtists.Length > 0 Then
                        pAlbumArtist = GetString(file.Tag.AlbumArtists(0))
                    Else
                        pAlbumArtist = ""
                    End If
                    If file.Tag.Genres.Length > 0 Then
                        pGenre = GetString(file.Tag.Genres(0))
                    Else
                        pGenre = ""
                    End If
                End Using
            Catch ex As Exception
                pArtist = ""
                pTitle = ""
                pAlbum = ""
                pYear = ""
                pAlbumArtist = ""
                pGenre = ""
            End Try
        Else
            pArtist = ""
            pTitle = ""
            pAlbum = ""
            pYear = ""
            pAlbumArtist = ""
            pGenre = ""
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Compares only the FileName text of rows in display order. It returns 1 when all names match,
    ''' which includes a single row, 2 when all differ, -1 for a mix, and 0 for an empty grid. The
    ''' same name in two folders counts as the same file.
    ''' </summary>
    Private Function CheckIfAllTracksFromDifferentFiles() As Integer
        If GridView1.DataRowCount = 0 Then
            Return 0 'No tracks - can not save a cue file
        Else
            Dim lFileNames As New List(Of String)

            For I = 0 To GridView1.DataRowCount - 1
                Dim lrow = GridView1.GetDataRow(I)
                lFileNames.Add(GetString(lrow("FileName")))
            Next
            If lFileNames.Distinct.Count = 1 Then
                Return 1 'All tracks from the same file
            ElseIf lFileNames.Distinct.Count = GridView1.DataRowCount Then
                Return 2 'All tracks from different files
            Else
                Return -1 'No or many tracks from the same file - Error can not save cue
            End If
        End If
    End Function

    Private Sub btnSaveCue_Click(sender As Object, e As EventArgs) Handles btnSaveCue.Click

        ' Code 1 writes one FILE entry with each row's start time, and code 2 writes one FILE
        ' entry per row, each starting at 00:00:00.
        Select Case CheckIfAllTracksFromDifferentFiles()
            Case -1
                XtraMessageBox.Show(Me, "Cannot create a cue. All Tracks loaded into grid are not compatible with a CUE")
            Case 0 'No tracks - can not save a cue file
                XtraMessageBox.Show(Me, "Cannot create a cue. Nothing in the grid")
            Case 1
                SaveCueFile("OneFileWithMultipleSongs")
            Case 2
                SaveCueFile("OneFilePerSong")
        End Select


    End Sub

    ''' <summary>
    ''' The CUE path is the split input path with its extension swapped for .cue. Without an input
    ''' path, it is the first table row's folder plus the merged name and ".cue". pMode
    ''' "OneFilePerSong" adds a suffix to the name and writes a FILE line before each track. Any
    ''' other pMode uses row start times and is also shown in the closing message.
    ''' </summary>
    Private Sub SaveCueFile(pMode As String)

        Dim lCUEfileFullName = ""
        Dim lInputFileExt = ""
        Dim lArtist = ""
        Dim lTitle = ""
        Dim lAlbum = ""
        Dim lAlbumArtist = ""
        Dim lYearString = ""
        Dim lYear As String = 0
        Dim lType = ""
        Dim lGenre = ""

        If GridView1.DataRowCount = 0 Then
            Exit Sub  'Nothing to save nothing to do only enable button if cue data in grid
        End If

        If txtInputFileToSplit.Text.Trim <> "" Then
            Dim lFileInfo = New FileInfo(txtInputFileToSplit.Text.Trim)
            lInputFileExt = lFileInfo.Name
            lCUEfileFullName = lFileInfo.FullName.Replace(lFileInfo.Extension, ".cue")

        Else
            ' Rows(0) is the first row in table order, which after drag-and-drop may not be the
            ' first row shown.
            lCUEfileFullName = Path.Combine(mdtFileData.Rows(0).Item("Folder").ToString, txtMergedFileName.Text.Replace(".cue", "") & ".cue")
            lInputFileExt = ""
        End If

        If pMode = "OneFilePerSong" Then
            lCUEfileFullName = lCUEfileFullName.Replace(".cue", " (one file per song).cue")
        End If

        ' Walks the rows in display order, so the CUE track order follows the Order column.
        For I = 0 To GridView1.DataRowCount - 1
            Dim lrow = GridView1.GetDataRow(I)

            Application.DoEvents()

            If I = 0 Then

                lArtist = GetString(lrow("Artist"))
                lTitle = GetString(lrow("Title"))
                lAlbum = GetString(lrow("Album"))
                lAlbumArtist = GetString(lrow("AlbumArtist"))
                lYearString = GetString(lrow("Year"))
                lType = GetString(lrow("Type"))
                lGenre = GetString(lrow("Genre"))

                ' The header call deletes any existing file first, so each save starts fresh and
                ' every later write appends.
                WriteHeaderToCUEFile(lCUEfileFullName, lGenre, lYearString, lAlbumArtist, lAlbum, lType, lInputFileExt)
                If pMode = "OneFilePerSong" Then
                    Using sw As StreamWriter = File.AppendText(lCUEfileFullName)
                        If File.Exists(lCUEfileFullName) Then
                            sw.Write("FILE " & AddQuotes(lrow("FileName").ToString) & " WAVE")
                            sw.Write(Environment.NewLine)
                        End If
                    End Using
                    WriteTrackToCUEFile(lCUEfileFullName, "01", lTitle, lArtist, "00:00:00", lType)
                Else
                    WriteTrackToCUEFile(lCUEfileFullName, "01", lTitle, lArtist, ConvertStartTimeToCUETimeString(lrow("StartTime")), lType)
                End If

            Else
                If pMode = "OneFilePerSong" Then
                    Using sw As StreamWriter = File.AppendText(lCUEfileFullName)
                        If File.Exists(lCUEfileFullName) Then
                            sw.Write("FILE " & AddQuotes(lrow("FileName").ToString) & " WAVE")
                            sw.Write(Environment.NewLine)
                        End If
                    End Using
                    ' Track numbers are I+1 as text and padded to two digits by
                    ' WriteTrackToCUEFile.
                    WriteTrackToCUEFile(lCUEfileFullName, (I + 1).ToString, GetString(lrow("Title")), GetString(lrow("Artist")), "00:00:00", lType)
                Else
                    WriteTrackToCUEFile(lCUEfileFullName, (I + 1).ToString, GetString(lrow("Title")), GetString(lrow("Artist")), ConvertStartTimeToCUETimeString(lrow("StartTime")), lType)
                End If

            End If

        Next

        If pMode = "OneFilePerSong" Then
            XtraMessageBox.Show(Me, "Cue file created (for all media files): " & vbCrLf & lCUEfileFullName)
        Else
            ' When called from btnMerge, pMode carries the completion message, so the message is
            ' shown here.
            XtraMessageBox.Show(Me, pMode & vbCrLf & "Cue file created for merged file: " & lCUEfileFullName)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the value in double quotes for CUE fields.
    ''' </summary>
    Private Function AddQuotes(pIn As String) As String
        Return Chr(34) & pIn & Chr(34)
    End Function

    ''' <summary>
    ''' CUE times are minutes:seconds:frames at 75 frames per second. Frames come from the
    ''' sub-second part times 0.075, rounded away from zero and capped at 74 so they never roll into
    ''' the next second. For example, 3:25.750 gives 56.25, then 56, then "03:25:56". Hours are
    ''' folded into minutes, so 1:02:03.500 gives "62:03:38".
    ''' </summary>
    Private Function ConvertStartTimeToCUETimeString(pStartTime As TimeSpan) As String
        Dim tFrames As Integer = Math.Min(74, CInt(Math.Round((pStartTime.Milliseconds + (pStartTime.Microseconds * 0.001)) * 0.075, 0, MidpointRounding.AwayFromZero)))

        If pStartTime.Hours < 1 Then
            Return pStartTime.Minutes.ToString.PadLeft(2, "0") & ":" & pStartTime.Seconds.ToString.PadLeft(2, "0") & ":" & tFrames.ToString.PadLeft(2, "0").Substring(0, 2)
        Else
            Dim lMinutes = (pStartTime.Hours * 60) + pStartTime.Minutes
            Return lMinutes.ToString & ":" & pStartTime.Seconds.ToString.PadLeft(2, "0") & ":" & tFrames.ToString.PadLeft(2, "0").Substring(0, 2)
        End If

    End Function

    ''' <summary>
    ''' Writes the album-level lines. REM GENRE is always written, even when empty, and REM DATE
    ''' only when a year is present. PERFORMER receives the album artist from SaveCueFile. A single
    ''' FILE line is written only when an input file name is passed; otherwise the caller writes
    ''' FILE lines per track.
    ''' </summary>
    Private Sub WriteHeaderToCUEFile(pFileName As String, pGenre As String, pYear As String, pArtist As String, pAlbum As String, pType As String, Optional pInputFile As String = "")

        Try
            If File.Exists(pFileName) Then
                File.Delete(pFileName)
            End If
            Using sw As StreamWriter = File.AppendText(pFileName)
                If File.Exists(pFileName) Then

                    sw.Write("REM GENRE " & AddQuotes(pGenre))
                    sw.Write(Environment.NewLine)

                    If pYear.Trim <> "" Then
                        sw.Write("REM DATE " & pYear)
                        sw.Write(Environment.NewLine)
                    End If

                    sw.Write("PERFORMER " & AddQuotes(pArtist))
                    sw.Write(Environment.NewLine)

                    sw.Write("TITLE " & AddQuotes(pAlbum))
                    sw.Write(Environment.NewLine)

                    If pInputFile <> "" Then
                        sw.Write("FILE " & AddQuotes(pInputFile) & " WAVE")
                        sw.Write(Environment.NewLine)

                    End If
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFileName & " file - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one TRACK block with indented TITLE, PERFORMER and INDEX 01 lines; "7" is padded to
    ''' "07", and "12" stays as it is.
    ''' </summary>
    Private Sub WriteTrackToCUEFile(pFileName As String, pTrackNo As String, pTitle As String, pArtist As String, pIndex As String, pType As String)

        Try
            Using sw As StreamWriter = File.AppendText(pFileName)
                If File.Exists(pFileName) Then
                    sw.Write("  TRACK " & pTrackNo.PadLeft(2, "0") & " AUDIO")
                    sw.Write(Environment.NewLine)
                    sw.Write("    TITLE " & AddQuotes(pTitle))
                    sw.Write(Environment.NewLine)
                    sw.Write("    PERFORMER " & AddQuotes(pArtist))
                    sw.Write(Environment.NewLine)
                    sw.Write("    INDEX 01 " & pIndex)
                    sw.Write(Environment.NewLine)

                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFileName & " file - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the DataRows first and deletes them afterwards, because deleting while reading
    ''' selected handles would shift the handles still to be read. Negative handles are not data
    ''' rows and are skipped. Renumbering follows, which may also rebuild start times.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemoveSelected.Click
        Dim rows As New ArrayList
        Dim i As Int32

        For i = 0 To Me.GridView1.SelectedRowsCount - 1
            If Me.GridView1.GetSelectedRows()(i) >= 0 Then
                rows.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(i)))
            End If
        Next

        Try
            GridView1.BeginUpdate()
            For i = 0 To rows.Count - 1
                CType(rows(i), DataRow).Delete()
            Next
        Finally
            GridView1.EndUpdate()
        End Try

        ResetRowOrder()

        If GridView1.DataRowCount = 0 Then
            _LastIndex = 0
        End If

        EnableDisableControls()

    End Sub

    ''' <summary>
    ''' Empties the table and resets _LastIndex, so the next rows added start again from Order 0.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        If GridView1.DataRowCount = 0 Then
            _LastIndex = 0
            Exit Sub  'Nothing in grid to clear
        End If

        mdtFileData.Clear()
        GridView1.RefreshData()

        If GridView1.DataRowCount = 0 Then
            _LastIndex = 0
        End If

        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Grows the table with placeholder rows, each titled by its position (the fourth row gets "4")
    ''' and ordered after existing rows, or removes rows from the bottom of the display until the
    ''' count matches. Placeholders have no StartTime, which turns merge off.
    ''' </summary>
    Private Sub btnApplyNoOfChapters_Click(sender As Object, e As EventArgs) Handles btnApplyNoOfChapters.Click
        Dim ltoAdd, I As Integer

        ltoAdd = mdtFileData.Rows.Count
        If nudNoOfChapters.Value > ltoAdd Then

            For I = 1 To Convert.ToInt32(nudNoOfChapters.Value - ltoAdd)
                ' The chapter number goes in Title, as for detected tracks; Order comes from _LastIndex
                ' so the new rows are listed (and taken off again) after the existing ones.
                mdtFileData.Rows.Add(Nothing, Nothing, CStr(mdtFileData.Rows.Count + 1), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _LastIndex)
                _LastIndex += 1
            Next

        ElseIf nudNoOfChapters.Value < ltoAdd Then
            For I = 1 To Convert.ToInt32(ltoAdd - nudNoOfChapters.Value)
                ' Focusing the last row shown makes each removal take the row at the end of the
                ' display order.
                GridView1.MoveLast()
                GridView1.GetDataRow(GridView1.FocusedRowHandle).Delete()
            Next
        End If

        EnableDisableControls()

    End Sub 'btnApplyNoOfChapters_Click

    ''' <summary>
    ''' Picks one file to split. Unlike btnAddFiles, it stores that file's own folder. Silence
    ''' detection then replaces the whole grid with tracks found in the file.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
        If _LastFolderSelected <> "" Then
            XtraOpenFileDialog1.InitialDirectory = _LastFolderSelected
        End If

        Try
            XtraOpenFileDialog1.Filter = "Audio Files (*.flac;*.wav;*.w64;*.mka)|*.flac;*.wav;*.w64;*.mka"
            XtraOpenFileDialog1.Multiselect = False
            If XtraOpenFileDialog1.ShowDialog() = DialogResult.OK Then
                _SplitiingCUEfile = False  'Not CUE as files are selected by user

                Dim fileInfo As New FileInfo(XtraOpenFileDialog1.FileNames(0))
                Dim lFileName As String = fileInfo.Name
                _LastFolderSelected = fileInfo.Directory.FullName
                ConfigManager.Write("LastMergeSplitAudioFolder", _LastFolderSelected)
                ConfigManager.Persist()
                ' The full path typed here is what EnableDisableControls checks to enable split,
                ' and what SaveCueFile uses to name the CUE file.
                txtInputFileToSplit.Text = XtraOpenFileDialog1.FileName
                LabelControl1.Enabled = True

                _SilenceInputFile = XtraOpenFileDialog1.FileName
                LoadFileAndFindSilence(_SilenceInputFile)

            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checks for folder.jpg or cover.jpg before opening the file. Text tags are written only when
    ''' album, artist or title is non-empty, and the file is saved at once if no art is wanted or
    ''' found. A year that does not convert to Integer, such as "1999-05-01", is caught and leaves
    ''' lYear at 0, so no Year tag is written.
    ''' </summary>
    Private Sub TagMediaFile(pMediaFileFullName As String, pTrack As Integer, pAlbumArtist As String, pAlbumName As String, pArtistName As String, pSongTitle As String, pYear As String, Optional pComment As String = "", Optional pTagAlbumArt As Boolean = False)

        Dim lAlbumArtExists As Boolean = False
        Dim lFileInfo As New FileInfo(pMediaFileFullName)
        Dim lMediaFileDirectory As String = lFileInfo.Directory.FullName


        'Lets find the Album Art before in case of error opening media file
        If pTagAlbumArt Then
            lAlbumArtExists = ((File.Exists(Path.Combine(lMediaFileDirectory, "folder.jpg"))) Or (File.Exists(Path.Combine(lMediaFileDirectory, "cover.jpg"))))
        End If

        Dim lYear As Integer = 0
        Try
            If pYear.Length > 0 Then
                lYear = pYear
            Else
                Dim lYearStr As String = GetYearFromString(pYear)
                If lYearStr.Length = 4 Then
                    lYear = lYearStr
                End If
            End If
        Catch ex As Exception
        End Try

        Dim fileToTag As TagLib.File
        Try
            fileToTag = TagLib.File.Create(pMediaFileFullName)
        Catch ex As Exception
            XtraMessageBox.Show("Error opening media file: " & pMediaFileFullName & " " & ex.Message)
            Exit Sub
        End Try


        If pAlbumName <> "" Or pArtistName <> "" Or pSongTitle <> "" Then

            Try
                fileToTag.Tag.AlbumArtists = {pAlbumArtist}
                fileToTag.Tag.Album = pAlbumName
                If lYear > 0 Then
                    fileToTag.Tag.Year = lYear
                End If
                fileToTag.Tag.Comment = pComment
                fileToTag.Tag.Track = pTrack
                fileToTag.Tag.Performers = {pArtistName}
                fileToTag.Tag.Title = pSongTitle

                'pic of album saved to disc in media folder 
                'Check if album art is in media file folder
                If Not pTagAlbumArt Or Not lAlbumArtExists Then
                    fileToTag.Save()
                    fileToTag.Dispose()
                    Exit Sub
                End If

            Catch ex As Exception
                XtraMessageBox.Show("Error: Saving Tags to file failed" & vbCrLf & "File: " & pMediaFileFullName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        ' folder.jpg takes priority over cover.jpg when both exist.
        If pTagAlbumArt And lAlbumArtExists Then
            Try

                'pic of album saved to disc in media folder 'Check if album art is in media file folder
                If System.IO.File.Exists(Path.Combine(lMediaFileDirectory, "folder.jpg")) Then
                    fileToTag.Tag.Pictures = New TagLib.IPicture() {New TagLib.Picture(Path.Combine(lMediaFileDirectory, "folder.jpg"))}
                Else
                    fileToTag.Tag.Pictures = New TagLib.IPicture() {New TagLib.Picture(Path.Combine(lMediaFileDirectory, "cover.jpg"))}
                End If

                fileToTag.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                fileToTag.Tag.Pictures(0).MimeType = "image/jpeg"

                fileToTag.Save()
                fileToTag.Dispose()

            Catch ex As Exception
                ' If attaching the picture fails, the text tags are still saved; a message appears
                ' only if that save fails too.
                Try
                    fileToTag.Save()
                    fileToTag.Dispose()
                Catch ex1 As Exception
                    XtraMessageBox.Show("Error: Tagging Album Art failed" & vbCrLf & "File: " & pMediaFileFullName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Each event moves the bar by one step whatever value arrives; errors from the bar are
    ''' ignored.
    ''' </summary>
    Private Sub _Conversion_Progress(sInfo As Integer) Handles _Conversion.Progress
        Try
            ProgressBar1.Increment(1)  '1% increment
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parses the chosen CUE sheet and appends one row per track after any existing rows. The
    ''' Folder is the CUE file's folder, Type is the extension of the audio file the sheet names,
    ''' and Duration is 0. The flag is set only after every track is added, so a failure partway
    ''' leaves the previous mode in place. The folder chosen here is not persisted.
    ''' </summary>
    Private Sub btnAddCue_Click(sender As Object, e As EventArgs) Handles btnAddCue.Click
        If _LastFolderSelected <> "" Then
            If Directory.Exists(_LastFolderSelected) = True Then
                XtraOpenFileDialog1.InitialDirectory = _LastFolderSelected
            End If
        End If
        Try
            XtraOpenFileDialog1.Filter = "Audio Files (*.CUE)|*.CUE|Video files (*.CUE)|*.CUE"
            XtraOpenFileDialog1.Multiselect = False
            If XtraOpenFileDialog1.ShowDialog() = DialogResult.OK Then

                If If(XtraOpenFileDialog1.FileName, "") <> "" Then
                    Dim lDirectoryInfo As New DirectoryInfo(Path.GetDirectoryName(XtraOpenFileDialog1.FileName))
                    _LastFolderSelected = lDirectoryInfo.FullName

                    Dim lCUEfile As New clsCUEfile
                    lCUEfile.ProcessCUEtoGetTracks(XtraOpenFileDialog1.FileName)

                    Dim lfileinfo As New FileInfo(lCUEfile.File)
                    Dim lextension = lfileinfo.Extension

                    Try
                        Dim lOrder As Integer = GridView1.RowCount + 1

                        For Each lTrack In lCUEfile.TrackList
                            ' The CUE time is converted to milliseconds, then to seconds rounded
                            ' to 3 places, then to a TimeSpan.
                            Dim ltimespan As TimeSpan = TimeSpan.FromSeconds(Math.Round((GetMilliSecondsFromHHMMSSFF(lTrack.StartTime) * 0.001), 3, MidpointRounding.AwayFromZero))

                            AddFileInfoToGrid(lTrack.FileName, _LastFolderSelected, lTrack.TrackName, lTrack.Artist, ltimespan, lCUEfile.AlbumName, lCUEfile.AlbumArtist, lCUEfile.Year, lCUEfile.Genre, lextension, 0, lOrder)
                            lOrder += 1
                        Next

                        _SplitiingCUEfile = True  'CUE file selected by user
                    Catch ex As Exception
                        XtraMessageBox.Show("Error: " & ex.Message)
                        Exit Sub
                    End Try

                End If
                If GridView1.RowCount > 0 Then
                    btnSplit.Enabled = True
                End If

            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only runs ffmpeg; LoadFileAndFindSilence turns the results into rows after this returns. The
    ''' level is always sent negative, so -42 and 42 both become "noise=-42dB". The duration is
    ''' written with invariant culture, so 1.2 stays "1.2". Output goes to the null muxer, so
    ''' nothing is written to disk, and 24-bit input asks for 24-bit PCM for that discarded output.
    ''' </summary>
    Private Sub DetectSilenceAndLoadTimesIntoGrid(pInpuFilePath As String)
        Dim lArgs As String
        Dim lbitDepth = GetMediaAudioBitDepthOfStream(pInpuFilePath, 0)

        If lbitDepth = "24" Then
            lArgs = " -i " & Chr(34) & pInpuFilePath & Chr(34) & " -acodec pcm_s24le -af silencedetect=noise=-" & Math.Abs(_SilenceLeveldB) & "dB:d=" & _SilenceDuration.ToString(CultureInfo.InvariantCulture) & " -f null -"
        Else
            lArgs = " -i " & Chr(34) & pInpuFilePath & Chr(34) & " -af silencedetect=noise=-" & Math.Abs(_SilenceLeveldB) & "dB:d=" & _SilenceDuration.ToString(CultureInfo.InvariantCulture) & " -f null -"
        End If

        Try

            RunFFMpegExeBGAndGetOutput(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), lArgs)

        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitAudioIntoTracks: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on whichever thread raised SilenceFound, which is the thread reading ffmpeg's
    ''' redirected stderr.
    ''' </summary>
    Private Sub AddTrackSilenceRecord(pTime As String) Handles Me.SilenceFound
        _ListOfSilences.Add(pTime)
    End Sub

    ''' <summary>
    ''' Takes the table's DefaultView, clears the view's sorting, and binds the grid to a new table
    ''' copied from that view, which is no longer mdtFileData.
    ''' </summary>
    Private Sub GridView1_EndSorting(sender As Object, e As EventArgs)
        Dim view As GridView = TryCast(sender, GridView)
        Dim dv As DataView
        dv = (TryCast(view.GridControl.DataSource, DataTable)).DefaultView
        view.ClearSorting()
        GridControl1.DataSource = dv.ToTable
    End Sub

    ''' <summary>
    ''' Only a plain left press on a valid data row can start a row drag; with any modifier key
    ''' held, such as Ctrl or Shift for multi-select, no drag is prepared.
    ''' </summary>
    Private Sub gridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseDown
        Dim view As GridView = TryCast(sender, GridView)
        downHitInfo = Nothing
        Dim hi As GridHitInfo = view.CalcHitInfo(New Point(e.X, e.Y))
        If ModifierKeys <> Keys.None Then
            Return
        End If

        If e.Button = Windows.Forms.MouseButtons.Left AndAlso hi.InRow AndAlso hi.RowHandle <> DevExpress.XtraGrid.GridControl.InvalidRowHandle Then

            downHitInfo = hi
        End If
    End Sub

    ''' <summary>
    ''' The drag starts once the pointer leaves the system drag rectangle centred on the press
    ''' point; a 4×4 DragSize allows 2 pixels each way. The GridHitInfo itself is the drag payload.
    ''' </summary>
    Private Sub gridView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseMove
        Dim view As GridView = TryCast(sender, GridView)
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            Dim dragRect As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)

            Dim mousePos As New Point(e.X, e.Y)
            If Not dragRect.Contains(mousePos) Then
                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)

                downHitInfo = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allows a move only over a different, valid data row. grid_DragOver also handles this event
    ''' and sets e.Effect, so the effect that remains is whichever handler runs last.
    ''' </summary>
    Private Sub gridControl1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(GetType(GridHitInfo)) Then
            Dim hitInfo As GridHitInfo = TryCast(e.Data.GetData(GetType(GridHitInfo)), GridHitInfo)
            If hitInfo IsNot Nothing Then
                Dim grid As GridControl = TryCast(sender, GridControl)
                Dim gridView As GridView = TryCast(grid.MainView, GridView)
                Dim pt As Point = grid.PointToClient(New Point(e.X, e.Y))
                Dim downHitInfo As GridHitInfo = gridView.CalcHitInfo(pt)
                If downHitInfo.InRow AndAlso (downHitInfo.RowHandle <> hitInfo.RowHandle) AndAlso (downHitInfo.RowHandle <> DevExpress.XtraGrid.GridControl.InvalidRowHandle) Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles two kinds of payload. Files from Explorer are inserted after the row they are
    ''' dropped on, or appended when dropped outside any row. A GridHitInfo payload moves one row.
    ''' Both paths end with ResetRowOrder.
    ''' </summary>
    Private Sub gridControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'Adding from explorer
            Dim downHitInfo As GridHitInfo
            Dim grid As GridControl = TryCast(sender, GridControl)
            Dim gridView As GridView = TryCast(grid.MainView, GridView)
            Dim pt As Point = grid.PointToClient(New Point(e.X, e.Y))
            downHitInfo = gridView.CalcHitInfo(pt)
            Dim lNewOrder As Decimal
            If downHitInfo.InRow Then
                ' The base is the target's Order plus 0.1, and each file adds 0.01 before it is
                ' added. Dropping onto Order 2 gives 2.11, 2.12, and so on, which all sort after
                ' the target and before Order 3.
                lNewOrder = GridView1.GetDataRow(downHitInfo.RowHandle).Item(OrderFieldName) + 0.1  'Force the next file to be just after the row it is dropped on
            Else
                ' An Order of 0 stays 0 in the loop, so AddFileInfoToGrid gives these rows
                ' _LastIndex and they go to the end.
                lNewOrder = 0
            End If

            Dim lArtist = ""
            Dim lTitle = ""
            Dim lAlbum = ""
            Dim lAlbumArtist = ""
            Dim lYear = ""
            Dim lGenre = ""
            Dim lNewSongTime As String
            Dim lTotalSongPlayTime As Long = 0
            Dim ltype As String = ""

            Dim lFiles As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

            If lFiles.Count > 0 Then
                ' Each dropped folder that yields files is replaced by those files; other items are kept.
                lFiles = GetFilesIfDraggedObjectsAreFolders(lFiles, mSupportedFileMediaTypesForProcessing)
            End If

            For Each ltrack In lFiles
                If Path.GetExtension(ltrack) <> "" AndAlso mSupportedFileMediaTypesForProcessing.Contains(Path.GetExtension(ltrack).ToLower) Then

                    Dim lfileinfo As New FileInfo(ltrack)
                    ltype = lfileinfo.Extension

                    lNewSongTime = GetSongPlayTime(ltrack)
                    ' Start times here are rounded to 2 places and restart at 0 for the dropped
                    ' batch.
                    Dim lTimeSpan As TimeSpan = TimeSpan.FromSeconds(Math.Round((lTotalSongPlayTime * 0.001), 2, MidpointRounding.AwayFromZero))
                    GetMusicFileTags(ltrack, lArtist, lTitle, lAlbum, lAlbumArtist, lYear, lGenre)

                    If lNewOrder > 0 Then
                        lNewOrder = lNewOrder + 0.01
                    End If
                    AddFileInfoToGrid(lfileinfo.Name, lfileinfo.DirectoryName, lTitle, lArtist, lTimeSpan, lAlbum, lAlbumArtist, lYear, lGenre, ltype, lNewSongTime, lNewOrder)
                    ' A RowCount of 1 means this file went into an empty grid, so it names the
                    ' merged output.
                    If GridView1.RowCount = 1 Then
                        GetMergedFileName(lArtist, lAlbumArtist, lAlbum, lfileinfo.Directory.Name)
                    End If
                    lTotalSongPlayTime += lNewSongTime
                End If
            Next
            ' Unless the rows come from a CUE or detected silences, the start times set in this
            ' loop are recalculated by ResetRowOrder from each row's Duration.
            GridControl1.Refresh()
            ResetRowOrder()
            GridControl1.Focus()
            EnableDisableControls()
            Return
        End If

        Dim grid2 As GridControl = TryCast(sender, GridControl)
        Dim gridView2 As GridView = TryCast(grid2.MainView, GridView)

        Dim hitInfo1 As GridHitInfo = TryCast(e.Data.GetData(GetType(GridHitInfo)), GridHitInfo)
        If hitInfo1 Is Nothing Then Return
        Dim ptDown = grid2.PointToClient(New Point(e.X, e.Y))
        Dim hitInfo2 As GridHitInfo = gridView2.CalcHitInfo(ptDown)
        ' The target is the row under the drop point; MoveRow does nothing when it equals the
        ' source.
        MoveRow(hitInfo1.RowHandle, hitInfo2.RowHandle)
        ResetRowOrder()
    End Sub

    ''' <summary>
    ''' Places the source just beside the target using offsets of ±0.05 and ±0.1, which rely on
    ''' Orders being whole numbers after the last ResetRowOrder. Moving Order 5 onto 2 gives source
    ''' 1.95 and target 2.05, so the source takes the target's place. Moving Order 1 onto 4 gives
    ''' target 3.95 and source 4.05, so the source lands just after the target.
    ''' </summary>
    Private Sub MoveRow(ByVal pSourceRow As Integer, ByVal pTargetRow As Integer)
        If pSourceRow <> pTargetRow Then
            Dim gridView As GridView = GridView1
            Dim sourceRow As DataRow = gridView.GetDataRow(pSourceRow)
            Dim targetRow As DataRow = gridView.GetDataRow(pTargetRow)
            If targetRow IsNot Nothing Then
                Dim lTempOrder As Decimal
                If sourceRow(OrderFieldName) > targetRow(OrderFieldName) Then
                    lTempOrder = targetRow(OrderFieldName) - 0.05
                    sourceRow(OrderFieldName) = lTempOrder
                    targetRow(OrderFieldName) = lTempOrder + 0.1  'Force the next file to be just after the row drag\dropped
                Else
                    lTempOrder = targetRow(OrderFieldName) + 0.05
                    sourceRow(OrderFieldName) = lTempOrder
                    targetRow(OrderFieldName) = lTempOrder - 0.1   'Force the next file to be just after the row drag\dropped
                End If

                sourceRow.AcceptChanges()
            End If
        End If

    End Sub

    ''' <summary>
    ''' File drops get the All effect and everything else gets Move; gridControl1_DragOver also sets
    ''' the effect for this event.
    ''' </summary>
    Private Sub grid_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Renumbers Order to 0..n−1 in the grid's display order. Unless rows come from a CUE or
    ''' detected silences, it rebuilds every StartTime as the sum of the earlier rows' Duration.
    ''' For example, durations of 215000 and 184500 ms give
    ''' starts of 0, 215.0 and 399.5 s. Rows with a Duration of 0 add no time.
    ''' </summary>
    Private Sub ResetRowOrder()
        Dim lTotalSongPlayTime As Integer = 0
        For i As Integer = 0 To GridView1.DataRowCount - 1
            Dim lrow = GridView1.GetDataRow(i)
            ' Order is written as the display position, so the grid keeps showing rows in the same
            ' sequence but with whole numbers, ready for the next MoveRow or drop.
            lrow("Order") = i
            If Not _SplitiingCUEfile Then
                ' While _SplitiingCUEfile is set, start times from the CUE sheet or silence
                ' detection are kept, and only Order is renumbered.
                Dim lTimeSpan As TimeSpan = TimeSpan.FromSeconds(Math.Round((lTotalSongPlayTime * 0.001), 2, MidpointRounding.AwayFromZero))
                lrow("StartTime") = lTimeSpan
            End If
            lTotalSongPlayTime += GetInt(lrow("Duration"))
        Next
    End Sub

    ''' <summary>
    ''' Raised once per silence_end line with the text after "silence_end: ". DebugPrint carries the
    ''' text of errors thrown while parsing a line.
    ''' </summary>
    Private Event SilenceFound(pTime As String)
    Private Event DebugPrint(ptext As String)

    ''' <summary>
    ''' Starts the program hidden with both streams redirected, reads them line by line through
    ''' events, and blocks until it exits, which is why detection runs on its own Task. It returns
    ''' True once the process has exited, whatever exit code it had, and False only when starting or
    ''' waiting throws.
    ''' </summary>
    Public Function RunFFMpegExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String) As Boolean
        Try
            Dim myProcessStartInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            myProcessStartInfo.CreateNoWindow = True
            myProcessStartInfo.UseShellExecute = False
            myProcessStartInfo.RedirectStandardError = True
            myProcessStartInfo.RedirectStandardOutput = True
            Dim myProcess As New Process() With {
                .EnableRaisingEvents = True
                                                }
            AddHandler myProcess.OutputDataReceived, AddressOf OnDataReceived
            AddHandler myProcess.ErrorDataReceived, AddressOf OnErrorReceived
            myProcess.StartInfo = myProcessStartInfo
            myProcess.Start()
            myProcess.BeginOutputReadLine()
            myProcess.BeginErrorReadLine()
            ' The parameterless WaitForExit also waits for the redirected streams to reach end of
            ' file, so every SilenceFound event has fired before the caller reads _ListOfSilences.
            myProcess.WaitForExit()
            RemoveHandler myProcess.OutputDataReceived, AddressOf OnDataReceived
            RemoveHandler myProcess.ErrorDataReceived, AddressOf OnErrorReceived
            myProcess.Close()
            myProcess.Dispose()
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: FFmpeg: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Standard output lines are read and discarded; ffmpeg writes its log, including silencedetect
    ''' results, to stderr.
    ''' </summary>
    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Try
            Dim lOut = GetString(e.Data)
            'do nothing for the moment
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A line such as "silence_end: 15.577393 | silence_duration: 3.003811" yields "15.577393 |
    ''' 3.003811". The 13 characters skipped are "silence_end: ", and LoadFileAndFindSilence later
    ''' splits the result on "|". At end of stream, e.Data is Nothing.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        Dim lOutput As String
        Try
            lOutput = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            If lOutput.Contains("silence_end: ") Then  ' - "silence_end: 15.577393 | silence_duration: 0.003811"
                Dim lsilence = lOutput.Substring(lOutput.IndexOf("silence_end: ") + 13).Replace("silence_duration: ", "")
                RaiseEvent SilenceFound(lsilence)
            End If
        Catch ex As Exception
            RaiseEvent DebugPrint("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the clipboard text in an edit dialog, with leading numbers stripped when every line
    ''' starts with one. After OK, the lines applied are read from the clipboard again. Lines fill
    ''' rows in table order. "Title | Artist" also sets Artist. Blank lines still use up a row.
    ''' </summary>
    Private Sub bbPasteTracks_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbPasteTracks.ItemClick
        If GridView1.RowCount <= 0 Then
            XtraMessageBox.Show("Can not Paste new track names until after you track records", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim lFrm As New frmRichTextConvertAndEdit("")
        Dim lTextInClipboard As String = Clipboard.GetText(TextDataFormat.UnicodeText)

        If lTextInClipboard.Length > 0 Then
            lFrm.MemoEdit1.Text = RemoveLeadingNumbersIfAllTextStartWithANumber(lTextInClipboard)
            lFrm.MemoEdit1.DeselectAll()
        End If

        If lFrm.ShowDialog(Me) = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim lRowNo As Integer = 0
        Dim lAllRowsStartWithNumber As Boolean = True

        ' The first pass only decides whether every line starts with a number, so that numbers are
        ' stripped from all titles or from none.
        Using lReader As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
            While lReader.Peek <> -1
                If Not DoesStringStartWithANumber(lReader.ReadLine.ToString.Trim) Then
                    lAllRowsStartWithNumber = False
                End If
                lRowNo += 1
            End While
        End Using

        lRowNo = 0
        Dim lTitle As String = ""
        Using lReader As New StringReader(Clipboard.GetText(TextDataFormat.UnicodeText))
            While lReader.Peek <> -1
                Try
                    lTitle = lReader.ReadLine.ToString.Trim
                    If lTitle.Contains("|") Then
                        Dim lTitleParts() As String = lTitle.Split("|")
                        If lTitleParts.Count > 1 Then
                            mdtFileData.Rows(lRowNo)("Artist") = lTitleParts(1).Trim
                            lTitle = lTitleParts(0).Trim
                        End If
                    End If

                    If Not lAllRowsStartWithNumber Then
                        mdtFileData.Rows(lRowNo)("Title") = lTitle
                    Else
                        mdtFileData.Rows(lRowNo)("Title") = RemoveLeadingNumbers(lTitle)
                    End If

                Catch ex As Exception
                    If lRowNo > mdtFileData.Rows.Count Then
                        Exit While
                    End If
                End Try
                lRowNo += 1
                If lRowNo > mdtFileData.Rows.Count Then
                    Exit While
                End If

            End While
        End Using

        GridView1.RefreshData()
        EnableDisableControls()

    End Sub
    ''' <summary>
    ''' Saves the window layout and persists it along with the other stored settings.
    ''' </summary>
    Private Sub frmMergeSplitAudio_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    ''' <summary>
    ''' Seeds the MusicBrainz search with the first table row's artist, album and folder. For a
    ''' chosen release, every row gets album, album artist, year and genre. Artist and title come
    ''' from the first disc's tracks by table position, and rows beyond that disc's track count keep
    ''' their own values.
    ''' </summary>
    Private Sub bbGetTracksFromMusicBrainz_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbGetTracksFromMusicBrainz.ItemClick
        If GridView1.RowCount = 0 Then Exit Sub

        Dim lAlbumArtist As String = ""
        Dim lAlbumName As String = ""
        Dim lYear As String = ""
        Dim lGenre As String = ""
        Dim lComment As String

        Dim lTrackNo As Integer

        Dim lConnectedToMusicBrainz = False
        Dim frmMusicBrainz1 As New frmMusicBrainzTagging(True, True)

        frmMusicBrainz1.Artist = GetString(mdtFileData.Rows(0).Item("Artist"))
        frmMusicBrainz1.Album = GetString(mdtFileData.Rows(0).Item("Album"))
        frmMusicBrainz1.CurrentAlbumFolder = GetString(mdtFileData.Rows(0).Item("Folder"))

        Try
            If frmMusicBrainz1.ShowDialog(Me) = DialogResult.OK Then
                Dim lRelease = frmMusicBrainz1.SelectedRelease
                If Not lRelease Is Nothing Then

                    lAlbumArtist = lRelease.AlbumArtist
                    lAlbumName = lRelease.AlbumName
                    lYear = lRelease.Year
                    lGenre = lRelease.Genre
                    lComment = lRelease.Comment

                    lTrackNo = 0
                    For Each lrow As DataRow In mdtFileData.Rows
                        Application.DoEvents()
                        lrow("Album") = lAlbumName
                        lrow("AlbumArtist") = lAlbumArtist
                        lrow("Year") = lYear
                        lrow("Genre") = lGenre
                        If lTrackNo < lRelease.Discs(0).Tracks.Count Then
                            lrow("Artist") = lRelease.Discs(0).Tracks.Item(lTrackNo).Artist
                            lrow("Title") = lRelease.Discs(0).Tracks.Item(lTrackNo).Title
                        End If
                        lTrackNo += 1
                    Next

                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' New silence settings apply for this session. If a file was already analysed, detection runs
    ''' again, which replaces the grid rows.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Dim lFrm As New frmJoinSplitAudioPrefs()
        If lFrm.ShowDialog(Me) = DialogResult.OK Then
            _SilenceDuration = lFrm.SilenceDuration
            _SilenceLeveldB = lFrm.SilenceLevel
            _TimeBetweenSilence = lFrm.SilenceInterval
            If _SilenceInputFile <> "" AndAlso File.Exists(_SilenceInputFile) Then
                LoadFileAndFindSilence(_SilenceInputFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects full paths in display order. The output is named from the merged-name box plus the
    ''' last row's Type, which includes the dot, giving "A - B.flac" in the last row's folder. Only
    ''' two or more files are merged, but the input box and the CUE save still happen for one. The
    ''' CUE then takes its name and FILE line from the merged file, with rows' start times as INDEX
    ''' values.
    ''' </summary>
    Private Async Sub btnMerge_Click(sender As Object, e As EventArgs) Handles btnMerge.Click

        Dim lFilesToMerge As New List(Of String)
        Dim lMergedFileName As String = ""

        If mdtFileData.Rows.Count = 0 Then
            Exit Sub
        End If

        MarqueeProgressBarControl1.Visible = True
        For I = 0 To GridView1.DataRowCount - 1
            Dim lrow = GridView1.GetDataRow(I)
            lMergedFileName = Path.Combine(lrow("Folder").ToString, txtMergedFileName.Text & lrow("Type").ToString)
            lFilesToMerge.Add(Path.Combine(lrow("Folder").ToString, lrow("FileName").ToString))
        Next

        If lFilesToMerge.Count > 1 Then
            _Conversion = New clsConversion
            Await _Conversion.MergeAudioFilesAsync(lMergedFileName, lFilesToMerge, "")
            _Conversion = Nothing
        End If

        ' Pointing the split input at the merged file lets SaveCueFile name the CUE after it and
        ' reference it in the FILE line.
        txtInputFileToSplit.Text = lMergedFileName
        EnableDisableControls()
        MarqueeProgressBarControl1.Visible = False
        Application.DoEvents() 'to refresh the grid
        SaveCueFile("Merge Completed. File created: " & lMergedFileName)  'Save Cue File

    End Sub

    ''' <summary>
    ''' Clears the grid, runs detection on a separate Task, then turns each accepted silence into a
    ''' track start. The file must still be longer than each start by the minimum interval. Rows
    ''' share the input file name and remembered folder and are titled 1, 2, 3…. Errors are caught
    ''' here because an Async Sub cannot pass them to its caller.
    ''' </summary>
    Private Async Sub LoadFileAndFindSilence(pFileName As String)
        Try
            Dim lFileInfo As New FileInfo(pFileName)
            Dim lFileName As String = lFileInfo.Name
            Dim lType = lFileInfo.Extension

            mdtFileData.Rows.Clear()

            MarqueeProgressBarControl1.Visible = True
            _ListOfSilences = New List(Of String)
            ' LongRunning keeps the blocking WaitForExit off a pool thread, and the Await resumes
            ' on the UI thread before rows are added.
            Dim lTsk = New Task(Sub() DetectSilenceAndLoadTimesIntoGrid(pFileName), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            lTsk.Start()
            Await lTsk

            Dim lDuration = GetMediaFileDurationInMllliSeconds(pFileName)
            Dim lStartTime As TimeSpan = New TimeSpan(0, 0, 0, 0, 0)
            Dim lEndTime As TimeSpan = New TimeSpan(0, 0, 0, 0, 0)

            Dim lstimes As New List(Of TimeSpan)

            ' The first start is fixed at 0 only when some silence was found; with none, no rows
            ' are added.
            If _ListOfSilences.Count > 0 Then
                lEndTime = New TimeSpan(0, 0, 0, 0, 0)
                lstimes.Add(lEndTime)  'Force the first track to start at 00
            End If

            '_ListOflstimes: String = 1 Array - 
            '   silence_end: 0.003811 | silence_duration: 0.00381125
            '   silence_end: 4.996395 | silence_duration: 4.9925855
            '   silence_end: 15.577393 | silence_duration: 3.003811

            Dim lEndOfLastTrackAndStartOfNextTrackAreTheSame As Boolean = False
            ' Each silence gives a candidate start halfway into it. A candidate more than
            ' _TimeBetweenSilence seconds after the previous silence is accepted. Otherwise it is
            ' held in lEndTime, and when the next candidate is accepted, the last start is
            ' replaced by the midpoint between it and the held value. With 6 s: a silence at 63–65
            ' gives 64 and is accepted; one at 66–67 gives 66.5, which is too close and is held;
            ' one at 128–130 gives 129, which replaces 64 with 65.25 and adds 129.
            For I = 0 To _ListOfSilences.Count - 1
                Dim lSilenceTimes() As String = _ListOfSilences(I).Split("|")
                Dim lEndTimeOfTrack = lSilenceTimes(0).Trim
                ' ffmpeg prints decimals with a point, so parsing uses invariant culture; seconds
                ' are turned into milliseconds.
                Dim lSilenceDuration = Single.Parse(lSilenceTimes(1).Trim, CultureInfo.InvariantCulture) * 1000
                Dim lStartNewTrack As Single = Single.Parse(lEndTimeOfTrack, CultureInfo.InvariantCulture) * 1000 - (lSilenceDuration * 0.5)  'Move halfway into the silence before the track

                If (lStartNewTrack - lEndTime.TotalMilliseconds) > (_TimeBetweenSilence * 1000) Then
                    If lEndOfLastTrackAndStartOfNextTrackAreTheSame Then
                        lstimes.RemoveAt(lstimes.Count - 1) 'Remove the last entry as it is a duplicate (Start of last track same as end of this one)
                        lEndTime = TimeSpan.FromMilliseconds(Math.Round((lStartTime.TotalMilliseconds + ((lEndTime.TotalMilliseconds - lStartTime.TotalMilliseconds) * 0.5)), 2, MidpointRounding.AwayFromZero))  'Get the middle of the duplicate timestamp
                        lstimes.Add(lEndTime)
                        lEndTime = TimeSpan.FromMilliseconds(Math.Round(lStartNewTrack, 2, MidpointRounding.AwayFromZero))
                    Else
                        lEndTime = TimeSpan.FromMilliseconds(Math.Round(lStartNewTrack, 2, MidpointRounding.AwayFromZero))
                    End If
                    lstimes.Add(lEndTime)
                    lStartTime = lEndTime
                    lEndTime = lStartTime
                    lEndOfLastTrackAndStartOfNextTrackAreTheSame = False
                Else
                    lEndTime = TimeSpan.FromMilliseconds(Math.Round(lStartNewTrack, 2, MidpointRounding.AwayFromZero))
                    lEndOfLastTrackAndStartOfNextTrackAreTheSame = True
                End If

            Next

            Dim lTrackNo = 1
            For Each lSedonds In lstimes
                ' Drops starts too near the end: with a 240000 ms file and 6 s, a start at 236 s
                ' fails because 242000 is not below 240000.
                If lSedonds.TotalMilliseconds + (_TimeBetweenSilence * 1000) < lDuration Then
                    ' Positional values end at Type, so Genre, Order and Duration stay empty on
                    ' these rows.
                    mdtFileData.Rows.Add(lFileName, _LastFolderSelected, lTrackNo.ToString, "", lSedonds, "", "", "", lType)
                    lTrackNo += 1
                End If
            Next
            _SplitiingCUEfile = True  'Tracks created from detected silences

            MarqueeProgressBarControl1.Visible = False

            EnableDisableControls()

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes any existing output, then cuts from pStartTime for pDuration seconds, or to the end
    ''' when pDuration is 0. WAV and W64 are re-encoded, keeping 24-bit through pcm_s24le, while
    ''' other types are stream-copied. -map_metadata -1 drops source tags so TagMediaFile writes
    ''' fresh ones. Decimal commas from the current culture become points, so "83,25" becomes
    ''' "83.25". Because -ss comes after -i, ffmpeg decodes up to the cut point.
    ''' </summary>
    Private Async Function SplitAudioIntoTracks(pInpuFilePath As String, pOutputFileName As String, pStartTime As Single, pDuration As Single) As Task(Of Boolean)
        Dim lArgs As String

        Try

            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If

            If pInpuFilePath.ToLower.EndsWith(".wav") Or pInpuFilePath.ToLower.EndsWith(".w64") Then
                Dim lbitDepth = GetMediaAudioBitDepthOfStream(pInpuFilePath, 0)
                If pDuration > 0 Then
                    If lbitDepth = "24" Then
                        lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -acodec pcm_s24le -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                    Else
                        lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                    End If
                    Await _BGWorker.RunExeInBackGroundAsync("ffmpeg.exe", lArgs)
                Else
                    If lbitDepth = "24" Then
                        lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -acodec pcm_s24le -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                    Else
                        lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                    End If
                    Await _BGWorker.RunExeInBackGroundAsync("ffmpeg.exe", lArgs)
                End If
            Else
                If pDuration > 0 Then
                    lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & " -t " & pDuration.ToString.Replace(",", ".") & " -c:a copy -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)
                Else
                    lArgs = "-i " & Chr(34) & pInpuFilePath & Chr(34) & " -ss " & pStartTime.ToString.Replace(",", ".") & "  -c:a copy -map_metadata -1 " & Chr(34) & pOutputFileName & Chr(34)

                End If
                Await _BGWorker.RunExeInBackGroundAsync("ffmpeg.exe", lArgs)

            End If

            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitAudioIntoTracks: " & ex.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Walks rows in table order, and the next table row's start ends the current track. Outside
    ''' CUE/silence mode, the input is the typed path and each output is the row's file name plus
    ''' "(new)". In CUE/silence mode, the input is each row's own file, and outputs are named "NN.
    ''' Title.ext", or "2.03. Intro.flac" with disc 2 and track 3. Each cut is tagged and may get
    ''' album art.
    ''' </summary>
    Private Async Sub btnSplit_Click(sender As Object, e As EventArgs) Handles btnSplit.Click

        Dim lInputFile As String = ""

        Dim lTrackFulleName As String = ""

        Dim lSongTitle As String = ""
        Dim lArtistName As String = ""

        Dim lAlbum As String = ""
        Dim lAlbumArtist As String = ""
        Dim lYear As String = ""
        Dim lType As String = ""

        Dim lNewFilesCount As String = 0

        Dim lStartTime As Single
        Dim lLength As Single = 0
        Dim lStartTrack As Integer

        ProgressBar1.Visible = True 'Initialize progress bar
        ProgressBar1.Position = -1
        ' Committing changes removes rows marked deleted from the table, so the loop, the row
        ' count and the progress maximum see only live rows.
        mdtFileData.AcceptChanges()
        ProgressBar1.Properties.Maximum = mdtFileData.Rows.Count

        Dim lItemNumber As Integer = 0

        'get the starting track number.  This will be the starting point for output files of the converted\splitted tracks
        lStartTrack = CInt(spinEditTrackStart.EditValue)

        For Each lrow As DataRow In mdtFileData.Rows
            Application.DoEvents()
            lArtistName = GetString(lrow("Artist"))
            lSongTitle = GetString(lrow("Title"))
            lAlbum = GetString(lrow("Album"))
            lAlbumArtist = GetString(lrow("AlbumArtist"))
            lYear = GetString(lrow("Year"))
            lType = GetString(lrow("Type"))
            If _SplitiingCUEfile = False Then
                lInputFile = txtInputFileToSplit.Text.Trim  'file name in form field
                lTrackFulleName = Path.Combine(lrow("Folder").ToString, RemoveIllegalCharacters(Path.GetFileNameWithoutExtension(lrow("FileName").ToString) & "(new)" & lType, False))
            Else
                lInputFile = Path.Combine(lrow("Folder").ToString, lrow("FileName").ToString)
            End If

            ' One .m4a input stops the whole loop; tracks already cut are left in place.
            If lInputFile.ToLower.EndsWith(".m4a") Then
                XtraMessageBox.Show(Me, "This MMH tool does Not currently support splitting .m4a files")
                Exit Sub
            End If

            Try

                ' StartTime round-trips through text. An empty start parses from "" and throws, so
                ' that row is reported and skipped, but the track number still advances.
                Dim lTS = TimeSpan.Parse(lrow("StartTime").ToString)
                lStartTime = lTS.TotalSeconds
                Dim lNextStartTime As Single

                If lItemNumber < mdtFileData.Rows.Count - 1 Then
                    lTS = TimeSpan.Parse(mdtFileData.Rows(lItemNumber + 1)("StartTime").ToString)
                    lNextStartTime = lTS.TotalSeconds
                Else
                    lNextStartTime = 0
                End If

                ' The last row, or any row whose next start is 0, gets length 0 and is cut to the
                ' end of the file. Otherwise a start of 215.0 and a next start of 399.5 give 184.5
                ' s.
                If lNextStartTime = 0 Then
                    lLength = 0  'do not encode a length for split this is the last track
                Else
                    lLength = Math.Round((lNextStartTime - lStartTime), 3, MidpointRounding.AwayFromZero)
                End If

                If _SplitiingCUEfile Then
                    If GetInt(beditDiscNumber.EditValue) > 0 Then
                        lTrackFulleName = Path.Combine(lrow("Folder").ToString, beditDiscNumber.EditValue & "." & lStartTrack.ToString.PadLeft(2, "0"c) & ". " & RemoveIllegalCharacters(lSongTitle, False) & lType)
                    Else
                        lTrackFulleName = Path.Combine(lrow("Folder").ToString, lStartTrack.ToString.PadLeft(2, "0"c) & ". " & RemoveIllegalCharacters(lSongTitle, False) & lType)

                    End If
                End If

                If File.Exists(lTrackFulleName) Then
                    File.Delete(lTrackFulleName)
                End If

                ' The start passed to ffmpeg is rounded to hundredths of a second, while the
                ' length keeps 3 places.
                lStartTime = Math.Round(lStartTime, 2, MidpointRounding.AwayFromZero)

                Await SplitAudioIntoTracks(lInputFile, lTrackFulleName, lStartTime, lLength)

                ' The track number written to the tag is the same number used in the file name.
                TagMediaFile(lTrackFulleName, lStartTrack, lAlbumArtist, lAlbum, lArtistName, lSongTitle, lYear, "", True)
            Catch ex As Exception

                XtraMessageBox.Show("Error in Split: " & ex.Message)
            End Try
            Try
                ProgressBar1.Increment(1)  '1% increment
            Catch ex As Exception
            End Try
            lStartTrack += 1 'Track number for the converted\split file
            lItemNumber += 1 'The index number of the selected\sorted files listed in the grid
        Next

        ' lInputFile holds the last row's input, which in CUE mode can differ from earlier rows.
        XtraMessageBox.Show(Me, "Split complete: " & lInputFile & vbCrLf & "Output files are in same folder as source file(s)")
        ProgressBar1.Visible = False

    End Sub

End Class
