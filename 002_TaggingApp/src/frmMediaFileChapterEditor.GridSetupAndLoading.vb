' Sets up a DevExpress grid over an in-memory DataTable of chapters, loads chapters from a media
' file into it, and keeps the form's buttons in step with what is loaded. Start times and
' durations are stored as decimal seconds in hidden columns, and two unbound TimeSpan columns
' convert to and from them through UpdateUnboundColumn. LoadMediaFileWithChapters chooses a loader
' by file extension, saves the folder to the configuration, finds the default audio stream and
' fills generic titles from album tag chapters. Editing a start time calls ResetRowOrder, and
' inserting a row gives it a fractional Order and then renumbers the chapters. Form settings are
' read on Load and written back on Closing.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.Data.Mask
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns

Partial Public Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        ' work around for opening the grid control hidden form at loadup
        GridControl1.ForceInitialize()

        ' The scale is the control's DPI over the 96 DPI baseline. At 144 DPI it is 1.5, so the
        ' 50-pixel Chapter column becomes 75 pixels. Any failure falls back to 1, which means no
        ' scaling.
        Try
            TextScaleFactor = GridControl1.DeviceDpi / 96
        Catch ex As Exception
            TextScaleFactor = 1 'work around for treelist in windows 11 with scale set
        End Try

        ' The start-time editor accepts hours, minutes, seconds and nine fractional digits. It
        ' allows no days, no negative values and at most 30 hours, and typing goes into the
        ' minutes part by default.
        StartTimeRepositoryEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTimeSpanEdit
        With StartTimeRepositoryEdit
            .AllowEditDays = False
            .AllowEditMilliseconds = True
            .AutoHeight = False
            .DisplayFormat.FormatString = "[d:]hh:mm:ss.nnnnnnnnn"
            .EditFormat.FormatString = "hh:mm:ss.nnnnnnnnn"
            .Mask.UseMaskAsDisplayFormat = True
            .MaskSettings.Set("mask", "hh:mm:ss.fffffffff")
            .MaskSettings.Set("allowNegativeValues", False)
            .MaskSettings.Set("defaultPart", TimeSpanMaskPart.Minutes)
            .MaskSettings.Set("inputMode", TimeSpanMaskInputMode.TimeSpan)
            .MaxDays = 0
            .MaxHours = 30
            .MinValue = TimeSpan.Parse("00:00:00.0000000")
            .Name = "StartTimeRepositoryEdit"
            .ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.Never
            .TimeEditStyle = DevExpress.XtraEditors.Repository.TimeEditStyle.SpinButtons
        End With

        ' The duration editor is cloned from the start editor so that it keeps the same mask and
        ' formats. It then loses its spin buttons and becomes read-only.
        DurationRepositoryEdit = StartTimeRepositoryEdit.Clone

        With DurationRepositoryEdit
            .Buttons.Clear()
            .Name = "DurationRepositoryEdit"
            .ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.Never
            .ReadOnly = True
        End With

        ' Times are kept as decimal seconds. Order is a decimal so that an inserted row can take a
        ' value between whole-numbered rows, as btnInsertChapter_Click does with +0.05.
        mdtFiles = New DataTable
        With mdtFiles.Columns
            .Add("Chapter", GetType(Integer))
            .Add("Title", GetType(String))
            .Add("StartTimeDec", GetType(Decimal))
            .Add("DurationDec", GetType(Decimal))
            .Add("TrackArtist", GetType(String))
            .Add("ChapterUID", GetType(String))
            .Add("Order", GetType(Decimal))
        End With

        ' The columns below are looked up by field name, so the data source is bound first to
        ' create them.
        GridControl1.DataSource = mdtFiles

        With GridView1

            .VisibleColumns(0).Width = 40
            .Columns("Chapter").MinWidth = CInt(50 * TextScaleFactor)
            .Columns("Chapter").MaxWidth = CInt(50 * TextScaleFactor)
            .Columns("Chapter").Width = CInt(50 * TextScaleFactor)
            .Columns("Chapter").OptionsColumn.ReadOnly = True
            .Columns("Chapter").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .Columns("Chapter").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            .Columns("Title").Caption = "Chapter Title (Song title for music)"
            .Columns("Title").Width = 260
            .Columns("TrackArtist").Visible = False
            .Columns("TrackArtist").OptionsColumn.ReadOnly = True
            .Columns("TrackArtist").OptionsColumn.AllowShowHide = False
            .Columns("ChapterUID").Visible = False
            .Columns("ChapterUID").OptionsColumn.ReadOnly = True
            .Columns("ChapterUID").OptionsColumn.AllowShowHide = False
            ' The raw decimal columns stay hidden and cannot be re-shown. Users see and edit them
            ' only through the TimeSpan unbound columns added next.
            .Columns("StartTimeDec").Visible = False
            .Columns("StartTimeDec").OptionsColumn.AllowShowHide = False
            .Columns("DurationDec").Visible = False
            .Columns("DurationDec").OptionsColumn.AllowShowHide = False
            .Columns("Order").Visible = False
            ' Unbound columns have no field in mdtFiles. Their values come from the
            ' CustomUnboundColumnData handler attached at the end of this block.
            GridView1.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn() With {.FieldName = "StartTimeUnbound", .UnboundDataType = GetType(TimeSpan), .Visible = True})
            .Columns("StartTimeUnbound").Caption = "Start (hh:mm:ss.nnnnnnnnn)"
            .Columns("StartTimeUnbound").OptionsColumn.ShowCaption = True
            .Columns("StartTimeUnbound").OptionsColumn.ReadOnly = False
            ' Setting the VisibleIndex to the column count places this column at the end. The
            ' duration column then goes one position after it.
            .Columns("StartTimeUnbound").VisibleIndex = GridView1.Columns.Count()
            .Columns("StartTimeUnbound").Width = CInt(150 * TextScaleFactor)
            .Columns("StartTimeUnbound").ColumnEdit = StartTimeRepositoryEdit
            .Columns("StartTimeUnbound").OptionsColumn.FixedWidth = True
            .Columns("StartTimeUnbound").OptionsColumn.AllowSize = False
            GridView1.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn() With {.FieldName = "DurationUnbound", .UnboundDataType = GetType(TimeSpan), .Visible = True})
            .Columns("DurationUnbound").Caption = "Duration (ReadOnly)"
            .Columns("DurationUnbound").OptionsColumn.ShowCaption = True
            .Columns("DurationUnbound").OptionsColumn.ReadOnly = True
            .Columns("DurationUnbound").VisibleIndex = GridView1.Columns.Count() + 1
            .Columns("DurationUnbound").Width = CInt(140 * TextScaleFactor)
            .Columns("DurationUnbound").ColumnEdit = DurationRepositoryEdit
            .Columns("DurationUnbound").OptionsColumn.FixedWidth = True
            .Columns("DurationUnbound").OptionsColumn.AllowSize = False
            AddHandler GridView1.CustomUnboundColumnData, AddressOf UpdateUnboundColumn
        End With

        GridControl1.DataSource = mdtFiles
        GridControl1.AllowDrop = True

    End Sub

    ''' <summary>
    ''' An empty mWorkingFile means no file is loaded. EnableDisableControls relies on this to
    ''' disable the buttons that need a file.
    ''' </summary>
    Private mWorkingFile As String = ""
    Private mLastFolder As String = ""
    Private mOriginalMKVChaptersBegin As Integer = 0
    Private mOriginalMKVChaptersEnd As Integer = 0

    ''' <summary>
    ''' Restores the saved form layout, then the preferences, and only then sets the button states,
    ''' so they reflect the restored state.
    ''' </summary>
    Private Sub frmCreateMKVChapters_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings(False)
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Writes and persists the form settings so that ReadFormSettings in the next Load can restore
    ''' them.
    ''' </summary>
    Private Sub frmCreateMKVChapters_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Me.ConfigManager.WriteFormSettings(Me)
        Me.ConfigManager.Persist()
    End Sub

    ''' <summary>
    ''' Tells the XtraForm to show itself only after initialization has finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' Every resize recomputes the Title column's width so that the grid stays filled.
    ''' </summary>
    Private Sub frmFileManager_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ResizeColumns()
    End Sub

    ''' <summary>
    ''' The event argument is late-bound, so its members are resolved at run time. For example, a
    ''' StartTimeDec of 90.5 displays as 00:01:30.5, and an edited TimeSpan is written back as its
    ''' TotalSeconds. Any conversion error, such as a row with no start time, is swallowed and the
    ''' cell stays blank.
    ''' </summary>
    Private Sub UpdateUnboundColumn(sender As Object, e As Object)
        Try
            If e.Column.FieldName = "StartTimeUnbound" Then
                If e.IsGetData Then
                    e.Value = TimeSpan.FromSeconds(e.row("StartTimeDec"))         ' Get a value
                End If
                If e.IsSetData Then
                    ' A cleared cell leaves the stored seconds unchanged.
                    If e.Value Is Nothing Then Return
                    Dim newDate As TimeSpan = e.Value
                    e.row("StartTimeDec") = newDate.TotalSeconds                 ' Set a value
                End If
            ElseIf e.Column.FieldName = "DurationUnbound" Then
                If e.IsGetData Then
                    If e.row("DurationDec") IsNot Nothing Then
                        e.Value = TimeSpan.FromSeconds(GetDouble(e.row("DurationDec")))    ' Get a value
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the proper-case preference is on, the Title text is rewritten in proper case while it
    ''' is being typed. Failures leave the text exactly as typed.
    ''' </summary>
    Private Sub GridView1_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        If gUsePropercaseTags AndAlso e.Column.ColumnType Is GetType(String) AndAlso e.Column.FieldName = "Title" Then
            Try
                GridView1.SetRowCellValue(e.RowHandle, "Title", GetString(e.Value).ToProper)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private WithEvents StartTimeRepositoryEdit As RepositoryItemTimeSpanEdit
    Private WithEvents DurationRepositoryEdit As RepositoryItemTimeSpanEdit

    ''' <summary>
    ''' Once a start time is committed, ResetRowOrder runs so the rows can follow the new times. Its
    ''' errors are ignored.
    ''' </summary>
    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged

        If e.Column.FieldName = "StartTimeUnbound" Then

            Try
                ResetRowOrder()
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Leaving this time-span editor also triggers ResetRowOrder.
    ''' </summary>
    Private Sub RepositoryItemTimeSpanEdit1_Leave(sender As Object, e As EventArgs) Handles RepositoryItemTimeSpanEdit1.Leave
        ResetRowOrder()
    End Sub

    ''' <summary>
    ''' Visible columns whose field name is a substring of "Title" share the width left over after
    ''' all other visible columns. For example, an 800-pixel panel with columns of 50, 150 and 140
    ''' pixels leaves 460 pixels for Title.
    ''' </summary>
    Private Sub ResizeColumns()
        Dim totalWidth As Integer = CType(GridView1.GetViewInfo, DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo).ViewRects.ColumnPanelWidth
        Dim listOfColumnsToResize As New List(Of GridColumn)
        Dim sumWidthFixedColumns As Integer = 0
        For Each c As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
            If c.Visible Then
                If "Title".Contains(c.FieldName) Then
                    listOfColumnsToResize.Add(c)
                    Continue For
                End If
                sumWidthFixedColumns += c.Width
            End If
        Next
        Dim totalAvailableWidth As Integer = totalWidth - sumWidthFixedColumns
        For Each c As DevExpress.XtraGrid.Columns.GridColumn In listOfColumnsToResize
            c.Width = CInt(totalAvailableWidth / listOfColumnsToResize.Count)
        Next

    End Sub

    ''' <summary>
    ''' If the file does not exist, only mWorkingFile changes and the grid and buttons are left
    ''' untouched.
    ''' </summary>
    Public Sub LoadMediaFileWithChapters(pFileName As String)

        mWorkingFile = pFileName

        If File.Exists(mWorkingFile) Then
            Dim workingFileInfo As New FileInfo(mWorkingFile)

            ' The extension is lowercased, so ".MP4" takes the same path as ".mp4".
            _FileType = workingFileInfo.Extension.ToLower

            _LastFolderSelected = workingFileInfo.Directory.FullName
            mLastFolder = _LastFolderSelected

            If mWorkingFile <> "" Then

                If _FileType = ".mp4" Or _FileType = ".m4a" Then

                    GetArtistAndAlbumNames(workingFileInfo)

                    LoadChaptersFromOriginalMP4(mWorkingFile)

                Else
                    LoadChaptersFromOriginalMKV(mWorkingFile)
                End If


                ' Stores the folder under the same key that GetPreferenceSettings reads back.
                ConfigManager.Write("MKVChapterFolder", _LastFolderSelected)
                ConfigManager.Persist()

                ' The default stream is the one whose info contains "(Default)", and the label
                ' shows that info with the marker removed. If several streams are marked, the last
                ' one wins.
                _AudioStreams = GetMediaAudioStreamInfo(mWorkingFile)
                For Each a In _AudioStreams
                    If a.StreamInfo.Contains("(Default)") Then
                        lblAudioStream.Enabled = True
                        _CurrentFefaultAudioStream = a.StreamNo
                        lblAudioStream.Text = "Default Stream: " & a.StreamInfo.Replace("(Default)", "")
                    End If
                Next

                ' The counter advances only on rows whose title is blank or starts with "Chapter",
                ' so rows with real titles consume no tag chapter. For example, rows "", "Intro"
                ' and "Chapter 3" receive tag chapters 0 and 1. If there are more qualifying rows
                ' than tag chapters, the index error is caught and the remaining rows keep their
                ' titles.
                Try
                    If _FileType = ".mp4" Or _FileType = ".m4a" Then
                        Dim counter As Integer = 0
                        If GetInt(_AlbumTags.Chapters.Count) > 0 Then
                            For Each r As DataRow In mdtFiles.Rows
                                If GetString(r("Title")) = "" Or GetString(r("Title")).StartsWith("Chapter") Then
                                    If Not _AlbumTags.Chapters(counter).Title = "" Then
                                        r("Title") = _AlbumTags.Chapters(counter).Title
                                    End If
                                    counter += 1
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If

            ' These buttons are forced on after EnableDisableControls, whatever the row count.
            EnableDisableControls()
            btnPaste.Enabled = True
            btnSetAudioStream.Enabled = True
            btnGetChaptersFromCue.Enabled = True

            If mWorkingFile <> "" Then
                btnSetAudioStream.Enabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Asks MediaInfo for the number of visual streams and returns True if there is at least one.
    ''' An unreadable file or any error gives False.
    ''' </summary>
    Private Function MediaHaseVideoStream(pMusicFile As String) As Boolean

        Try
            Using _mdInfo As MediaInfo = New MediaInfo(pMusicFile)
                If GetInt(_mdInfo.Get_(StreamKind.Visual, 0, "StreamCount", InfoKind.Text, InfoKind.Name)) > 0 Then Return True
            End Using
        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Reloads the configuration manager and reads the last folder and two save options, using the
    ''' given defaults when a key is absent.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)

        Me.ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        _LastFolderSelected = Me.ConfigManager.Read("MKVChapterFolder", "")
        _CreateMKAwithNoChapters = Me.ConfigManager.ReadBoolean("CreateMKAwithNoChapters", False)
        _RemoveVideoStreamAndSaveAsMKV = Me.ConfigManager.ReadBoolean("RemoveVideoStreamAndSaveAsMKV", False)

    End Sub

    ''' <summary>
    ''' The two checks run in sequence, so for buttons they share, the file check wins. With no
    ''' working file, Paste and Set Audio Stream are disabled even when rows exist. With a file,
    ''' Save is enabled even when the grid is empty. DoEvents lets the new states repaint at once.
    ''' </summary>
    Private Sub EnableDisableControls()
        If GridView1.DataRowCount = 0 Then
            btnPaste.Enabled = False
            btnInsertChapter.Enabled = False
            btnRemoveSelected.Enabled = False
            btnClear.Enabled = False
            btnSave.Enabled = False
            btnSaveChapterFile.Enabled = False
            btnMusicBrainzTagging.Enabled = False
            btnSaveCue.Enabled = False
            btnSetAudioStream.Enabled = False
        Else
            btnPaste.Enabled = True
            btnInsertChapter.Enabled = True
            btnRemoveSelected.Enabled = True
            btnClear.Enabled = True
            btnSave.Enabled = True
            btnSaveChapterFile.Enabled = True
            btnMusicBrainzTagging.Enabled = True
            btnSaveCue.Enabled = True
            btnSetAudioStream.Enabled = True
            btnGetChaptersFromCue.Enabled = True
        End If
        If mWorkingFile = "" Then
            btnAddNoOfChapters.Enabled = False
            btnInsertChapter.Enabled = False
            nudNoOfChapters.Enabled = False
            btnPaste.Enabled = False
            btnMusicBrainzTagging.Enabled = False
            btnEditTags.Enabled = False
            btnSetAudioStream.Enabled = False
            btnGetChaptersFromCue.Enabled = False
        Else
            btnAddNoOfChapters.Enabled = True
            nudNoOfChapters.Enabled = True
            btnPaste.Enabled = True
            btnMusicBrainzTagging.Enabled = True
            btnEditTags.Enabled = True
            btnSetAudioStream.Enabled = True
            btnGetChaptersFromCue.Enabled = True
            btnSave.Enabled = True
        End If
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' The new row copies the focused row's chapter number and takes its Order plus 0.05. For
    ''' example, an Order of 3 gives 3.05, which falls between 3 and 4. The row is inserted at the
    ''' focused row handle, and ReIndexChapterNos then renumbers the chapters.
    ''' </summary>
    Private Sub btnInsertChapter_Click(sender As Object, e As EventArgs) Handles btnInsertChapter.Click
        Dim pFocusedRowHandle As Integer = -1
        Dim thisOrder As Decimal
        If GridView1.GetFocusedRow() Is Nothing Then
            DevExpress.XtraEditors.XtraMessageBox.Show("You must select a row to insertsa chapter at that row", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        pFocusedRowHandle = GridView1.FocusedRowHandle

        Try
            Dim r As DataRow = GridView1.GetDataRow(pFocusedRowHandle)
            thisOrder = GetDecimal(r("Order"))
            GridView1.BeginUpdate()
            Dim nr As DataRow = mdtFiles.NewRow
            nr("Order") = thisOrder + 0.05
            nr("Chapter") = GetDecimal(r("Chapter"))
            nr("Title") = ""
            mdtFiles.Rows.InsertAt(nr, pFocusedRowHandle)

            ReIndexChapterNos()

        Finally
            ' EndUpdate sits in Finally so that an error during insertion cannot leave the grid
            ' locked against repainting.
            GridView1.EndUpdate()
        End Try

    End Sub

End Class
