' Builds a grid of album folders and then works on each folder's files. The main job copies tags
' from stereo input files onto the matching multichannel output files, renames the outputs and can
' remix quad or 6-channel outputs; the other job deletes the stereo inputs. The folder buttons
' call ProcessDirectoryTree and ProcessFolderFiles, which use ProcessFolderMediaFilesByChannels to
' count files by channel and read the first tags, and AddAlbumFolderInfo then adds a row whose
' hidden Errors text decides later whether the folder is processed. Convert runs
' DoDoPenteoTagging, which calls ProcessPenteoFilesByChannelCount for each accepted row. That
' method relies on GetInputAndOutputFilesfromFolder filling the shared mListOfInputFiles and
' mListOfOutputFiles first. Long loops call Application.DoEvents so a Stop click can set
' mStopProcessing, which the loops check between folders.
Option Strict Off
Option Explicit On
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils

Public Class frmCopyPenteoTags
    ''' <summary>
    ''' Space-separated wildcard list; Load narrows it to "*.flac *.m4a" when mNONPenteoMode is set.
    ''' </summary>
    Private mSupportedFileMediaTypesForProcessing As String = "*.flac *.wav *.m4a"
    ''' <summary>
    ''' Extensions are tested with String.Contains against this whole string after lowercasing, so
    ''' ".FLAC" becomes ".flac" and is found inside "*.flac". Any extension that appears as a
    ''' substring counts as supported.
    ''' </summary>
    Private mSupportedTaggingFileMediaTypes As String = "*.flac *.dsf *.mp3 *.aac *.ape *.wav *.wavpack *.mp4 *.m4a *.wma"

    ''' <summary>
    ''' Rebuilt for each folder by GetInputAndOutputFilesfromFolder and read right afterwards by
    ''' ProcessPenteoFilesByChannelCount; both lists hold files in natural name order.
    ''' </summary>
    Private mListOfInputFiles As List(Of MusicFileInfo)
    Private mListOfOutputFiles As List(Of MusicFileInfo)
    ''' <summary>
    ''' Shared stop flag. btnStop sets it, and each scan or processing action resets it at its
    ''' start. Loops only see it at their next check, so the file or folder in progress always
    ''' finishes first.
    ''' </summary>
    Private mStopProcessing As Boolean = False

    ''' <summary>
    ''' Isolated-storage settings keyed by the product name. The preferences handler fetches the
    ''' manager again so it sees values the preferences dialog persisted.
    ''' </summary>
    Private ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Starting folder for the folder browser, stored under "LastPenteoFolder" as soon as a folder
    ''' is chosen.
    ''' </summary>
    Private _LastFolderSelected As String = ""
    Private _SubFolderCount As Integer = 0
    ''' <summary>
    ''' Counts every row added since the form opened. ClearGrid and refresh do not reset it, so the
    ''' "Albums" label keeps counting across re-scans.
    ''' </summary>
    Private mAlbumCount As Integer = 0
    ''' <summary>
    ''' Mirrors chkDeleteStereoInputFiles; when True, Convert deletes stereo inputs instead of
    ''' tagging.
    ''' </summary>
    Private _DeleteStereoFilesOnCompletion As Boolean = False

    ''' <summary>
    ''' When True, ".m4a" takes the place of ".wav" as the input type, CopyTags copies only cover
    ''' art and not the text tags, and processing returns after the tag copy without renaming or
    ''' remixing.
    ''' </summary>
    Private mNONPenteoMode As Boolean = False

    ''' <summary>
    ''' Rename and retag options, read from the same config keys at Load and after Preferences.
    ''' MakeArtistAndTitleString checks only the artist-and-title flag; a title-only name is what it
    ''' produces otherwise.
    ''' </summary>
    Private _RenameFilesWithTitleOnly As Boolean = False
    Private _RenameFilesWithArtistAndTitle As Boolean = False
    Private _ReTagAlbumArtist As Boolean = False
    Private _ReTagCoverArt As Boolean = False
    ''' <summary>
    ''' File names to try, in order, when measuring cover and disc art for the grid. Both are filled
    ''' from '|'-separated preference strings by AddDelimtedPreferenceStringToCollection.
    ''' </summary>
    Private _CoverArtFileNames = New Collection()
    Private _DiscArtFileNames = New Collection()
    ''' <summary>
    ''' Remix choices. Where more than one is on, the silent-centre quad option is checked before
    ''' the centre-plus-LFE option, so the first one wins for 4-channel files.
    ''' </summary>
    Private _RemixQuadSilentC As Boolean = False
    Private _RemixQuadSilentCandLFE As Boolean = False
    Private _Remix4pt1from6ch As Boolean = False

    ''' <summary>
    ''' Set only by the constructor. Scans then report the multichannel count alone, and
    ''' btnConvert_Click does no work while it is True.
    ''' </summary>
    Private _CopyFolderMode As Boolean = False
    Private _LastDestinationFolderSelected As String = ""
    ''' <summary>
    ''' Declared WithEvents so CoverArtSaved and DiscArtSaved reach this form while the art dialog
    ''' is open; it is set back to Nothing after the dialog closes.
    ''' </summary>
    Private WithEvents frmAlbumArt As frmShowAlbumArt
    ''' <summary>
    ''' The row whose art dialog is open; the art-saved handlers write the new image size into this
    ''' row.
    ''' </summary>
    Private mCurrentGridrow As DataRow
    ''' <summary>
    ''' Backing table for GridControl1; its columns are created once in SetSetupGrid and its rows
    ''' hold one album folder each.
    ''' </summary>
    Private mdtFolders As DataTable
    Private _DoubleClickInProgress As Boolean = False
    ''' <summary>
    ''' The cell editor that is shown now, kept so its DoubleClick handler can be detached when the
    ''' editor hides.
    ''' </summary>
    Private inplaceEditor As DevExpress.XtraEditors.BaseEdit
    ''' <summary>
    ''' Hides the navigator's add, edit and remove buttons, so rows only come from the folder
    ''' buttons and leave only through Remove or Clear. Copy-folder mode relabels Convert and hides
    ''' the delete option and the menu bar.
    ''' </summary>
    Public Sub New(Optional ByVal pCopyFolderMode As Boolean = False)
        InitializeComponent()

        ' Instantiate a ConfigurationManager.
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        ' Makes the grid create its internals before its navigator and view options are changed.
        GridControl1.ForceInitialize()
        GridView1.OptionsView.ColumnAutoWidth = False
        GridControl1.UseEmbeddedNavigator = True
        With GridControl1.EmbeddedNavigator.Buttons
            .Remove.Visible = False
            .Edit.Visible = False
            .Append.Visible = False
            .EndEdit.Visible = False
            .CancelEdit.Visible = False
        End With
        If pCopyFolderMode = True Then
            _CopyFolderMode = True
            btnConvert.Text = "Copy Folders"
            chkDeleteStereoInputFiles.Visible = False
            BarMenu.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

        End If

    End Sub
    ''' <summary>
    ''' Tells the DevExpress form to show itself only after initialization has finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property
    ''' <summary>
    ''' Settings must be read before any scan because ProcessFolderFiles uses the art name
    ''' collections and processing uses the retag and remix flags. The key
    ''' "CopyPenteoRenameTileOnly" is spelled the same in the preferences handler, and both places
    ''' must change together.
    ''' </summary>
    Private Sub frmFileManager_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        mdtFolders = New DataTable

        _LastFolderSelected = ConfigManager.Read("LastPenteoFolder", "")
        _RenameFilesWithTitleOnly = ConfigManager.ReadBoolean("CopyPenteoRenameTileOnly", True)
        _RenameFilesWithArtistAndTitle = ConfigManager.ReadBoolean("CopyPenteoRenameArtistTitle", False)
        _ReTagAlbumArtist = ConfigManager.ReadBoolean("CopyPenteoAlbumArtist", True)
        _ReTagCoverArt = ConfigManager.ReadBoolean("CopyPenteoTagCoverArt", True)
        _RemixQuadSilentC = ConfigManager.ReadBoolean("CopyPenteoRemixQSC", True)
        _RemixQuadSilentCandLFE = ConfigManager.ReadBoolean("CopyPenteoRemixQSCLFE", False)
        _Remix4pt1from6ch = ConfigManager.ReadBoolean("CopyPenteoRemix4pt1in6ch", False)
        ' Fills _CoverArtFileNames and _DiscArtFileNames; the preferences handler does not re-read
        ' these, so they keep their Load values.
        GetPreferenceSettings(False)

        SetSetupGrid()

        ' Runs after the grid is built and changes only the pattern string, not any row already in
        ' the grid.
        If mNONPenteoMode Then
            mSupportedFileMediaTypesForProcessing = "*.flac *.m4a"
        End If

    End Sub
    ''' <summary>
    ''' Saves the form's layout and settings on Closing and writes them to storage.
    ''' </summary>
    Public Sub formClose() Handles Me.Closing
        ConfigManager.WriteFormSettings(Me)

        ConfigManager.Persist()
    End Sub
    ''' <summary>
    ''' Each collection is filled in its own Try, so a failure on one leaves the other filled. The
    ''' defaults "folder.jpg|cover.jpg" and "discart.png|cdart.png" apply when no preference is
    ''' stored.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional ByVal pIgnoreLasteFolderSelected As Object = False)

        Try
            Dim mCoverStr = ConfigManager.Read("AlbumArtCoverFiles", "folder.jpg|cover.jpg")
            AddDelimtedPreferenceStringToCollection(mCoverStr, _CoverArtFileNames)
        Catch ex As Exception

        End Try
        Try
            Dim mDiscartStr = ConfigManager.Read("AlbumArtDiscartFiles", "discart.png|cdart.png")
            AddDelimtedPreferenceStringToCollection(mDiscartStr, _DiscArtFileNames)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Clears first so that repeat calls replace the contents and do not append. Example: "
    ''' folder.jpg||cover.jpg " gives "folder.jpg" and "cover.jpg"; the empty middle part is dropped
    ''' by the blank check.
    ''' </summary>
    Private Sub AddDelimtedPreferenceStringToCollection(ByVal pInput As String, ByRef pPrefCollection As Collection)
        pPrefCollection.Clear()
        ' An empty preference leaves the collection empty, so no art is measured and the Cover or
        ' Disc Art cells stay blank.
        If pInput.Length = 0 Then Exit Sub
        Dim mPreferencesList = pInput.Split("|", StringSplitOptions.None)
        For Each str As String In mPreferencesList
            If Not str.Trim = "" Then
                pPrefCollection.Add(str.Trim)
            End If

        Next
    End Sub
    ''' <summary>
    ''' After a non-cancelled dialog it fetches the config manager again and re-reads the rename,
    ''' retag and remix flags. Rows already in the grid keep their scanned values until Refresh.
    ''' </summary>
    Private Sub bBtnPreferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bBtnPreferences.ItemClick
        Dim frmPrefs As New frmCopyPenteoTagsPreferences()
        frmPrefs.ShowDialog(Me)
        Application.DoEvents()
        If frmPrefs.FormWasCancelled = False Then
            Application.DoEvents()
            ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
            _RenameFilesWithTitleOnly = ConfigManager.ReadBoolean("CopyPenteoRenameTileOnly", True)
            _RenameFilesWithArtistAndTitle = ConfigManager.ReadBoolean("CopyPenteoRenameArtistTitle", False)
            _ReTagAlbumArtist = ConfigManager.ReadBoolean("CopyPenteoAlbumArtist", True)
            _ReTagCoverArt = ConfigManager.ReadBoolean("CopyPenteoTagCoverArt", True)
            _RemixQuadSilentC = ConfigManager.ReadBoolean("CopyPenteoRemixQSC", True)
            _RemixQuadSilentCandLFE = ConfigManager.ReadBoolean("CopyPenteoRemixQSCLFE", False)
            _Remix4pt1from6ch = ConfigManager.ReadBoolean("CopyPenteoRemix4pt1in6ch", False)
        End If
    End Sub
    ''' <summary>
    ''' Must run only once: adding a column name that already exists makes DataColumnCollection.Add
    ''' throw. The data source is detached while columns are added and bound again afterwards.
    ''' </summary>
    Private Sub SetSetupGrid()

        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()
        With mdtFolders.Columns

            .Add("FolderName")
            .Add("FullFolderName")

            .Add("Artist")
            .Add("Album")
            .Add("Year")
            .Add("Comment")
            .Add("TagSource")
            ' Tracks is the only typed column, so it sorts as a number; every other column is a
            ' string.
            .Add("Tracks", GetType(Integer))
            .Add("Cover")
            .Add("Discart")
            .Add("Errors")

        End With

        ' Binding and then ForceInitialize make the view create a column per table column, which
        ' the named lookups below rely on.
        GridControl1.DataSource = mdtFolders
        GridControl1.ForceInitialize()

        ' A missing column name throws and silently skips the rest of the layout settings.
        Try

            With GridView1
                .Columns("FolderName").Width = 180
                .Columns("FolderName").OptionsColumn.ReadOnly = True

                ' Hidden but needed: double-click, Refresh, tag editing and every processing step
                ' read the folder path from it.
                .Columns("FullFolderName").Visible = False
                .Columns("FullFolderName").OptionsColumn.ReadOnly = True

                .Columns("Artist").Width = 130
                .Columns("Album").Width = 230
                .Columns("Album").Caption = "Album"
                .Columns("Year").Width = 40
                .Columns("TagSource").Width = 45
                .Columns("TagSource").Caption = "TagsFrom"
                .Columns("TagSource").OptionsColumn.ReadOnly = True
                .Columns("Comment").Width = 200
                .Columns("Comment").Caption = "Comment"
                .Columns("Tracks").Width = 50
                .Columns("Tracks").OptionsColumn.ReadOnly = True
                .Columns("Cover").Width = 70
                .Columns("Cover").OptionsColumn.ReadOnly = True
                .Columns("Discart").Width = 70
                .Columns("Discart").Caption = "Disc Art"
                .Columns("Discart").OptionsColumn.ReadOnly = True
                ' Hidden; its text shows as the error icon on column 0 through SetColumnError and
                ' is the filter DoDoPenteoTagging uses to pick folders.
                .Columns("Errors").Visible = False
                .Columns("Errors").OptionsColumn.ReadOnly = True

            End With
        Catch ex As Exception

        End Try
        ' None of this table's columns is DateTime, so each one gets the Excel-style filter popup.
        For Each Column As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
            If Column.ColumnType = GetType(System.DateTime) Then
                Column.OptionsFilter.FilterPopupMode = DevExpress.XtraGrid.Columns.FilterPopupMode.DateSmart
            Else
                Column.OptionsFilter.FilterPopupMode = DevExpress.XtraGrid.Columns.FilterPopupMode.Excel
            End If
        Next
        GridView1.OptionsBehavior.EditorShowMode = EditorShowMode.Default
        ' Turned on at the end, so the widths set above act as proportions of the grid width and
        ' not as fixed pixel sizes.
        GridView1.OptionsView.ColumnAutoWidth = True
    End Sub

    ''' <summary>
    ''' Turns the screen mouse position into grid client coordinates so the hit test finds the
    ''' clicked cell.
    ''' </summary>
    Private Sub gridView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.DoubleClick
        Dim view As GridView = CType(sender, GridView)
        Dim pt As Point = view.GridControl.PointToClient(Control.MousePosition)
        DoRowDoubleClick(view, pt)
    End Sub
    ''' <summary>
    ''' Hooks the in-cell editor's DoubleClick so that a double-click on a cell being edited still
    ''' reaches DoRowDoubleClick.
    ''' </summary>
    Private Sub gridView1_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.ShownEditor
        Dim view As GridView = CType(sender, GridView)
        inplaceEditor = view.ActiveEditor
        AddHandler inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
    End Sub
    ''' <summary>
    ''' Detaches the handler from the editor that is hiding, so an editor shown again later does not
    ''' get a second handler.
    ''' </summary>
    Private Sub gridView1_HiddenEditor(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.HiddenEditor
        If inplaceEditor IsNot Nothing Then
            RemoveHandler inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
            inplaceEditor = Nothing
        End If
    End Sub
    ''' <summary>
    ''' On a cover or disc-art cell it opens the art dialog for that folder; on any other cell it
    ''' opens the folder in Explorer. Row handles below 0 belong to non-data rows and are ignored.
    ''' </summary>
    Private Sub DoRowDoubleClick(view As GridView, pt As Point)


        'https://docs.devexpress.com/winforms/DevExpress.XtraGrid.Views.Grid.GridView.CalcHitInfo(System.Drawing.Point)
        Dim info As GridHitInfo = view.CalcHitInfo(pt)
        If info.InRow OrElse info.InRowCell Then
            Dim rowHandle As Integer = info.RowHandle
            If rowHandle > -1 Then
                Dim row As DataRow = view.GetDataRow(rowHandle)
                Dim FullFolderName As String = row("FullFolderName")
                Dim column As DevExpress.XtraGrid.Columns.GridColumn = info.Column
                If column IsNot Nothing Then
                    ' Matched by the column's Name and not by its field name, so the Cover and
                    ' Discart columns must keep these names.
                    If column.Name = "colCover" Or column.Name = "colDiscart" Then
                        ' Set before the dialog opens, because the art-saved events fire while it
                        ' is modal and write into this row.
                        mCurrentGridrow = row
                        frmAlbumArt = New frmShowAlbumArt("")
                        frmAlbumArt.Artist = row("Artist")
                        frmAlbumArt.Album = row("Album")
                        frmAlbumArt.AlbumFolder = FullFolderName
                        frmAlbumArt.ShowDialog()
                        ' Clearing the WithEvents field also detaches its handlers, so a late
                        ' event cannot write to a stale row.
                        frmAlbumArt = Nothing
                    Else
                        If Directory.Exists(FullFolderName) Then
                            ' The path is wrapped in quotes so Explorer gets a folder with spaces
                            ' as one argument.
                            Process.Start("explorer.exe", """" & FullFolderName & """")
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    Private Sub inplaceEditor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The editor's Parent is the GridControl, and the focused view gives the GridView to
        ' hit-test.
        Dim grid As DevExpress.XtraGrid.GridControl = DirectCast(DirectCast(sender, DevExpress.XtraEditors.BaseEdit).Parent, DevExpress.XtraGrid.GridControl)
        Dim pt As Point = grid.PointToClient(Control.MousePosition)
        Dim view As GridView = DirectCast(grid.FocusedView, GridView)
        DoRowDoubleClick(view, pt)
    End Sub

    ''' <summary>
    ''' Scans the chosen folder and all visible subfolders, adding one grid row per folder that has
    ''' tracks. Stop is enabled only while the recursive scan runs.
    ''' </summary>
    Private Sub btnAddSubFolderFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddSubFolderFiles.Click
        'Add files to grid from selected folder and also for all sub folders
        mStopProcessing = False
        _SubFolderCount = 0
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            ' The chosen folder is saved and persisted at once, so it is remembered even if the
            ' scan fails later.
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If Not _LastFolderSelected = "" Then XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            If XtraFolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim mTopDirectory As New System.IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastFolderSelected = mTopDirectory.FullName
                ConfigManager.Write("LastPenteoFolder", _LastFolderSelected)
                ConfigManager.Persist()

                btnStop.Enabled = True
                ProcessDirectoryTree(mTopDirectory)
            End If
            ' Runs whether or not the dialog was confirmed, so Stop is always disabled afterwards.
            btnStop.Enabled = False
            If mStopProcessing = True Then
                Label1.Text = "Stopped by User"
                XtraMessageBox.Show("Stopped by User")
            End If

            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 folder to process (You can add another folder)"
            Else
                Label1.Text = GridView1.DataRowCount & " folder to process (You can add another folder)"
            End If
            ' In a single-line If, every colon-separated statement after Then is conditional, so
            ' all five controls are enabled only when rows exist.
            If GridView1.DataRowCount > 0 Then btnClear.Enabled = True : btnRemove.Enabled = True : btnConvert.Enabled = True : btnChannelVolume.Enabled = True : chkDeleteStereoInputFiles.Enabled = True
            LabelProgress.Text = ""
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
            LabelProgress.Text = ""
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first: the folder itself is scanned before its subfolders, which are visited in name
    ''' order. The stop check at entry ends the whole recursion once the flag is set.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)


        If mStopProcessing = True Then
            Exit Sub
        End If
        ProcessFolderFiles(pDirectory)
        Try

            For Each dir As DirectoryInfo In pDirectory.GetDirectories.OrderBy(Function(x) x.Name)
                ' Skips hidden or system folders and the recycle bin by name. An exception while
                ' listing a folder, such as access denied, silently skips the rest of that
                ' folder's subfolders.
                If (dir.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 AndAlso dir.Name <> "$RECYCLE.BIN" Then ProcessDirectoryTree(dir)
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Scans only the chosen folder with no recursion; Stop stays disabled here because the scan is
    ''' a single call.
    ''' </summary>
    Private Sub btnAddFolderFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddFolderFiles.Click
        'Add files to grid from selected folder (no sub folders)
        mStopProcessing = False
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If Not _LastFolderSelected = "" Then XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            If XtraFolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim mDirectory As New System.IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)

                _LastFolderSelected = mDirectory.FullName
                ConfigManager.Write("LastPenteoFolder", _LastFolderSelected)
                ConfigManager.Persist()
                ProcessFolderFiles(mDirectory)

            End If
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 folder to process (You can add another folder)"
            Else
                Label1.Text = GridView1.DataRowCount & " folders to process (You can add another folder)"
            End If
            If GridView1.DataRowCount > 0 Then btnClear.Enabled = True : btnRemove.Enabled = True : btnConvert.Enabled = True : btnChannelVolume.Enabled = True : chkDeleteStereoInputFiles.Enabled = True

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-scans every folder now in the grid so the counts, tags and art sizes match the disk. Grid
    ''' edits that were not saved to files are lost, and folders that now have no tracks drop out.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        If GridView1.DataRowCount = 0 Then Exit Sub
        Dim mFolderList As New ArrayList
        Dim mDirectory As DirectoryInfo
        Try
            Dim i As Integer = 0

            With GridView1
                ' Row handles 0 to DataRowCount-1 follow the view's current sort and filter, so
                ' only rows the filter shows are kept.
                For i = 0 To .DataRowCount - 1
                    mFolderList.Add(.GetDataRow(i)("FullFolderName").ToString.Trim)
                    Application.DoEvents()
                Next
            End With
        Catch ex As Exception

        End Try

        If mFolderList.Count = 0 Then
            Exit Sub
        End If
        ' The paths are copied into mFolderList first because ClearGrid discards the rows they
        ' come from.
        ClearGrid()
        For x As Integer = 0 To mFolderList.Count - 1
            mDirectory = New DirectoryInfo(mFolderList.Item(x).ToString)
            ProcessFolderFiles(mDirectory)
        Next
        If GridView1.DataRowCount > 0 Then btnClear.Enabled = True : btnRemove.Enabled = True : btnConvert.Enabled = True : btnRefresh.Enabled = True : btnChannelVolume.Enabled = True : chkDeleteStereoInputFiles.Enabled = True
        ' Keeps the delete checkbox in step when the refresh left no rows.
        If GridView1.DataRowCount <= 0 Then chkDeleteStereoInputFiles.Enabled = False

    End Sub
    ''' <summary>
    ''' Appends one folder row and updates the count and progress labels. DoEvents repaints after
    ''' each folder so the grid fills in visibly during a long recursive scan.
    ''' </summary>
    Private Sub AddAlbumFolderInfo(ByVal pFolderName As String, ByVal pFullFolderName As String,
                                   ByVal pArtist As String, ByVal pAlbum As String, ByVal pYear As String, ByVal pFirstComment As String,
                                   ByVal pTracks As Integer, ByVal SanityCheckErrors As String,
                                   ByVal pCover As String, pDiscart As String, ByVal pTagsFrom As String)

        Try

            Dim mNewRow = mdtFolders.NewRow
            mNewRow("FolderName") = pFolderName
            mNewRow("FullFolderName") = pFullFolderName
            mNewRow("Artist") = pArtist
            mNewRow("Album") = pAlbum
            mNewRow("Year") = pYear
            mNewRow("Comment") = pFirstComment
            mNewRow("TagSource") = pTagsFrom
            mNewRow("Tracks") = pTracks
            mNewRow("Cover") = pCover
            mNewRow("Discart") = pDiscart
            mNewRow("Errors") = SanityCheckErrors
            mdtFolders.Rows.Add(mNewRow)
            ' Incremented only after the row is added, so a failed add is not counted.
            mAlbumCount += 1
            Label1.Text = mAlbumCount.ToString & " Albums"
            LabelProgress.Text = pFullFolderName
            btnRefresh.Enabled = True
            Application.DoEvents()
            If Not SanityCheckErrors = "" Then
                mNewRow.SetColumnError(0, SanityCheckErrors) 'this line should be done after the .add, otherwise it wont work/persist in the grid
            End If

        Catch ex As Exception

            XtraMessageBox.Show("Error adding Album folder info: " & pFullFolderName & " - " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Gathers one folder's grid row: the track count and first tags from the media files, then the
    ''' cover and disc art sizes. Folders named exactly "extrafanart" or "extrathumbs" are artwork
    ''' folders and are skipped; the name test is case-sensitive.
    ''' </summary>
    Private Sub ProcessFolderFiles(pDirectory As DirectoryInfo)

        If mStopProcessing = True Then Exit Sub
        If pDirectory.Name = "extrafanart" Or pDirectory.Name = "extrathumbs" Then Exit Sub

        Dim mFirstAlbum As String = ""
        Dim mFirstTitle As String = ""
        Dim mFirstArtist As String = ""
        Dim mFirstYear As String = ""
        Dim mFirstComment As String = ""
        Dim mErrors As String = ""
        ' Filled through the ByRef arguments; mErrors gets the file-count rule message that later
        ' decides whether the folder is processed.
        Dim mTagsFrom As String = "" 'this is the original filetype that is saying where the output tags came from i.e. from Flac or Wav etc
        Dim mTracks As Integer = ProcessFolderMediaFilesByChannels(pDirectory, mFirstAlbum, mFirstTitle, mFirstYear, mFirstArtist, mFirstComment, mErrors, mTagsFrom)

        'get original artwork here
        Dim mFirstFolder As String = pDirectory.FullName
        Dim mFirstAlbumArtfile As String = ""
        Try
            ' The first name in the preference order that exists wins. Example: with
            ' "folder.jpg|cover.jpg" and only a 600-high, 500-wide cover.jpg present, the Cover
            ' cell reads "600x500" (height first).
            For Each item In _CoverArtFileNames
                If IO.File.Exists(Path.Combine(mFirstFolder, CStr(item))) Then
                    ' Image.FromFile keeps the file locked until Dispose, so the image is disposed
                    ' right after its size is read, freeing the file for the art dialog or later
                    ' retagging.
                    Dim img As Image = Image.FromFile(Path.Combine(mFirstFolder, CStr(item)))
                    mFirstAlbumArtfile = img.Height.ToString & "x" & img.Width.ToString
                    img.Dispose()
                    Exit For
                End If
                Application.DoEvents()

            Next
        Catch ex As Exception

        End Try
        Application.DoEvents()

        Dim mFirstDiscart As String = ""
        Try
            For Each item In _DiscArtFileNames
                If File.Exists(Path.Combine(mFirstFolder, CStr(item))) Then
                    Dim ip = Image.FromFile(Path.Combine(mFirstFolder, CStr(item)))
                    mFirstDiscart = ip.Height.ToString & "x" & ip.Width.ToString
                    ip.Dispose()
                    Exit For
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try

        Application.DoEvents()




        ' Only folders with at least one counted track get a row; for example, a folder holding
        ' only art files is left out.
        If mTracks > 0 Then
            AddAlbumFolderInfo(pDirectory.Name, pDirectory.FullName, mFirstArtist, mFirstAlbum, mFirstYear, mFirstComment, mTracks, mErrors, mFirstAlbumArtfile, mFirstDiscart, mTagsFrom)
        End If


    End Sub
    ''' <summary>
    ''' Extension-based counting: ".flac" files are outputs and ".wav" files (".m4a" in non-Penteo
    ''' mode) are inputs. Tags come from the first FLAC if it has a title; otherwise they come from
    ''' the first input file.
    ''' </summary>
    Private Function ProcessFolderMediaFiles(pDirectory As DirectoryInfo, ByRef FirstAlbum As String, ByRef FirstTitle As String, ByRef FirstYear As String, ByRef FirstArtist As String, ByRef FirstComment As String, ByRef pErrors As String, ByRef pTagsFrom As String) As Integer

        Dim mTracks As Integer
        Dim iFLAC As Integer = 0
        Dim iWav As Integer = 0
        Dim pComment As String = ""
        pErrors = ""
        FirstComment = ""
        pTagsFrom = ""
        Dim bReadTagsfromFlac As Boolean = False
        ' Every FLAC is counted, but only the first one in OrderByNatural name order is read for
        ' tags.
        For Each file In pDirectory.GetFiles("*.flac").OrderByNatural(Function(x) x.Name, Nothing)
            iFLAC += 1
            If iFLAC = 1 Then
                If DoesFileHaveTags(file) Then
                    Try
                        Using mFile = TagLib.File.Create(file.FullName)
                            FirstAlbum = GetString(mFile.Tag.Album)
                            FirstTitle = GetString(mFile.Tag.Title)
                            FirstYear = GetString(mFile.Tag.Year)
                            pComment = GetString(mFile.Tag.Comment)
                            If FirstComment = "" Then FirstComment = pComment
                            If mFile.Tag.AlbumArtists.Count > 0 Then
                                FirstArtist = mFile.Tag.AlbumArtists(0).ToString
                            Else
                                If mFile.Tag.Performers.Count > 0 Then
                                    FirstArtist = mFile.Tag.Performers(0).ToString
                                End If
                            End If
                            bReadTagsfromFlac = True
                            pTagsFrom = "flac"
                        End Using
                    Catch ex As Exception
                        ' A read failure sets album, title and artist to "Not Tagged"; year and
                        ' comment keep whatever they already held.
                        FirstAlbum = "Not Tagged"
                        FirstTitle = "Not Tagged"
                        FirstArtist = "Not Tagged"
                        bReadTagsfromFlac = False
                    End Try
                End If
            End If
        Next
        Dim mMediadFileType As String = "*.wav"
        If mNONPenteoMode = True Then
            mMediadFileType = "*.m4a"
        End If
        For Each file In pDirectory.GetFiles(mMediadFileType).OrderByNatural(Function(x) x.Name, Nothing)
            iWav += 1

            ' Only runs when no FLAC supplied tags, so a tagged FLAC always wins over a tagged
            ' input file.
            If iWav = 1 And bReadTagsfromFlac = False Then

                If DoesFileHaveTags(file) Then
                    Try
                        Using mFile = TagLib.File.Create(file.FullName)
                            FirstAlbum = GetString(mFile.Tag.Album)
                            FirstTitle = GetString(mFile.Tag.Title)
                            FirstYear = GetString(mFile.Tag.Year)
                            pComment = GetString(mFile.Tag.Comment)
                            If FirstComment = "" Then FirstComment = pComment
                            If mFile.Tag.AlbumArtists.Count > 0 Then
                                FirstArtist = mFile.Tag.AlbumArtists(0).ToString
                            Else
                                If mFile.Tag.Performers.Count > 0 Then
                                    FirstArtist = mFile.Tag.Performers(0).ToString
                                End If
                            End If
                            pTagsFrom = mMediadFileType.Replace("*.", "")
                        End Using
                    Catch ex As Exception
                        FirstAlbum = "Not Tagged"
                        FirstTitle = "Not Tagged"
                        FirstArtist = "Not Tagged"
                    End Try
                Else
                    FirstAlbum = "Not Tagged"
                    FirstTitle = "Not Tagged"
                    FirstArtist = "Not Tagged"
                End If
            End If
        Next

        ' Example: 10 wav and 10 flac give 10 and no error; 10 wav and 0 flac give 10 and the "No
        ' output" message; 10 wav and 8 flac give 18 with the mismatch message; 0 wav and 8 flac
        ' give 8 with "No input Wav files exist."
        mTracks = iWav + iFLAC
        If _CopyFolderMode Then
            If iFLAC = 0 Then
                pErrors = "No input Flac files exist."
            End If
            ' Copy-folder mode counts only FLACs, so a folder without them gets 0 tracks and no
            ' row.
            Return iFLAC
        Else
            If iWav = 0 Then
                pErrors = "No input Wav files exist."
            End If
            If iFLAC = 0 And iWav > 0 Then 'can add tags if at least one wav file exists
                pErrors = (pErrors & " No output Penteo FLACs exist (There are " & iWav & " wavs)").Trim
                Return iWav
            ElseIf iFLAC = 0 And iWav = 0 Then
                pErrors = "No input Wav files exist and No output Penteo FLACs exist"
            ElseIf Not iFLAC = iWav And iWav > 0 Then 'can add tags if at least one wav file less than number of flac file
                pErrors = (pErrors & " Number of input Wavs not same as Penteo FLACs").Trim
            ElseIf iFLAC = iWav Then
                Return iFLAC 'return track count if number of output files == number of wav files -this is the only time we say it is known as an album
            End If
            Return mTracks
        End If


    End Function
    ''' <summary>
    ''' Same return rules as ProcessFolderMediaFiles, but files are split by channel count: exactly
    ''' 2 channels means a stereo input, and any other count is counted as output whatever the
    ''' extension. Tags are read from the first stereo file and again from the first file with more
    ''' than 2 channels, so the later of the two in name order overwrites the fields it sets.
    ''' </summary>
    Private Function ProcessFolderMediaFilesByChannels(pDirectory As DirectoryInfo, ByRef FirstAlbum As String, ByRef FirstTitle As String, ByRef FirstYear As String, ByRef FirstArtist As String, ByRef FirstComment As String, ByRef pErrors As String, ByRef pTagsFrom As String) As Integer

        Dim mTracks As Integer
        Dim iFLAC As Integer = 0
        Dim iStereo As Integer = 0
        Dim pComment As String = ""
        pErrors = ""
        FirstComment = ""
        pTagsFrom = ""
        Dim mNoOfChannels As Integer = 0
        For Each File In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
            Application.DoEvents()
            ' GetMediaChannels returns text, which Option Strict Off converts to Integer here. A
            ' failed read gives "0", so such a file counts as output but is never read for tags.
            If File.Extension = "" OrElse Not mSupportedTaggingFileMediaTypes.Contains(File.Extension.ToLower) Then Continue For
            mNoOfChannels = GetMediaChannels(File)
            If mNoOfChannels = 2 Then
                iStereo += 1
            Else
                iFLAC += 1
            End If
            ' Example: with "01.wav" (2ch) and "01.flac" (6ch), the stereo file is read first and
            ' the 6ch file then overwrites its album, title and year.
            If (iStereo = 1 And mNoOfChannels = 2) Or (iFLAC = 1 And mNoOfChannels > 2) Then
                If DoesFileHaveTags(File) Then
                    Try
                        Using mFile = TagLib.File.Create(File.FullName)
                            FirstAlbum = GetString(mFile.Tag.Album)
                            FirstTitle = GetString(mFile.Tag.Title)
                            FirstYear = GetString(mFile.Tag.Year)
                            pComment = GetString(mFile.Tag.Comment)
                            If FirstComment = "" Then FirstComment = pComment
                            If mFile.Tag.AlbumArtists.Count > 0 Then
                                FirstArtist = mFile.Tag.AlbumArtists(0).ToString
                            Else
                                If mFile.Tag.Performers.Count > 0 Then
                                    FirstArtist = mFile.Tag.Performers(0).ToString
                                End If
                            End If
                            ' Set to "flac" whichever file supplied the tags, so the TagsFrom
                            ' column always shows "flac" once tags are read.
                            pTagsFrom = "flac"
                        End Using
                    Catch ex As Exception
                        FirstAlbum = "Not Tagged"
                        FirstTitle = "Not Tagged"
                        FirstArtist = "Not Tagged"
                    End Try
                End If
            End If
        Next
        ' Example: 10 stereo and 10 six-channel files give 10 and no error; 10 stereo only gives
        ' 10 and the "No output" message; 0 stereo and 10 multichannel files give 10 with "No
        ' stereo Input files exist.", which DoDoPenteoTagging still accepts; 10 and 9 give 19 with
        ' the mismatch message.
        mTracks = iStereo + iFLAC
        ' Copy-folder mode reports only the multichannel count; 0 means the folder gets no row.
        If _CopyFolderMode Then
            If iFLAC = 0 Then
                pErrors = "No Penteo Output files exist."
            End If
            Return iFLAC
        Else
            If iStereo = 0 Then
                pErrors = "No stereo Input files exist."
            End If
            If iFLAC = 0 And iStereo > 0 Then 'can add tags if at least one stereo file exists
                pErrors = (pErrors & " No output Penteo exist (There are " & iStereo & " stereo input files)").Trim
                Return iStereo
            ElseIf iFLAC = 0 And iStereo = 0 Then
                pErrors = "No stereo input files exist and no output Penteo files exist"
            ElseIf Not iFLAC = iStereo And iStereo > 0 Then
                pErrors = (pErrors & " Number of stereo input files not same as Penteo output files").Trim
            ElseIf iFLAC = iStereo Then
                Return iFLAC 'return track count if number of output files == number of input files -this is the only time we say it is known as an album
            End If
            Return mTracks
        End If


    End Function
    ''' <summary>
    ''' A file counts as tagged only when its title is present and not empty. Other tags are
    ''' ignored, and any failure to open the file gives False.
    ''' </summary>
    Private Function DoesFileHaveTags(ByVal pMusicFile As FileInfo) As Boolean

        Dim mFileHasTags As Boolean = True
        Try
            Using aFlacFile As TagLib.File = TagLib.File.Create(pMusicFile.FullName)
                If aFlacFile.Tag.Title Is Nothing Then mFileHasTags = False
                If GetString(aFlacFile.Tag.Title) = "" Then mFileHasTags = False
            End Using

            Return mFileHasTags
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' The running loop sees the flag at its next check, because DoEvents inside the loop lets this
    ''' click be handled mid-run.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click
        mStopProcessing = True
        Label1.Text = "Stop Pending..."
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The DataRows are gathered before any delete so that removing rows cannot shift the handles
    ''' still being read.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        If GridView1.DataRowCount = 0 Then
            Exit Sub
        End If
        Dim mFolders As New ArrayList
        Try
            Dim i As Integer = 0

            With GridView1
                For i = 0 To .SelectedRowsCount - 1
                    If .GetSelectedRows(i) >= 0 Then
                        mFolders.Add(.GetDataRow(.GetSelectedRows(i)))
                    End If
                Next
                ' After For i = 0 To n-1, i equals n, so 0 here means no rows were selected.
                If i = 0 Then
                    XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If
            End With
        Catch ex As Exception

        End Try

        If mFolders.Count = 0 Then
            Exit Sub
        End If
        For x As Integer = 0 To mFolders.Count - 1
            Dim row As DataRow = CType(mFolders.Item(x), DataRow)
            ' These rows were added and never accepted, so Delete removes them from the table and
            ' the grid at once.
            row.Delete()
        Next
        If GridView1.DataRowCount = 0 Then btnClear.Enabled = False : btnRemove.Enabled = False : btnConvert.Enabled = False : btnRefresh.Enabled = False : btnChannelVolume.Enabled = False : chkDeleteStereoInputFiles.Enabled = False
        Label1.Text = GridView1.DataRowCount & " folders to convert"

    End Sub
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        'deleting whole grid list
        If GridView1.DataRowCount = 0 Then
            Exit Sub
        End If
        ClearGrid()
    End Sub
    ''' <summary>
    ''' Removes rows but keeps the columns, so SetSetupGrid does not need to run again. It then
    ''' disables the buttons that need rows.
    ''' </summary>
    Private Sub ClearGrid()

        Try
            mdtFolders.Clear()
            GridView1.RefreshData()
        Catch ex As Exception

        End Try
        If GridView1.DataRowCount = 0 Then btnClear.Enabled = False : btnRemove.Enabled = False : btnConvert.Enabled = False : btnRefresh.Enabled = False : btnChannelVolume.Enabled = False : chkDeleteStereoInputFiles.Enabled = False
        Label1.Text = GridView1.DataRowCount & " folders to update"

    End Sub
    ''' <summary>
    ''' Nothing runs in copy-folder mode. In delete mode only a Yes answer proceeds; No and Cancel
    ''' both exit.
    ''' </summary>
    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConvert.Click
        If GridView1.DataRowCount = 0 Then
            XtraMessageBox.Show("No music folder(s) added to the queue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        mStopProcessing = False

        If Not _CopyFolderMode Then
            If _DeleteStereoFilesOnCompletion Then
                If XtraMessageBox.Show("Are you sure you want to Delete all Stereo files?", "Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ProcessDeleteStereoFiles()
                Else
                    Exit Sub
                End If
            Else
                'need to check if remix 4.1 from 6 channel is chosen as has risks if not 4.1 upmix
                If _Remix4pt1from6ch Then
                    If XtraMessageBox.Show("WARNING: You have selected the Remix 4.1 files in 6 channel file option" & vbNewLine & "This will incorrectly mix 5.1 files that are NOT made with a PENTEO 4.1 Upmix" & vbNewLine & vbNewLine & "Are you sure you selected only 4.1 upmixes and you wish to continue?", "Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.Yes Then
                        Exit Sub
                    End If
                End If
                DoDoPenteoTagging()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs tag copy, rename and remix for each grid folder whose Errors text allows it, asking
    ''' first when some folders are excluded. After the run it shows the elapsed time and how many
    ''' folders finished.
    ''' </summary>
    Private Sub DoDoPenteoTagging()
        Dim i As Integer
        Dim iNoOfRowsWontProcess As Integer = 0
        Label1.Text = "Processing..."
        Application.DoEvents()

        Dim sw As New Stopwatch()
        Dim mDuration As String = ""
        sw.Start()

        btnStop.Enabled = True
        btnConvert.Enabled = False
        Label1.Text = "Processing..."
        Application.DoEvents()
        Dim mFolderList As New ArrayList
        For i = 0 To GridView1.DataRowCount - 1
            Application.DoEvents()
            ' Accepted rows are those with no error, those marked by ProcessDeleteStereoFiles, and
            ' those found with only multichannel files. These strings must stay identical to the
            ' ones the scan and delete code write.
            If GetString(GridView1.GetDataRow(i)("Errors")) = "" Or GetString(GridView1.GetDataRow(i)("Errors")) = "Stereo Input files Deleted" Or GetString(GridView1.GetDataRow(i)("Errors")) = "No stereo Input files exist." Then 'list of folders to process
                mFolderList.Add(GridView1.GetDataRow(i))
            Else
                iNoOfRowsWontProcess += 1
            End If
        Next
        Dim mNoOfRowsToDo = mFolderList.Count

        If iNoOfRowsWontProcess > 0 Then
            If mNoOfRowsToDo > 0 Then
                If XtraMessageBox.Show("Some folders have file rule errors and will not be processed?" & vbNewLine & "Do you still want to continue?", "Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If
            Else
                XtraMessageBox.Show("All folders have file rule errors and cannot be processed", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            End If
        End If
        Label1.Text = "Processing folder: 1 of " & mNoOfRowsToDo
        Application.DoEvents()
        ' After a full loop, i equals the folder count, which the completion messages report.
        For i = 0 To mFolderList.Count - 1
            Dim dtFolders As DataRow = CType(mFolderList.Item(i), DataRow)
            Label1.Text = "Processing folder: " & i + 1 & " of " & GridView1.DataRowCount
            Application.DoEvents()
            ' The short pause and DoEvents let the label repaint before the folder's file work
            ' starts.
            Thread.Sleep(300)
            Application.DoEvents()
            Dim mDirectory As New DirectoryInfo(CStr(dtFolders("FullFolderName")))
            Application.DoEvents()

            ProcessPenteoFilesByChannelCount(mDirectory, dtFolders, i, mNoOfRowsToDo)
            Application.DoEvents()
            ' Checked only after a folder completes, so a Stop click never leaves a folder half
            ' done by this loop.
            If mStopProcessing = True Then
                Exit For
            End If

        Next
        If GridView1.DataRowCount > 0 Then
            sw.Stop()
            Dim mElapsedTime = sw.Elapsed
            mElapsedTime = mElapsedTime.Duration
            ' The "mm" format shows only the minutes part of the TimeSpan, so a 1:05:30 run reads
            ' "05:30".
            mDuration = mElapsedTime.ToString("mm\:ss")
        End If
        Application.DoEvents()
        LabelProgress.Text = ""
        Application.DoEvents()
        If mStopProcessing = True Then
            Label1.Text = "Stopped by User - Completed " & i & " of " & mNoOfRowsToDo & " folders (in " & mDuration & " min:sec)"
            XtraMessageBox.Show("Stopped by User - Completed " & i & " of " & mNoOfRowsToDo & " folders (in " & mDuration & " min:sec)")
        Else
            Label1.Text = "Completed " & i & " folders (in " & mDuration & " minutes)"
            XtraMessageBox.Show("Completed " & i & " folders (in " & mDuration & " minutes)")
        End If
        btnConvert.Enabled = True
        btnStop.Enabled = False
        Label1.Text = "Ready"
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Deletes the 2-channel files in every folder whose Errors text is blank after trimming, which
    ''' is stricter than the tagging filter. It then marks each folder so that a later tagging run
    ''' takes the update-from-grid path.
    ''' </summary>
    Private Sub ProcessDeleteStereoFiles()
        Label1.Text = "Processing..."
        btnStop.Enabled = True
        btnConvert.Enabled = False
        Application.DoEvents()
        Dim i As Integer
        Dim mFolderList As New ArrayList
        For i = 0 To GridView1.DataRowCount - 1
            Application.DoEvents()
            If GetString(GridView1.GetDataRow(i)("Errors")).Trim = "" Then 'list of folders to process
                mFolderList.Add(GridView1.GetDataRow(i))
            End If
            If mStopProcessing = True Then
                Exit For
            End If
        Next
        Dim mNoOfRowsToDo = mFolderList.Count

        For i = 0 To mFolderList.Count - 1
            Dim dtFolders As DataRow = CType(mFolderList.Item(i), DataRow)
            Application.DoEvents()
            If mStopProcessing = True Then
                Exit For
            End If
            Label1.Text = "Processing folder: " & i + 1 & " of " & GridView1.DataRowCount
            Application.DoEvents()
            Thread.Sleep(300)
            Application.DoEvents()
            Dim mDirectory As New DirectoryInfo(dtFolders("FullFolderName"))
            Application.DoEvents()

            DeleteStereoiles(mDirectory)

            ' This exact text is one of the values DoDoPenteoTagging accepts, so the folder can
            ' still be retagged from the grid afterwards. The row is marked even when a single
            ' delete failed.
            dtFolders("Errors") = "Stereo Input files Deleted" 'override errors with this as it has done whatever processing was required
            dtFolders.SetColumnError(0, "All stereo files were Deleted. Only Tagging from Grid can ben done now.")
            Application.DoEvents()
        Next
        Application.DoEvents()
        LabelProgress.Text = ""
        Application.DoEvents()
        If mStopProcessing = True Then
            Label1.Text = "Stopped by User - Completed " & i & " of " & mNoOfRowsToDo & " folders"
            XtraMessageBox.Show("Stopped by User - Completed " & i & " of " & mNoOfRowsToDo & " folders")
        Else
            Label1.Text = "Completed " & i & " folders"
            XtraMessageBox.Show("Completed " & i & " folders")
        End If
        btnConvert.Enabled = True
        btnStop.Enabled = False
        Label1.Text = "Ready"
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Deletes every .wav in the folder; a failed delete is reported and the loop goes on with the
    ''' next file.
    ''' </summary>
    Private Sub DeleteWavFiles(ByVal pDirectory As DirectoryInfo)

        For Each File In pDirectory.GetFiles("*.wav").OrderBy(Function(x) x.Name)
            Try
                IO.File.Delete(File.FullName)
            Catch ex As Exception
                XtraMessageBox.Show("Error Deleting .wav file: " & File.FullName & vbNewLine & ex.Message)
            End Try
            Application.DoEvents()
        Next

    End Sub
    ''' <summary>
    ''' Deletes only supported files that report exactly 2 channels. A failed channel read gives
    ''' "0", so that file is kept.
    ''' </summary>
    Private Sub DeleteStereoiles(ByVal pDirectory As DirectoryInfo)

        For Each File In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If File.Extension = "" OrElse Not mSupportedTaggingFileMediaTypes.Contains(File.Extension.ToLower) Then Continue For
            Dim mNoOfChannels As Integer = GetMediaChannels(File)
            If mNoOfChannels = 2 Then
                Try
                    IO.File.Delete(File.FullName)
                Catch ex As Exception
                    XtraMessageBox.Show("Error Deleting stereo file: " & File.FullName & vbNewLine & ex.Message)
                End Try
                Application.DoEvents()
            End If


        Next

    End Sub

    Private Sub GetInputAndOutputFilesfromFolder(pDirectory As DirectoryInfo)

        ' Each supported file goes into one of two lists by channel count. Files with the folder's
        ' lowest count are inputs and all others are outputs. Example: ten 2-channel and ten
        ' 6-channel files give ten inputs and ten outputs. With 2, 4 and 6 channel files, both the
        ' 4 and 6 channel files are outputs. When every file has the same count, all are inputs
        ' and the output list is empty, unless that count is above 2: a folder left with only
        ' multichannel files (its stereo inputs deleted) has only outputs, which are then
        ' updated from the grid. The start value 8 is only ever lowered, so if every file
        ' has more than 8 channels, none equals it and all go to outputs. A file whose channel
        ' read fails counts as 0 and becomes the only input.
        Dim mLowestChannelCount As Integer = 8 'to later determine which files are the inputs
        Dim mAllFiles As New List(Of MusicFileInfo)
        ' New list objects are created rather than cleared, so a reference taken earlier keeps the
        ' previous folder's files.
        mListOfInputFiles = New List(Of MusicFileInfo)
        mListOfOutputFiles = New List(Of MusicFileInfo)
        Dim mNoOfChannels As Integer
        For Each File In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
            If File.Extension = "" OrElse Not mSupportedTaggingFileMediaTypes.Contains(File.Extension.ToLower) Then Continue For
            mNoOfChannels = GetMediaChannels(File)
            If mNoOfChannels < mLowestChannelCount Then
                mLowestChannelCount = mNoOfChannels
            End If
            mAllFiles.Add(New MusicFileInfo(File, mNoOfChannels))
        Next
        For Each item In mAllFiles
            If item.NumberOfChannels = mLowestChannelCount Then
                mListOfInputFiles.Add(item)
            Else
                mListOfOutputFiles.Add(item)
            End If
        Next
        If mListOfOutputFiles.Count = 0 AndAlso mLowestChannelCount > 2 Then
            mListOfOutputFiles = mListOfInputFiles
            mListOfInputFiles = New List(Of MusicFileInfo)
        End If


    End Sub
    ''' <summary>
    ''' Extension-based variant: the n-th input (.wav, or .m4a in non-Penteo mode) gives its tags to
    ''' the n-th FLAC, then the FLACs are renamed by position and optionally remixed. It returns 1
    ''' when it worked on the folder and 0 when there was nothing to do.
    ''' </summary>
    Private Function ProcessPenteoFiles(ByVal pDirectory As DirectoryInfo, ByVal pRow As DataRow, ByVal pCurrentRowNo As Integer, ByVal pNoOfRowsToDo As Integer) As Integer
        Dim iCurrentWav As Integer = 1
        Dim mNewFileName As String = ""
        Dim mNewFileName2 As String
        Dim mNewName As String

        Dim mHasQuadMusic As Boolean = False
        GetInputAndOutputFilesfromFolder(pDirectory)
        Dim mNoOfWaves As Integer = pDirectory.GetFiles("*.wav").Length
        Dim mNoOfFlacs As Integer = pDirectory.GetFiles("*.flac").Length
        If mNONPenteoMode Then
            mNoOfWaves = pDirectory.GetFiles("*.m4a").Length
        End If

        ' With no inputs, only album, comment and cover art are rewritten from the grid; artist
        ' and year are left as they are in each file.
        If mNoOfWaves = 0 And mNoOfFlacs > 0 Then
            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Updating Tags from Grid"
            Application.DoEvents()
            Thread.Sleep(500)
            For Each flacFile In pDirectory.GetFiles("*.flac").OrderByNatural(Function(x) x.Name, Nothing)
                Application.DoEvents()
                Try
                    Dim mFile = TagLib.File.Create(flacFile.FullName)
                    mFile.Tag.Album = GetString(pRow.Item("Album"))
                    mFile.Tag.Comment = GetString(pRow.Item("Comment"))
                    Application.DoEvents()
                    If _ReTagCoverArt = True Then
                        Try
                            Dim mLargeFileName1 As String
                            mLargeFileName1 = Path.Combine(flacFile.DirectoryName, "folder.jpg")
                            If Not File.Exists(mLargeFileName1) Then
                                mLargeFileName1 = Path.Combine(flacFile.DirectoryName, "cover.jpg")
                            End If
                            If File.Exists(mLargeFileName1) Then
                                mFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mLargeFileName1)}
                                mFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                                mFile.Tag.Pictures(0).MimeType = "image/jpeg"

                            End If
                            Application.DoEvents()
                        Catch ex As Exception
                            XtraMessageBox.Show("Error In ProcessPenteoFiles (ReTagArt) :   " & flacFile.FullName & vbNewLine & ex.Message)
                        End Try
                    End If
                    mFile.Save()
                    mFile.Dispose()
                Catch ex As Exception
                End Try
            Next
            Return 1   'return 1 if file was converted

        ElseIf mNoOfWaves = 0 Then
            Return 0
        ElseIf mNoOfWaves > 0 Then

            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Copying Tags"
            Application.DoEvents()
            Thread.Sleep(400)
            Dim mMediadFileType As String = "*.wav"
            If mNONPenteoMode = True Then
                mMediadFileType = "*.m4a"
            End If
            iCurrentWav = 1
            ' Pairs by position: with a.wav, b.wav, c.wav and two FLACs, a goes to the first FLAC
            ' and b to the second, while c finds "" and is skipped.
            For Each file In pDirectory.GetFiles(mMediadFileType).OrderByNatural(Function(x) x.Name, Nothing)
                Application.DoEvents()
                mNewFileName = GetFileByNameSortOrder(pDirectory, "flac", iCurrentWav)
                If Not mNewFileName = "" Then
                    CopyTags(file.FullName, mNewFileName, pRow)
                    Application.DoEvents()
                End If

                iCurrentWav += 1
            Next
            Application.DoEvents()
            ' Non-Penteo mode stops after tag copying, leaving names and channel layouts as they
            ' were.
            If mNONPenteoMode = True Then
                Return 1
            End If

            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Renaming FLAC Files"
            Application.DoEvents()
            Thread.Sleep(400)
            Application.DoEvents()
            ' The names are snapshotted before any rename so that renaming cannot change the set
            ' being walked.
            Dim mFlacFilesToRename As New ArrayList
            For Each file In pDirectory.GetFiles("*.flac").OrderByNatural(Function(x) x.Name, Nothing)
                Application.DoEvents()
                mFlacFilesToRename.Add(file)
            Next
            For j = 0 To mFlacFilesToRename.Count - 1
                Dim myFile As FileInfo = CType(mFlacFilesToRename.Item(j), FileInfo)

                mNewFileName = myFile.Name
                Application.DoEvents()
                ' In this variant the 6-channel check is reached only when neither quad option is
                ' on.
                If _RemixQuadSilentC Or _RemixQuadSilentCandLFE Then
                    If Not mHasQuadMusic Then
                        If GetMediaChannels(myFile) = "4" Then
                            mHasQuadMusic = True
                        End If
                    End If
                Else
                    If _Remix4pt1from6ch = True Then
                        If Not mHasQuadMusic Then
                            If GetMediaChannels(myFile) = "6" Then
                                mHasQuadMusic = True
                            End If
                        End If
                    End If
                End If

                mNewFileName2 = MakeNewFileName(myFile.FullName)  'this adds leading zero and decimal place if necessary

                ' The index is padded to two digits: j=0 with title "Intro" gives "01.
                ' Intro.flac". Padding never truncates, so j=99 gives "100. ".
                mNewName = (j + 1).ToString.PadLeft(2, "0") & ". " & mNewFileName2 & ".flac"
                Application.DoEvents()
                Try
                    ' MoveTo fails when the target exists, so an existing file with the new name
                    ' is deleted first; a file already carrying its new name is left alone.
                    If Not mNewName = mNewFileName Then
                        If File.Exists(Path.Combine(myFile.Directory.FullName, mNewName)) Then
                            File.Delete(Path.Combine(myFile.Directory.FullName, mNewName))
                        End If
                        myFile.MoveTo(IO.Path.Combine(myFile.Directory.FullName, mNewName))
                    End If
                Catch ex As Exception
                    XtraMessageBox.Show("Error Renaming file: " & myFile.FullName & " to: " & vbNewLine & Path.Combine(myFile.Directory.FullName, mNewName) & vbNewLine & ex.Message)
                End Try
                Application.DoEvents()
            Next

            If mHasQuadMusic Then
                If _RemixQuadSilentC Then
                    LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad FLAC files (adding silent centre)"
                ElseIf _RemixQuadSilentCandLFE Then
                    LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad FLAC files (adding silent centre && LFE)"
                ElseIf _Remix4pt1from6ch Then
                    LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad + LFE FLAC files (inserting silent centre)"
                End If
                Application.DoEvents()
                Thread.Sleep(300)
                Application.DoEvents()
                Dim mFlacFilesToRemix As New ArrayList
                ' The folder is listed again after the renames so the remix sees the new paths,
                ' and each file's channel count is read from disk again.
                For Each file In pDirectory.GetFiles("*.flac").OrderByNatural(Function(x) x.Name, Nothing)
                    Application.DoEvents()
                    mFlacFilesToRemix.Add(file)

                Next
                Dim mTotFiles = mFlacFilesToRemix.Count
                For i = 0 To mFlacFilesToRemix.Count - 1
                    Label1.Text = "Processing folder: " & pCurrentRowNo + 1 & " of " & pNoOfRowsToDo & " - File: " & i + 1 & " of " & mTotFiles
                    Application.DoEvents()
                    Dim myFile As FileInfo = CType(mFlacFilesToRemix.Item(i), FileInfo)
                    If GetMediaChannels(myFile) = "4" Then
                        If _RemixQuadSilentC Then
                            DoAddSilentChannelToQuad(myFile.FullName, 5)
                        ElseIf _RemixQuadSilentCandLFE Then
                            DoAddSilentChannelToQuad(myFile.FullName, 6)
                        End If


                    End If
                    If GetMediaChannels(myFile) = "6" Then
                        If _Remix4pt1from6ch Then
                            DoRemix4ptfor16ch(myFile.FullName)
                        End If
                    End If
                    Application.DoEvents()

                Next
            End If


            Return 1
        End If
    End Function
    ''' <summary>
    ''' The method DoDoPenteoTagging calls. It has three outcomes: outputs only, which are retagged
    ''' from the grid (returns 1); no files at all (returns 0); or inputs present, in which case
    ''' tags are copied pairwise, outputs are renamed and quad or 4.1 remixes are applied (returns
    ''' 1).
    ''' </summary>
    Private Function ProcessPenteoFilesByChannelCount(ByVal pDirectory As DirectoryInfo, ByVal pRow As DataRow, ByVal pCurrentRowNo As Integer, ByVal pNoOfRowsToDo As Integer) As Integer
        Dim iCurrentWav As Integer = 1
        Dim mNewFileName As String = ""
        Dim mNewFileName2 As String
        Dim mNewName As String

        Dim mHasQuadMusic As Boolean = False
        GetInputAndOutputFilesfromFolder(pDirectory)
        Dim mNoOfInputFiles As Integer = mListOfInputFiles.Count
        ' Counts outputs of any supported extension, not only FLAC, despite the variable name.
        Dim mNoOfFlacs As Integer = mListOfOutputFiles.Count

        If mNoOfInputFiles = 0 And mNoOfFlacs > 0 Then
            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Updating Tags from Grid"
            Application.DoEvents()
            Thread.Sleep(200)
            For Each MusicFile In mListOfOutputFiles
                Dim myFile As FileInfo = MusicFile.MusicFile
                Application.DoEvents()
                Try
                    Dim mFile = TagLib.File.Create(myFile.FullName)
                    mFile.Tag.Album = GetString(pRow.Item("Album"))
                    mFile.Tag.Comment = GetString(pRow.Item("Comment"))
                    Application.DoEvents()
                    If _ReTagCoverArt = True Then
                        Try
                            Dim mLargeFileName1 As String
                            ' Only folder.jpg and then cover.jpg are tried here, not the
                            ' preference list used for the grid's Cover column.
                            mLargeFileName1 = Path.Combine(myFile.DirectoryName, "folder.jpg")
                            If Not File.Exists(mLargeFileName1) Then
                                mLargeFileName1 = Path.Combine(myFile.DirectoryName, "cover.jpg")
                            End If
                            If File.Exists(mLargeFileName1) Then
                                ' Replaces every embedded picture with this single front cover and
                                ' labels it JPEG.
                                mFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mLargeFileName1)}
                                mFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                                mFile.Tag.Pictures(0).MimeType = "image/jpeg"

                            End If
                            Application.DoEvents()
                        Catch ex As Exception
                            XtraMessageBox.Show("Error in ProcessPenteoFiles (ReTagArt): " & myFile.FullName & vbNewLine & ex.Message)
                        End Try
                    End If
                    mFile.Save()
                    mFile.Dispose()
                Catch ex As Exception
                End Try
            Next
            Return 1   'return 1 if file was converted

        ElseIf mNoOfInputFiles = 0 Then
            Return 0
        ElseIf mNoOfInputFiles > 0 Then

            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Copying Tags"
            Application.DoEvents()
            Thread.Sleep(400)
            iCurrentWav = 1
            ' The n-th input in name order gives its tags to the n-th output. Example: 01 A.wav
            ' (2ch) goes to 01 A.flac (6ch). Surplus inputs find "" and are skipped, and surplus
            ' outputs keep their own tags.
            For Each MusicFile In mListOfInputFiles

                Application.DoEvents()
                mNewFileName = GetFileFromListByNameSortOrder(mListOfOutputFiles, iCurrentWav)
                If Not mNewFileName = "" Then
                    CopyTags(MusicFile.MusicFile.FullName, mNewFileName, pRow)
                    Application.DoEvents()
                End If
                iCurrentWav += 1
            Next
            Application.DoEvents()
            If mNONPenteoMode Then
                Return 1
            End If

            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Renaming Output Penteo Files"
            Application.DoEvents()
            Thread.Sleep(400)
            Application.DoEvents()
            iCurrentWav = 1
            For Each MusicFile In mListOfOutputFiles
                Application.DoEvents()
                Dim myFile As FileInfo = MusicFile.MusicFile
                mNewFileName = myFile.Name
                Application.DoEvents()
                ' Both checks run here, so quad detection and 6-channel detection can each set the
                ' flag. The stored channel count is compared with "4" or "6" through implicit
                ' conversion.
                If _RemixQuadSilentC Or _RemixQuadSilentCandLFE Then
                    If Not mHasQuadMusic Then
                        If MusicFile.NumberOfChannels = "4" Then
                            mHasQuadMusic = True
                        End If
                    End If
                End If
                If _Remix4pt1from6ch Then
                    If Not mHasQuadMusic Then
                        If MusicFile.NumberOfChannels = "6" Then
                            mHasQuadMusic = True
                        End If
                    End If
                End If

                mNewFileName2 = MakeNewFileName(myFile.FullName)  'this adds leading zero and decimal place if necessary
                ' Example: the third output with title "Time" and artist-title off becomes "03.
                ' Time.flac". The output's own extension is kept, and the title comes from the
                ' tags CopyTags just wrote.
                mNewName = iCurrentWav.ToString.PadLeft(2, "0") & ". " & mNewFileName2 & MusicFile.MusicFile.Extension
                Application.DoEvents()
                Try
                    If Not mNewName = mNewFileName Then
                        If File.Exists(Path.Combine(myFile.Directory.FullName, mNewName)) Then
                            File.Delete(Path.Combine(myFile.Directory.FullName, mNewName))
                        End If
                        ' MoveTo also updates this FileInfo to the new path, so the remix loop
                        ' below opens the renamed file.
                        myFile.MoveTo(IO.Path.Combine(myFile.Directory.FullName, mNewName))
                    End If
                Catch ex As Exception
                    XtraMessageBox.Show("Error Renaming file: " & myFile.FullName & " to: " & vbNewLine & Path.Combine(myFile.Directory.FullName, mNewName) & vbNewLine & ex.Message)
                End Try
                iCurrentWav += 1
                Application.DoEvents()
            Next

            ' Uses the channel counts stored at scan time, so a quad file remixed to 5 or 6
            ' channels in this pass is not then treated as a 6-channel file.
            If mHasQuadMusic Then
                LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad output files"
                Application.DoEvents()
                Thread.Sleep(300)
                iCurrentWav = 1
                For Each MusicFile In mListOfOutputFiles
                    Label1.Text = "Processing folder: " & pCurrentRowNo + 1 & " of " & pNoOfRowsToDo & " - File: " & iCurrentWav & " of " & mListOfOutputFiles.Count
                    Application.DoEvents()
                    If MusicFile.NumberOfChannels = "4" Then
                        If _RemixQuadSilentC Then
                            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad output files (adding silent centre)"
                            Application.DoEvents()
                            DoAddSilentChannelToQuad(MusicFile.MusicFile.FullName, 5)
                        ElseIf _RemixQuadSilentCandLFE Then
                            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad output files (adding silent centre && LFE)"
                            Application.DoEvents()
                            DoAddSilentChannelToQuad(MusicFile.MusicFile.FullName, 6)
                        End If
                    End If
                    If MusicFile.NumberOfChannels = "6" Then
                        If _Remix4pt1from6ch Then
                            LabelProgress.Text = "Processing: " & pDirectory.FullName & " - Remixing Quad + LFE output files (inserting silent centre)"
                            Application.DoEvents()
                            DoRemix4ptfor16ch(MusicFile.MusicFile.FullName)
                        End If
                    End If
                    Application.DoEvents()
                    iCurrentWav += 1
                Next
            End If
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Reads the title (trimmed) and the first performer, with "Untagged" as the default for both.
    ''' A read failure shows a message and falls back to those defaults. The result has no
    ''' extension; callers add it.
    ''' </summary>
    Private Function MakeNewFileName(ByVal pFullFilePathName As String) As String

        Dim mExtension As String = Path.GetExtension(pFullFilePathName)
        Dim mTitle As String = "Untagged"
        Dim mArtist As String = "Untagged"
        Try
            Using tagFile = TagLib.File.Create(pFullFilePathName)

                If tagFile.Tag.Title IsNot Nothing Then
                    mTitle = tagFile.Tag.Title.Trim
                End If
                If tagFile.Tag.Performers.Count > 0 Then
                    mArtist = tagFile.Tag.Performers(0).ToString
                End If
                Application.DoEvents()
                Return MakeArtistAndTitleString(mArtist, mTitle)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in MakeNewFileName: " & pFullFilePathName & vbNewLine & ex.Message)
        End Try

        Return MakeArtistAndTitleString(mArtist, mTitle)

    End Function
    ''' <summary>
    ''' Example: artist "Pink Floyd " and title " Time" give "Pink Floyd - Time" when
    ''' artist-and-title is on, else "Time"; either way RemoveIllegalCharacters then cleans it for
    ''' use as a file name.
    ''' </summary>
    Private Function MakeArtistAndTitleString(ByVal pArtistName As String, ByVal pTitle As String) As String

        If _RenameFilesWithArtistAndTitle Then
            Return RemoveIllegalCharacters(String.Format("{0} - {1}", pArtistName.Trim, pTitle.Trim), False)
        Else
            Return RemoveIllegalCharacters(pTitle.Trim, False)
        End If

    End Function
    ''' <summary>
    ''' Returns the full path of the pFileNumber-th file (1-based) of the given type in natural name
    ''' order. Only "flac" and "wav" are recognised. Asking for the 3rd of 2 files, or a failed
    ''' listing, gives "".
    ''' </summary>
    Private Function GetFileByNameSortOrder(ByVal pDirectory As DirectoryInfo, ByVal pType As String, ByVal pFileNumber As Integer) As String
        Dim icount As Integer = 1
        Dim mPattern As String = ""
        If pType.ToLower = "flac" Then
            mPattern = "*.flac"
        ElseIf pType.ToLower = "wav" Then
            mPattern = "*.wav"
        End If
        Try
            ' The folder is listed again on each call, so pairing n inputs lists the folder n
            ' times.
            For Each file In pDirectory.GetFiles(mPattern).OrderByNatural(Function(x) x.Name, Nothing) ' here is where we are performing the Sort
                If icount = pFileNumber Then
                    Return file.FullName
                End If
                Application.DoEvents()
                icount += 1
            Next
        Catch ex As Exception

        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Returns the path at 1-based position pFileNumber in the list, or "" when the list is
    ''' shorter; order is whatever GetInputAndOutputFilesfromFolder built.
    ''' </summary>
    Private Function GetFileFromListByNameSortOrder(ByVal pFileList As List(Of MusicFileInfo), ByVal pFileNumber As Integer) As String
        Dim icount As Integer = 1

        Try
            For Each musicfile In pFileList

                If icount = pFileNumber Then
                    Return musicfile.MusicFile.FullName
                End If
                Application.DoEvents()
                icount += 1
            Next
        Catch ex As Exception

        End Try

        Return ""
    End Function
    ''' <summary>
    ''' Copies every source tag onto the destination with overwrite, then replaces album artist,
    ''' album, year and comment with the grid row's values, so grid edits win over the source. Title
    ''' and track data stay as copied. Returns 0 only when a file cannot be opened; otherwise 1,
    ''' even when a later step reported an error.
    ''' </summary>
    Private Function CopyTags(ByVal pSourceFile As String, ByVal pDestinationFile As String, ByVal pRow As DataRow) As Integer

        Dim mLabel As String = ""

        Application.DoEvents()

        Dim mSourceFile As TagLib.File
        Try
            mSourceFile = TagLib.File.Create(pSourceFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error opening media file (CopyTags): " & pSourceFile & " " & ex.Message)
            Return 0
        End Try
        Dim mDestinationFile As TagLib.File
        Try
            mDestinationFile = TagLib.File.Create(pDestinationFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error opening media file (CopyTags): " & pDestinationFile & " " & ex.Message)
            Return 0
        End Try

        Application.DoEvents()
        Try
            If Not mNONPenteoMode Then
                mSourceFile.Tag.CopyTo(mDestinationFile.Tag, True)

                If mSourceFile.Tag.AlbumArtists.Count > 0 Then
                    mLabel = mSourceFile.Tag.AlbumArtists(0).ToString
                Else
                    If mSourceFile.Tag.Performers.Count > 0 Then
                        mLabel = mSourceFile.Tag.Performers(0).ToString
                    End If
                End If

                Application.DoEvents()
                ' The album artist written below always comes from the grid's Artist column.
                mLabel = GetString(pRow("Artist")).Trim
                If _ReTagAlbumArtist = True Then
                    Try
                        If mDestinationFile.Tag.AlbumArtists.Length > 0 Then
                            mDestinationFile.Tag.AlbumArtists = Nothing
                            mDestinationFile.Tag.AlbumArtists = {mLabel}
                        Else
                            mDestinationFile.Tag.AlbumArtists = {mLabel}
                        End If
                    Catch ex As Exception
                        XtraMessageBox.Show("Error in CopyTags: " & pDestinationFile & vbNewLine & ex.Message)
                    End Try
                End If
                mDestinationFile.Tag.Album = GetString(pRow("Album")).Trim
                Try
                    ' Tag.Year is numeric, so the grid text is converted implicitly: "1973"
                    ' becomes 1973, while an empty or non-numeric value throws here and leaves the
                    ' year copied from the source.
                    mDestinationFile.Tag.Year = GetString(pRow("Year")).Trim
                Catch ex As Exception

                End Try

                mDestinationFile.Tag.Comment = GetString(pRow("Comment")).Trim
                Application.DoEvents()
            End If

            ' Runs in non-Penteo mode too, so cover art is updated even when text tags are not
            ' copied.
            If _ReTagCoverArt = True Then
                Dim mLargeFileName1 As String
                Dim pInfo = New IO.FileInfo(pDestinationFile)
                Try


                    mLargeFileName1 = Path.Combine(pInfo.DirectoryName, "folder.jpg")
                    If File.Exists(mLargeFileName1) Then
                        mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mLargeFileName1)}
                        mDestinationFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                        mDestinationFile.Tag.Pictures(0).MimeType = "image/jpeg"
                    Else
                        mLargeFileName1 = Path.Combine(pInfo.DirectoryName, "cover.jpg")
                        If File.Exists(mLargeFileName1) Then
                            mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mLargeFileName1)}
                            mDestinationFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                            mDestinationFile.Tag.Pictures(0).MimeType = "image/jpeg"
                        Else
                            'if there is no cover file, use any artwork embedded in the source file

                            SaveAlbumArt(pSourceFile)
                            Dim mSourceInfo = New IO.FileInfo(pSourceFile)
                            ' Example: "D:\Music\01 Song.wav" becomes "D:\Music\01 Song", so the
                            ' file read is "D:\Music\01 Song-albumart.jpg", built the same way as
                            ' in SaveAlbumArt.
                            Dim mFilePart = mSourceInfo.FullName.Replace(mSourceInfo.Extension, "")
                            Try
                                If IO.File.Exists(mFilePart & "-albumart.jpg") Then
                                    mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mFilePart & "-albumart.jpg")}
                                    mDestinationFile.Tag.Pictures(0).MimeType = "image/jpeg"

                                End If
                            Catch ex As Exception

                            End Try
                            Application.DoEvents()
                            Try

                                If IO.File.Exists(mFilePart & "-albumart.jpg") Then
                                    IO.File.Delete(mFilePart & "-albumart.jpg")

                                End If
                            Catch ex As Exception

                            End Try
                        End If

                    End If
                    Application.DoEvents()

                Catch ex As Exception
                    XtraMessageBox.Show("Error in CopyTags (ReTagArt): " & pDestinationFile & vbNewLine & ex.Message)
                End Try
            End If


            ' Nothing reaches the disk until this Save; Finally then disposes both files, whether
            ' the save worked or not.
            mDestinationFile.Save()
            Application.DoEvents()
        Catch ex As Exception
            XtraMessageBox.Show("Error in CopyTags: " & ex.Message)
        Finally
            Try
                mSourceFile.Dispose()
                mDestinationFile.Dispose()
            Catch ex As Exception

            End Try

        End Try

        Return 1

    End Function


    ''' <summary>
    ''' Strips leading hyphens, en dashes, minus signs and spaces. Example: "- – Song" gives "Song",
    ''' and a string made only of those characters gives "".
    ''' </summary>
    Private Function RemoveLeadingSpacesAndDashes(ByVal pString As String) As String
        If pString.Length = 0 Then Return ""
        Dim i As Integer
        Dim mChar As String
        For i = 0 To Len(pString) - 1
            mChar = pString.Substring(i, 1)
            If Not mChar = "-" And Not mChar = "–" And Not mChar = "−" And Not mChar = " " Then
                Exit For
            End If
        Next
        ' i is the index of the first other character; 0 means nothing was stripped and the string
        ' comes back unchanged.
        If i = 0 Then
            Return pString
        ElseIf i <> Len(pString) Then
            Return pString.Substring(i).Trim
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the first audio stream's "Channel(s)" value from MediaInfo as text, or "0" after a
    ''' message when reading fails. Callers compare it with "2", "4" or "6", or convert it to
    ''' Integer.
    ''' </summary>
    Private Function GetMediaChannels(ByVal pMusicFile As FileInfo) As String
        Try
            Using MI As New MediaInfo(pMusicFile.FullName)
                MI.Open(pMusicFile.FullName)

                Return MI.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMusicFile.FullName & vbNewLine & ex.Message)
        End Try
        Return "0"

    End Function
    ''' <summary>
    ''' 5 adds a silent centre to a quad file; 6 adds a silent centre and LFE. Any other value does
    ''' nothing.
    ''' </summary>
    Private Sub DoAddSilentChannelToQuad(ByVal pFileName As String, ByVal pOutputChannels As Integer)
        If pOutputChannels = 5 Then
            Application.DoEvents()
            Dim s As New clsConversion
            s.DoAddSilentChannelToQuad(pFileName, "")
            Application.DoEvents()

            Application.DoEvents()
        ElseIf pOutputChannels = 6 Then

            Application.DoEvents()
            Dim s As New clsConversion
            s.DoAddSilentCandLFEToQuad(pFileName, "")
            Application.DoEvents()
            Application.DoEvents()
        End If
    End Sub
    Private Sub DoRemix4ptfor16ch(ByVal pFileName As String)
        Dim s As New clsConversion
        s.DoRemix4pt1for6ch(pFileName, "")
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Switches Convert between deleting stereo inputs and normal processing, and updates its
    ''' caption to match.
    ''' </summary>
    Private Sub chkDeleteStereoInputFiles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDeleteStereoInputFiles.CheckedChanged
        If chkDeleteStereoInputFiles.Checked = True Then
            _DeleteStereoFilesOnCompletion = True
            btnConvert.Text = "Delete Stereo files"
        Else
            _DeleteStereoFilesOnCompletion = False
            btnConvert.Text = "Process Files"
        End If
    End Sub
    ''' <summary>
    ''' Picks and persists a destination folder. Convert is enabled only when a destination is set
    ''' and the grid has rows.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            If Not _LastDestinationFolderSelected = "" Then
                If Directory.Exists(_LastDestinationFolderSelected) Then
                    XtraFolderBrowserDialog1.SelectedPath = _LastDestinationFolderSelected

                End If
            End If
            If XtraFolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim mDirectory As New System.IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastDestinationFolderSelected = mDirectory.FullName
                txtDestination.Text = _LastDestinationFolderSelected
                ConfigManager.Write("LastPenteoDestinationFolder", _LastDestinationFolderSelected)
                ConfigManager.Persist()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
        If txtDestination.Text.Trim = "" Then
            btnConvert.Enabled = False
            Exit Sub
        End If
        If GridView1.RowCount = 0 Then
            btnConvert.Enabled = False
            Exit Sub
        End If
        btnConvert.Enabled = True
    End Sub
    ''' <summary>
    ''' Writes the saved image's size text into the row whose art dialog is open, so the Cover cell
    ''' updates without a re-scan.
    ''' </summary>
    Private Sub frmAlbumArt_CoverArtSaved(ByVal pSize As String) Handles frmAlbumArt.CoverArtSaved
        mCurrentGridrow.Item("Cover") = pSize
        Application.DoEvents()
    End Sub
    Private Sub frmAlbumArt_DiscArtSaved(ByVal pSize As String) Handles frmAlbumArt.DiscArtSaved
        mCurrentGridrow.Item("Discart") = pSize
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Embeds folder.jpg, or else cover.jpg, from pOriginalFolder into the file and saves it.
    ''' Without either image it looks for the file's temporary "-albumart.jpg". The temporary file
    ''' is deleted at the end in every case.
    ''' </summary>
    Private Sub UpdateFolderImage(ByVal pOriginalFolder As String, ByVal pFileName As String)

        Dim mDestinationFile As TagLib.File
        Dim mFileInfo = New IO.FileInfo(pFileName)
        Dim mFilePart = mFileInfo.FullName.Replace(mFileInfo.Extension, "")
        If Not mSupportedTaggingFileMediaTypes.Contains(mFileInfo.Extension.ToLower) Then Exit Sub

        If IO.File.Exists(Path.Combine(pOriginalFolder, "folder.jpg")) Or IO.File.Exists(Path.Combine(pOriginalFolder, "cover.jpg")) Then
            Try
                mDestinationFile = TagLib.File.Create(pFileName)
            Catch ex As Exception
                XtraMessageBox.Show("Error opening media file: " & pFileName & " " & ex.Message)
                Exit Sub
            End Try
            Try

                If IO.File.Exists(Path.Combine(pOriginalFolder, "folder.jpg")) Then
                    mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(Path.Combine(pOriginalFolder, "folder.jpg"))}
                Else
                    mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(Path.Combine(pOriginalFolder, "cover.jpg"))}
                End If
                mDestinationFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                mDestinationFile.Tag.Pictures(0).MimeType = "image/jpeg"
                mDestinationFile.Save()
                mDestinationFile.Dispose()
            Catch ex As Exception

            End Try
        Else
            If Not IO.File.Exists(mFilePart & "-albumart.jpg") Then Exit Sub
            Try
                mDestinationFile = TagLib.File.Create(pFileName)
            Catch ex As Exception
                XtraMessageBox.Show("Error opening media file: " & pFileName & " " & ex.Message)
                Exit Sub
            End Try
            Try
                If IO.File.Exists(mFilePart & "-albumart.jpg") Then
                    mDestinationFile.Tag.Pictures = {TagLib.Picture.CreateFromPath(mFilePart & "-albumart.jpg")}
                    mDestinationFile.Tag.Pictures(0).MimeType = "image/jpeg"


                End If
                mDestinationFile.Dispose()
            Catch ex As Exception

            End Try
        End If
        Try
            If IO.File.Exists(mFilePart & "-albumart.jpg") Then
                IO.File.Delete(mFilePart & "-albumart.jpg")

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Writes the first embedded picture as a JPEG beside the file, named after the file plus
    ''' "-albumart.jpg", after deleting any old one. Pictures of 4096 bytes or less are not written,
    ''' so a 3 KB thumbnail is not carried over.
    ''' </summary>
    Private Sub SaveAlbumArt(ByVal pFileName As String)
        Dim mFileInfo = New IO.FileInfo(pFileName)
        Dim mFilePart = mFileInfo.FullName.Replace(mFileInfo.Extension, "")
        If mSupportedTaggingFileMediaTypes.Contains(mFileInfo.Extension.ToLower) Then
            Try
                If IO.File.Exists(mFilePart & "-albumart.jpg") Then
                    IO.File.Delete(mFilePart & "-albumart.jpg")

                End If
            Catch ex As Exception
            End Try
            Try
                Using tfile = TagLib.File.Create(pFileName)
                    If tfile.Tag.Pictures.Length > 0 Then
                        Dim mPicture = tfile.Tag.Pictures(0)
                        Using ms As MemoryStream = New MemoryStream(mPicture.Data.Data)
                            If ms IsNot Nothing AndAlso ms.Length > 4096 Then
                                Using pic = Image.FromStream(ms)
                                    pic.Save(mFilePart & "-albumart.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)

                                End Using

                            End If

                        End Using
                    End If
                End Using
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtDestination_EditValueChanged(sender As Object, e As EventArgs) Handles txtDestination.EditValueChanged

    End Sub
    ''' <summary>
    ''' Pairs a file with the channel count read at scan time. The constructor sets only the backing
    ''' fields behind MusicFile and NumberOfChannels; the public File and NoOfChannels fields are
    ''' left at their defaults.
    ''' </summary>
    Private Structure MusicFileInfo
        Sub New(ByVal pMusicFile As FileInfo, ByVal pNumberOfChannels As Integer)
            Me._MusicFile = pMusicFile
            Me._NumberOfChannels = pNumberOfChannels
        End Sub
        Public File As FileInfo
        Public NoOfChannels As Integer

        Private _MusicFile As FileInfo
        Public ReadOnly Property MusicFile As FileInfo
            Get
                Return _MusicFile
            End Get
        End Property
        Private _NumberOfChannels As Integer
        Public ReadOnly Property NumberOfChannels As Integer
            Get
                Return _NumberOfChannels
            End Get
        End Property
    End Structure
    ''' <summary>
    ''' Opens the channel-volume window without blocking and loads the selected folders one at a
    ''' time. Each Await keeps the form responsive until that folder's files are loaded.
    ''' </summary>
    Private Async Sub btnChannelVolume_Click(sender As Object, e As EventArgs) Handles btnChannelVolume.Click
        If GridView1.DataRowCount = 0 Then
            Exit Sub
        End If
        Dim mFolders = New ArrayList
        Try
            Dim i As Integer = 0

            With GridView1
                For i = 0 To .SelectedRowsCount - 1
                    If .GetSelectedRows(i) >= 0 Then
                        mFolders.Add(.GetDataRow(.GetSelectedRows(i)))
                    End If
                Next
                If i = 0 Then
                    XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If
            End With
        Catch ex As Exception

        End Try

        If mFolders.Count = 0 Then
            Exit Sub
        End If
        Dim mChannelVolForm = New frmChannelVolume()
        mChannelVolForm.Show()
        mChannelVolForm.AllowSelectFoldersAndFiles(False)
        For x As Integer = 0 To mFolders.Count - 1

            Dim mFoldername As String = CType(mFolders.Item(x), DataRow)("FullFolderName").ToString.Trim

            Await mChannelVolForm.LoadFilesForFolderName(mFoldername)
        Next

    End Sub


    ''' <summary>
    ''' Opens the multi-edit dialog for the selected rows and writes the confirmed values back into
    ''' those rows only, in the grid and not in the files. Convert later writes them into the files.
    ''' </summary>
    Private Sub bbtnEditSelectedTags_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditSelectedTags.ItemClick


        Try
            Dim mFolders As New ArrayList

            Dim i As Integer = 0

            With GridView1
                For i = 0 To .SelectedRowsCount - 1
                    If .GetSelectedRows(i) >= 0 Then
                        mFolders.Add(.GetDataRow(.GetSelectedRows(i)))
                    End If
                Next
                If i = 0 Then
                    XtraMessageBox.Show("Click on any row to select one. Use 'CTRL + A' keys to select All." & vbNewLine & "Use 'CTRL' or 'SHIFT' keys and 'click' for selected multiple rows or range", "No files selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End With

            Dim mEditForm As New frmTagMultiEdit()
            mEditForm.FieldsToHide = New List(Of String) From {"Original", "NewName", "Folder"} 'can be updated here if required by app
            mEditForm.NumericFields = New List(Of String) From {"DiscNo"}
            mEditForm.LoadGridFields(GridView1)

            ' The title reports how many rows are being edited; i is the selected-row count after
            ' the loop.
            If i = 1 Then mEditForm.FormTitle = "Single Edit  (Editing " & i & " of " & GridView1.RowCount & " files)" Else mEditForm.FormTitle = "Bulk Edit  (Editing " & i & " of " & GridView1.RowCount & " files)"
            mEditForm.ShowDialog(Me)
            If mEditForm.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim mList = mEditForm.UpdatableFieldsList
                If mList Is Nothing Then
                    Exit Sub
                Else
                    Try
                        GridView1.BeginUpdate()
                        For x As Integer = 0 To mFolders.Count - 1
                            Dim row As DataRow = CType(mFolders.Item(x), DataRow)
                            For Each item In mList
                                ' "[multiple values]" marks a field whose selected rows differed
                                ' and was left unchanged, so each row keeps its own value.
                                If Not item.Value = "[multiple values]" Then
                                    row(item.FieldName) = item.Value
                                End If
                            Next
                        Next
                    Finally
                        ' Finally makes sure EndUpdate runs, so the grid repaints even if a field
                        ' name is not a table column.
                        GridView1.EndUpdate()
                    End Try


                End If
            End If


        Catch ex As Exception

            XtraMessageBox.Show("Error loading grid rows into Edit dialog: " & vbNewLine & ex.Message)
        End Try


    End Sub

    End Class
