' Option Compare Text makes the = and Select Case string tests in this class case-insensitive. The
' code sets up the file manager form and its main grid. The constructor loads the configuration
' manager and sets the grid to checkbox multi-select. Load disables most controls and creates the
' media database if its file is missing. It then restores the form layout and reads preferences,
' which fill the media-type combo and source list before the controls are enabled again. The grid
' handlers use mMEDIATYPE_MODE to format durations, and closing sets the cancel flag and saves
' settings.
Option Compare Text
Imports TaggingApp.IsolatedStorage
Imports DevExpress.XtraBars.ToolbarForm
Imports System.Xml.Serialization
Imports TaggingLibrary
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel
Imports DevExpress.XtraEditors

Imports System.Security.Cryptography
Imports MMHDatabase
Imports Microsoft.EntityFrameworkCore




Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents _BGWorker As New clsBGWorker
    Private WithEvents objRunRoboCopyWithProgress As New clsRunRoboCopyWithProgress
    Private WithEvents oHEVC As clsConvertToHEVC

    Private WithEvents mDetailView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Database context created with the form; Load uses its DbPath and runs Migrate on it.
    ''' </summary>
    Private mDB As New MMHDatabase.MediaContext

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property
    ''' <summary>
    ''' Stays True while Load calls GetPreferenceSettings and is cleared right after, so code can
    ''' tell settings being loaded from changes made by the user.
    ''' </summary>
    Private _FormIsLoading As Boolean = True
    Private _ListOfCurrentSources As New List(Of String)
    Private mNoOfSelectedFolders As Integer = 0
    ''' <summary>
    ''' Empty means no mode is chosen. Otherwise it holds one of the combo entries "Music", "Music
    ''' Videos", "Movies" or "TV Series", and it decides how Duration and Runtime values are read
    ''' and shown.
    ''' </summary>
    Private mMEDIATYPE_MODE As String = ""
    Private mArtistOnlyMode As Boolean = False
    Private mDoNotProcessSubFolders As Boolean = False
    Private mFileCompare As New clsFileCompare


    Private mTotalSizeRequired As Long = 0
    Private mNoOfAlbumsSelected As Integer = 0

    Private mFileMediaTypesToDisplay As String = ".flac .mka .m4a .dsf .dff .dts .mp3 .aac .ape .wav .w64 .wavpack .wv .wma .ogg .aiff .m2ts .mkv .mp4 .vob .avi .iso"
    ''' <summary>
    ''' Same media types written as wildcard patterns, for copy operations that take file masks
    ''' rather than extensions.
    ''' </summary>
    Private mFileMediaTypesToCopy As String = "*.flac *.mka *.m4a  *.dsf *.dff *.dts *.mp3 *.aac *.ape *.wav *.w64 *.wavpack *.wv *.wma *.ogg *.aiff *.m2ts *.mkv *.vob *.mp4 *.avi *.iso"
    Private mFileTypesToIncludeInHash As String = mFileMediaTypesToDisplay & " .cue"
    ''' <summary>
    ''' Separate lock objects, one each for data rows, lists and keys, so those structures can be
    ''' guarded independently.
    ''' </summary>
    Private oDRLock As New Object
    Private oListLock As New Object
    Private oKeyLock As New Object
    Private mFirstDetailViewHandled As Boolean = False
    Private mGetCodecForFirstMediaFileOnly As Boolean = False

    Private mMetaDataFileTypesToCopy As String = "*.nfo *.jpg *.png *.txt *.xml *.cue"

    ''' <summary>
    ''' Set to True in FormClosing so that long-running work checking it can stop.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    Private mLastFolderProcessed As String = ""
    Private mLastFileProcessed As String = ""
    Private mGetCodecInfo As Boolean = False
    Private mShowAlbumsInDestinationFolder As Boolean = True
    Private mIgnoreNotEnoughDiskSpaceError As Boolean = True

    Private mCurrentCopyFolder As String = ""

    Private _ExcludeMediaFilesOnlyCoptMetaData As Boolean = False
    Private _CopyArtistMetadataOnlyNoAlbumArtEtc As Boolean = False
    Private _HideGridColumns As Boolean = False
    Private _AddFolderMediaFilesToGrid As Boolean = False
    Private _ShowFolderMediaFilesInGrid As Boolean = False
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'Retrieve settings Object from Isolated storage
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)

        ' Forces the grid to build GridView1 now, so the view options below apply before the form
        ' is shown.
        GridControl1.ForceInitialize()

        GridView1.OptionsView.ColumnAutoWidth = False
        ' Checkbox row selection only works together with MultiSelect = True, which the next line
        ' sets.
        GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.True
        GridControl1.UseEmbeddedNavigator = True
        ' The embedded navigator keeps only its navigation buttons; the add, delete and edit
        ' buttons are hidden so the grid cannot be edited from it.
        With GridControl1.EmbeddedNavigator.Buttons
            .Remove.Visible = False
            .Edit.Visible = False
            .Append.Visible = False
            .EndEdit.Visible = False
            .CancelEdit.Visible = False
        End With



    End Sub
    Private Sub frmFileManager_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Controls start disabled or hidden and are enabled later by SetFormUIControls, once
        ' preferences have been read.
        btnScan.Enabled = False
        btnRefresh.Visible = False
        chkGetCodecInfo.Visible = False
        chkOnlyForFirstFileInFolder.Visible = False
        chkHideColumns.Visible = False
        chkShowSearchBox.Visible = False
        chkAddFolderFiles.Visible = False
        btnExportToExcel.Enabled = False
        btnExportCSV.Enabled = False
        ProgressBar1.Visible = False
        lblProgressInfo.Visible = False
        lblCurrentFolder.Visible = False
        lblDest.Enabled = False
        txtDestination.Enabled = False
        btnBrowse.Enabled = False
        btnCancel.Enabled = False
        mShowAlbumsInDestinationFolder = True

        Try
            ' Migrate runs only when the database file does not exist. A failure is shown in a
            ' message box and loading continues without a usable database.
            If Not IO.File.Exists(mDB.DbPath) Then
                mDB.Database.Migrate()
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating the MMH Media database: " & vbCrLf & mDB.DbPath & vbCrLf & ex.Message)
        End Try
        ConfigManager.ReadFormSettings(Me, False)

        mGetCodecInfo = False

        'Make the DisRepotItem Images be of an appropriate resolution for a HiDPI Display.
        Try
            ' Scale follows the grid's DPI against the 96 DPI baseline; for example, 144 DPI gives
            ' 1.5. If reading the DPI fails, the scale falls back to 1.
            Me.TextScaleFactor = GridControl1.DeviceDpi / 96.0
        Catch ex As Exception
            Me.TextScaleFactor = 1
        End Try

        Me.GetPreferenceSettings()
        _FormIsLoading = False

        SetFormUIControls(True)

        ' The rename button becomes "Convert to HEVC" and the MKV stats button appears only when
        ' that folder exists on the machine.
        If IO.Directory.Exists("C:\Video\HEVC") Then
            btnRenameFolders.Visible = True
            btnRenameFolders.Text = "Convert to HEVC"
            btnUpdateMKVStats.Visible = True
        Else
            btnRenameFolders.Visible = False
            btnUpdateMKVStats.Visible = False
        End If


    End Sub
    Private Sub frmFileManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The cancel flag is raised first so background work stops, and only then are the settings
        ' written and persisted.
        mCancelProcessing = True
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Sub frmFileManager_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeColumns()
    End Sub
    ''' <summary>
    ''' Text-like columns share whatever width the fixed columns leave. For example, a 1000-pixel
    ''' panel with 300 pixels of fixed columns and 3 text columns gives each text column 700/3,
    ''' stored as 233. If no text columns are visible, the loop does not run and nothing is divided.
    ''' </summary>
    Private Sub ResizeColumns()
        'share the remaining width among the visible text columns
        Dim lAvailableWidth As Integer = GridView1.GetViewInfo.ViewRects.ColumnPanelWidth
        Dim lMinumumWidth As Integer = 0
        Dim lColsList As New List(Of DevExpress.XtraGrid.Columns.GridColumn)
        For Each col As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
            If col.Visible = True Then
                ' String.Contains is a substring test that Option Compare Text does not affect, so
                ' any field name that appears inside this list counts as a text column.
                If "Artist Album Genre Comment Source Folder Codec Audio Movie Cast Directed TVSeries Video".Contains(col.FieldName) Then
                    lColsList.Add(col)
                Else
                    lMinumumWidth = lMinumumWidth + col.Width
                End If
            End If
        Next
        ' This can be negative when the fixed columns are wider than the panel.
        Dim lR As Integer = lAvailableWidth - lMinumumWidth
        For Each col In lColsList
            col.Width = lR / lColsList.Count
        Next
    End Sub
    Private Sub gridView1_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        Dim colname As String = e.Column.FieldName
        If colname = "Duration" OrElse colname = "Runtime" Then
            If GetInt(e.Value) = 0 Then
                e.DisplayText = String.Empty
            Else
                ' In Movies mode the value is treated as minutes; in every other mode it is
                ' treated as seconds. For example, 95 in Movies becomes 1h 35m, and 185 in Music
                ' becomes 3m 05s.
                Dim videoTimeSpan As TimeSpan = If(mMEDIATYPE_MODE = "Movies", TimeSpan.FromMinutes(GetSingle(e.Value)), TimeSpan.FromSeconds(GetSingle(e.Value)))

                If videoTimeSpan.TotalHours < 1 Then
                    e.DisplayText = String.Format("{0:d}m {1:d2}s", GetInt(Math.Truncate(videoTimeSpan.TotalMinutes)), videoTimeSpan.Seconds)
                Else
                    ' Hour-based text is used only for Movies and TV Series. Other modes keep
                    ' minutes, so 3725 seconds in Music shows as 62m 05s.
                    If (mMEDIATYPE_MODE = "Movies") Or (mMEDIATYPE_MODE = "TV Series") Then
                        e.DisplayText = String.Format("{0:d}h {1:d2}m", CInt(Math.Truncate(videoTimeSpan.TotalHours)), videoTimeSpan.Minutes)
                    Else
                        e.DisplayText = String.Format("{0:d}m {1:d2}s", CInt(Math.Truncate(videoTimeSpan.TotalMinutes)), videoTimeSpan.Seconds)
                    End If
                End If
            End If

        ElseIf colname = "Year" Then
            ' A zero Year is shown blank instead of as 0.
            If GetInt(e.Value) = 0 Then
                e.DisplayText = String.Empty
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows minutes, seconds and a third field equal to milliseconds divided by 13.3333, which
    ''' gives about 75 steps per second; 500 ms gives about 37.5 before GetInt converts it. Minutes
    ''' do not roll over into hours.
    ''' </summary>
    Private Sub CustomColumnDisplayTextForMusicFilesView(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs)
        Dim colname As String = e.Column.FieldName
        If colname = "Duration" OrElse colname = "Runtime" Then
            If GetInt(e.Value) = 0 Then
                e.DisplayText = String.Empty
            Else
                Dim videoTimeSpan As TimeSpan = TimeSpan.FromSeconds(GetSingle(e.Value))
                e.DisplayText = String.Format("{0:d2}:{1:d2}:{2:d2}", CInt(Math.Truncate(videoTimeSpan.TotalMinutes)), videoTimeSpan.Seconds, GetInt(videoTimeSpan.Milliseconds / 13.3333))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same layout as the music view, except the last field is plain milliseconds padded to three
    ''' digits.
    ''' </summary>
    Private Sub CustomColumnDisplayTextForTVSeriesFilesView(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs)
        Dim colname As String = e.Column.FieldName
        If colname = "Duration" OrElse colname = "Runtime" Then
            If GetInt(e.Value) = 0 Then
                e.DisplayText = String.Empty
            Else
                Dim videoTimeSpan As TimeSpan = TimeSpan.FromSeconds(GetSingle(e.Value))
                e.DisplayText = String.Format("{0:d2}:{1:d2}:{2:d3}", CInt(Math.Truncate(videoTimeSpan.TotalMinutes)), videoTimeSpan.Seconds, videoTimeSpan.Milliseconds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The combo lists only the media types whose folder setting is not blank. A saved mode is kept
    ''' only if the combo contains it; otherwise it is cleared, and then no sources are added.
    ''' </summary>
    Private Sub GetPreferenceSettings()

        'Retrieve settings Object from Isolated storage
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)

        'Folders where tracks are stored

        _MusicFolders = ConfigManager.Read("SMusicFolders", "")
        _MusicVideoFolders = ConfigManager.Read("SMusicVideoFolders", "")
        _MovieFolders = ConfigManager.Read("SMovieFolders", "")
        _TVSeriesFolders = ConfigManager.Read("STVSeriesFolders", "")
        _CSVExportFolder = ConfigManager.Read("CSVExportFolder", "")
        _ExportSongsToCSV = ConfigManager.ReadBoolean("CSVExportAllSongs", False)

        mGetCodecInfo = ConfigManager.ReadBoolean("FileManagerGetCodecInfo", False)
        mGetCodecForFirstMediaFileOnly = ConfigManager.ReadBoolean("GetCodecFirstOnly", False)
        _AddFolderMediaFilesToGrid = ConfigManager.ReadBoolean("FileManagerAddMediaFiles", False)
        _HideGridColumns = ConfigManager.ReadBoolean("FileManagerHidGridCols", False)
        _ExcludeExtrafanart = ConfigManager.ReadBoolean("FileManagerExcludeExtraFanArtFolder", False)
        _ExcludeImages = ConfigManager.ReadBoolean("FileManagerExcludeImages", False)
        _ExcludeMediaFilesOnlyCoptMetaData = ConfigManager.ReadBoolean("FileManagerExcludeMediaFiles", False)
        _CopyArtistMetadataOnlyNoAlbumArtEtc = ConfigManager.ReadBoolean("FileManagerCopyArtistMetadataOnly", False)

        'Add Values for Source Media Types Comboxes. 

        cboSetSourceType.Properties.Items.Clear()
        cboSetSourceType.Text = ""
        If _MusicFolders.Trim.Length > 0 Then cboSetSourceType.Properties.Items.Add("Music")
        If _MusicVideoFolders.Trim.Length > 0 Then cboSetSourceType.Properties.Items.Add("Music Videos")
        If _MovieFolders.Trim.Length > 0 Then cboSetSourceType.Properties.Items.Add("Movies")
        If _TVSeriesFolders.Trim.Length > 0 Then cboSetSourceType.Properties.Items.Add("TV Series")

        mMEDIATYPE_MODE = ConfigManager.Read("SMediaMode", "")
        If mMEDIATYPE_MODE.Length > 0 Then
            ' Items.Contains uses item equality, so the saved mode must match a combo entry as
            ' stored.
            If cboSetSourceType.Properties.Items.Contains(mMEDIATYPE_MODE) Then
                cboSetSourceType.Text = mMEDIATYPE_MODE
            Else
                mMEDIATYPE_MODE = ""
            End If
        End If

        ' The source list is filled from the folder setting of the chosen mode, trimmed; an empty
        ' mode adds nothing.
        Select Case mMEDIATYPE_MODE
            Case "Music"
                AddSourcesToCurrentList(_MusicFolders.Trim)
            Case "Music Videos"
                AddSourcesToCurrentList(_MusicVideoFolders.Trim)

            Case "Movies"
                AddSourcesToCurrentList(_MovieFolders.Trim)
            Case "TV Series"
                AddSourcesToCurrentList(_TVSeriesFolders.Trim)
        End Select


        chkGetCodecInfo.Checked = mGetCodecInfo
        chkAddFolderFiles.Checked = _AddFolderMediaFilesToGrid

        ' Codec lookup for the first file only makes sense when codec info is on, and it is
        ' offered only for Music, Music Videos and TV Series, not for Movies.
        If ((mMEDIATYPE_MODE = "Music" Or mMEDIATYPE_MODE = "Music Videos") Or mMEDIATYPE_MODE = "TV Series") And mGetCodecInfo = True Then
            chkOnlyForFirstFileInFolder.Enabled = True
        Else
            chkOnlyForFirstFileInFolder.Enabled = False
        End If
        chkOnlyForFirstFileInFolder.Checked = mGetCodecForFirstMediaFileOnly

        chkHideColumns.Checked = _HideGridColumns
        SetFormUIControls(False)

    End Sub

    ''' <summary>
    ''' Only the Movie column gets a custom sort: both values pass through DoRegexFileNameString and
    ''' are compared with the default comparer. Other columns fall through to the grid's own sort,
    ''' and any exception is ignored.
    ''' </summary>
    Private Sub GridView1_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        Try
            If e.Column.FieldName = "Movie" Then
                e.Handled = True
                e.Result = Collections.Comparer.Default.Compare(DoRegexFileNameString(e.Value1), DoRegexFileNameString(e.Value2))
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
