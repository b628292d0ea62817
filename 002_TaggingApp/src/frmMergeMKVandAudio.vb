' Builds a queue of video/audio file pairs from chosen folders and merges each pair into a new
' file in a MergedMKVs subfolder. MKV-to-MKV merges use mkvmerge and mkvpropedit; every other case
' uses ffmpeg. A folder scan pairs the Nth video with the Nth audio file in name order and adds
' one row per pair to the DataTable mdtFiles, which backs the grid. The Convert button walks those
' rows and awaits each external program on its own task, so the window stays responsive. The
' shared mStopProcessing flag lets Stop end both scanning and merging between pairs, and folder
' and output-format choices are read and saved through ConfigManager.
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraBars
Imports System.IO
Imports TaggingApp.IsolatedStorage
Imports System.Diagnostics
Imports FlacLibSharp
Imports DevExpress.XtraEditors

Public Class frmMergeMKVandAudio

#Region "CONSTANTS and VARIABLES"

    ''' <summary>
    ''' Set by the Stop button and reset at the start of adding folders or converting. Loops test it
    ''' only between items, so a pair already being scanned or merged still finishes.
    ''' </summary>
    Private mStopProcessing As Boolean = False
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager

    ''' <summary>
    ''' Membership is tested with String.Contains on this space-separated text, so an extension
    ''' matches wherever it appears in it: ".ts" matches on its own and also inside ".m2ts".
    ''' </summary>
    Private mSupportedVideoFileTypesForProcessing As String = ".mkv .mp4 .vob .avi .m2ts .ts"
    Private mSupportedAudioFileTypesForProcessing As String = ".flac .wav"
    ''' <summary>
    ''' Start folder for the folder picker, loaded from and saved to the "LastMergeMKVAudioFolder"
    ''' setting.
    ''' </summary>
    Private _LastFolderSelected As String = ""
    Private _SubFolderCount As Integer = 0
    Private mFileCount As Integer = 0
    Private _DeleteWavsOnCompletion As Boolean = False
    Private _CopyFolderMode As Boolean = False
    Private _LastDestinationFolderSelected As String = ""
    ''' <summary>
    ''' Extension given to merged files. It is restored from "MergeMKVAudioOutput", refreshed from
    ''' the format combo before each merge and saved when the form closes.
    ''' </summary>
    Private _OutputExtension As String = ".mkv"
    Private WithEvents frmAlbumArt As frmShowAlbumArt
    Private mCurrentGridrow As DataRow
    ''' <summary>
    ''' Backs GridControl1; each row is one video/audio pair with its folder, both file names, media
    ''' summaries and an Errors text.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' Mirrors chkRemoveExistingFLACStream; when True, an MKV-to-MKV merge drops the video's FLAC
    ''' track before adding the new audio.
    ''' </summary>
    Private _RemoveExistingFLACStream As Boolean = True
    Private _DoubleClickInProgress As Boolean = False

#End Region

#Region "ININITALISE"

    Public Sub New(Optional pCopyFolderMode As Boolean = False)
        InitializeComponent()
        ' Settings are keyed by the product name, so this form reads and writes the application's
        ' shared settings store.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
        GridControl1.ForceInitialize()
        GridView1.OptionsView.ColumnAutoWidth = False
        GridControl1.UseEmbeddedNavigator = True
        Dim btns As DevExpress.XtraEditors.ControlNavigatorButtons = GridControl1.EmbeddedNavigator.Buttons
        ' With these navigator buttons hidden, only navigation is left, so rows enter the table
        ' only through the folder scan.
        btns.Remove.Visible = False
        btns.Edit.Visible = False
        btns.Append.Visible = False
        btns.EndEdit.Visible = False
        btns.CancelEdit.Visible = False
    End Sub

    Protected Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmFileManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        mdtFiles = New DataTable
        _LastFolderSelected = ConfigManager.Read("LastMergeMKVAudioFolder", "")
        _OutputExtension = ConfigManager.Read("MergeMKVAudioOutput", ".mkv")
        chkRemoveExistingFLACStream.Checked = _RemoveExistingFLACStream

        ' Only .mkv and .mp4 are accepted; any other stored value falls back to MKV so the combo
        ' and _OutputExtension agree.
        If _OutputExtension = ".mkv" Then
            cboOutputFormat.Text = "MKV"
        ElseIf _OutputExtension = ".mp4" Then
            cboOutputFormat.Text = "MP4"
        Else
            _OutputExtension = ".mkv"
            cboOutputFormat.Text = "MKV"
        End If
        ' Must follow the creation of mdtFiles, since SetSetupGrid adds its columns to that table.
        SetSetupGrid()
    End Sub

    Public Sub formClose() Handles MyBase.FormClosed
        ConfigManager.WriteFormSettings(Me)
        ' The output format is saved here, while the last folder is saved as soon as folders are
        ' added.
        ConfigManager.Write("MergeMKVAudioOutput", _OutputExtension)
        ConfigManager.Persist()
    End Sub

#End Region

#Region "GRID MANIPULATION"

    ''' <summary>
    ''' Splits on "|", trims each piece and drops empty ones, replacing whatever the collection
    ''' held. For example "a| b ||c" yields a, b and c, and an empty input leaves the collection
    ''' empty.
    ''' </summary>
    Private Sub AddDelimtedPreferenceStringToCollection(ByVal pInput As String,
                                                   ByRef pPrefCollection As Collection)

        Dim tmpStr() As String
        Dim SubStr As String

        pPrefCollection.Clear()

        If pInput.Length > 0 Then
            tmpStr = pInput.Split("|")

            For Each SubStr In tmpStr
                If SubStr.Trim <> "" Then
                    pPrefCollection.Add(SubStr.Trim)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens another instance of this form in copy-folder mode as a modal dialog. Dispose is called
    ''' explicitly because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub barCopySourceAlbumFolders_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barCopySourceAlbumFolders.ItemClick
        Dim NewFrm As frmMergeMKVandAudio
        NewFrm = New frmMergeMKVandAudio(True)
        NewFrm.ShowDialog(Me)
        NewFrm.Dispose()
    End Sub

    Private Sub SetSetupGrid()
        ' Unbinding first lets the columns be added without the grid reacting to each schema
        ' change.
        Me.GridControl1.DataSource = Nothing
        Me.GridControl1.RefreshDataSource()

        ' DataColumnCollection.Add with only a name creates String columns, so every grid column
        ' below is text.
        With mdtFiles.Columns
            .Add("FolderName")
            .Add("MKVFileName")
            .Add("Resolution")
            .Add("AudioFileName")
            .Add("AudioInfo")
            .Add("Errors")
        End With

        Me.GridControl1.DataSource = mdtFiles
        ' Makes the view build its columns from the new source now, so the Columns lookups below
        ' can find them.
        Me.GridControl1.ForceInitialize()

        Try
            With Me.GridView1
                ' FolderName and Errors stay in each row for merging and queue filtering but are
                ' not shown.
                .Columns("FolderName").Visible = False
                .Columns("MKVFileName").Width = 140
                .Columns("MKVFileName").OptionsColumn.ReadOnly = True
                .Columns("MKVFileName").Caption = "Video File"
                .Columns("Resolution").Width = 55
                .Columns("Resolution").Caption = "Video Info"
                .Columns("Resolution").OptionsColumn.ReadOnly = True
                .Columns("AudioFileName").Width = 150
                .Columns("AudioFileName").OptionsColumn.ReadOnly = True
                .Columns("AudioFileName").Caption = "Audio File"
                .Columns("AudioInfo").Width = 60
                .Columns("AudioInfo").Caption = "Audio Info"
                .Columns("AudioInfo").OptionsColumn.ReadOnly = True
                .Columns("Errors").Visible = False
            End With

        Catch ex As Exception
        End Try


        For Each col As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
            ' Every column here is a String column, so each one gets the Excel-style filter popup.
            If col.ColumnType Is GetType(DateTime) Then
                col.OptionsFilter.FilterPopupMode = DevExpress.XtraGrid.Columns.FilterPopupMode.Date
            Else
                col.OptionsFilter.FilterPopupMode = DevExpress.XtraGrid.Columns.FilterPopupMode.Excel
            End If
        Next
        GridView1.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Default
        GridView1.OptionsView.ColumnAutoWidth = True

    End Sub

    ''' <summary>
    ''' Double-clicks on the view and on an open in-place editor both go to DoRowDoubleClick, with
    ''' the mouse position converted to grid coordinates.
    ''' </summary>
    Private Sub gridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim pt As Point = view.GridControl.PointToClient(Control.MousePosition)
        DoRowDoubleClick(view, pt)
    End Sub

    Private inplaceEditor As DevExpress.XtraEditors.BaseEdit

    Private Sub gridView1_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.ShownEditor
        Me.inplaceEditor = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).ActiveEditor
        ' An open editor receives the double-click instead of the view. A handler is hooked while
        ' the editor is shown and unhooked in gridView1_HiddenEditor, so each editor has a single
        ' handler.
        AddHandler Me.inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
    End Sub

    Private Sub gridView1_HiddenEditor(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.HiddenEditor
        If Not Me.inplaceEditor Is Nothing Then
            RemoveHandler Me.inplaceEditor.DoubleClick, AddressOf inplaceEditor_DoubleClick
            Me.inplaceEditor = Nothing
        End If
    End Sub

    Private Sub DoRowDoubleClick(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal pt As Point)
        Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = view.CalcHitInfo(pt)
        If info.InRow OrElse info.InRowCell Then
            Dim id As Integer = info.RowHandle
            ' Negative row handles belong to group rows and the new-item row, which have no
            ' DataRow.
            If id > -1 Then
                Dim NewRow As DataRow


                NewRow = view.GetDataRow(id)
                Dim gridSelectedFullPath As String = NewRow("FolderName")
                ' A hit outside any column gives an empty name and falls through to Case Else.
                Select Case If(info.Column Is Nothing, "", info.Column.Name)
                    ' Opens the album-art dialog modally with values from the clicked row, which
                    ' mCurrentGridrow keeps.
                    Case "colCover", "colDiscart"
                        mCurrentGridrow = NewRow
                        frmAlbumArt = New frmShowAlbumArt("")
                        frmAlbumArt.Artist = NewRow("Artist")
                        frmAlbumArt.Album = NewRow("Album")
                        frmAlbumArt.AlbumFolder = gridSelectedFullPath
                        frmAlbumArt.ShowDialog()
                        frmAlbumArt = Nothing
                    Case Else
                        ' Any other cell opens Explorer on the pair's folder, provided the folder
                        ' still exists.
                        If Directory.Exists(gridSelectedFullPath) Then
                            Process.Start("explorer.exe", gridSelectedFullPath)
                        End If
                End Select
            End If
        End If
    End Sub

    Private Sub inplaceEditor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The editor's Parent is the grid control, and the grid's focused view supplies the view
        ' for the hit test.
        Dim grid As DevExpress.XtraGrid.GridControl = (CType(sender, DevExpress.XtraEditors.BaseEdit)).Parent
        Dim pt As Point = grid.PointToClient(Control.MousePosition)
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(grid.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)
        DoRowDoubleClick(view, pt)
    End Sub

#End Region

#Region "FILES"

    Private Sub btnAddFolderFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolderFiles.Click
        Dim CurrentPath As String = ""

        mStopProcessing = False ' Reset STOP button 

        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If (_LastFolderSelected) <> "" Then
                XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            End If
            XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            XtraFolderBrowserDialog1.ShowNewFolderButton = False

            XtraFolderBrowserDialog1.Multiselect = True
            XtraFolderBrowserDialog1.DialogStyle = CType(0, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
            XtraFolderBrowserDialog1.ShowNewFolderButton = False

            If XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                If XtraFolderBrowserDialog1.SelectedPath = "" Then Exit Sub

                ' Each chosen folder is scanned on its own. With several folders,
                ' _LastFolderSelected ends as the last one processed.
                For Each CurrentPath In XtraFolderBrowserDialog1.SelectedPaths
                    Dim dirStartFolder As New IO.DirectoryInfo(CurrentPath)
                    _LastFolderSelected = dirStartFolder.FullName
                    ProcessInputFolderMediaFiles(dirStartFolder)
                Next

                ' With one folder the setting is derived from that folder. With several, the text
                ' "ForceParentDir" is appended before GetInitialDirectory derives it.
                Select Case XtraFolderBrowserDialog1.SelectedPaths.Count
                    Case 1
                        ConfigManager.Write("LastMergeMKVAudioFolder", GetInitialDirectory(_LastFolderSelected))
                        ConfigManager.Persist()
                    Case Is > 1
                        ConfigManager.Write("LastMergeMKVAudioFolder", GetInitialDirectory(_LastFolderSelected & "ForceParentDir"))
                        ConfigManager.Persist()
                End Select
            End If

            ' Counts every row in the view, so rows from earlier scans are included.
            If Me.GridView1.DataRowCount = 1 Then
                Label1.Text = "1 Video / Audio file pair to merge"
            Else
                Label1.Text = Me.GridView1.DataRowCount & " Video / Audio file pairs to merge"
            End If
            ' Buttons are only enabled here; Remove or Clear disables them again when the grid
            ' empties.
            If Me.GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
                btnChannelVolume.Enabled = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Skips folders named exactly "extrafanart" or "extrathumbs" and returns at once after Stop;
    ''' otherwise it scans the folder through ProcessInputFolderMediaFiles.
    ''' </summary>
    Private Sub ProcessInputFolderFiles(ByVal pDirectory As IO.DirectoryInfo)
        If mStopProcessing Then Exit Sub

        If pDirectory.Name = "extrafanart" Then
            Exit Sub
        End If
        If pDirectory.Name = "extrathumbs" Then
            Exit Sub
        End If

        ProcessInputFolderMediaFiles(pDirectory)
    End Sub

    ''' <summary>
    ''' Pairs files by position: the Nth video and the Nth audio file in name order form one row. A
    ''' folder holding a.mkv, b.mkv, a.flac and b.flac gives the rows a.mkv+a.flac and b.mkv+b.flac.
    ''' Returns the number of videos when pairs are added and 0 when the folder is rejected.
    ''' </summary>
    Private Function ProcessInputFolderMediaFiles(ByVal pDirectory As IO.DirectoryInfo) As Integer
        Dim FileExtension As String
        Dim VideoCount As Integer = 0
        Dim AudioCount As Integer = 0
        Dim ErrorStr As String = ""
        Dim VideoFile As IO.FileInfo
        Dim AudioFile As IO.FileInfo

        Dim VideoRes As String
        Dim AudioInfo As String

        For Each CurrentFile In (From y In pDirectory.GetFiles("*.*")
                                        Order By y.Name)
            FileExtension = CurrentFile.Extension.ToLower
            ' String.Contains("") is True, so the empty-extension test keeps files without an
            ' extension from counting.
            Select Case FileExtension <> "" AndAlso mSupportedVideoFileTypesForProcessing.Contains(FileExtension)
                Case True
                    VideoCount += 1
            End Select
        Next

        For Each CurrentFile In (From y In pDirectory.GetFiles("*.*")
                                                                    Order By y.Name)
            FileExtension = CurrentFile.Extension.ToLower
            Select Case FileExtension <> "" AndAlso mSupportedAudioFileTypesForProcessing.Contains(FileExtension)
                Case True
                    AudioCount += 1
            End Select
        Next
        Dim TotalCount As Integer = VideoCount + AudioCount

        If VideoCount = 0 Then
            ErrorStr = "No input Video files exist."
        End If

        ' Traced cases: 2 videos and 0 audio fail here with the "There are 2 Videos" text. 0
        ' videos and 2 audio reach the mismatch branch below and report both texts. 0 and 0 give
        ' the combined message.
        If AudioCount = 0 And VideoCount > 0 Then
            ErrorStr = (ErrorStr & " No output Audio files exist (There are " & VideoCount & " Videos)").Trim
            XtraMessageBox.Show("Cannot process files in this folder:" & vbCrLf & ErrorStr, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ProcessInputFolderMediaFiles = 0
        Else
            If AudioCount = 0 And VideoCount = 0 Then
                ErrorStr = "No input Video files exist and No input Audio files exist"
            ElseIf AudioCount <> VideoCount Then
                ErrorStr = (ErrorStr & " Number of input Video files not same as Number of Audio files").Trim
            End If

            If ErrorStr <> "" Then
                XtraMessageBox.Show("Cannot process files in this folder:" & vbCrLf & ErrorStr, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProcessInputFolderMediaFiles = 0
                Exit Function
            Else
                ' GetFileByNameSortOrder lists and sorts the folder again on every call, with the
                ' same test as the counting passes, so the Nth file it returns is the Nth one
                ' counted.
                For Counter = 1 To VideoCount
                    VideoFile = GetFileByNameSortOrder(pDirectory, "Video", Counter)
                    AudioFile = GetFileByNameSortOrder(pDirectory, "Audio", Counter)

                    ' MediaInfo opens the video and then the audio file to fill the two info
                    ' columns.
                    VideoRes = GetMediaVideoRes(VideoFile)
                    AudioInfo = GetMediaAudioInfo(AudioFile)
                    'Update Data Table here
                    AddFileInfo(pDirectory.FullName, VideoFile.Name, VideoRes, AudioFile.Name, AudioInfo, "")
                    ' Lets the window repaint and lets a Stop click set mStopProcessing before the
                    ' next pair.
                    Application.DoEvents()
                    If mStopProcessing Then
                        Exit For
                    End If
                Next
                ProcessInputFolderMediaFiles = VideoCount
            End If
        End If
    End Function

    ''' <summary>
    ''' Appends one row to mdtFiles, which the grid shows at once through binding. A non-empty
    ''' SanityCheckErrors is also attached to the first column as a column error.
    ''' </summary>
    Private Sub AddFileInfo(ByVal pFolderName As String,
                            ByVal pMKVFileName As String,
                            ByVal pResolution As String,
                            ByVal pAudioFileName As String,
                            ByVal pAudioInfo As String,
                            ByVal SanityCheckErrors As String
                            )

        Try
            Dim NewRow As DataRow

            NewRow = mdtFiles.NewRow
            NewRow("FolderName") = pFolderName
            NewRow("MKVFileName") = pMKVFileName
            NewRow("Resolution") = pResolution
            NewRow("AudioFileName") = pAudioFileName
            NewRow("AudioInfo") = pAudioInfo
            NewRow("Errors") = SanityCheckErrors
            mdtFiles.Rows.Add(NewRow)

            If SanityCheckErrors <> "" Then
                NewRow.SetColumnError(0, SanityCheckErrors)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error adding file info: " & pMKVFileName & " - " & pAudioFileName & " pair" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only raises the flag; the running loop stops at its next check. DoEvents makes the new label
    ''' text paint immediately.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        mStopProcessing = True
        Me.Label1.Text = "Stop Pending..."
        Application.DoEvents()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim rowsToDelList As ArrayList

        If (Me.GridView1.DataRowCount = 0) Then Exit Sub

        ' DataRow references are gathered first and deleted afterwards, because deleting while
        ' walking the selected handles would shift the handles still to be read.
        rowsToDelList = New ArrayList()
        Try
            Dim num = 0
            For num = 0 To GridView1.SelectedRowsCount - 1
                If (GridView1.GetSelectedRows()(num) >= 0) Then
                    rowsToDelList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(num)))
                End If
            Next
            ' After a VB For loop ends, num equals SelectedRowsCount, so it is 0 only when nothing
            ' was selected; with two selected rows num is 2.
            If (num = 0) Then
                XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        If (rowsToDelList.Count = 0) Then Exit Sub

        For i As Integer = 0 To rowsToDelList.Count - 1
            ' These rows were added with Rows.Add and never accepted, so Delete removes them from
            ' the table outright instead of marking them deleted.
            CType(rowsToDelList(i), DataRow).Delete()
        Next

        If Me.GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
            btnChannelVolume.Enabled = False
        End If
        Label1.Text = Me.GridView1.DataRowCount & " folders to convert"

    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If (Me.GridView1.DataRowCount = 0) Then Exit Sub
        ClearGrid()
    End Sub

    ''' <summary>
    ''' DataTable.Clear removes the rows but keeps the columns, so the grid needs no new setup
    ''' before the next scan.
    ''' </summary>
    Private Sub ClearGrid()
        Try
            mdtFiles.Clear()
            Me.GridView1.RefreshData()
        Catch ex As Exception
        End Try

        If Me.GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
            btnChannelVolume.Enabled = False
        End If
        Label1.Text = Me.GridView1.DataRowCount & " file pairs to merge"
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until the program exits. It is only called from the worker tasks
    ''' below. Returns the program's exit code, or -1 if it could not be run.
    ''' </summary>
    Private Function RunExeBG(pExePathAndName As String, pCommandLineArgs As String) As Integer
        Dim StartInfo As System.Diagnostics.ProcessStartInfo
        Dim myProcess As Process
        Try

            ' The program is started with the caller's argument string as given, so callers quote
            ' paths themselves, as the merge commands do.
            StartInfo = New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            StartInfo.CreateNoWindow = True
            StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            myProcess = New Process With {
                .StartInfo = StartInfo}
            myProcess.Start()
            myProcess.WaitForExit()
            ' ExitCode is read before Close, because the process information is released once the
            ' Process is closed.
            RunExeBG = myProcess.ExitCode
            myProcess.Close()
            myProcess.Dispose()

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: MKVmerge " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns the pFileNumber-th file (counting from 1) of the requested kind, "audio" or "video"
    ''' in any case, after sorting the folder's files by name. It returns Nothing when there are
    ''' fewer matching files, when the listing fails or for any other pType.
    ''' </summary>
    Private Function GetFileByNameSortOrder(ByVal pDirectory As IO.DirectoryInfo,
                                                    ByVal pType As String,
                                                    ByVal pFileNumber As Integer) As IO.FileInfo

        Dim MatchCounter = 1
        Dim FileCounter = 1

        If pType.ToLower = "audio" Then
            Try
                For Each CurrentFile In (From y In pDirectory.GetFiles("*.*")
                                        Order By y.Name)
                    ' Uses the same lowercase extension and substring test as the counting pass,
                    ' so positions line up with the counts.
                    If CurrentFile.Extension <> "" AndAlso mSupportedAudioFileTypesForProcessing.Contains(CurrentFile.Extension.ToLower) Then
                        If MatchCounter = pFileNumber Then
                            GetFileByNameSortOrder = CurrentFile
                            Exit Function
                        Else
                            Application.DoEvents()
                            MatchCounter += 1
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        ElseIf pType.ToLower = "video" Then
            Try
                For Each CurrentFile In (From y In pDirectory.GetFiles("*.*")
                                        Order By y.Name)
                    If CurrentFile.Extension <> "" AndAlso mSupportedVideoFileTypesForProcessing.Contains(CurrentFile.Extension.ToLower) Then
                        If MatchCounter = pFileNumber Then
                            GetFileByNameSortOrder = CurrentFile
                            Exit Function
                        Else
                            Application.DoEvents()
                            MatchCounter += 1
                        End If
                    End If
                Next
                Return Nothing
            Catch ex As Exception
            End Try
            Exit Function
        End If
        Return Nothing
    End Function

#End Region

#Region "GET MEDIA INFO"

    ''' <summary>
    ''' Summarises the first audio stream as channels, bit depth and rate. For a 2-channel, 24-bit
    ''' file whose rate text becomes "48kHz", the result is "2Ch 24/48kHz"; with no bit depth it is
    ''' "2Ch 48kHz". A failure is shown and gives an empty string.
    ''' </summary>
    Private Function GetMediaAudioInfo(ByVal pMediaFile As IO.FileInfo) As String
        Dim Channels As String = ""
        Dim SampleRate As String
        Dim BitsPerSample As String
        Dim Info As String
        Dim Output As String

        Try


            Using oMediaInfo = New MediaInfo(pMediaFile.FullName)
                Channels = oMediaInfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                BitsPerSample = oMediaInfo.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name)
                ' Spaces are stripped from the converted rate text.
                SampleRate = Replace(ConvertTokHz(oMediaInfo.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name)), " ", "")
                ' Every "000" run becomes "kHz", so a text such as "48000" turns into "48kHz",
                ' while "44100" is left unchanged.
                SampleRate = Replace(SampleRate, "000", "kHz")
            End Using
            If BitsPerSample.Trim = "" Then
                Info = SampleRate
            Else
                Info = String.Format("{0}/{1}", BitsPerSample, SampleRate)
            End If
            Output = String.Format("{0}Ch {1}", Channels, Info)
            GetMediaAudioInfo = Output.Trim
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMediaFile.FullName & vbCrLf & ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns width x height of the first video stream, for example "1920x1080"; a failure is
    ''' shown and gives an empty string.
    ''' </summary>
    Private Function GetMediaVideoRes(ByVal pMediaFile As IO.FileInfo) As String
        Dim Height As String
        Dim Width As String
        Dim Res As String

        Try
            Using oMediaInfo = New MediaInfo(pMediaFile.FullName)
                Width = oMediaInfo.Get_(StreamKind.Visual, 0, "Width", InfoKind.Text, InfoKind.Name)
                Height = oMediaInfo.Get_(StreamKind.Visual, 0, "Height", InfoKind.Text, InfoKind.Name)
                Res = String.Format("{0}x{1}", Width, Height)
                Return Res
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaVideoRes: " & pMediaFile.FullName & vbCrLf & ex.Message)
        End Try
        Return ""

    End Function

#End Region

#Region "CONVERSION"

    Private Sub chkRemoveExistingFLACStream_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveExistingFLACStream.CheckedChanged
        If chkRemoveExistingFLACStream.Checked Then
            _RemoveExistingFLACStream = True
        Else
            _RemoveExistingFLACStream = False
        End If
    End Sub

    ''' <summary>
    ''' Merges each queued pair in grid order. Awaiting each merge frees the UI thread while the
    ''' external program runs on its own task, and DoEvents keeps the label and progress bar
    ''' painted.
    ''' </summary>
    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim FileRow As DataRow
        Dim rowsToConvertList As ArrayList

        Dim Success As Boolean

        Dim GridRowCount As Integer = Me.GridView1.DataRowCount
        If GridRowCount = 0 Then
            XtraMessageBox.Show("No file(s) added to the queue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        mStopProcessing = False
        ProgressBarControl1.EditValue = 0
        ProgressBarControl1.Visible = True
        ProgressBarControl1.Invalidate()

        ' Only rows whose Errors text is empty are queued. The DataRow references are taken before
        ' any await, so later grid changes do not shift the list.
        rowsToConvertList = New ArrayList()
        For i As Integer = 0 To Me.GridView1.DataRowCount - 1
            Application.DoEvents()
            If GetString(GridView1.GetDataRow(i)("Errors")) = "" Then
                rowsToConvertList.Add(GridView1.GetDataRow(i))
            End If
        Next

        GridRowCount = rowsToConvertList.Count
        ' Maximum equals the number of queued rows, so each Increment(1) below stands for one
        ' pair.
        ProgressBarControl1.Properties.Maximum = rowsToConvertList.Count
        Application.DoEvents()

        Try
            For RowNo = 0 To rowsToConvertList.Count - 1
                FileRow = rowsToConvertList.Item(RowNo)
                Me.Label1.Text = "Merging File pair: " & RowNo + 1 & " of " & GridRowCount
                Application.DoEvents()
                ' The result is not checked here because MergesFilePairs reports its own failures;
                ' a failed pair still advances the progress bar.
                Success = Await MergesFilePairs(FileRow, RowNo + 1, rowsToConvertList.Count)

                ProgressBarControl1.Increment(1)
                Application.DoEvents()
                ' Stop is honoured only between pairs, after the current merge has finished.
                If mStopProcessing Then
                    Exit For
                End If
            Next
            ' Shown also when the loop was left through Stop.
            XtraMessageBox.Show(Me, "Completed")
        Catch ex As Exception
            XtraMessageBox.Show(Me, "Error in btnConvert_Click: " & ex.Message)
        End Try
        ProgressBarControl1.Visible = False
    End Sub

    ''' <summary>
    ''' Builds and runs one merge; the output goes to a MergedMKVs subfolder of the pair's folder,
    ''' named after the video with the chosen extension. MKV video to MKV output uses mkvmerge and
    ''' then mkvpropedit to set default flags, and every other combination uses ffmpeg. Returns
    ''' False on any failure, after showing a message.
    ''' </summary>
    Private Async Function MergesFilePairs(pRow As DataRow, pCurrentRowNo As Integer, pNoOfRowsToDo As Integer) As Task(Of Boolean)
        Dim MyCommand As String = ""
        Dim Success As Boolean

        Dim MovieFolder As String = ""
        Dim VideoFile As String
        Dim AudioFile As String = ""

        Dim MKVCurrentFLACStream As Integer

        Dim OutputPath As String
        Dim MergedFolder As String
        Dim OutputMKVFileName As String

        OutputMKVFileName = ""

        ' The combo is read for every pair, so changing it during a run affects the pairs that
        ' follow.
        If cboOutputFormat.Text = "MKV" Then
            _OutputExtension = ".mkv"
        ElseIf cboOutputFormat.Text = "MP4" Then
            _OutputExtension = ".mp4"
        Else
            _OutputExtension = _OutputExtension
        End If

        'Figure out what video / audio to get passed on outcome of input type (mp4, mkv...., avi, vob, m2ts)
        Try
            OutputMKVFileName = pRow("MKVFileName")
            MovieFolder = pRow("FolderName")
            MergedFolder = System.IO.Path.Combine(MovieFolder, "MergedMKVs")
            OutputPath = System.IO.Path.Combine(MergedFolder, OutputMKVFileName)
            ' A failure while building paths or creating the folder abandons only this pair.
            If Not System.IO.Directory.Exists(MergedFolder) Then
                System.IO.Directory.CreateDirectory(MergedFolder)
            End If

            VideoFile = System.IO.Path.Combine(MovieFolder, OutputMKVFileName)
            AudioFile = System.IO.Path.Combine(MovieFolder, pRow("AudioFileName"))

            Dim aFileInfo As New IO.FileInfo(VideoFile)
            ' The extension text is replaced in the file name, so "Concert.m2ts" with MP4 chosen
            ' becomes "MergedMKVs\Concert.mp4".
            OutputPath = System.IO.Path.Combine(MergedFolder, aFileInfo.Name.Replace(aFileInfo.Extension, _OutputExtension))

        Catch ex As Exception
            XtraMessageBox.Show("Error in MergeFilePairs: Cannot create folder: " & vbCrLf & System.IO.Path.Combine(MovieFolder, "MergedMKVs") & vbCrLf & ex.Message)
            Return False
        End Try
        Application.DoEvents()


        Try
            ' Any existing output is removed first, because ffmpeg is given no -y option and runs
            ' without a visible window.
            If File.Exists(OutputPath) Then
                File.Delete(OutputPath)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in MergeFilePairs: " & OutputMKVFileName & vbCrLf & ex.Message)
            Return False
        End Try

        MKVCurrentFLACStream = -1

        ' The test uses Contains on the full paths, not only on the extensions.
        If _RemoveExistingFLACStream = True And VideoFile.ToLower.Contains(".mkv") And OutputPath.ToLower.Contains(".mkv") Then
            Dim AudioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(VideoFile)
            'For each MKV file (which may have 1 or more streams - may or may not be FLAC eg AAC etc. WAVs normally not supported in MKVS)
            If AudioStreams IsNot Nothing Then
                'For each AudioStreamNumber looking for Audio Stream Info that contains 'FLAC" keyword (can be on (usually) 2 lines eg "FLAC/48kHz" or "FLAC" & "/48kHz")
                For Each AudioStreamInfo As clsAudioStream In AudioStreams
                    'Remove this MKV Audio stream from file if it contains FLAC info
                    If AudioStreamInfo.StreamInfo.Contains("FLAC") Then
                        ' The last FLAC stream found wins. For audio streams 0 (AAC) and 1 (FLAC)
                        ' the value becomes 2, which is the mkvmerge ID of that track.
                        MKVCurrentFLACStream = AudioStreamInfo.StreamNo + 1
                    End If
                Next
            End If
        End If
        Application.DoEvents()


        ' Stop is checked before the merge starts, so a stopped run leaves this pair unmerged
        ' without showing a message.
        If mStopProcessing Then
            Return False
        End If

        'Merge here
        Try
            If OutputPath.ToLower.Contains(".mkv") Then
                If VideoFile.ToLower.Contains(".mkv") Then
                    If MKVCurrentFLACStream >= 0 Then
                        ' In mkvmerge, options apply to the file named after them. "-a !N" drops
                        ' audio track N from the video file only. --track-name and --default-track
                        ' then label track 0 of the audio file. N is the mkvmerge track ID,
                        ' StreamNo + 1 (audio streams count from 0, the video is track 0).
                        MyCommand = "-o " & Chr(34) & OutputPath & Chr(34) & " -a !" & MKVCurrentFLACStream & " " & Chr(34) & VideoFile & Chr(34) & " --track-name 0:FLAC --default-track 0:yes " & Chr(34) & AudioFile & Chr(34)
                    Else
                        MyCommand = "-o " & Chr(34) & OutputPath & Chr(34) & " " & Chr(34) & VideoFile & Chr(34) & " --track-name 0:FLAC --default-track 0:yes " & Chr(34) & AudioFile & Chr(34)
                    End If

                    ' The track label follows the audio type, so a WAV input is named "WAV"
                    ' instead of "FLAC".
                    If AudioFile.ToLower.EndsWith(".wav") Then
                        MyCommand = MyCommand.Replace("0:FLAC", "0:WAV")
                    End If

                    Success = Await RunMKVMergeExeAndWait(MyCommand)
                    Application.DoEvents()

                    'Remove any unwanted audio streams only if output file is mkv and input file is mkv, and we have the stream to be erased from the original video...............
                    Dim AudioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(OutputPath)
                    ' The added audio file is the last input to mkvmerge, so its track is the last
                    ' audio track of the output.
                    If AudioStreams IsNot Nothing Then
                        ' mkvpropedit's track:aN selectors count audio tracks from 1. With 3 audio
                        ' tracks the command clears the default flag on a1 and a2 and leaves a3,
                        ' the new track, as default; with one track no --edit is added and
                        ' mkvpropedit is not run.
                        Dim AudioStreamNo As Integer = 1

                        Dim cmd As String = """" & OutputPath & """"

                        For Each AudioStreamInfo As clsAudioStream In AudioStreams
                            If AudioStreamNo < AudioStreams.Count Then
                                cmd &= " --edit track:a" & AudioStreamNo & " --set flag-default=0"
                            End If
                            AudioStreamNo += 1
                        Next
                        If cmd.Contains("--edit") Then
                            ' Success stays True only if both the merge and the flag edit succeed.
                            Success = Success And (Await RunMKVpropeditExeAndWait(cmd))
                        End If
                    End If

                Else
                    ' Non-MKV video into MKV: the video stream is copied and the audio is encoded
                    ' to FLAC. The maps keep only the first video stream of the video file and the
                    ' first audio stream of the audio file, so the video's own audio is left out.
                    MyCommand = "-i " & Chr(34) & VideoFile & Chr(34) & " -i " &
                    Chr(34) & AudioFile & Chr(34) & " -c:v copy -c:a flac -map 0:v:0 -map 1:a:0 " & Chr(34) & OutputPath & Chr(34)
                    Success = Await RunFFMpegExeAndWait(MyCommand)
                End If
            ElseIf OutputPath.ToLower.Contains(".mp4") Then
                ' Same mapping for MP4 output; -strict -2 lets ffmpeg use features it marks as
                ' experimental.
                MyCommand = "-i " & Chr(34) & VideoFile & Chr(34) &
                    " -i " & Chr(34) & AudioFile & Chr(34) & " -c:v copy -c:a flac -strict -2 -map 0:v:0 -map 1:a:0 " & Chr(34) & OutputPath & Chr(34)
                Success = Await RunFFMpegExeAndWait(MyCommand)
            End If
            Application.DoEvents()
            If Not Success Then XtraMessageBox.Show("Error in MergesFilePairs: " & OutputMKVFileName & vbCrLf & "The merge failed")
            Return Success
        Catch ex As Exception
            XtraMessageBox.Show("Error in MergesFilePairs: " & OutputMKVFileName & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    Private Async Function RunMKVMergeExeAndWait(pCommandLineArgs As String) As Task(Of Boolean)
        Dim MyCommand As String
        ' The tool executables are looked up in the application's own folder.
        MyCommand = Path.Combine(System.AppContext.BaseDirectory, "mkvmerge.exe")
        ' LongRunning gives the blocking WaitForExit in RunExeBG its own thread, so the UI thread
        ' is free while awaiting. Exit code 1 means warnings only; 2 means an error.
        Dim RunTask As New Task(Of Integer)(Function() RunExeBG(MyCommand, pCommandLineArgs), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        RunTask.Start()
        Dim ExitCode As Integer = Await RunTask
        Return ExitCode = 0 OrElse ExitCode = 1
    End Function

    Private Async Function RunMKVpropeditExeAndWait(pCommandLineArgs As String) As Task(Of Boolean)
        Dim MyCommand As String
        MyCommand = Path.Combine(System.AppContext.BaseDirectory, "mkvpropedit.exe")
        Dim RunTask As New Task(Of Integer)(Function() RunExeBG(MyCommand, pCommandLineArgs), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        RunTask.Start()
        Dim ExitCode As Integer = Await RunTask
        ' mkvpropedit uses the same exit codes as mkvmerge, so warnings still count as success.
        Return ExitCode = 0 OrElse ExitCode = 1
    End Function

    Private Async Function RunFFMpegExeAndWait(pCommandLineArgs As String) As Task(Of Boolean)
        Dim MyCommand As String
        MyCommand = Path.Combine(System.AppContext.BaseDirectory, "ffmpeg.exe")
        Dim RunTask As New Task(Of Integer)(Function() RunExeBG(MyCommand, pCommandLineArgs), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        RunTask.Start()
        ' Only exit code 0 counts as success for ffmpeg. The -1 from RunExeBG for a program that
        ' could not start fails all three runners.
        Return (Await RunTask) = 0
    End Function

    ''' <summary>
    ''' Opens the channel-volume form without blocking and hands it the folder of each selected pair
    ''' in turn, awaiting each load. Two selected pairs from one folder pass that folder twice.
    ''' </summary>
    Private Async Sub btnChannelVolume_Click(sender As Object, e As EventArgs) Handles btnChannelVolume.Click
        Dim FileRow As DataRow
        Dim rowsToConvertList As ArrayList
        Dim gridSelectedFullPath As String
        Dim ChannelVolumeForm As frmChannelVolume

        If (Me.GridView1.DataRowCount = 0) Then Exit Sub

        rowsToConvertList = New ArrayList()
        Try
            Dim num = 0
            For num = 0 To GridView1.SelectedRowsCount - 1
                If (GridView1.GetSelectedRows()(num) >= 0) Then
                    rowsToConvertList.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(num)))
                End If
            Next
            ' Same selection check as in btnRemove_Click: num is 0 only when nothing is selected.
            If (num = 0) Then
                XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        If (rowsToConvertList.Count = 0) Then Exit Sub

        ChannelVolumeForm = New frmChannelVolume
        ChannelVolumeForm.Show()
        ChannelVolumeForm.AllowSelectFoldersAndFiles(False)

        For RowNo As Integer = 0 To rowsToConvertList.Count - 1
            FileRow = rowsToConvertList.Item(RowNo)
            gridSelectedFullPath = FileRow("FolderName").ToString.Trim
            Await ChannelVolumeForm.LoadFilesForFolderName(gridSelectedFullPath)
        Next
    End Sub

#End Region

End Class
