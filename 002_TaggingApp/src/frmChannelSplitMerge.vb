' Splits multichannel FLAC, WAV and W64 files into mono WAVs, and merges sets of mono WAVs into
' multichannel files, in both cases by running ffmpeg.exe from the application folder. The string
' _SplitOrMergeMode is set by the tab pages, and every button handler branches on it. In split
' mode, files are probed with MediaInfo and listed in a grid bound to mdtFiles; processing checks
' that all rows share one channel count and then runs ffmpeg once per row. In merge mode, mono
' WAVs are grouped into output files by their channel suffix, and each group becomes a
' uctrlFileMergeList control; processing runs ffmpeg once for each control that has no error.
' Folders and options are written through ConfigManager so they are restored on the next load.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports MediaInfoDotNet.Models
Imports TaggingLibrary
Imports System.IO
Imports TaggingApp.uctrlFileMergeList

Public Class frmChannelSplitMerge
    ''' <summary>
    ''' Holds "Split" or "Merge" and is switched only by the tab handler; the add handlers return
    ''' without doing anything for any other value.
    ''' </summary>
    Private _SplitOrMergeMode As String = "Split"
    ''' <summary>
    ''' A space-separated list of "*.ext" entries. LoadSplitFilesForFolder looks for "*" + extension
    ''' + " " in this string plus a trailing space, so every entry must start with "*" and be
    ''' separated by single spaces.
    ''' </summary>
    Private mSupportedFileMediaTypesForProcessing As String = "*.flac *.wav *.w64"
    ''' <summary>
    ''' Backs the split grid with the columns FileName, FolderName, AudioInfo and Channels. It is
    ''' created in the Load handler, and EnableDisableControls reads its row count, so it must exist
    ''' before any control state is refreshed.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' Supplies the layout names for the channel controls and builds the ffmpeg argument strings
    ''' for both split and merge.
    ''' </summary>
    Private mChannelMapping As New clsChannleMapping
    ''' <summary>
    ''' One control per merge output, kept in display order. AddNewOutputMergeFileControl grows it
    ''' one slot at a time and Clear resets it. Because it starts as an empty array rather than
    ''' Nothing, Count and Length can be read before any merge files are loaded.
    ''' </summary>
    Private mMergeOutputFiles() As uctrlFileMergeList = Array.Empty(Of uctrlFileMergeList)()
    ''' <summary>
    ''' Created in the constructor. It supplies and stores every remembered folder and option read
    ''' in GetPreferenceSettings.
    ''' </summary>
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private _LastSplitFolderSelected As String = ""
    Private _LastMergeFolderSelected As String = ""
    Private _LastSplitOutputUseSource As Boolean = False
    Private _LastSplitOutputFolder As String = ""
    Private _LastMergeOutputUseSource As Boolean = False
    Private _LastMergeOutputFolder As String = ""
    ''' <summary>
    ''' When True, merge grouping compares only the first six characters of each output name instead
    ''' of the whole name.
    ''' </summary>
    Private _MergeFilesUseFirstCharactersOnlyToGroup As Boolean = False
    Private _SplitFileErrorCount As Integer = 0
    ''' <summary>
    ''' Collects the split warnings that are shown in ErrorListDialog. Only the add handlers create
    ''' a new list, so LoadSplitFileIntoGrid, AddFileInfo and GetMediaAudioInfo depend on one of
    ''' those handlers having run first.
    ''' </summary>
    Private _SplitFileErrorList As List(Of String)
    Private _MergeFileErrorCount As Integer = 0
    ''' <summary>
    ''' Collects grouping warnings, such as files whose names lack a channel suffix. The add
    ''' handlers create a fresh list before each merge load.
    ''' </summary>
    Private _MergeFileErrorList As List(Of String)
    ''' <summary>
    ''' The folder that RenameSideChannelsToRears scans. SplitFilesToMonoWavs sets it immediately
    ''' before each call.
    ''' </summary>
    Private _OutputFileLocation As String = ""
    Private _UsePrefixFileMatch As Boolean = True
    Private _RenameSideChannelsToRears As Boolean = False

#Region "Load Processing"
    ''' <summary>
    ''' The config manager is keyed by the product name, so settings persist between sessions. It
    ''' must exist before Load, because GetPreferenceSettings reads from it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Protected Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            ' Tells DevExpress to show the form only after its initialization has finished.
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization

        End Get
    End Property

    ''' <summary>
    ''' Restores preferences, builds and binds the split table, and opens on the split page so the
    ''' page matches the initial value of _SplitOrMergeMode.
    ''' </summary>
    Private Sub frmChannelSplitMerge_Load(sender As Object, e As EventArgs) Handles Me.Load
        GetPreferenceSettings()

        mdtFiles = New DataTable()

        With mdtFiles.Columns
            .Add("FileName", GetType(String))
            .Add("FolderName", GetType(String))
            .Add("AudioInfo", GetType(String))
            .Add("Channels", GetType(Int16))
        End With

        ' The grid's columns come from the bound table, so the data source must be set before the
        ' column lookups that follow.
        Me.GridControl1.DataSource = mdtFiles

        With Me.GridView1
            .Columns("FileName").Width = 120
            .Columns("FileName").Caption = "Filename"
            .Columns("FolderName").Width = 250
            .Columns("FolderName").Caption = "Folder"
            .Columns("AudioInfo").Width = 100
            .Columns("AudioInfo").Caption = "Audio Info"
            ' Hidden from view but still read by CheckLoadedSplitFilesAreValid,
            ' SetupChannelSelectionControl and SplitFilesToMonoWavs.
            .Columns("Channels").Visible = False
        End With

        Me.GridView1.OptionsView.ColumnAutoWidth = True
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.True


        Me.TabPane1.SelectedPage = Me.TabNavPageSplit
        Me.btnProcess.Text = "Split to Mono"
        Me.lblMode.Text = "SPLIT"


        ' Hidden here, but EnableDisableControls makes it visible again in split mode and keeps it
        ' disabled while the grid is empty.
        Me.UctrlChannelsSplit.Visible = False
        Me.UctrlChannelsSplit.AllChannels = True

        EnableDisableControls()

        Me.TabPane1.AppearanceButton.Pressed.FontStyleDelta = FontStyle.Bold
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Copies the stored values into the fields and checkboxes. A stored merge folder falls back to
    ''' the last split folder when none has been saved.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)
        _LastSplitFolderSelected = ConfigManager.Read("LastSplitFolder", "")
        ' Defaults to True, so on first use split output goes next to the source files.
        _LastSplitOutputUseSource = ConfigManager.ReadBoolean("LastSplitOutputUseSource", True)
        _LastSplitOutputFolder = ConfigManager.Read("LastSplitOutFolder", "")
        Me.chkSplitUseSourceFolder.Checked = _LastSplitOutputUseSource
        Me.txtSplitOutputFolder.Text = _LastSplitOutputFolder

        ' Uses the split folder as the default, so the first merge browse opens where the last
        ' split browse left off.
        _LastMergeFolderSelected = ConfigManager.Read("LastMergeFolder", _LastSplitFolderSelected)
        _LastMergeOutputUseSource = ConfigManager.ReadBoolean("LastMergeOutputUseSource", True)
        _LastMergeOutputFolder = ConfigManager.Read("LastMergeOutFolder", "")
        _MergeFilesUseFirstCharactersOnlyToGroup = ConfigManager.ReadBoolean("MergeFilesUseFirstCharsOnly", False)
        Me.chkMergePrefixOnly.Checked = _MergeFilesUseFirstCharactersOnlyToGroup

    End Sub

    ''' <summary>
    ''' Enables the action buttons only when the current mode has something loaded. Split mode
    ''' checks the table's row count and merge mode checks the number of output controls. btnRemove
    ''' is not touched in merge mode because the tab handler hides it there.
    ''' </summary>
    Private Sub EnableDisableControls()
        If _SplitOrMergeMode = "Split" Then
            Me.UctrlChannelsSplit.Visible = True
            Me.chkMergePrefixOnly.Visible = False

            If mdtFiles.Rows.Count = 0 Then
                Me.btnRemove.Enabled = False
                Me.btnClear.Enabled = False
                Me.btnProcess.Enabled = False
                Me.UctrlChannelsSplit.Enabled = False
            Else
                Me.btnRemove.Enabled = True
                Me.btnClear.Enabled = True
                Me.btnProcess.Enabled = True
                Me.UctrlChannelsSplit.Enabled = True
            End If

        Else

            Me.UctrlChannelsSplit.Visible = False
            Me.chkMergePrefixOnly.Visible = True

            ' This counts output controls, not input files, so a single group is enough to enable
            ' merging.
            If mMergeOutputFiles.Count = 0 Then
                Me.lblChannelLayout.Enabled = False
                Me.cboMergeChannelLayouts.Enabled = False
                Me.btnClear.Enabled = False
                Me.btnProcess.Enabled = False
            Else
                Me.lblChannelLayout.Enabled = True
                Me.cboMergeChannelLayouts.Enabled = True
                Me.btnClear.Enabled = True
                Me.btnProcess.Enabled = True
            End If
        End If


        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Chooses the mode from the caption of the newly selected page. Merge is tested first, so a
    ''' caption containing both words selects Merge. A caption containing neither word leaves the
    ''' mode and labels unchanged.
    ''' </summary>
    Private Sub TabPane1_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs) Handles TabPane1.SelectedPageChanged

        If CType(e, NavigationPageEventArgs).Page.Caption.Contains("Merge") Then
            _SplitOrMergeMode = "Merge"
            Me.lblMode.Text = "MERGE"
            Me.btnProcess.Text = "Merge to MCH"
            Me.btnRemove.Visible = False
            Me.btnClear.Visible = True
            EnableDisableControls()
        ElseIf CType(e, NavigationPageEventArgs).Page.Caption.Contains("Split") Then
            _SplitOrMergeMode = "Split"
            Me.lblMode.Text = "SPLIT"
            Me.btnProcess.Text = "Split to Mono"
            Me.btnRemove.Visible = True
            Me.btnClear.Visible = True
            EnableDisableControls()
        End If

    End Sub

    ''' <summary>
    ''' Resets the current mode's warning list, opens the folder browser at the remembered folder,
    ''' saves the chosen folder, and loads every matching file from it. Any exception is reported in
    ''' a single message box.
    ''' </summary>
    Private Sub btnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddFolderFiles.Click
        Dim LastFolderSelected As String


        If _SplitOrMergeMode = "Split" Then
            LastFolderSelected = _LastSplitFolderSelected
            _SplitFileErrorCount = 0
            _SplitFileErrorList = New List(Of String)
        ElseIf _SplitOrMergeMode = "Merge" Then
            LastFolderSelected = _LastMergeFolderSelected
            _MergeFileErrorList = New List(Of String)
        Else
            LastFolderSelected = ""
            Return
        End If

        Try
            Me.XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            Me.XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle

            LastFolderSelected = GetInitialDirectory(LastFolderSelected)

            If Not LastFolderSelected = "" Then
                Me.XtraFolderBrowserDialog1.SelectedPath = LastFolderSelected
            End If

            If Me.XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then

                ' An OK result with an empty path is treated like a cancel, and nothing is saved
                ' or loaded.
                If Me.XtraFolderBrowserDialog1.SelectedPath = "" Then Return

                Dim lFolder As New IO.DirectoryInfo(Me.XtraFolderBrowserDialog1.SelectedPath)

                LastFolderSelected = lFolder.FullName

                If _SplitOrMergeMode = "Split" Then
                    _LastSplitFolderSelected = LastFolderSelected
                    ConfigManager.Write("LastSplitFolder", LastFolderSelected)
                ElseIf _SplitOrMergeMode = "Merge" Then
                    _LastMergeFolderSelected = LastFolderSelected
                    ' The grouping option is captured at load time. Changing the checkbox
                    ' afterwards does not regroup files that are already loaded.
                    _MergeFilesUseFirstCharactersOnlyToGroup = Me.chkMergePrefixOnly.Checked
                    ConfigManager.Write("LastMergeFolder", LastFolderSelected)
                    ConfigManager.Write("MergeFilesUseFirstCharsOnly", _MergeFilesUseFirstCharactersOnlyToGroup)
                End If


                ' Persist writes the values to storage; the Write calls above only stage them.
                ConfigManager.Persist()

                If _SplitOrMergeMode = "Split" Then
                    LoadSplitFilesForFolder(lFolder)
                Else
                    GetMergeFolderFiles(lFolder)
                End If

                EnableDisableControls()

            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Shares the same flow as the folder handler, but for individually chosen files. Split mode
    ''' accepts FLAC, WAV and W64, while merge mode accepts only WAV.
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        Dim LastFolderSelected As String

        If _SplitOrMergeMode = "Split" Then
            _SplitFileErrorCount = 0
            _SplitFileErrorList = New List(Of String)()

            LastFolderSelected = _LastSplitFolderSelected
            Me.XtraAddFilesDialog.Filter = "Audio Files (*.flac;*.wav;*.w64)|*.flac;*.WAV;*.w64"

        ElseIf _SplitOrMergeMode = "Merge" Then
            _MergeFileErrorList = New List(Of String)()
            LastFolderSelected = _LastMergeFolderSelected
            Me.XtraAddFilesDialog.Filter = "WAV Files (*.wav;)|*.WAV;"

        Else
            LastFolderSelected = ""
            Return
        End If

        Try
            LastFolderSelected = GetInitialDirectory(LastFolderSelected)

            If Not LastFolderSelected = "" Then
                XtraAddFilesDialog.InitialDirectory = LastFolderSelected
            End If

            If XtraAddFilesDialog.ShowDialog() = DialogResult.OK Then

                If XtraAddFilesDialog.FileNames.Count > 0 Then

                    ' The folder of the first selected file is the one remembered, since every
                    ' file in a single dialog selection comes from one folder.
                    Dim lFile As New IO.FileInfo(XtraAddFilesDialog.FileName)
                    LastFolderSelected = lFile.DirectoryName

                    If _SplitOrMergeMode = "Split" Then
                        _LastSplitFolderSelected = LastFolderSelected
                        ConfigManager.Write("LastSplitFolder", LastFolderSelected)
                    ElseIf _SplitOrMergeMode = "Merge" Then
                        _LastMergeFolderSelected = LastFolderSelected
                        _MergeFilesUseFirstCharactersOnlyToGroup = Me.chkMergePrefixOnly.Checked
                        ConfigManager.Write("LastMergeFolder", LastFolderSelected)
                        ConfigManager.Write("MergeFilesUseFirstCharsOnly", _MergeFilesUseFirstCharactersOnlyToGroup)
                    End If

                    ConfigManager.Persist()

                    Dim FileCount = XtraAddFilesDialog.FileNames.Count

                    'Instead of going through each file twice we just go through 1 time
                    If _SplitOrMergeMode = "Split" Then
                        For Each sFile In XtraAddFilesDialog.FileNames
                            Dim lFileInfo As New IO.FileInfo(sFile)

                            LoadSplitFileIntoGrid(lFileInfo)
                            Application.DoEvents()
                        Next

                        ' The warnings collected while loading are shown together, once, after all
                        ' files have been processed.
                        If _SplitFileErrorList.Count > 0 Then
                            Try
                                XtraDialog.Show(New ErrorListDialog(_SplitFileErrorList), "Errors & Warnings")
                            Catch ex As Exception
                                XtraMessageBox.Show("Error in Displaying Error List: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    Else
                        ' All names are passed together because grouping must see the whole set at
                        ' once to assemble the channels of each output.
                        GetSelectedMergeFiles(XtraAddFilesDialog.FileNames)
                    End If

                    Application.DoEvents()
                End If

                EnableDisableControls()
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected grid rows in split mode, then re-reads the channel layout from
    ''' whichever row is now first.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If Not Me._SplitOrMergeMode = "Split" Then Return

        If Me.GridView1.DataRowCount = 0 Then Exit Sub

        Dim sList As New ArrayList
        Dim RowCount As Integer = 0

        Try
            ' After the loop, RowCount equals SelectedRowsCount. With three rows selected it ends
            ' at 3; with nothing selected the loop body never runs and it stays 0, which triggers
            ' the message below.
            For RowCount = 0 To Me.GridView1.SelectedRowsCount - 1
                ' DevExpress uses negative handles for group rows, which have no DataRow.
                If Me.GridView1.GetSelectedRows()(RowCount) >= 0 Then
                    sList.Add(Me.GridView1.GetDataRow(Me.GridView1.GetSelectedRows()(RowCount)))
                End If
            Next
            If RowCount = 0 Then
                XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

        Catch ex As Exception
        End Try

        ' Rows are gathered first and deleted afterwards, because deleting while walking the
        ' selection would shift the selected handles.
        If sList.Count = 0 Then Exit Sub
        For RowCount = 0 To sList.Count - 1
            ' Rows added through Rows.Add are still in the Added state, so Delete removes them
            ' from the table outright.
            CType(sList(RowCount), DataRow).Delete()
        Next
        If Me.GridView1.DataRowCount = 0 Then
            Me.btnClear.Enabled = False
            Me.btnRemove.Enabled = False
            Me.btnProcess.Enabled = False
        Else
            ' The first row may have been the one removed, so the channel count and layout are
            ' taken again from the new first row.
            SetupChannelSelectionControl()
        End If
        lblSplitStatus.Text = CStr(Me.GridView1.DataRowCount) & " files to convert"


    End Sub

    ''' <summary>
    ''' In split mode, empties the table. In merge mode, removes every output control from the
    ''' scroll panel, disposes it, and resets the array so later merge loads start fresh.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click

        If _SplitOrMergeMode = "Split" Then
            If Me.GridView1.DataRowCount = 0 Then Exit Sub
            Try
                mdtFiles.Clear()
                Me.GridView1.RefreshData()
            Catch ex As Exception
            End Try

            If Me.GridView1.DataRowCount = 0 Then
                Me.btnClear.Enabled = False
                Me.btnRemove.Enabled = False
                Me.btnProcess.Enabled = False
            End If
            lblSplitStatus.Text = CStr(Me.GridView1.DataRowCount) & " files to convert"
            Exit Sub
        Else
            Dim lCount = mMergeOutputFiles.Length

            Try
                For Each lctrl As Control In mMergeOutputFiles
                    lctrl.Visible = False
                    Me.XtraScrollableControl1.Controls.Remove(lctrl)
                    lctrl.Dispose()
                Next
            Catch ex As Exception

            End Try
            ' After a reset, AddNewOutputMergeFileControl starts again at index 0, Top 1.
            mMergeOutputFiles = Array.Empty(Of uctrlFileMergeList)()
        End If

        If Me.GridView1.DataRowCount = 0 Then
            Me.btnClear.Enabled = False
            Me.btnRemove.Enabled = False
            Me.btnProcess.Enabled = False
        End If

        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Probes a file and adds it only if it has 2–8, 10 or 12 channels, returning that count.
    ''' Otherwise it records a warning and returns 0. For example, 6 channels are added, 1 gives the
    ''' mono warning, 9 gives "9 channels not supported", and a failed probe leaves 0, giving "0
    ''' channels not supported".
    ''' </summary>
    Private Function LoadSplitFileIntoGrid(pFile As FileInfo) As Integer
        Dim lChannels As Integer = 0
        Dim lAudioInfo = GetMediaAudioInfo(pFile.FullName, lChannels)
        Application.DoEvents()
        Dim lFileName = pFile.Name
        ' Lowercases the extension for display only. Replace affects every occurrence of the
        ' extension text in the name, not just the one at the end.
        lFileName = lFileName.Replace(pFile.Extension, pFile.Extension.ToLower())

        ' And binds tighter than Or, so this reads as (2 to 8) or 10 or 12.
        If lChannels > 1 And lChannels < 9 Or lChannels = 10 Or lChannels = 12 Then
            AddFileInfo(lFileName, pFile.DirectoryName, lAudioInfo, lChannels)

            ' Only the first row configures the channel control. Later files with a different
            ' count are caught by CheckLoadedSplitFilesAreValid when processing starts.
            If Me.GridView1.RowCount = 1 Then
                'Setup the Selection of Channels control
                Me.UctrlChannelsSplit.ChannelCount = lChannels
                'Get the Channel Layout for the first File and select in channels control
                Dim lChLayoutName As String = ""
                Try
                    ' If the layout cannot be read, the error is swallowed and the control keeps
                    ' its previous layout name.
                    lChLayoutName = mChannelMapping.GetChannelMapNameFromFile(pFile.FullName)
                    Me.UctrlChannelsSplit.ChannelLayoutName = lChLayoutName
                Catch ex As Exception
                End Try
            End If
            Return lChannels
        Else
            _SplitFileErrorCount = _SplitFileErrorCount + 1
            If lChannels = 1 Then
                _SplitFileErrorList.Add("File: " & pFile.Name & " ignored as it is a mono file.")
            Else
                _SplitFileErrorList.Add("File: " & pFile.Name & " ignored as " & CStr(lChannels) & " channels not supported.")
            End If
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Loads every file in the folder whose extension is in the supported list, then shows any
    ''' warnings collected. A failure while listing the folder stops the loop silently, keeping
    ''' whatever rows were already added.
    ''' </summary>
    Private Sub LoadSplitFilesForFolder(pFolder As DirectoryInfo)
        ' Remembered in the field only. The persisted output folder comes from the text box when
        ' processing runs.
        _LastSplitOutputFolder = pFolder.FullName

        Try

            For Each lFileInfo In pFolder.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
                Application.DoEvents()
                ' The extension is matched as a whole "*.ext " entry of the space-separated
                ' pattern string, so ".wav" matches "*.wav" while "" or ".wa" match nothing.
                If (mSupportedFileMediaTypesForProcessing & " ").Contains("*" & lFileInfo.Extension.ToLower() & " ") Then
                    LoadSplitFileIntoGrid(lFileInfo)
                End If
            Next

        Catch ex As Exception
        End Try

        If _SplitFileErrorList.Count > 0 Then
            Try
                XtraDialog.Show(New ErrorListDialog(_SplitFileErrorList), "Errors & Warnings")
            Catch ex As Exception
                XtraMessageBox.Show("Error in Displaying Error List: " & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends one row to mdtFiles, which also shows it in the grid through the binding. If the row
    ''' cannot be built, a warning is added instead.
    ''' </summary>
    Private Sub AddFileInfo(pFileName As String, pFolderName As String, pAudioInfo As String, pChannels As Integer)
        Try
            Dim lNewRow = mdtFiles.NewRow()
            lNewRow("FileName") = pFileName
            lNewRow("FolderName") = pFolderName
            lNewRow("AudioInfo") = pAudioInfo
            ' The column is Int16, so the Integer channel count is converted when it is stored.
            lNewRow("Channels") = pChannels
            mdtFiles.Rows.Add(lNewRow)
            Application.DoEvents()
        Catch ex As Exception
            'Nothing to do - skip file
            _SplitFileErrorList.Add("File: " & pFileName & " could not get Audio Info. Possibly a corrupt file.")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid's audio summary in the form "&lt;channels&gt;Ch &lt;bits&gt;/&lt;rate&gt;",
    ''' dropping "bits/" when no bit depth is reported. The parsed channel count is returned through
    ''' pChannels.
    ''' </summary>
    Private Function GetMediaAudioInfo(pFileName As String, ByRef pChannels As Integer) As String
        Dim lChannels As String = ""
        'Bitdepth, SamplingRate (converted from Hz), No. of Channels
        'Then output format as: BitDepth/SampRate (e.g. 16/44.1kHz)

        Try
            Using lMediaInfo As New MediaInfo(pFileName)
                lChannels = lMediaInfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                ' pChannels is set before the other fields are read, so if a later read throws,
                ' the caller still receives the channel count, while the summary returned is "".
                pChannels = GetInt(lChannels)

                Dim lBits As String = lMediaInfo.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name)
                Dim lSampRate As String = Replace(ConvertTokHz(lMediaInfo.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name)), " ", "")
                ' Every "000" in the rate text is replaced, not only a trailing one.
                lSampRate = Replace(lSampRate, "000", "kHz")

                Dim lAudioOut As String

                If lBits.Trim = "" Then
                    lAudioOut = lSampRate
                Else
                    lAudioOut = String.Format("{0}/{1}", lBits, lSampRate)
                End If
                Return String.Format("{0}Ch {1}", lChannels, lAudioOut).Trim
            End Using
        Catch ex As Exception
            _SplitFileErrorList.Add("File: " & pFileName & " could not get Audio Info. Possibly a corrupt file.")
            ' pChannels is left as the caller passed it (0 in LoadSplitFileIntoGrid) if MediaInfo
            ' fails before the channel read.
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Sets the channel control from the first grid row's channel count and from the layout read
    ''' from that file's full path.
    ''' </summary>
    Private Sub SetupChannelSelectionControl()
        If Me.GridView1.RowCount > 0 Then
            Dim lRow = Me.GridView1.GetDataRow(0)
            Me.UctrlChannelsSplit.ChannelCount = GetInt(lRow("Channels"))
            Me.UctrlChannelsSplit.ChannelLayoutName = Me.mChannelMapping.GetChannelMapNameFromFile(IO.Path.Combine(CStr(lRow("FolderName")), CStr(lRow("FileName"))))
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every row has the same Channels value as the first. The first
    ''' mismatching row gets an error on column 3, which is Channels, the fourth column added in
    ''' Load. If an exception occurs, a message is shown and the function ends without a Return,
    ''' which yields False.
    ''' </summary>
    Private Function CheckLoadedSplitFilesAreValid() As Boolean
        Dim lList As New ArrayList
        Dim RowCount As Integer = 0

        ' Rows are copied out of the grid first, so the check runs over a fixed list.
        For lcount = 0 To Me.GridView1.DataRowCount - 1
            lList.Add(Me.GridView1.GetDataRow(lcount))
            Application.DoEvents()
        Next

        Application.DoEvents()
        Dim FirstNoOfChannels As Integer

        Try
            For rowCount = 0 To lList.Count - 1
                Dim dr As DataRow = CType(lList(rowCount), DataRow)
                If rowCount = 0 Then
                    FirstNoOfChannels = GetInt(dr("Channels"))
                Else
                    If Not FirstNoOfChannels = GetInt(dr("Channels")) Then
                        dr.SetColumnError(3, "No. of Channels not same as first file")
                        Return False
                    End If
                End If
                Application.DoEvents()
            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in CheckLoadedSplitFilesAreValid:" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checking "use source folder" disables the output folder box and its browse button, since
    ''' neither is used in that case.
    ''' </summary>
    Private Sub chkSplitUseSourceFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkSplitUseSourceFolder.CheckedChanged
        If chkSplitUseSourceFolder.Checked = True Then
            txtSplitOutputFolder.Enabled = False
            btnBrowseSplitFolder.Enabled = False
        Else
            txtSplitOutputFolder.Enabled = True
            btnBrowseSplitFolder.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' In _OutputFileLocation, renames WAVs tagged as side channels to rear-channel tags: ".Lss."
    ''' becomes ".Lsr." and ".Rss." becomes ".Rsr.". The match is case-insensitive, but Replace only
    ''' changes the exact forms ".Lss." and ".Rss.". Any exception ends the loop silently, leaving
    ''' the remaining files unrenamed.
    ''' </summary>
    Private Sub RenameSideChannelsToRears()

        Try
            ' This holds the folder the split wrote its files to, set by the caller before each
            ' call.
            Dim lFolder = New IO.DirectoryInfo(_OutputFileLocation)

            ' GetFiles returns an array up front, so renaming files inside the loop does not
            ' disturb the enumeration.
            For Each lFileInfo In lFolder.GetFiles("*.wav").OrderBy(Function(x) x.Name)
                Application.DoEvents()

                If lFileInfo.Name.ToLower.Contains(".lss.") Then
                    Dim lNewFileName = lFileInfo.Name.Replace(".Lss.", ".Lsr.")
                    File.Move(lFileInfo.FullName, IO.Path.Combine(lFileInfo.DirectoryName, lNewFileName))
                ElseIf lFileInfo.Name.ToLower.Contains(".rss.") Then
                    Dim lNewFileName = lFileInfo.Name.Replace(".Rss.", ".Rsr.")
                    File.Move(lFileInfo.FullName, IO.Path.Combine(lFileInfo.DirectoryName, lNewFileName))
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Merging"
    ''' <summary>
    ''' Adds merge groups from every mono WAV in the folder and returns the number of mono files
    ''' found, or 0 on failure. Files with more than one channel are skipped without a warning.
    ''' </summary>
    Private Function GetMergeFolderFiles(pFolder As DirectoryInfo) As Integer
        Dim NoOfMonoFiles As Integer = 0
        Dim lFiles As New List(Of FileInfo)
        'First group the files mono files by channel suffix
        Try
            For Each lFileInfo In pFolder.GetFiles("*.wav").OrderByNatural(Function(x) x.Name)
                Application.DoEvents()
                ' GetMediaChannels reports "User Defined" as 1 and a failed probe as 0, so an
                ' unreadable file is skipped after its error box.
                If GetMediaChannels(lFileInfo.FullName) = 1 Then
                    lFiles.Add(lFileInfo)
                    NoOfMonoFiles = NoOfMonoFiles + 1
                End If
            Next

            If lFiles.Count = 0 Then Return 0

            Dim lOutputFiles = GroupInputFilesByChannelSuffix(lFiles)

            'To speed up load of Merge Output Control - Set the No. of Input channels = to the no. of channels in 1st file in folder

            Dim NoOfInputChannels As Integer = 0
            ' If groups are already loaded, the first existing control's input count becomes the
            ' reference, so new groups are checked against earlier ones.
            If mMergeOutputFiles.Count > 0 Then
                NoOfInputChannels = mMergeOutputFiles(0).NoOfInputFiles
            End If

            If lOutputFiles.Count > 0 Then
                For Each lOutput In lOutputFiles
                    Dim lNewOutputFIle = AddNewOutputMergeFileControl()
                    lNewOutputFIle.LoadOutputFile(lOutput)
                    ' The first group fixes the reference count and fills the layout combo with
                    ' the layouts for that many channels.
                    If NoOfInputChannels = 0 Then
                        NoOfInputChannels = lNewOutputFIle.NoOfInputFiles
                        SetChannelMappingsCombo(NoOfInputChannels)
                    End If
                    ' A group with a different number of inputs stays in the list but is marked
                    ' with an error, and MergeFiles later skips it and counts it.
                    If NoOfInputChannels <> lNewOutputFIle.NoOfInputFiles Then
                        lNewOutputFIle.SetError("No. of input files Not same as first output file." & vbCrLf & "All New Merged files must have same number on input files")
                    End If
                Next
            End If

            If _MergeFileErrorList.Count > 0 Then
                Try
                    XtraDialog.Show(New ErrorListDialog(_MergeFileErrorList), "Errors & Warnings")
                Catch ex As Exception
                    XtraMessageBox.Show("Error in Displaying Error List: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

            EnableDisableControls()

            Return NoOfMonoFiles
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Performs the same grouping as GetMergeFolderFiles, but for the files chosen in the dialog.
    ''' </summary>
    Private Function GetSelectedMergeFiles(pFiles() As String) As Integer
        Dim NoOfMonoFiles As Integer = 0
        Dim lFiles As New List(Of FileInfo)
        'First group the files mono files by channel suffix
        Array.Sort(pFiles)

        For Each lFileName In pFiles
            Application.DoEvents()
            If GetMediaChannels(lFileName) = 1 Then
                Dim lFileInfo As New IO.FileInfo(lFileName)
                lFiles.Add(lFileInfo)
                NoOfMonoFiles = NoOfMonoFiles + 1
            End If
        Next

        ' This test comes after the loop, so when no mono files are found, grouping still runs on
        ' an empty list and returns no outputs.
        If pFiles.Count = 0 Then Return 0

        Dim lOutputFiles = GroupInputFilesByChannelSuffix(lFiles)

        'To speed up load of Merge Output Control - Set the No. of Input channels = to the no. of channels in 1st file in folder

        Dim NoOfInputChannels As Integer = 0
        If mMergeOutputFiles.Count > 0 Then
            NoOfInputChannels = mMergeOutputFiles(0).NoOfInputFiles
        End If

        If lOutputFiles.Count > 0 Then
            For Each lOutput In lOutputFiles
                Dim lNewOutputFIle = AddNewOutputMergeFileControl()
                lNewOutputFIle.LoadOutputFile(lOutput)
                If NoOfInputChannels = 0 Then
                    NoOfInputChannels = lNewOutputFIle.NoOfInputFiles
                    SetChannelMappingsCombo(NoOfInputChannels)
                End If
                If NoOfInputChannels <> lNewOutputFIle.NoOfInputFiles Then
                    lNewOutputFIle.SetError("No. of input files Not same as first output file." & vbCrLf & "All New Merged files must have same number on input files")
                End If
            Next
        End If

        If _MergeFileErrorList.Count > 0 Then
            Try
                XtraDialog.Show(New ErrorListDialog(_MergeFileErrorList), "Errors & Warnings")
            Catch ex As Exception
                XtraMessageBox.Show("Error in Displaying Error List: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        EnableDisableControls()

    End Function

    ''' <summary>
    ''' Fills the layout combo with entries of the form "name  |  channels" for layouts that have
    ''' the given channel count, and selects the first one. MergeFiles and the combo handler recover
    ''' the name by splitting on "|".
    ''' </summary>
    Private Sub SetChannelMappingsCombo(pNoOfChannels As Integer)
        Me.cboMergeChannelLayouts.Properties.Items.Clear()
        Me.cboMergeChannelLayouts.Text = ""
        Dim lLayouts = mChannelMapping.FindChannleMapFromNoOfChannels(pNoOfChannels)

        If lLayouts.Count > 0 Then
            For Each layout As String In lLayouts
                Dim lChLayout = mChannelMapping.FindChannelMapChannelNameFromName(layout)
                Me.cboMergeChannelLayouts.Properties.Items.Add(layout & "  |  " & lChLayout)
            Next
            Me.cboMergeChannelLayouts.Text = CStr(Me.cboMergeChannelLayouts.Properties.Items(0))
        End If
    End Sub

    ''' <summary>
    ''' Walks the files in the order given and builds one clsMergeOutputFile per run of adjacent
    ''' files that share an output name (or its first six characters in prefix mode). Files of one
    ''' output that are not adjacent end up in separate outputs. Names without a recognised suffix
    ''' become warnings. Outputs with 8 inputs have channels 5/6 and 7/8 swapped. Each output's
    ''' inputs are then sorted.
    ''' </summary>
    Private Function GroupInputFilesByChannelSuffix(pFiles As List(Of FileInfo)) As List(Of clsMergeOutputFile)

        Dim lOutputFiles As New List(Of clsMergeOutputFile)
        Dim lLastFullOutputFileName As String = ""
        Dim lLastOutputFileName As String = ""
        Dim lLastPrefix6 As String = ""
        Dim lFullOutputFileName As String

        Dim lFileExt As String = ""
        Dim lChannelNumber As Integer = 0
        Dim lChannelName As String = ""
        Dim lOutputFileInfo As clsMergeOutputFile = Nothing

        For Each lFile In pFiles

            ' The file name with its extension lowercased. It is passed on as the input file name
            ' and used in warnings.
            lFileExt = lFile.Name.Replace(lFile.Extension, lFile.Extension.ToLower)

            lFullOutputFileName = GetOutputFileNameAndChannelInfo(lFileExt, lChannelNumber, lChannelName)

            If Not lFullOutputFileName = "" Then
                ' Example in prefix mode: "Track1 Mix.L.wav" followed by "Track1 Alt.R.wav" both
                ' give the prefix "Track1", so they share one output named "Track1 Mix.flac" after
                ' the first file.
                If (Not _MergeFilesUseFirstCharactersOnlyToGroup And Not lFullOutputFileName = lLastFullOutputFileName) _
                Or (_MergeFilesUseFirstCharactersOnlyToGroup And Not lFullOutputFileName.Substring(0, 6) = lLastPrefix6) Then
                    'new output File Name - so add old file name to the list of files
                    If Not lOutputFileInfo Is Nothing Then
                        lOutputFiles.Add(lOutputFileInfo)
                    End If
                    lLastFullOutputFileName = lFullOutputFileName
                    ' Both comparison keys are updated on every new group, whichever mode is
                    ' active.
                    lLastPrefix6 = lFullOutputFileName.Substring(0, 6)
                    lOutputFileInfo = New clsMergeOutputFile
                    lOutputFileInfo.OutputFileName = lFullOutputFileName
                    ' The output folder is the folder of the group's first file.
                    lOutputFileInfo.FolderName = lFile.Directory.FullName
                End If
                Dim InputFileInfo As New clsMergeInputFile()
                InputFileInfo.ChannelName = lChannelName
                InputFileInfo.ChannelNo = lChannelNumber
                InputFileInfo.FileName = lFileExt
                ' lOutputFileInfo is always set by this point, because the first valid file always
                ' differs from the initial empty name or prefix.
                lOutputFileInfo.InputFiles.Add(InputFileInfo)

            Else
                'File ignored as name is not compliant with MMH Filenaming standards
                _MergeFileErrorList.Add("Warning: File: " & lFileExt & " does not conform to MMH's file channel naming rules and was ignored. " &
                                        "You must rename appending a valid channel suffix")
            End If
        Next

        ' The last group is never closed inside the loop, so it is added here.
        If Not lOutputFileInfo Is Nothing Then
            lOutputFiles.Add(lOutputFileInfo)
        End If

        For Each lOutput In lOutputFiles
            ' For example, in an 8-input output, the file tagged Ls (5) becomes 7 and the file
            ' tagged Lb (7) becomes 5, before the sort.
            If lOutput.InputFiles.Count = 8 Then
                'sort to get the 7 Channels layout i.e. S and MB are SR and SL (instead of BR and BL)
                For Each Channel In lOutput.InputFiles
                    Select Case Channel.ChannelNo
                        Case 5
                            Channel.ChannelNo = 7
                        Case 6
                            Channel.ChannelNo = 8
                        Case 7
                            Channel.ChannelNo = 5
                        Case 8
                            Channel.ChannelNo = 6
                    End Select
                Next
            End If
            ' This uses the list's default comparer for clsMergeInputFile.
            lOutput.InputFiles.Sort()
        Next
        Return lOutputFiles
    End Function

    ''' <summary>
    ''' Maps a channel suffix, matched case-insensitively, to a channel number and name, and returns
    ''' the output name with ".flac". The base name is cut from the original-case name using the
    ''' length of the stripped upper-case name. For example, "Album.FL.wav" gives 1, "L" and
    ''' "Album.flac", and "Mix.Lss.wav" gives 5, "Ls" and "Mix.flac". A name with no known suffix
    ''' returns "".
    ''' </summary>
    Private Function GetOutputFileNameAndChannelInfo(pFileName As String, ByRef pChannelNo As Integer, ByRef pChannelName As String) As String
        ' Assumes a four-character extension such as ".wav".
        Dim lSourceFileName As String = pFileName.Substring(0, pFileName.Length - 4)
        Dim lMergeFileName As String = pFileName.ToUpper()
        Dim lOutputName As String

        ' Each suffix test includes its leading dot, so ".FL.WAV" does not match ".L.WAV", and
        ' ".TFL.WAV" does not match ".FL.WAV".
        If lMergeFileName.EndsWith(".L.WAV") Or lMergeFileName.EndsWith(".FL.WAV") Or lMergeFileName.EndsWith(".LF.WAV") Then
            pChannelNo = 1
            pChannelName = "L"
            lOutputName = lMergeFileName.Replace(".FL.WAV", "").Replace(".L.WAV", "").Replace(".LF.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".R.WAV") Or lMergeFileName.EndsWith(".FR.WAV") Or lMergeFileName.EndsWith(".RF.WAV") Then
            pChannelNo = 2
            pChannelName = "R"
            lOutputName = lMergeFileName.Replace(".FR.WAV", "").Replace(".R.WAV", "").Replace(".RF.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".C.WAV") Or lMergeFileName.EndsWith(".FC.WAV") Then
            pChannelNo = 3
            pChannelName = "C"
            lOutputName = lMergeFileName.Replace(".C.WAV", "").Replace(".FC.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".LFE.WAV") Or lMergeFileName.EndsWith(".SUB.WAV") Then
            pChannelNo = 4
            pChannelName = "LFE"
            lOutputName = lMergeFileName.Replace(".LFE.WAV", "").Replace(".SUB.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".LS.WAV") Or lMergeFileName.EndsWith(".LSS.WAV") Or lMergeFileName.EndsWith(".SL.WAV") Then
            pChannelNo = 5
            pChannelName = "Ls"
            lOutputName = lMergeFileName.Replace(".LS.WAV", "").Replace(".LSS.WAV", "").Replace(".SL.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".RS.WAV") Or lMergeFileName.EndsWith(".RSS.WAV") Or lMergeFileName.EndsWith(".SR.WAV") Then
            pChannelNo = 6
            pChannelName = "Rs"
            lOutputName = lMergeFileName.Replace(".RS.WAV", "").Replace(".RSS.WAV", "").Replace(".SR.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".LB.WAV") Or lMergeFileName.EndsWith(".LSR.WAV") Or lMergeFileName.EndsWith(".BL.WAV") Then
            pChannelNo = 7
            pChannelName = "Lb"
            lOutputName = lMergeFileName.Replace(".LB.WAV", "").Replace(".LSR.WAV", "").Replace(".BL.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".RB.WAV") Or lMergeFileName.EndsWith(".RSR.WAV") Or lMergeFileName.EndsWith(".BR.WAV") Then
            pChannelNo = 8
            pChannelName = "Rb"
            lOutputName = lMergeFileName.Replace(".RB.WAV", "").Replace(".RSR.WAV", "").Replace(".BR.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".TFL.WAV") Or lMergeFileName.EndsWith(".LTF.WAV") Then
            pChannelNo = 9
            pChannelName = "TFL"
            lOutputName = lMergeFileName.Replace(".TFL.WAV", "").Replace(".LTF.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".TFR.WAV") Or lMergeFileName.EndsWith(".RTF.WAV") Then
            pChannelNo = 10
            pChannelName = "TFR"
            lOutputName = lMergeFileName.Replace(".TFR.WAV", "").Replace(".RTF.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".TBL.WAV") Or lMergeFileName.EndsWith(".LTR.WAV") Then
            pChannelNo = 11
            pChannelName = "TBL"
            lOutputName = lMergeFileName.Replace(".TBL.WAV", "").Replace(".LTR.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        ElseIf lMergeFileName.EndsWith(".TBR.WAV") Or lMergeFileName.EndsWith(".RTR.WAV") Then
            pChannelNo = 12
            pChannelName = "TBR"
            lOutputName = lMergeFileName.Replace(".TBR.WAV", "").Replace(".RTR.WAV", "").Replace(".WAV", "")
            Return lSourceFileName.Substring(0, lOutputName.Length) & ".flac"
        Else
            'Not a file to be merged
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns the first audio stream's channel count. "User Defined" is treated as mono (1). Any
    ''' failure shows a message and returns 0.
    ''' </summary>
    Private Function GetMediaChannels(pFileName As String) As Integer
        Dim lChannels As String = ""
        Try

            Using lMediaInfo As New MediaInfo(pFileName)

                lChannels = lMediaInfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)

                If lChannels = "User Defined" Then
                    Return 1
                Else
                    Return GetInt(lChannels)
                End If

            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Grows mMergeOutputFiles by one and places a new control in the scroll panel below the
    ''' previous one. ReDim Preserve with the old length as the upper bound adds exactly one slot.
    ''' </summary>
    Private Function AddNewOutputMergeFileControl() As uctrlFileMergeList
        Dim NoOfOutputControls = mMergeOutputFiles.Length

        ReDim Preserve mMergeOutputFiles(NoOfOutputControls)

        mMergeOutputFiles(NoOfOutputControls) = New uctrlFileMergeList()

        With mMergeOutputFiles(NoOfOutputControls)
            .Name = "MergeOutpuFileControl" & NoOfOutputControls.ToString
            ' Setting Parent adds the control to the panel's Controls collection, which Clear
            ' later removes it from.
            .Parent = Me.XtraScrollableControl1

            'Set the Top Left location
            If mMergeOutputFiles.Length < 2 Then
                .Left = 1
                .Top = 1
            Else
                .Left = 1
                .Top = mMergeOutputFiles(NoOfOutputControls - 1).Top + mMergeOutputFiles(0).Height + 3
            End If

            ' Tag holds the control's index in mMergeOutputFiles.
            .Tag = NoOfOutputControls
            .Visible = True
        End With

        Me.Refresh()
        Application.DoEvents()

        Return mMergeOutputFiles(NoOfOutputControls)
    End Function

    Private Sub cboChannelMappings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMergeChannelLayouts.SelectedIndexChanged
        If Me.cboMergeChannelLayouts.Text.Trim = "" Then Exit Sub

        ' Passes the layout name, which is the text before the first "|", to the split channel
        ' control.
        Me.UctrlChannelsSplit.ChannelLayoutName = Me.cboMergeChannelLayouts.Text.Split("|")(0).Trim
    End Sub


    ''' <summary>
    ''' Starts the program with no window, blocks until it exits, then releases the process. It is
    ''' called on a background task from RunFFMpegExeAndWait, so the waiting does not happen on the
    ''' UI thread. A start failure is reported in a message box.
    ''' </summary>
    Private Sub RunExeBG(pExePathAndName As String, pCommandLineArgs As String)
        Try

            Dim SI As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            SI.CreateNoWindow = True
            SI.WindowStyle = ProcessWindowStyle.Hidden

            Dim p As New Process With {
                .StartInfo = SI
            }

            p.Start()
            p.WaitForExit()
            p.Close()
            p.Dispose()

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: MKVmerge " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Processing"
    ''' <summary>
    ''' Lets the user pick a split output folder, starting from the current one if it exists.
    ''' Process is enabled only when a folder is set and the grid has rows.
    ''' </summary>
    Private Sub btnBrowseSplitFolder_Click(sender As Object, e As EventArgs) Handles btnBrowseSplitFolder.Click
        If Not txtSplitOutputFolder.Text.Trim = "" AndAlso Directory.Exists(txtSplitOutputFolder.Text.Trim) Then
            Me.XtraFolderBrowserDialog1.SelectedPath = txtSplitOutputFolder.Text.Trim
        End If

        Try
            Me.XtraFolderBrowserDialog1.ShowNewFolderButton = True
            If Me.XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                txtSplitOutputFolder.Text = Me.XtraFolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        If txtSplitOutputFolder.Text.Trim = "" Then
            Me.btnProcess.Enabled = False
        ElseIf Me.GridView1.RowCount = 0 Then
            Me.btnProcess.Enabled = False
        Else
            Me.btnProcess.Enabled = True
        End If
    End Sub

    Private Sub XtraScrollableControl1_Click(sender As Object, e As EventArgs) Handles XtraScrollableControl1.Click

    End Sub

    Private Sub barPreferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barPreferences.ItemClick

    End Sub

    Private Sub barCopySourceAlbumFolders_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barCopySourceAlbumFolders.ItemClick

    End Sub

    ''' <summary>
    ''' Mirrors the bar checkbox into _RenameSideChannelsToRears.
    ''' </summary>
    Private Sub BarCheckItem1_CheckedChanged(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarCheckItem1.CheckedChanged
        If BarCheckItem1.Checked Then
            _RenameSideChannelsToRears = True
        Else
            _RenameSideChannelsToRears = False
        End If
    End Sub

    ''' <summary>
    ''' Disables Process for the duration of the run. EnableDisableControls re-enables it at the
    ''' end, and on the early return when no output folder is set.
    ''' </summary>
    Private Async Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click
        Dim lOutputFolder As String = ""
        Me.btnProcess.Enabled = False

        If _SplitOrMergeMode = "Split" Then
            Dim lChannelsToCreate As String = Me.UctrlChannelsSplit.ChannelsToConvert

            If Me.chkSplitUseSourceFolder.Checked Then
                ' An empty output folder tells SplitFilesToMonoWavs to write each file's mono WAVs
                ' beside its source.
                lOutputFolder = ""
                Await SplitFilesToMonoWavs(lOutputFolder, lChannelsToCreate)
            Else
                If Me.txtSplitOutputFolder.Text.Trim = "" Then
                    XtraMessageBox.Show("You have selected not to save output files to the Source" & vbCrLf & "folder, but you have not yet selected an Output folder", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    EnableDisableControls()
                    Return
                End If
                lOutputFolder = Me.txtSplitOutputFolder.Text.Trim
                Await SplitFilesToMonoWavs(lOutputFolder, lChannelsToCreate)
            End If

        ElseIf _SplitOrMergeMode = "Merge" Then
            Dim lChannelLayout = Me.cboMergeChannelLayouts.Text

            If mMergeOutputFiles.Count > 0 Then
                Await MergeFiles()
            End If
        End If
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Checks that all rows share one channel count, saves the output settings, runs ffmpeg for
    ''' each row in turn, and then, when only the side pair was extracted, offers to rename side
    ''' files as rears. Returns False when the grid is empty, the counts differ, or an exception
    ''' occurs.
    ''' </summary>
    Private Async Function SplitFilesToMonoWavs(pOutputfolder As String, pChannelsToCreate As String) As Task(Of Boolean)
        If Me.GridView1.DataRowCount = 0 Then Return False

        If Not CheckLoadedSplitFilesAreValid() Then
            XtraMessageBox.Show("MMH cannot Split files with different No. of Channels in same batch", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' The rows are copied into a list so the loop and the later rename work over a fixed set.
        Dim lList As New ArrayList
        Dim RowCount As Integer

        For RowCount = 0 To Me.GridView1.DataRowCount - 1
            lList.Add(Me.GridView1.GetDataRow(RowCount))
            Application.DoEvents()
        Next

        Application.DoEvents()

        _LastSplitOutputUseSource = Me.chkSplitUseSourceFolder.Checked
        ' The output folder settings are remembered for the next session.
        _LastSplitOutputFolder = Me.txtSplitOutputFolder.Text
        ' The output options are persisted before the split starts, so they are kept even if
        ' processing fails.
        ConfigManager.Write("LastSplitOutputUseSource", _LastSplitOutputUseSource)
        ConfigManager.Write("LastSplitOutFolder", _LastSplitOutputFolder)
        ConfigManager.Persist()

        Application.DoEvents()

        Me.ProgressBarSplit.Properties.Minimum = 0
        Me.ProgressBarSplit.Properties.Maximum = lList.Count
        Me.ProgressBarSplit.EditValue = 0
        Me.ProgressBarSplit.Visible = True

        Try
            For RowCount = 0 To lList.Count - 1
                Dim dr As DataRow = CType(lList(RowCount), DataRow)
                Me.lblSplitStatus.Text = "Extracting Mono Files from: " & CStr(RowCount + 1) & " of " & CStr(lList.Count)
                Application.DoEvents()

                Dim lBits As Integer
                ' Takes bit depth from the audio summary: "6Ch 16/44.1kHz" gives 16, while "6Ch
                ' 24/96kHz", any other depth, or an empty summary gives 24.
                If dr("AudioInfo").contains("16/") Then
                    lBits = 16
                Else
                    lBits = 24
                End If

                Dim lFileName As String = IO.Path.Combine(CStr(dr("FolderName")), CStr(dr("FileName")))
                Dim lOutputFolder As String
                If pOutputfolder = "" Then
                    lOutputFolder = CStr(dr("FolderName"))
                Else
                    lOutputFolder = pOutputfolder
                End If

                ' Each file is awaited before the next starts, so only one ffmpeg process runs at
                ' a time.
                Await RunFFmpegSplitToMonWavs(lFileName, lOutputFolder, CInt(dr("Channels")), lBits, pChannelsToCreate)

                Me.ProgressBarSplit.Increment(1)
                Application.DoEvents()
            Next

            ' Rename is offered only when the channel string contains "5|6" but not "7|8".
            If pChannelsToCreate.Contains("5|6") And Not pChannelsToCreate.Contains("7|8") Then
                ' After the loop, RowCount equals the number of rows processed.
                If XtraMessageBox.Show("Completed: Split " & CStr(RowCount) & " multichannel files To mono wavs" & vbCrLf & vbCrLf & "Do you want to Rename the Side channel files as Rear Channel files?", "Rename Side wav files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Renames once per distinct output folder: each source folder when writing
                    ' beside the sources, otherwise the chosen folder once.
                    For Each lRenameFolder In lList.Cast(Of DataRow)().Select(Function(r) If(pOutputfolder = "", CStr(r("FolderName")), pOutputfolder)).Distinct()
                        _OutputFileLocation = lRenameFolder
                        RenameSideChannelsToRears()
                    Next
                End If
            Else
                XtraMessageBox.Show("Completed: Split " & CStr(RowCount) & " multichannel files to mono wavs")
            End If

            Me.ProgressBarSplit.Visible = False
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in SplitFilesToMonoWavs:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes the output folder the current directory (creating it if missing), or the source folder
    ''' when the output folder is empty. It then builds the split arguments, waits for ffmpeg, and
    ''' restores the previous directory on every return path. Returns False when the folder or the
    ''' arguments cannot be prepared.
    ''' </summary>
    Private Async Function RunFFmpegSplitToMonWavs(pFileName As String, pOutputFolder As String, pNoOfChannels As Integer, pBits As Integer, pChannelsToCreate As String) As Task(Of Boolean)
        Dim lCurrentDirectory As String = Directory.GetCurrentDirectory()
        Dim lFile As New FileInfo(pFileName)
        ' Replace removes every occurrence of the extension text in the name, not only the
        ' trailing one.
        Dim lFileNameNoExt As String = lFile.Name.Replace(lFile.Extension, "")

        Try
            If pOutputFolder = "" Then
                Directory.SetCurrentDirectory(lFile.DirectoryName)
            Else
                If Not Directory.Exists(pOutputFolder) Then
                    Directory.CreateDirectory(pOutputFolder)
                End If
                Directory.SetCurrentDirectory(pOutputFolder)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonWavs: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lCurrentDirectory)
            Return False
        End Try

        ' An empty result means no arguments could be built for this channel count or selection.
        Dim lArguments As String = mChannelMapping.GetFFmpegSplitArguments(pFileName, pOutputFolder, lFileNameNoExt, pNoOfChannels, pBits, pChannelsToCreate)
        Application.DoEvents()

        If lArguments = "" Then
            XtraMessageBox.Show("Error in RunFFmpegSplitToMonoWavs: Could not get FileArguments for file split for: " & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lCurrentDirectory)
            Return False
        End If

        Await RunFFMpegExeAndWait(lArguments)

        ' The current directory is process-wide, so it is restored before control returns.
        Directory.SetCurrentDirectory(lCurrentDirectory)
        Return True
    End Function

    ''' <summary>
    ''' Requires a layout in the combo, then runs ffmpeg once per output control without an error,
    ''' in list order. The progress bar's maximum is the number of controls, but it advances only
    ''' for processed ones. Controls with errors are counted and reported in the summary rather than
    ''' stopping the run.
    ''' </summary>
    Private Async Function MergeFiles() As Task(Of Boolean)
        If Me.cboMergeChannelLayouts.Text.Trim = "" Then
            XtraMessageBox.Show("No Channel Layout selected. You must select a channel Layout from the Channel Layout dropdown list")
            Return False
        End If

        ' The layout name is the text before "|" in entries built by SetChannelMappingsCombo.
        Dim lLayoutName As String = Me.cboMergeChannelLayouts.Text.Split("|")(0).Trim

        Try
            Dim lCreatedCount As Integer = 0
            Dim lErrorCount As Integer = 0

            If mMergeOutputFiles.Count > 0 Then
                Me.ProgressBarMerge.Properties.Minimum = 0
                Me.ProgressBarMerge.Properties.Maximum = mMergeOutputFiles.Length
                Me.ProgressBarMerge.EditValue = 0
                Me.ProgressBarMerge.Visible = True
            End If

            For Each lOutputFile In mMergeOutputFiles
                If Not lOutputFile.HasError Then
                    Dim lArguments As String = mChannelMapping.GetFFmpegMergeArguments(lOutputFile.InputFileNames, lOutputFile.FileName, lLayoutName)
                    Application.DoEvents()

                    ' Waits for each merge to finish before starting the next.
                    Dim lCreated As Boolean = Await RunFFmpegAndCreateMergedFile(lOutputFile.FileName, lOutputFile.FolderName, lArguments)

                    Me.ProgressBarMerge.Increment(1)
                    Application.DoEvents()
                    If lCreated Then
                        lCreatedCount = lCreatedCount + 1
                    End If
                Else
                    lErrorCount = lErrorCount + 1
                End If
            Next

            If lErrorCount = 0 Then
                XtraMessageBox.Show("Completed: Merging " & CStr(lCreatedCount) & " of " & CStr(mMergeOutputFiles.Count) & " output files created", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show("Completed: Merging " & CStr(lCreatedCount) & " of " & CStr(mMergeOutputFiles.Count) & " output files created" & vbCrLf & "(" & CStr(lErrorCount) & " Output files in the list had errors and were ignored", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Me.ProgressBarMerge.Visible = False
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in MergeFiles:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.ProgressBarMerge.Visible = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the given merge arguments with the current directory set to the folder that holds the
    ''' group's input files, and restores the previous directory on every path. pFileName is used
    ''' only in the error message.
    ''' </summary>
    Private Async Function RunFFmpegAndCreateMergedFile(pFileName As String, pFolderName As String, pArguments As String) As Task(Of Boolean)
        Dim lCurrentDirectory As String = Directory.GetCurrentDirectory()

        Try
            Directory.SetCurrentDirectory(pFolderName)
        Catch ex As Exception
            XtraMessageBox.Show("Error in RunFFmpegAndCreateMergedFile: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lCurrentDirectory)
            Return False
        End Try

        Application.DoEvents()

        ' An empty argument string is rejected before ffmpeg is started.
        If pArguments = "" Then
            XtraMessageBox.Show("Error in RunFFmpegAndCreateMergedFile: Could not get FileArguments for file split for: " & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Directory.SetCurrentDirectory(lCurrentDirectory)
            Return False
        End If

        Await RunFFMpegExeAndWait(pArguments)

        Directory.SetCurrentDirectory(lCurrentDirectory)
        Return True
    End Function

    ''' <summary>
    ''' Runs ffmpeg.exe from the application's base folder through RunExeBG on a long-running task.
    ''' Awaiting the task keeps the UI responsive, but the caller does not continue until ffmpeg has
    ''' exited. Always returns True.
    ''' </summary>
    Private Async Function RunFFMpegExeAndWait(pCommandLineArgs As String) As Task(Of Boolean)
        Dim lExePathAndName As String = IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")

        Dim lTask As New Task(Sub() RunExeBG(lExePathAndName, pCommandLineArgs), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask

        Return True
    End Function
#End Region

End Class
