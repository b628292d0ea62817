' Collects MP4 and M4A files that carry an MPEG-H 3D audio stream into a grid backed by a
' DataTable, and then hands each listed file to a decode queue form as one job. Files come in
' through a multi-select file dialog or a folder browser. Either way, ProcessInputFile probes each
' file with MediaInfo and adds at most one row per file. Convert checks the layout and temp
' folder, clamps the loudness and empties the temp folder, then loads every grid row into one
' lazily created queue form, shows it and starts it. Load restores the settings and builds the
' table, and FormClosing writes the settings back through the isolated-storage configuration
' manager.
Imports System.IO
Imports VelsaVo
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Partial Public Class frmMPEGHDecoder
    Public Event MPEGHFileConverted(pOutFileName As String)

    ''' <summary>
    ''' Created in New so that it exists before Load reads form settings and the keyed values.
    ''' </summary>
    Private ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Backs GridControl1. AddRecordToGridView writes columns 0 to 6 by index, so the column order
    ''' set in Load must stay as it is; MaxPeak and OutputFile stay DBNull in the rows added here.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' Folder scans test "*" &amp; lowercased extension &amp; ";" against this list. A file ending
    ''' ".MP4" becomes "*.mp4;" and matches, while ".mp" becomes "*.mp;" and does not.
    ''' </summary>
    Private mSupportedFileTypesForProcessing As String = "*.mp4;*.m4a;"
    ''' <summary>
    ''' Used only by the folder browser and never persisted, unlike _LastFolderSelected, which the
    ''' file dialog uses and FormClosing saves.
    ''' </summary>
    Private mLastFolderSelected As String = ""
    Friend Property FilesToProcess As List(Of FileToProcess)
    Dim mCancelProcessing As Boolean = False
    ''' <summary>
    ''' Filled on the first Convert and reused after that; every file in it is deleted before each
    ''' run.
    ''' </summary>
    Private _TempFolder As String = ""
    Private _ChannelLayout As String = ""
    ''' <summary>
    ''' Starts at the saved value, then stays at the last value used by Decode, and FormClosing saves that. A loudness chosen but
    ''' never decoded is therefore not kept.
    ''' </summary>
    Private _TargetLoudness As Integer = -31
    Private _SideChannelsBeforeRears As Boolean = False
    Private _LastFolderSelected As String = ""
    Private _LastChannelLayout As String = ""
    ''' <summary>
    ''' One queue form per Convert run. The first ProcessFileAsync call creates it, and Convert
    ''' clears it after starting the queue, so the next run builds a fresh one.
    ''' </summary>
    Private _MPEGHDecoderQueuee As frmMPEGHDecoderQueue

    ''' <summary>
    ''' Wired to btnClose. FormClosing also sets the flag and saves the settings, so closing by the
    ''' title bar behaves the same way.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        mCancelProcessing = True
        Me.Close()
    End Sub

    Private Sub btnClearList_Click(sender As Object, e As EventArgs) Handles btnClearList.Click
        Dim ex As Exception
        If GridView1.DataRowCount = 0 Then Exit Sub
        Try
            ' Any error while clearing is swallowed; the row count check below still decides the
            ' button states.
            mdtFiles.Clear()
            GridView1.RefreshData()
        Catch ex
        End Try
        If GridView1.DataRowCount = 0 Then
            btnConvert.Enabled = False
            btnClearList.Enabled = False
        End If
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Set Configuration datafile for form load and persist
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager("MMHMPEGHDecoder")
    End Sub

    Private Sub frmMPEGHDecoder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores the saved form layout before the individual keyed settings are applied.
        ConfigManager.ReadFormSettings(Me, False)
        _LastFolderSelected = ConfigManager.Read("LastDecodeFolder", "")
        _LastChannelLayout = ConfigManager.Read("LastDecodeChannelLayout", "")
        cboChannelLayout.Text = _LastChannelLayout.Trim
        cboOutputFiles.Text = ConfigManager.Read("LastDecodeOutFolder", "")
        ' Stored as text under "TargetLoudness"; "-31" is the fallback when nothing has been
        ' saved.
        _TargetLoudness = GetInt(ConfigManager.Read("TargetLoudness", "-31"))
        cboTargetLoudness.Text = _TargetLoudness
        chkConvertToFLAC.Checked = ConfigManager.ReadBoolean("DecodeConvertToFLAC", False)
        EnableDisableControls()
        ' The FLAC option is available only for Quad, Quad (5.1 file), 5.1 and 7.1. The text was
        ' trimmed when it was set above, so this list matches the trimmed one in
        ' SelectedIndexChanged.
        Select Case cboChannelLayout.Text
            Case "Quad", "Quad (5.1 file)", "5.1", "7.1"
                chkConvertToFLAC.Enabled = True
            Case Else
                chkConvertToFLAC.Enabled = False
        End Select
        EnableDisableSidesBeforeRears()

        ' The table is built only here, so the grid has no columns until Load has run. The column
        ' names given here are read back by ProcessFileAsync and GetChannelsAndObjectsFromFirst.
        mdtFiles = New DataTable

        With mdtFiles.Columns
            .Add("FileName", GetType(String))
            .Add("Folder", GetType(String))
            .Add("CodecInfo", GetType(String))
            .Add("Channels", GetType(Integer))
            .Add("Objects", GetType(Integer))
            .Add("StreamNo", GetType(Integer))
            .Add("VideoCount", GetType(Integer))
            .Add("MaxPeak", GetType(String))
            .Add("OutputFile", GetType(String))
        End With

        GridControl1.DataSource = mdtFiles
        With GridView1
            .Columns("FileName").Width = 160
            .Columns("FileName").Caption = "Input File Name"
            .Columns("Folder").Width = 200
            .Columns("CodecInfo").Width = 70
            .Columns("CodecInfo").Caption = "Audio Stream"
            .Columns("Channels").Visible = True
            .Columns("Channels").Width = 60
            .Columns("Channels").OptionsColumn.FixedWidth = True
            .Columns("Objects").Visible = True
            .Columns("Objects").Width = 50
            .Columns("Objects").OptionsColumn.FixedWidth = True
            ' The hidden columns still carry data: StreamNo is read when a job is queued.
            .Columns("StreamNo").Visible = False
            .Columns("VideoCount").Visible = False
            .Columns("MaxPeak").Visible = False
            .Columns("OutputFile").Visible = False
        End With
    End Sub

    Private Sub frmMPEGHDecoder_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        mCancelProcessing = True
        ConfigManager.WriteFormSettings(Me)
        ' _LastChannelLayout changes only when files are picked, from the combo text at that
        ' moment and before auto-detection can overwrite it. The saved layout is therefore the one
        ' chosen before the last file pick.
        ConfigManager.Write("LastDecodeChannelLayout", _LastChannelLayout)
        ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
        ConfigManager.Write("TargetLoudness", _TargetLoudness.ToString)
        ConfigManager.Write("DecodeConvertToFLAC", chkConvertToFLAC.Checked)
        ConfigManager.Write("LastDecodeOutFolder", cboOutputFiles.Text)
        ConfigManager.Persist()
    End Sub

    Private Sub cboChannelLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChannelLayout.SelectedIndexChanged
        Select Case cboChannelLayout.Text.Trim
            Case "Quad", "Quad (5.1 file)", "5.1", "7.1"
                chkConvertToFLAC.Enabled = True
            Case Else
                chkConvertToFLAC.Enabled = False
        End Select
    End Sub

    Private Sub EnableDisableControls()
        If GridView1.DataRowCount = 0 Then
            btnClearList.Enabled = False
        Else
            btnClearList.Enabled = True
        End If
    End Sub

    Private Sub EnableDisableSidesBeforeRears()
        Select Case cboChannelLayout.Text.Trim
            Case "7.1", "7.1.2", "7.1.4", "9.1.4", "9.1.6", "22.2"
            Case Else
        End Select
    End Sub

    Private Sub btnOpenMKVFile_Click(sender As Object, e As EventArgs) Handles btnOpenMKVFile.Click
        ' The layout is captured before the dialog opens, because GetChannelsAndObjectsFromFirst
        ' may replace the combo text once rows exist.
        _ChannelLayout = cboChannelLayout.Text.Trim
        _LastChannelLayout = _ChannelLayout
        FilesToProcess = New List(Of FileToProcess)

        Try
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then
                ' The dialog's start folder is set only when the remembered folder still exists on
                ' disk.
                XtraOpenMPEGFile.InitialDirectory = _LastFolderSelected
            End If
            XtraOpenMPEGFile.Multiselect = True
            XtraOpenMPEGFile.Title = "Please select your file(s) with MPEG-H 3D streams to Decode to WAV"
            XtraOpenMPEGFile.Filter = "MPEG Audio Files (MP4*;M4A;|*.mp4;*.m4a;"
            If XtraOpenMPEGFile.ShowDialog() = DialogResult.OK Then
                ' FileName is the first selected file, and its folder is remembered for the next
                ' dialog and saved on close.
                _LastFolderSelected = Path.GetDirectoryName(XtraOpenMPEGFile.FileName)
                If XtraOpenMPEGFile.FileNames.Count > 1 Then
                    For i As Integer = 0 To XtraOpenMPEGFile.FileNames.Count - 1
                        ProcessInputFile(XtraOpenMPEGFile.FileNames(i))
                    Next
                Else
                    If XtraOpenMPEGFile.FileName <> "" Then
                        ProcessInputFile(XtraOpenMPEGFile.FileName)
                    End If
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Import Error. Opening file:  " & ex.Message)
            Exit Sub
        End Try

        If GridView1.RowCount > 0 Then
            btnConvert.Enabled = True
            btnClearList.Enabled = True
            ' Picks the output layout from the object count of the first grid row, which may be a
            ' row added earlier rather than one just picked.
            GetChannelsAndObjectsFromFirst(GridView1.GetDataRow(0))
        End If
    End Sub

    ''' <summary>
    ''' Scans only the top level of each chosen folder, in natural name order, and adds files whose
    ''' extension is in mSupportedFileTypesForProcessing. Unlike the file picker, it does not
    ''' auto-detect the layout.
    ''' </summary>
    Private Sub btnOpenFolders_Click(sender As Object, e As EventArgs) Handles btnOpenFolders.Click
        Dim nDirInfo As DirectoryInfo
        Dim nFileInfo As FileInfo
        Dim nFolders() As String

        XtraFolderBrowserDialog1.Reset()
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

        mLastFolderSelected = GetInitialDirectory(mLastFolderSelected)

        If mLastFolderSelected.Trim <> "" Then
            XtraFolderBrowserDialog1.SelectedPath = mLastFolderSelected
        End If

        Try
            XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            XtraFolderBrowserDialog1.ShowNewFolderButton = False

            'Until WinForms fixes dialogs for multi-select
            XtraFolderBrowserDialog1.Multiselect = True
            XtraFolderBrowserDialog1.DialogStyle = FolderBrowserDialogStyle.Compact

            XtraFolderBrowserDialog1.ShowNewFolderButton = False
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                nFolders = XtraFolderBrowserDialog1.SelectedPaths

                For Each nFolder As String In nFolders
                    ' After the loop this holds the last folder in the selection, which becomes
                    ' the browser's start path next time.
                    mLastFolderSelected = nFolder
                    nDirInfo = New DirectoryInfo(nFolder)
                    'Add files ..
                    For Each nFileInfo In nDirInfo.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
                        If mSupportedFileTypesForProcessing.Contains("*" & nFileInfo.Extension.ToLower & ";") Then
                            ProcessInputFile(nFileInfo.FullName)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        If GridView1.RowCount > 0 Then
            btnConvert.Enabled = True
            btnClearList.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a row for the first stream whose description contains "MPEG-H 3D" and returns, so each
    ''' file yields one row at most. A Nothing stream list skips the file without a message. The
    ''' channel and object counts come from the file as a whole, not from the matched stream.
    ''' </summary>
    Private Sub ProcessInputFile(pInputFile As String)
        Dim AudioStreamList As List(Of clsAudioStream)
        Dim nChannels, nObjects As Integer
        Dim nFileInfo As FileInfo

        AudioStreamList = GetMediaAudioStreamInfo(pInputFile)
        If Not AudioStreamList Is Nothing Then
            nChannels = GetMediaChannels(pInputFile)
            nObjects = GetMediaObjects(pInputFile)
            nFileInfo = New FileInfo(pInputFile)
            For Each mAudioStream As clsAudioStream In AudioStreamList
                If mAudioStream.StreamInfo.Contains("MPEG-H 3D") Then
                    AddRecordToGridView(nFileInfo.Name, nFileInfo.DirectoryName, nChannels, nObjects, mAudioStream.StreamNo, mAudioStream.VideoCount)
                    Return
                End If
            Next
            XtraMessageBox.Show("File does Not contain an MPEG-H 3D Audio Stream. It will be ignored:  " & vbCrLf & pInputFile, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The channel and object counts arrive as strings and are converted when stored into the
    ''' Integer columns. Indices 0 to 6 follow the column order set in Load.
    ''' </summary>
    Private Sub AddRecordToGridView(pMediaFileName As String, pFolder As String, pChannels As String, pObjects As String, pAtmosStreamNo As Integer, pVideoCount As Integer)
        Dim mRow As DataRow

        mRow = mdtFiles.NewRow
        mRow(0) = pMediaFileName
        mRow(1) = pFolder
        mRow(2) = "MPEG-H"
        mRow(3) = pChannels
        mRow(4) = pObjects
        mRow(5) = pAtmosStreamNo
        mRow(6) = pVideoCount
        mdtFiles.Rows.Add(mRow)
    End Sub

    ''' <summary>
    ''' Maps the object count of the row's file to a layout name. For example, 12 objects selects
    ''' "7.1.4". Counts outside 4, 6, 10, 12, 16 and 24 blank the combo, and Convert refuses to run
    ''' with a blank layout. The channel count is fetched but not used.
    ''' </summary>
    Private Sub GetChannelsAndObjectsFromFirst(pRow As DataRow)
        Dim nPath As String
        Dim nObjects As Integer

        nPath = IO.Path.Combine(pRow("Folder"), pRow("FileName"))
        GetMediaChannels(nPath)
        nObjects = GetMediaObjects(nPath)

        If nObjects = 4 Then
            cboChannelLayout.Text = "Quad"
        ElseIf nObjects = 6 Then
            cboChannelLayout.Text = "5.1"
        ElseIf nObjects = 10 Then
            cboChannelLayout.Text = "5.1.4"
        ElseIf nObjects = 12 Then
            cboChannelLayout.Text = "7.1.4"
        ElseIf nObjects = 16 Then
            cboChannelLayout.Text = "9.1.6"
        ElseIf nObjects = 24 Then
            cboChannelLayout.Text = "22.2"
        Else
            cboChannelLayout.Text = ""
        End If

        ' 17 objects also falls into the blank-layout branch above, so the user gets this warning
        ' along with an empty layout.
        If nObjects = 17 Then
            XtraMessageBox.Show("The decoder currently cannot decode from 17 objects", "WARNING")
        End If
    End Sub

    ''' <summary>
    ''' Runs ffmpeg.exe from the application folder with no window and blocks until it exits. Errors
    ''' are shown, not thrown, so callers judge success by whether the expected output file exists.
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String)
        Try
            Dim psi As New ProcessStartInfo(System.IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), pArguments)
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.WindowStyle = ProcessWindowStyle.Hidden

            Using proc As New Process With {.StartInfo = psi}
                proc.Start()
                proc.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program ffmpeg.4.4.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file was absent or was deleted, and False only after the error has
    ''' been shown.
    ''' </summary>
    Private Function DeleteFile(pFileName As String) As Boolean
        Try
            If File.Exists(pFileName) Then File.Delete(pFileName)
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & pFileName & vbCrLf & vbCrLf &
                                ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the top-level files matching pFileSpec and leaves subfolders alone. It stops at the
    ''' first failure; the message names the failing file, or the folder when the listing itself
    ''' failed. Its result is typed Object but holds True or False.
    ''' </summary>
    Private Function DeleteAllFilesInFolder(pFolder As String, Optional pFileSpec As String = "*.*")
        Dim nFileInfo As FileInfo = Nothing
        Dim nDirInfo As New DirectoryInfo(pFolder)

        Try
            For Each nFileInfo In nDirInfo.GetFiles(pFileSpec)
                File.Delete(nFileInfo.FullName)
            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting temp file: " & If(nFileInfo Is Nothing, pFolder, nFileInfo.FullName) & vbCrLf & vbCrLf &
                                ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    Private Function GetMediaChannels(pMusicFile As String) As Integer
        Try
            Using media As MediaInfo = New MediaInfo(pMusicFile)
                ' Reads the "Channel(s)" text of audio stream 0, converted by GetInt. Errors show
                ' a message, and the function then returns 0.
                Return GetInt(media.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name))
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMusicFile & vbCrLf & ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Searches the MediaInfo text report for the first line containing "Number of objects" and
    ''' applies Val to the text after its first colon. For example, "Number of objects : 12" gives
    ''' 12. It returns 0 when no such line exists or the probe fails.
    ''' </summary>
    Private Function GetMediaObjects(pMusicFile As String) As Integer
        Dim nObjects As Integer
        Dim nLines() As String

        nObjects = 0
        Dim nMediaInfoData As String = ""
        Try
            Using media As MediaInfo = New MediaInfo(pMusicFile)
                nMediaInfoData = media.Inform()
            End Using
            ' The report is split on LF only; the CR left on each line is removed by the Trim
            ' before Val.
            nLines = nMediaInfoData.Split(vbLf)
            For Each nLine As String In nLines
                If nLine.Contains("Number of objects") Then
                    nObjects = Val(nLine.Split(":")(1).Trim)
                    Return nObjects
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaObjects: " & pMusicFile & vbCrLf & ex.Message)
        End Try
        Return nObjects
    End Function

    ''' <summary>
    ''' Checks the layout, the temp folder, the loudness and the row count in that order, empties
    ''' the temp folder, then queues the rows one at a time before starting the queue form.
    ''' </summary>
    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim nRowList As ArrayList
        Dim nDictionary As Dictionary(Of String, Decimal)

        If cboChannelLayout.Text.Trim = "" Then
            XtraMessageBox.Show("You must set the Output Channel Layout", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If _TempFolder = "" Then
            _TempFolder = GetDecoderTempFolder()
            If _TempFolder = "" Then
                XtraMessageBox.Show("MMH unable to get its Temporary Folder", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If

        Try
            ' Clamps to the range -31 to -16. For example, -10 becomes -16, -40 becomes -31 and
            ' -24 stays. If conversion throws, the message is shown and the previous value is
            ' kept.
            _TargetLoudness = GetInt(cboTargetLoudness.Text)
            If _TargetLoudness > -16 Then _TargetLoudness = -16
            If _TargetLoudness < -31 Then _TargetLoudness = -31
        Catch ex As Exception
            XtraMessageBox.Show("Error:  Target Loudness must be an integer" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        _SideChannelsBeforeRears = False
        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("No MPEG-H 3D files are in the Files to Process list", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Runs before any job is queued, so the jobs start with an empty temp folder.
        DeleteAllFilesInFolder(_TempFolder, "*.*")

        '*********************** Start of Main Processing Loop Here ******************
        nDictionary = New Dictionary(Of String, Decimal)
        Try
            ' Rows are copied first in grid display order, so sorting in the grid decides the
            ' queue order.
            nRowList = New ArrayList
            Dim i As Integer
            For i = 0 To GridView1.DataRowCount - 1
                nRowList.Add(GridView1.GetDataRow(i))
            Next

            Dim nFilesToProcessCount = nRowList.Count
            ProgressBar1.Properties.Minimum = 0
            ProgressBar1.Properties.Maximum = nFilesToProcessCount
            ProgressBar1.EditValue = 0
            ProgressBar1.Visible = True

            i = 0
            ProgressBar1.Visible = True
            For Each row As DataRow In nRowList
                Label1.Text = "Preparing Files: " & CType(row("FileName"), String)
                ' Each file is awaited in turn, so jobs enter the queue in the same order as the
                ' list.
                Await ProcessFileAsync(i, row, nFilesToProcessCount)
                i += 1
                ProgressBar1.Increment(1)
            Next
            Label1.Text = "Ready to Decode"

            If Not _MPEGHDecoderQueuee Is Nothing Then
                ' Shown modeless and owned by this form; the short delay lets the form appear
                ' before StartJobQueue runs.
                _MPEGHDecoderQueuee.Show(Me)
                Await Task.Delay(50)
                _MPEGHDecoderQueuee.StartJobQueue()
                _MPEGHDecoderQueuee = Nothing
            End If

            lblProgress.Text = "Done"
            mCancelProcessing = True
        Catch ex As Exception
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Builds the full path and stream number from the row and queues a job that uses the output
    ''' folder, loudness, temp folder, layout and FLAC setting current at this moment. Returns 1,
    ''' which Convert ignores.
    ''' </summary>
    Private Async Function ProcessFileAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of Integer)
        Dim nInputStreamNo As Integer
        Dim nPath, nFileName, nFolder As String

        nPath = ""
        nInputStreamNo = 0
        If Not pRow Is Nothing Then
            With pRow
                nPath = CType(IO.Path.Combine(.Item("Folder"), .Item("FileName")), String)
                nFolder = CType(.Item("Folder"), String)
                nInputStreamNo = GetInt(pRow("StreamNo"))
            End With
        End If

        Label1.Text = "Processing file: " & i & " of " & pOfTotal
        ' Lets the label repaint while the loop runs on the UI thread.
        Application.DoEvents()
        If _MPEGHDecoderQueuee Is Nothing Then _MPEGHDecoderQueuee = New frmMPEGHDecoderQueue
        _MPEGHDecoderQueuee.LoadDecodeJobToQueue(nPath, nInputStreamNo, cboOutputFiles.Text, _TargetLoudness, _TempFolder, cboChannelLayout.Text, chkConvertToFLAC.Checked)

        Await Task.Delay(50)
        Return 1
    End Function

    ''' <summary>
    ''' Runs LoadDecodeJobToQueue on a separate long-running task, so _MPEGHDecoderQueuee must
    ''' already be set before this is called.
    ''' </summary>
    Private Async Function DoFileProcessAsync(pFilename As String, pInputStreamNo As Integer, pOutputFolder As String, pTargetLoudness As Integer,
                                              pTempFolder As String, pChannelLayout As String, pConvertToFLAC As Boolean) As Task(Of Boolean)
        Dim nTask As Task

        nTask = New Task(
            Sub()
                _MPEGHDecoderQueuee.LoadDecodeJobToQueue(pFilename, pInputStreamNo, pOutputFolder, pTargetLoudness, pTempFolder, pChannelLayout, pConvertToFLAC)
            End Sub, TaskCreationOptions.LongRunning)
        nTask.Start()
        Await nTask
        Return True
    End Function

    ''' <summary>
    ''' Writes a 24-channel copy in which output channel n takes the input channel named in the pan
    ''' map (c0 from c6, c1 from c7, and so on), with c20 to c23 passed through. For example,
    ''' "x.wav" becomes "x.temp.wav". The function returns "" when the old output cannot be deleted
    ''' or ffmpeg produces no file.
    ''' </summary>
    Private Async Function Remix24ChannelWav(pInputFileName As String, pBitDepth As Integer) As Task(Of String)
        Dim psi As ProcessStartInfo
        Dim nTask As Task
        Dim nOutFileName As String
        Dim nArgs As String

        nOutFileName = pInputFileName.Replace(".wav", ".temp.wav")
        If Not DeleteFile(nOutFileName) Then GoTo Jump

        nArgs = "pan=24c|c0=c6|c1=c7|c2=c2|c3=c3|c4=c10|c5=c11|c6=c4|c7=c5|c8=c0|c9=c1|c10=c12|c11=c13|c12=c18|c13=c19|c14=c16|c15=c17"
        nArgs += "|c16=c8|c17=c9|c18=c14|c19=c15|c20=c20|c21=c21|c22=c22|c23=c23"

        ' A bit depth of 16 gives pcm_s16le; any other value gives pcm_s24le.
        If pBitDepth = "16" Then
            nArgs = "-i """ & pInputFileName & """ -acodec pcm_s16le -af """ & nArgs & """ """ & nOutFileName & """"
        Else
            nArgs = "-i """ & pInputFileName & """ -acodec pcm_s24le -af """ & nArgs & """ """ & nOutFileName & """"
        End If

        nTask = New Task(
            Sub()
                RunFFmpeg(nArgs)
            End Sub, TaskCreationOptions.LongRunning)
        nTask.Start()
        ' ffmpeg blocks on the task's thread, and awaiting it here keeps the UI responsive.
        Await nTask
        If File.Exists(nOutFileName) Then
            Return nOutFileName
        End If
Jump:
        Return ""
    End Function

    ''' <summary>
    ''' Shows a one-based count ("1 of 3" for the first row) and delegates the measurement of the
    ''' row's file to clsMPEGHFileDecoder.
    ''' </summary>
    Private Async Function GetMaxPeakVolumeAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of Decimal)
        Dim nPath As String
        Dim nMaxPeak As Decimal

        nPath = ""
        lblProgress.Text = "Measuring Peak Volume: " & i + 1 & " of " & pOfTotal
        Application.DoEvents()
        If Not pRow Is Nothing Then
            With pRow
                nPath = CType(IO.Path.Combine(.Item("Folder"), .Item("FileName")), String)
            End With
        End If

        Dim nDecoder As New clsMPEGHFileDecoder
        nMaxPeak = Await nDecoder.GetMaxPeakVolumeAsync(nPath)

        Return nMaxPeak
    End Function

End Class
