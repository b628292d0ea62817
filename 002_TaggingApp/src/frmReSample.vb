' Lets the user build a queue of audio files in a DevExpress grid and resample them to a chosen
' rate and bit depth. Files enter through a single-level folder pick, a recursive folder scan, a
' file picker or drag and drop. Each path reads audio properties with MediaInfo and tags with
' TagLib, then appends a row to the DataTable bound to the grid. The convert button checks the
' output choice, saves settings, and passes the queued rows to a semaphore-limited set of tasks
' that each call clsConversion.DoReSampling. The shared mStopProcessing flag, set by Stop or by
' closing the form, halts folder scanning and stops further conversions from starting.
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports System.Threading.Tasks
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Threading
Imports TagLib
Imports TaggingApp.IsolatedStorage

Public Class frmReSample
    ''' <summary>
    ''' Space-separated wildcard patterns that decide which extensions folder imports accept for
    ''' resampling. Matching is done by substring search, so the format of "*" plus lower-case
    ''' extension plus a trailing space must be kept.
    ''' </summary>
    Private mSupportedFileMediaTypesForProcessing As String = "*.flac *.wav *.wavpack *.wv"
    ''' <summary>
    ''' Wider pattern list that only decides which files GetArtistName opens with TagLib; files
    ''' outside it get empty artist, album and title.
    ''' </summary>
    Private mSupportedTaggingFileMediaTypes As String = "*.flac *.mp3 *.aac *.ape *.wav *.wv *.wavpack *.mp4 *.m4a *.wma"

    ''' <summary>
    ''' Backing table for GridControl1; its column order is relied on by index in
    ''' AddRecordToGridView.
    ''' </summary>
    Private mdtSources As DataTable

    Dim _NumberOfConversionsRunning As Integer
    ''' <summary>
    ''' Set True for the whole span of DoCoversionsInParallel, from before the first task starts
    ''' until all started tasks have finished.
    ''' </summary>
    Public _ConversionListBeingProcessed As Boolean

    ''' <summary>
    ''' Upper bound on simultaneous conversions, used as the SemaphoreSlim count; loaded from
    ''' settings and then from the spin editor at convert time.
    ''' </summary>
    Dim _NoOfProcessors As Integer = 2
    Private ConfigManager As IsolatedStorage.ConfigurationManager

    Private _LastOutputFolder As String = ""
    Dim _LastFolderSelected As String
    Dim _UseParallelConversion As Boolean
    Dim _MaxConversionTasks As Integer
    Dim _MaxOverSamplingTasks As Integer
    Dim _OutputSamplingingRate As String
    Dim _OutputSamplingingBits As String
    Dim _OutputFileLocation As String
    ''' <summary>
    ''' Output target passed to every conversion: empty to overwrite sources, "#REMIXED#" for the
    ''' remix option, or a user folder path without a trailing backslash.
    ''' </summary>
    Private _BackUpParentFolder As String = ""
    ''' <summary>
    ''' Cancellation flag shared by the folder scan and the conversion loop; each resets it to False
    ''' when it starts, so an earlier Stop does not block a new run.
    ''' </summary>
    Private mStopProcessing As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub
    Protected Overrides ReadOnly Property ShowMode() As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Form settings and preferences are restored before the grid is built, so the output
        ' combo, destination and processor spin editor already hold saved values.
        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()
        GridControl1.ForceInitialize()
        GridView1.OptionsCustomization.AllowSort = True
        GridView1.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        GridControl1.AllowDrop = True
        ' Auto width stays off while the fixed widths are assigned, then is switched back on at
        ' the end so the grid fits those columns to the view.
        GridView1.OptionsView.ColumnAutoWidth = False
        btnAddFolderFiles.Enabled = True
        btnAddFiles.Enabled = True

        mdtSources = New DataTable()
        ' The order of these nine columns is the order AddRecordToGridView writes by index (0 =
        ' MediaFileName through 8 = Channels); adding or moving a column means changing both
        ' places.
        With mdtSources.Columns
            .Add("MediaFileName", GetType(System.String))
            .Add("Type", GetType(System.String))
            .Add("Folder", GetType(System.String))
            .Add("Artist", GetType(System.String))
            .Add("Album", GetType(System.String))
            .Add("Title", GetType(System.String))
            .Add("Rate", GetType(System.String))
            .Add("BitDepth", GetType(System.String))
            .Add("Channels", GetType(System.String))
        End With

        GridControl1.DataSource = mdtSources

        With GridView1
            .Columns("MediaFileName").Width = 170 : .Columns("MediaFileName").Caption = "Media File Name"
            .Columns("Type").Width = 60
            .Columns("Folder").Width = 200
            .Columns("Artist").Width = 120
            .Columns("Album").Width = 160
            .Columns("Title").Width = 160
            .Columns("Rate").Width = 60
            .Columns("BitDepth").Width = 60
            .Columns("Channels").Width = 80
        End With

        ' Every column here is typed String, so each one gets the Excel-style filter popup; the
        ' DateTime branch only applies if a date column is added.
        For Each col As GridColumn In GridView1.Columns
            If (col.ColumnType Is GetType(DateTime)) Then
                col.OptionsFilter.FilterPopupMode = FilterPopupMode.DateSmart
            Else
                col.OptionsFilter.FilterPopupMode = FilterPopupMode.Excel
            End If
        Next col

        GridView1.OptionsView.ColumnAutoWidth = True
    End Sub
    Private Sub AddRecordToGridView(pMediaFileName As String, pType As String, pFolder As String, pArtist As String,
                                    pAlbum As String, pTitle As String, pSampleRate As String, pBitDepth As String, pChannels As String)
        ' Builds one row from the values in table column order; all values are strings, including
        ' rate, bit depth and channels as MediaInfo reports them.
        Dim dr As DataRow = mdtSources.NewRow()
        dr(0) = pMediaFileName
        dr(1) = pType
        dr(2) = pFolder
        dr(3) = pArtist
        dr(4) = pAlbum
        dr(5) = pTitle
        dr(6) = pSampleRate
        dr(7) = pBitDepth
        dr(8) = pChannels
        mdtSources.Rows.Add(dr)
    End Sub
    Private Sub GetPreferenceSettings()
        ' Fetches the settings store again, so this method also works when called apart from the
        ' constructor.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)

        _LastFolderSelected = ConfigManager.Read("LastResampleFolder", "")
        _UseParallelConversion = ConfigManager.ReadBoolean("UseParallelConv", True)
        ' Loaded for later use; the conversion loop shown here limits itself with _NoOfProcessors,
        ' not these values.
        _MaxConversionTasks = ConfigManager.Read("MaxConvTasks", 2)
        _MaxOverSamplingTasks = ConfigManager.Read("MaxOverSampTasks", 2)
        _OutputFileLocation = ConfigManager.Read("LastOutputFileLoc", "")
        Me.cboOutputFiles.Text = _OutputFileLocation
        _LastOutputFolder = ConfigManager.Read("LastResampleOutputFolder", "")
        ' The saved output folder is only shown if it still exists, so a removed drive or folder
        ' leaves the destination box empty.
        If Directory.Exists(_LastOutputFolder) Then
            txtDestination.Text = _LastOutputFolder
        End If
        ' The default concurrency is 2, raised to 4 on machines with more than four logical
        ' processors. For example, 8 processors give a default of 4 and a spin maximum of 8, while
        ' 4 processors give a default of 2 and a maximum of 4.
        Dim lMaxProcessors = Environment.ProcessorCount
        If lMaxProcessors > 4 Then
            _NoOfProcessors = 4
        End If
        SpinEditProcessors.Properties.MaxValue = lMaxProcessors
        Try
            ' A saved value replaces the default; if reading or applying it throws for any reason,
            ' the count falls back to 2.
            _NoOfProcessors = GetInt(ConfigManager.Read("ResampleNoOfProcesses", _NoOfProcessors))
            SpinEditProcessors.Value = _NoOfProcessors
        Catch ex As Exception
            _NoOfProcessors = 2
            SpinEditProcessors.Value = _NoOfProcessors
        End Try
    End Sub
    ''' <summary>
    ''' Adds media files from a chosen folder and from all of its subfolders, with Stop enabled for
    ''' the length of the scan.
    ''' </summary>
    Private Sub btnAddSubFolderFiles_Click(sender As System.Object, e As System.EventArgs) Handles btnAddSubFolderFiles.Click
        ' Select the source directory
        mStopProcessing = False
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If _LastFolderSelected <> "" Then XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            XtraFolderBrowserDialog1.ShowNewFolderButton = False


            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle

            XtraFolderBrowserDialog1.Multiselect = False

            ' The chosen folder is saved before the scan starts, so it is kept even if the scan is
            ' stopped or fails partway.
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                ' Add the files from the selected folder and all its sub folders
                Dim diR As New System.IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastFolderSelected = diR.FullName
                ConfigManager.Write("LastResampleFolder", _LastFolderSelected)
                ConfigManager.Persist()
                btnStop.Enabled = True
                ' ProcessDirectoryTree runs on the UI thread; the DoEvents calls inside
                ' ImportFolderFiles let a Stop click set mStopProcessing while it runs.
                ProcessDirectoryTree(diR)
            End If
            btnStop.Enabled = False

            ' The flag is checked after the scan, so the user is told when the tree was only
            ' partly imported.
            If mStopProcessing Then
                Label1.Text = "Stopped by User"
                XtraMessageBox.Show("Stopped by User")
            End If
            ' The count shown covers the whole queue, including rows added by earlier imports, not
            ' only this folder tree.
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You can add another folder Or individual files)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder Or individual files)"
            End If
            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first, importing a folder's own files before visiting its subfolders,
    ''' and checks mStopProcessing at each folder. A stop therefore takes effect at the next folder
    ''' boundary rather than partway through one.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)
        If Not mStopProcessing Then
            ' The no-media-files message is suppressed so that folders with no audio do not each
            ' raise a dialog during a recursive scan.
            ImportFolderFiles(pDirectory, True)
            Try
                ' Process all sub directories
                For Each subDirectory As DirectoryInfo In pDirectory.GetDirectories
                    ' Masks the attributes with Hidden or System; for example, a folder marked
                    ' Directory and Hidden gives a nonzero result and is skipped with its whole
                    ' subtree. The recycle bin is also excluded by name.
                    If (subDirectory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And subDirectory.Name <> "$RECYCLE.BIN" Then
                        ProcessDirectoryTree(subDirectory)
                    End If
                Next
            Catch ex2 As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds files from one or more chosen folders, taking only the files directly inside each
    ''' folder and none from its subfolders.
    ''' </summary>
    Private Sub btnAddFolderFiles_Click(sender As System.Object, e As System.EventArgs) Handles btnAddFolderFiles.Click
        Dim lSelectedPaths As String = ""
        mStopProcessing = False
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If _LastFolderSelected <> "" Then XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected

            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            XtraFolderBrowserDialog1.ShowNewFolderButton = False

            ' The Wide style assigned here replaces gFolderDialogStyle set above, so Wide is what
            ' this dialog opens with.
            XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
            XtraFolderBrowserDialog1.Multiselect = True

            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim diR As System.IO.DirectoryInfo
                ' The string declared above is reused as the loop variable; after the loop,
                ' _LastFolderSelected holds the last folder in the selection.
                For Each lSelectedPaths In XtraFolderBrowserDialog1.SelectedPaths
                    ' Only add the files from the selected folder level
                    diR = New System.IO.DirectoryInfo(lSelectedPaths)
                    _LastFolderSelected = diR.FullName
                    ImportFolderFiles(diR)
                Next
                Dim lSelectedFolderCount = XtraFolderBrowserDialog1.SelectedPaths.Count
                ' With one folder the folder itself is saved as the starting point for next time.
                ' With several folders the name is given the "ForceParentDir" suffix before
                ' GetInitialDirectory turns it into the saved value.
                Select Case lSelectedFolderCount
                    Case 1
                        ConfigManager.Write("LastResampleFolder", GetInitialDirectory(_LastFolderSelected))
                        ConfigManager.Persist()
                    Case Is > 1
                        ConfigManager.Write("LastResampleFolder", GetInitialDirectory(_LastFolderSelected & "ForceParentDir"))
                        ConfigManager.Persist()
                End Select
            End If

            ' The dialog control is shared with btnBrowse, which does not set Multiselect itself,
            ' so it is reset here to keep the output folder pick single-select.
            XtraFolderBrowserDialog1.Multiselect = False
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You can add another folder Or individual files)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You can add another folder Or individual files)"
            End If
            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds every file in one folder level whose extension is in the processing list, visiting
    ''' files in natural name order, for example "Track2" before "Track10".
    ''' </summary>
    Private Sub ImportFolderFiles(pDirectory As System.IO.DirectoryInfo, Optional pSuppressNoMediaFilesMessage As Boolean = False)
        Dim lMediaFileCount As Integer = 0
        Dim lArtistNames As New List(Of String)
        Dim lMediaFileType As String = ""
        Dim lArtistOrAlbum As String = ""
        Dim strAlbumName As String = ""
        Dim strTitle As String = ""
        Dim lBitDepth As String = ""
        Dim lSamplingRate As String = ""
        Dim lChannels As String = ""
        Dim lDuration As String = ""

        Try
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
                ' DoEvents keeps the form repainting and lets a Stop click be handled between
                ' files during long imports.
                Application.DoEvents()
                lMediaFileType = lFile.Extension
                ' Case-insensitive extension test: ".FLAC" becomes "*.flac ", which is found in
                ' the padded list. ".wa" gives "*.wa ", which is not found because the trailing
                ' space must follow the full pattern, and a file with no extension gives "* ",
                ' which is never found.
                If ((mSupportedFileMediaTypesForProcessing & " ").Contains("*" & lMediaFileType.ToLower() & " ")) Then
                    ' The ByRef locals are refilled for each file, so values from one file do not
                    ' carry over to the next row.
                    GetMediaInfo(lFile, lBitDepth, lSamplingRate, lChannels, lDuration)
                    lArtistOrAlbum = GetArtistName(lFile.FullName, strAlbumName, strTitle)
                    AddRecordToGridView(Path.GetFileNameWithoutExtension(lFile.Name), lMediaFileType, lFile.DirectoryName, lArtistOrAlbum, strAlbumName, strTitle, lSamplingRate, lBitDepth, lChannels)

                    lMediaFileCount += 1
                End If
            Next
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You may add more)"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
            End If
            ' Counts only files added from this folder, so the warning refers to this folder even
            ' when the queue already holds rows.
            If (lMediaFileCount = 0 And pSuppressNoMediaFilesMessage = False) Then
                XtraMessageBox.Show("Folder does Not contain any supported media files")
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first performer as the artist and passes back album and title through the ByRef
    ''' parameters. All three are empty when the extension is not in the tagging list, when the file
    ''' cannot be opened, or when a tag field is missing.
    ''' </summary>
    Private Function GetArtistName(pFullFilePathName As String, ByRef pAlbumName As String, ByRef pTitle As String) As String
        Dim lMediaFileType As String = Path.GetExtension(pFullFilePathName)

        Dim lArtist As String = ""
        Dim lAlbum As String = ""
        Dim lTitle As String = ""

        ' Uses the same padded substring test as ImportFolderFiles, but against the wider tagging
        ' list.
        If ((mSupportedTaggingFileMediaTypes & " ").Contains("*" & lMediaFileType.ToLower() & " ")) Then
            Dim tagFile As TagLib.File
            Try
                ' Get the metadata from the file now..
                tagFile = TagLib.File.Create(New TagLib.File.LocalFileAbstraction(pFullFilePathName))
            Catch ex As Exception
                ' An open failure shows the path and error, clears both outputs and returns at
                ' once, so the caller still adds the row with blank tag columns.
                XtraMessageBox.Show("Error opening media file: " & pFullFilePathName & " " & ex.Message)
                pTitle = ""
                pAlbumName = ""
                GetArtistName = ""
                Exit Function
            End Try
            Try
                If Not tagFile Is Nothing Then
                    If (tagFile.Tag.Title IsNot Nothing) Then lTitle = tagFile.Tag.Title.ToString
                    If (tagFile.Tag.Album) IsNot Nothing Then lAlbum = tagFile.Tag.Album.ToString
                    ' Only the first performer is kept; a file with no performers leaves the
                    ' artist empty.
                    If (tagFile.Tag.Performers.Length > 0) Then lArtist = tagFile.Tag.Performers(0).ToString
                End If
                ' Dispose sits inside the inner Try, so an error while reading tags is swallowed
                ' and whatever fields were already read are still returned.
                tagFile.Dispose()
            Catch ex As Exception
            End Try
        End If
        pTitle = lTitle
        pAlbumName = lAlbum
        GetArtistName = lArtist
    End Function
    ''' <summary>
    ''' Adds individual files picked in a file dialog; only the dialog's filter limits the types,
    ''' and no extension check is made here.
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As System.Object, e As System.EventArgs) Handles btnAddFiles.Click
        Dim lArtistOrAlbum As String = ""
        Dim strAlbumName As String = ""
        Dim strTitle As String = ""
        Dim lSamplingRate As String = ""
        Dim lChannels As String = ""
        Dim lBitDepth As String = ""
        Dim lDuration As String = ""

        Try
            XtraAddFilesDialog.Filter = "Music Files (*.FLAC;*.WAV;*.WV)|*.FLAC;*.WAV;*.WV"
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then XtraAddFilesDialog.InitialDirectory = _LastFolderSelected
            If XtraAddFilesDialog.ShowDialog() = DialogResult.OK Then
                If XtraAddFilesDialog.FileNames.Count > 0 Then
                    ' FileName is the first selected file, so the folder saved for next time is
                    ' that file's folder, even when the selection spans several files.
                    Dim lselectedFolder As New FileInfo(XtraAddFilesDialog.FileName)
                    _LastFolderSelected = lselectedFolder.DirectoryName
                    ConfigManager.Write("LastResampleFolder", _LastFolderSelected)
                    ConfigManager.Persist()
                    For Each FileName As String In XtraAddFilesDialog.FileNames
                        Dim absName As New FileInfo(FileName)
                        ' The same helpers as the folder import fill the row, so picked files get
                        ' the same columns as imported ones.
                        GetMediaInfo(absName, lBitDepth, lSamplingRate, lChannels, lDuration)
                        lArtistOrAlbum = GetArtistName(absName.FullName, strAlbumName, strTitle)
                        AddRecordToGridView(Path.GetFileNameWithoutExtension(absName.Name), absName.Extension, absName.DirectoryName, lArtistOrAlbum, strAlbumName, strTitle, lSamplingRate, lBitDepth, lChannels)
                        Application.DoEvents()

                    Next
                End If

                If GridView1.DataRowCount = 1 Then
                    Label1.Text = "1 file to process (You may add more)"
                Else
                    Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
                End If
                If GridView1.DataRowCount > 0 Then
                    btnClear.Enabled = True
                    btnRemove.Enabled = True
                    btnConvert.Enabled = True
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads bit depth, sampling rate, channels and duration of the first audio stream as text via
    ''' MediaInfo. The first three are cleared up front, so a file with no audio stream yields empty
    ''' strings; any exception clears all four and shows a message instead of being raised to the
    ''' caller.
    ''' </summary>
    Private Sub GetMediaInfo(pMusicFile As FileInfo, Optional ByRef pBitDepth As String = "",
                             Optional ByRef pSamplingRate As String = "",
                             Optional ByRef pChannels As String = "",
                             Optional ByRef pPlayTimeSecs As String = "")
        pBitDepth = ""
        pSamplingRate = ""
        pChannels = ""
        Try
            ' The Using block releases the MediaInfo handle even when a read throws.
            Using MI = New MediaInfo(pMusicFile.FullName)
                pBitDepth = MI.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name)
                pSamplingRate = MI.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name)
                pChannels = MI.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                pPlayTimeSecs = MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name)
            End Using
        Catch ex As Exception
            pBitDepth = ""
            pSamplingRate = ""
            pChannels = ""
            pPlayTimeSecs = ""
            XtraMessageBox.Show("Error getting Audio sample rate: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Removes the highlighted rows from the queue.
    ''' </summary>
    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        Dim i As Integer     'the dreaded 'i' variable
        If GridView1.DataRowCount = 0 Then Exit Sub
        Dim lArrayList As ArrayList = New ArrayList()

        ' The DataRows are collected first and deleted afterwards, because deleting while walking
        ' selected row handles would shift the handles still to be read. Negative handles are
        ' group rows and are skipped.
        For i = 0 To GridView1.SelectedRowsCount - 1
            If GridView1.GetSelectedRows()(i) >= 0 Then
                lArrayList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(i)))
            End If
        Next
        ' After a VB For loop the counter equals the loop's end value plus one, so i is still 0
        ' here only when SelectedRowsCount was 0.
        If i = 0 Then
            XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        'wrap the following code in a try/finally block so the grid update is always ended
        Try
            GridView1.BeginUpdate()
            For i = 0 To lArrayList.Count - 1
                ' Delete on a row that was just added marks it for removal from the table, so it
                ' drops out of the grid at once.
                CType(lArrayList(i), DataRow).Delete()
            Next
        Finally
            GridView1.EndUpdate()       'note: "EndUpdate" is called even when an exception occurs - vital for avoiding subsequent grid display problems
        End Try

        ' Buttons are disabled only when the queue becomes empty; removing some rows leaves them
        ' enabled.
        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
        End If
        Label1.Text = GridView1.DataRowCount & " files to convert"
    End Sub
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        If GridView1.DataRowCount = 0 Then Exit Sub 'nothing to clear'
        ' Clearing the bound table removes every queued row; RefreshData makes the grid reflect
        ' that straight away.
        mdtSources.Clear()
        GridView1.RefreshData()
        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
        End If
        Label1.Text = GridView1.DataRowCount & " files to convert"
    End Sub
    ''' <summary>
    ''' Runs one resampling synchronously on the calling thread with the current output target;
    ''' DoReSampleAsync calls it inside a task and discards the Boolean result.
    ''' </summary>
    Private Function DoSimpleReSampling(pFileName As String, pOutputSamplingingRate As String,
                                        pSamplingBits As String) As Boolean
        Dim lConv As New clsConversion
        DoSimpleReSampling = lConv.DoReSampling(pFileName, pOutputSamplingingRate, pSamplingBits, _BackUpParentFolder)
        Application.DoEvents()

    End Function
    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        ' Only sets the shared flag; scans and the conversion loop check it at their own points,
        ' so work already started runs to completion.
        mStopProcessing = True
        btnStop.Enabled = False
    End Sub

    ''' <summary>
    ''' Picks the folder used by the "User Defined Folder" option and saves it at once; btnConvert
    ''' checks again that the folder exists.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            If _LastOutputFolder <> "" AndAlso Directory.Exists(_LastOutputFolder) Then XtraFolderBrowserDialog1.SelectedPath = _LastOutputFolder
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim diRParent As New System.IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastOutputFolder = diRParent.FullName
                txtDestination.Text = _LastOutputFolder
                ConfigManager.Write("LastResampleOutputFolder", _LastOutputFolder)
                ConfigManager.Persist()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReSample_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stops an import scan or the starting of further conversions when the form closes;
        ' conversions already running are not cancelled.
        mStopProcessing = True
    End Sub

    Private Sub grid_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            ' Accepting any effect only for file-drop data lets Explorer files and folders be
            ' dropped; other data keeps the default effect and is refused.
            e.Effect = DragDropEffects.All
        End If
    End Sub
    Dim downHitInfo As GridHitInfo = Nothing
    Private Sub gridView1_MouseMove(sender As Object, e As MouseEventArgs) Handles GridView1.MouseMove
        Dim view As GridView = TryCast(sender, GridView)

        ' A drag begins only with the left button held and a stored hit point, and only once the
        ' pointer leaves a drag-size box centred on that point.
        If e.Button = MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            ' For example, with a 4 by 4 drag size and a hit at (100, 50), the box covers x 98 to
            ' 101 and y 48 to 51, so moving to (102, 50) starts the drag.
            Dim dragRect As New Rectangle(New Point(downHitInfo.HitPoint.X - dragSize.Width / 2, downHitInfo.HitPoint.Y - dragSize.Height / 2), dragSize)

            If Not dragRect.Contains(New Point(e.X, e.Y)) Then
                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)
                downHitInfo = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks the options, saves them, then awaits the parallel run so the handler returns to the
    ''' message loop while conversions proceed.
    ''' </summary>
    Private Async Sub btnConvert_Click(sender As System.Object, e As System.EventArgs) Handles btnConvert.Click
        If cboResampleRate.Text.Trim = "" Then
            XtraMessageBox.Show("You must select a Resample Rate at bottom to resample files", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Strips units from the combo text, so "96 kHz" becomes "96" and "24 bits" becomes "24",
        ' the bare numbers passed on to DoReSampling.
        _OutputSamplingingRate = cboResampleRate.Text.Replace("kHz", "").Trim
        _OutputSamplingingBits = cboResampleBits.Text.Replace("bits", "").Trim

        'get Output type - normal, Remix or User Folder
        Select Case cboOutputFiles.Text.Trim
            Case "Overwrite Source Files"
                _BackUpParentFolder = ""
            Case "Remix Folder (under Source)"
                _BackUpParentFolder = "#REMIXED#"
            Case "User Defined Folder"
                If txtDestination.Text.Trim <> "" Then
                    If Directory.Exists(txtDestination.Text.Trim) Then
                        _BackUpParentFolder = txtDestination.Text.Trim
                    Else
                        XtraMessageBox.Show("User Defined Output Folder does not exist: " & txtDestination.Text.Trim,
                                            "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Else
                    XtraMessageBox.Show("No User Defined Output Folder selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            ' With no recognised output option nothing is converted, so a blank or edited combo
            ' cannot silently overwrite source files.
            Case Else
                _BackUpParentFolder = ""
                XtraMessageBox.Show("No Output (Resampled) Option is set", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
        End Select
        ' Settings are saved before the empty-queue check, so the choices are kept even when there
        ' is nothing to convert.
        ConfigManager.Write("LastOutputFileLoc", cboOutputFiles.Text.Trim)
        ConfigManager.Write("LastResampleOutputFolder", txtDestination.Text.Trim)
        _NoOfProcessors = Convert.ToInt32(SpinEditProcessors.Value)
        ConfigManager.Write("ResampleNoOfProcesses", _NoOfProcessors)
        ConfigManager.Persist()

        If GridView1.DataRowCount = 0 Then
            XtraMessageBox.Show("No music files added to the queue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            ' A single trailing backslash is removed, so "D:\Out\" is passed on as "D:\Out".
            If _BackUpParentFolder.EndsWith("\") Then _BackUpParentFolder = _BackUpParentFolder.Substring(0, _BackUpParentFolder.Length - 1)

            Await DoCoversionsInParallel()

        End If
    End Sub
    ''' <summary>
    ''' Starts one task per queued row, with no more than _NoOfProcessors running at once, then
    ''' waits for all of them and reports the elapsed time. It always returns 1.
    ''' </summary>
    Private Async Function DoCoversionsInParallel() As Task(Of Integer)
        Dim i As Integer = 0

        Dim NoOfFiles As Integer
        Dim sw As New Stopwatch
        Dim elapsedFormattedMinutes As String = ""

        mStopProcessing = False
        _ConversionListBeingProcessed = True

        Dim lSelectedRowsList As ArrayList = New ArrayList()
        ' All data rows are snapshotted up front, so the loop below works from this list rather
        ' than from live grid handles.
        For i = 0 To GridView1.DataRowCount - 1
            lSelectedRowsList.Add(GridView1.GetDataRow(i))  'Filerow
        Next
        NoOfFiles = lSelectedRowsList.Count
        Label1.Text = "Processing file: 1 of " & NoOfFiles
        Application.DoEvents()
        sw.Start()
        btnStop.Enabled = True
        btnConvert.Enabled = False
        i = 0
        Dim tasks As New List(Of Task)()
        ' The semaphore starts with one slot per allowed process. Each loop pass waits for a free
        ' slot before starting a task, and each task frees its slot when it ends.
        Dim processorCount As New SemaphoreSlim(_NoOfProcessors)
        Dim lPreviousFolder = ""
        For Each row As DataRow In lSelectedRowsList
            ' Awaiting here frees the UI thread while all slots are busy, which keeps the form
            ' responsive and the Stop button clickable.
            Await processorCount.WaitAsync()
            i += 1
            Label1.Text = "Processing (in Parallel " & _NoOfProcessors & " files) most recently started: " & i & " of " & NoOfFiles
            tasks.Add(Task.Run(Async Function()
                                   Try
                                       Await DoReSampleAsync(i - 1, row, True)
                                   Finally
                                       ' Release sits in Finally, so a conversion that throws
                                       ' still frees its slot and the loop cannot stall waiting
                                       ' for it.
                                       processorCount.Release()
                                   End Try
                               End Function))
            ' When the source folder changes from the previous row, the loop pauses for 400 ms
            ' before moving on, which spaces out task starts across folders.
            If lPreviousFolder <> row.Item("Folder") Then
                Thread.Sleep(400)
            End If
            lPreviousFolder = row.Item("Folder")
            ' The flag is checked only after a task has started, so on Stop the current file still
            ' runs, and WhenAll below waits for every task already started.
            If mStopProcessing Then
                Exit For
            End If
        Next
        If mStopProcessing Then
            Label1.Text = "Cancel Pending - " & Label1.Text
        End If
        Await Task.WhenAll(tasks)
        sw.Stop()
        Dim elapsed = sw.Elapsed
        elapsed = elapsed.Duration
        ' Duration gives the absolute time span, formatted as minutes and seconds; for example,
        ' 125 seconds shows as "02:05".
        elapsedFormattedMinutes = elapsed.ToString("mm\:ss")
        _ConversionListBeingProcessed = False
        Await Task.Delay(300)

        If mStopProcessing Then
            ' By this point i holds the number of files started before the loop ended, which is
            ' the count both messages report.
            Label1.Text = "Stopped by User - Completed " & i & " of " & NoOfFiles & " files (in " & elapsedFormattedMinutes & " min:sec)"
            ShowAutoCloseMessageBox("Stopped by User - Completed " & i & " of " & NoOfFiles & " files (in " & elapsedFormattedMinutes & " min:sec)", 5000)
        Else
            Label1.Text = "Completed " & i & " files (in " & elapsedFormattedMinutes & " minutes)"
            ShowAutoCloseMessageBox("Completed " & i & " files (in " & elapsedFormattedMinutes & " minutes)", 5000)
        End If
        Await Task.Delay(300)
        btnConvert.Enabled = True
        btnStop.Enabled = False
        Label1.Text = "Ready"
        Return 1

    End Function
    ''' <summary>
    ''' Rebuilds the source path from the row and runs the resampling on its own task. For example,
    ''' Folder "D:\Music", MediaFileName "Track01" and Type ".flac" give "D:\Music\Track01.flac".
    ''' </summary>
    Private Async Function DoReSampleAsync(i As Integer, pRow As System.Data.DataRow, Optional pSupressProgressUpdate As Boolean = False) As Task(Of Integer)

        Dim lWholeFileNameAndPath As String = ""
        Dim lOutputSamplingingRate = _OutputSamplingingRate
        If pRow IsNot Nothing Then
            With pRow
                lWholeFileNameAndPath = Path.Combine(.Item("Folder"), .Item("MediaFileName") & .Item("Type"))
                ' With no output rate chosen, the file's own Rate column is used instead.
                If lOutputSamplingingRate = "" Then lOutputSamplingingRate = GetString(.Item("Rate"))
            End With
        End If
        ' DoCoversionsInParallel passes True, so during parallel runs the loop there owns the
        ' status label.
        If Not pSupressProgressUpdate Then
            Label1.Text = "Resampling file: " & i & " of " & GridView1.DataRowCount
        End If
        Application.DoEvents()
        ' LongRunning hints that the scheduler should give this blocking conversion a dedicated
        ' thread rather than tie up a pool thread.
        Dim t = New Task(Sub() DoSimpleReSampling(lWholeFileNameAndPath, lOutputSamplingingRate, _OutputSamplingingBits),
             TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        t.Start()
        Await t
        Return 1
    End Function

    ''' <summary>
    ''' Adds dropped files, or the media files inside dropped folders, to the queue in the same way
    ''' as the file picker.
    ''' </summary>
    Private Async Sub gridControl1_DragDrop(sender As Object, e As DragEventArgs) Handles GridControl1.DragDrop
        Dim artist As String = ""
        Dim albumName As String = ""
        Dim title As String = ""
        Dim lSamplingRate As String = ""
        Dim lChannels As String = ""
        Dim lBitDepth As String = ""
        Dim lDuration As String = ""

        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim grid As GridControl = TryCast(sender, GridControl)
                ' get the drop location info
                Dim hitInfo As GridHitInfo = TryCast(grid.MainView, GridView).CalcHitInfo(grid.PointToClient(New Point(e.X, e.Y)))

                Dim paths As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
                If paths.Count > 0 Then
                    ' Dropped entries go through GetFilesIfDraggedObjectsAreFolders with the
                    ' processing extension list before any rows are added.
                    paths = GetFilesIfDraggedObjectsAreFolders(paths, mSupportedFileMediaTypesForProcessing)
                End If
                For n As Integer = 0 To paths.Count - 1 Step 1
                    Dim afileInfo = New FileInfo(paths(n))
                    ' Only the first dropped file's folder is saved as the starting folder for the
                    ' next browse.
                    If n = 0 Then
                        _LastFolderSelected = afileInfo.DirectoryName
                        ConfigManager.Write("LastResampleFolder", _LastFolderSelected)
                        ConfigManager.Persist()
                    End If
                    GetMediaInfo(afileInfo, lBitDepth, lSamplingRate, lChannels, lDuration)
                    artist = GetArtistName(afileInfo.FullName, albumName, title)

                    AddRecordToGridView(Path.GetFileNameWithoutExtension(afileInfo.Name), afileInfo.Extension,
                                        afileInfo.DirectoryName, artist, albumName, title, lSamplingRate, lBitDepth, lChannels)
                    Application.DoEvents()

                Next

                If GridView1.DataRowCount = 1 Then
                    Label1.Text = "1 file to process (You may add more)"
                Else
                    Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
                End If
                If GridView1.DataRowCount > 0 Then
                    btnClear.Enabled = True
                    btnRemove.Enabled = True
                    btnConvert.Enabled = True
                End If
            End If
            Await Task.Delay(50)
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

End Class
