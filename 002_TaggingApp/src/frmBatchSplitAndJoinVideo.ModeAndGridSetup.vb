' Lets the user either split video files into chapters or join several files into one, with _MODE
' holding the current choice and the grid's DataTable and columns rebuilt whenever it changes. The
' constructor reads the last mode, folders and merge mode from the configuration store and checks
' the matching radio button. Load then restores the form layout, reads the temporary-folder
' preferences and builds the grid. Closing writes the mode and merge mode back and persists them.
' The add buttons reset the stop flag, record whether subfolders are being loaded, and pass
' control to the split or join loader for the current mode.
Imports System.Drawing.Text
Imports System.IO

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid

Imports TaggingApp.IsolatedStorage
Imports VelsaVo


Partial Public Class frmBatchSplitAndJoinVideo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Holds "Split" or "Join". Any other value matches no Select Case branch here, so the grid
    ''' gets no columns and the add buttons do nothing.
    ''' </summary>
    Private _MODE As String = "Split"

    ''' <summary>
    ''' Space-separated wildcard patterns, one per accepted extension.
    ''' </summary>
    Private mSupportedVideoFileTypesForProcessing As String =
                                       "*.m2ts *.mkv *.mka *.mp4 *.m4a"

    Private WithEvents objRunMKVMergeWithProgress As RunMKVMergeWithProgress
    Private WithEvents _Conversion As clsConversion


    ''' <summary>
    ''' These three preferences are filled by GetPreferenceSettings, both on Load and again after
    ''' the preferences dialog closes.
    ''' </summary>
    Private _UseTemporaryFolder As Boolean = False
    Private _TemporaryFolder As String = ""
    Private _CopySourceToTemp As Boolean = False

    ''' <summary>
    ''' Defaults to "track" when nothing is stored; it is read in the constructor and written back
    ''' on closing.
    ''' </summary>
    Private _MergeMode As String = "track"
    ''' <summary>
    ''' True only after the subfolder button is pressed; the folder and file buttons clear it.
    ''' </summary>
    Private _LoadingSubFolders As Boolean = False

    ''' <summary>
    ''' Cleared at the start of every add action, so a stop requested earlier does not cancel the
    ''' next load.
    ''' </summary>
    Private mStopProcessing As Boolean = False

    Private _DurationOfFile As Int64 = 0

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        ' Falls back to "Split" on first run, when no mode has been saved yet.
        _MODE = ConfigManager.Read("LastBatchSplitJoinMode", "Split")

        _LastSplitFolderSelected = ConfigManager.Read("LastBatchSplitFolder", "")
        _LastJoinFolderSelected = ConfigManager.Read("LastBatchJoinFolder", "")
        _MergeMode = ConfigManager.Read("MKVMergeMode", "track")

        ' A stored value other than the two known modes leaves both radio buttons unchanged, while
        ' _MODE keeps that value.
        Select Case _MODE
            Case "Split"
                rbtnSplitMKVsIntoChapters.Checked = True
            Case "Join"
                rbtnJoinMKVfilesIntoOne.Checked = True
        End Select
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Saved form settings are applied before SetupGridForMode, so the percentage column widths
        ' are computed from the grid's size after the layout is restored.
        Me.ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()
        Me.SetupGridForMode(_MODE)
    End Sub

    Private Sub frmBatchSplitAndJoinVideo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.ConfigManager.WriteFormSettings(Me)
        ConfigManager.Write("LastBatchSplitJoinMode", Me._MODE)
        ConfigManager.Write("MKVMergeMode", _MergeMode)
        ConfigManager.Persist()
    End Sub

    Private Sub GetPreferenceSettings()
        ' MKVMerge.exe is expected to sit in the application's base directory, not on the PATH.
        _PathToMkvMergeExe = System.IO.Path.Combine(AppContext.BaseDirectory, "MKVMerge.exe")

        _UseTemporaryFolder = ConfigManager.ReadBoolean("BSplitPrefUseTemp", False)
        _TemporaryFolder = ConfigManager.Read("BSplitTempFolder", "")
        _CopySourceToTemp = ConfigManager.ReadBoolean("BSplitCopySource", False)
    End Sub

    Private Sub rbtnSplitMKVsIntoChapters_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSplitMKVsIntoChapters.CheckedChanged
        If rbtnSplitMKVsIntoChapters.Checked = True Then
            ' Clearing the data source and the columns before rebuilding makes the view create
            ' columns from the new table's fields, instead of keeping the Split or Join columns of
            ' the previous mode.
            rbtnJoinMKVfilesIntoOne.Checked = False
            _MODE = "Split"

            Me.GridControl1.DataSource = Nothing
            Me.GridControl1.RefreshDataSource()

            Me.GridView1.Columns.Clear()

            Me.SetupGridForMode("Split")
        End If
    End Sub

    Private Sub rbtnJoinMKVfilesIntoOne_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnJoinMKVfilesIntoOne.CheckedChanged
        If rbtnJoinMKVfilesIntoOne.Checked = True Then
            rbtnSplitMKVsIntoChapters.Checked = False
            _MODE = "Join"

            Me.GridControl1.DataSource = Nothing
            Me.GridControl1.RefreshDataSource()

            Me.GridView1.Columns.Clear()

            Me.SetupGridForMode("Join")
        End If
    End Sub

    ''' <summary>
    ''' Each call creates a new DataTable, so any rows loaded under either mode are discarded.
    ''' </summary>
    Private Sub SetupGridForMode(pMode As String)
        Me.GridControl1.DataSource = Nothing
        Me.GridControl1.RefreshDataSource()

        Select Case pMode

            Case "Split"
                mdtSplitFiles = New System.Data.DataTable
                With mdtSplitFiles.Columns
                    .Add("MediaFileName")
                    .Add("Chapters")
                    .Add("Folder")
                    .Add("Warning")
                End With

                Me.GridControl1.DataSource = mdtSplitFiles

                With Me.GridView1
                    ' With a 1000-pixel grid, the widths are 250 for the file name, 60 for
                    ' chapters, 350 for the folder and 250 for the warning.
                    .Columns("MediaFileName").Width = CInt(Me.GridControl1.Width * 0.25)       ' 25%
                    .Columns("MediaFileName").OptionsColumn.ReadOnly = True

                    .Columns("Chapters").Width = 60
                    .Columns("Chapters").OptionsColumn.ReadOnly = True

                    .Columns("Folder").Width = CInt(Me.GridControl1.Width * 0.35)             ' 35%
                    .Columns("Folder").OptionsColumn.ReadOnly = True

                    .Columns("Warning").Width = CInt(Me.GridControl1.Width * 0.25)            ' 25%
                    .Columns("Warning").OptionsColumn.ReadOnly = True

                End With

                Me.GridControl1.RefreshDataSource()
                Me.GridControl1.ForceInitialize()

            Case "Join"
                mdtFiles = New System.Data.DataTable
                With mdtFiles.Columns
                    .Add("GroupName")
                    .Add("SourceFolder")
                    .Add("FolderName")
                    ' Only the two count columns are typed Int32; columns added by name alone hold
                    ' strings.
                    .Add("NoOfFiles", GetType(Int32))
                    .Add("MediaFileName")
                    .Add("NoOfChapters", GetType(Int32))

                    .Add("Video")
                    .Add("Audio")

                    .Add("Warning")
                End With

                Me.GridControl1.DataSource = mdtFiles

                With Me.GridView1
                    ' GroupName is hidden but is used below as the grouping column, so its
                    ' "Folder" caption is what labels each group row.
                    .Columns("GroupName").Visible = False
                    .Columns("GroupName").Caption = "Folder"

                    .Columns("SourceFolder").Visible = False

                    .Columns("FolderName").Width = CInt(Me.GridControl1.Width * 0.35)             ' 35%
                    .Columns("FolderName").OptionsColumn.ReadOnly = True

                    ' NoOfFiles is hidden, yet its width is still set here and on resize.
                    .Columns("NoOfFiles").Visible = False
                    .Columns("NoOfFiles").Width = 80
                    .Columns("NoOfFiles").OptionsColumn.ReadOnly = True

                    .Columns("MediaFileName").Width = CInt(Me.GridControl1.Width * 0.25)       ' 25%
                    .Columns("MediaFileName").OptionsColumn.ReadOnly = True
                    .Columns("MediaFileName").Caption = "File Name"

                    .Columns("NoOfChapters").Width = 80
                    .Columns("NoOfChapters").Caption = "Chapters"
                    .Columns("NoOfChapters").OptionsColumn.ReadOnly = True

                    .Columns("Video").Width = CInt(Me.GridControl1.Width * 0.15)       ' 15%
                    .Columns("Video").OptionsColumn.ReadOnly = True
                    .Columns("Video").Caption = "Video Codec"

                    .Columns("Audio").Width = CInt(Me.GridControl1.Width * 0.15)       ' 15%
                    .Columns("Audio").OptionsColumn.ReadOnly = True
                    .Columns("Audio").Caption = "Audio Codec"

                    .Columns("Warning").Width = CInt(Me.GridControl1.Width * 0.25)            ' 25%
                    .Columns("Warning").OptionsColumn.ReadOnly = True

                    ' Grouping by GroupName at index 0 places each folder's files under one group
                    ' row, and AutoExpandAllGroups keeps those groups open.
                    .Columns("GroupName").GroupIndex = 0

                    Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
                End With

                Me.GridControl1.RefreshDataSource()
                Me.GridControl1.ForceInitialize()

                ' Only Join mode turns on auto width, so its fixed and percentage widths are
                ' scaled to fill the view. In Split mode the widths are used exactly as set.
                Me.GridView1.OptionsView.ColumnAutoWidth = True
        End Select

    End Sub

    Private Sub frmPlayList_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Resize can fire before any grid setup, when there are no columns to size.
        If Me.GridView1.Columns.Count = 0 Then Exit Sub

        ' Column lookups by name that do not exist under the current mode raise exceptions, which
        ' are swallowed here so resizing never interrupts the form.
        Try
            Select Case Me._MODE
                Case "Split"
                    With Me.GridView1
                        .Columns("MediaFileName").Width = CInt(Me.GridControl1.Width * 0.25)       ' 25%
                        .Columns("Chapters").Width = 60

                        .Columns("Folder").Width = CInt(Me.GridControl1.Width * 0.35)             ' 35%
                        .Columns("Warning").Width = CInt(Me.GridControl1.Width * 0.25)            ' 25%
                    End With

                Case "Join"
                    With Me.GridView1
                        .Columns("FolderName").Width = CInt(Me.GridControl1.Width * 0.35)             ' 35%
                        .Columns("NoOfFiles").Width = 80

                        .Columns("MediaFileName").Width = CInt(Me.GridControl1.Width * 0.25)
                        .Columns("NoOfChapters").Width = 80

                        .Columns("Video").Width = CInt(Me.GridControl1.Width * 0.15)       ' 15%
                        .Columns("Audio").Width = CInt(Me.GridControl1.Width * 0.15)       ' 15%

                        .Columns("Warning").Width = CInt(Me.GridControl1.Width * 0.25)            ' 25%
                    End With
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Delete in the grid removes the selected rows through RemoveSelectedRows; other keys
    ''' are ignored.
    ''' </summary>
    Private Sub lvwSourceFolders_KeyDown(sender As Object, e As KeyEventArgs) Handles GridControl1.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                Me.RemoveSelectedRows()
        End Select
    End Sub


    Private Sub BarButtonItem1_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        Dim frmPrefs As New frmBatchSplitPreferences
        frmPrefs.ShowDialog()

        ' Once the modal preferences dialog closes, pending messages are processed and the
        ' settings are re-read, so changed temporary-folder options apply to the next run.
        System.Windows.Forms.Application.DoEvents()
        GetPreferenceSettings()
    End Sub

    ''' <summary>
    ''' Sets _LoadingSubFolders before dispatching, so the split or join loader knows it is walking
    ''' subfolders.
    ''' </summary>
    Private Sub btnAddSubFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddSubFolderFiles.Click
        Me.mStopProcessing = False
        _LoadingSubFolders = True

        Select Case Me._MODE
            Case "Split"
                AddSplitSubFolderFiles()
            Case "Join"
                AddJoinSubFolderFiles()
        End Select
    End Sub

    ''' <summary>
    ''' Loads one folder without its subfolders, using the loader for the current mode.
    ''' </summary>
    Private Sub btnAddFolder_Click(sender As Object, e As EventArgs) Handles btnAddFolder.Click
        Me.mStopProcessing = False

        _LoadingSubFolders = False

        Select Case Me._MODE
            Case "Split"
                AddSplitFolderFiles()
            Case "Join"
                AddJoinFolderFiles()
        End Select
    End Sub

    ''' <summary>
    ''' Adds individually chosen files to whichever table the current mode is using.
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click

        Me.mStopProcessing = False

        _LoadingSubFolders = False

        Select Case Me._MODE
            Case "Split"
                AddSplitFiles()

            Case "Join"
                AddJoinFiles()
        End Select
    End Sub

End Class
