' Builds a decoding form that collects media files, finds the immersive audio stream in each and
' decodes it to 24-bit WAV output. Files arrive from file and folder dialogs or by drag-and-drop,
' pass through ProcessInputFile, which reads their audio streams and picks one, and land as rows
' in mdtFiles, the table behind GridView1. btnConvert_Click then walks the rows in three passes:
' decode each file, measure its peak level when auto gain is on, then build the final WAV, with
' gain worked out per folder. Settings are read from ConfigManager on Load and written back on
' FormClosing, and the reference player folder must be located before any file can be added. The
' _IsDecoding flag blocks a second run and clearing the list while a run is in progress.
Imports System.Collections.Concurrent
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Public Class frmAtmosDecode

    ''' <summary>
    ''' Settings store opened in the constructor under the key "PriraVan1"; Load reads from it and
    ''' FormClosing and the folder pickers write to it and persist.
    ''' </summary>
    Private ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Backing table for GridControl1, with its columns built in Load; each row is one input file
    ''' plus the stream chosen for decoding, and the conversion passes fill its MaxPeak and
    ''' OutputFile columns.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' A lower-cased extension must match one of these entries exactly.
    ''' </summary>
    Private mSupportedFileTypesForProcessing As String = "*.mkv;*.mka;*.mp4;*.m4a;*.mlp;*.thd;*.truehd;*.eac3"
    ''' <summary>
    ''' Declared WithEvents so DecodeProgress reaches this form; DoDecodeFileAsync gives it a new
    ''' decoder for each file and sets it back to Nothing once that file is done.
    ''' </summary>
    Private WithEvents _AtmosFileDecoder As clsAtmosFileDecoder
    Private _NewPROCESSQUEUE As Boolean = False
    ''' <summary>
    ''' Receives per-file and whole-batch decode settings when _NewPROCESSQUEUE is set, in place of
    ''' the per-row decoding done in this form.
    ''' </summary>
    Private WithEvents _DolbyDeccodeBatchController As New DolbyDecodeBatchController
    Private _drmEncoderJobQueue As frmEncoderQueue
    Private _frmEncoderJobQueue As frmProcessQueue
    Private mLastFolderSelected As String = ""
    Friend Property FilesToProcess As List(Of modUtils.FileToProcess)
    Private mCancelProcessing As Boolean = False
    Private _TempFolder As String = ""
    Private _Python3Path As String
    Private _ChannelLayout As String = ""
    Private _ChannelConfigID As String = ""
    ''' <summary>
    ''' TrueHD presentation channel count; Load and btnConvert_Click accept only 16, 8, 6 or 2, and
    ''' the channel layout check needs a high enough value for the chosen layout.
    ''' </summary>
    Private _TruehdDecPresentation As Integer = 16
    Private _CreateMCHInterleavedOutput As Boolean = True
    ''' <summary>
    ''' Fixed gain in dB, used only when auto gain is off; spinChannelGain keeps it in step.
    ''' </summary>
    Private _ChannelGain As Decimal = 0.0
    Private _RearChannelsBeforeSides As Boolean = False
    Private _SplitMKVIntoChapterFiles As Boolean = False
    Private _AutoCalculateGainToApply As Boolean
    ''' <summary>
    ''' Gain computed for the current row's folder during the final pass as target peak minus the
    ''' folder's highest measured peak; reset to 0 at the start of each run.
    ''' </summary>
    Private _AutoGainToApply As Decimal = 0
    ''' <summary>
    ''' Peak level in dB that auto gain aims for; -1 unless a saved value replaces it.
    ''' </summary>
    Private _TargetPeakGain As Decimal = -1
    Private _LastFolderSelected As String = ""
    Private _LastChannelLayout As String = ""
    Private _RemixedFolder As String = ""
    Private _AutoAddDecodedFilesToEncoder As Boolean = False
    Public Event MPEGHFileConverted(pOutFileName As String)
    Public Event AddingFilesFromDecoder(Status As Boolean)
    Public Event AddFileToEncoder(pFileInfo As IO.FileInfo)
    Public Event DecodingCompleted(pStatus As Boolean)

    ''' <summary>
    ''' Grid hit info for a pending drag; gridView1_MouseMove starts the drag from it and then
    ''' clears it so one press starts one drag.
    ''' </summary>
    Private downHitInfo As GridHitInfo = Nothing
    Private oDRLock As New Object
    'ma for GetMaxPeakVolume
    Private _CurrentFileMaxVolume As Decimal = -100
    ''' <summary>
    ''' Reset to -100 at the start of each conversion run.
    ''' </summary>
    Private _CurrentDecodeSessionMaxVolume As Single = -100
    Private _ObjectExtractionMode As Boolean = False
    ''' <summary>
    ''' True from the point a run passes validation until it ends, including when it ends with an
    ''' error; blocks a second convert and clearing the list mid-run.
    ''' </summary>
    Private _IsDecoding As Boolean = False


    ''' <summary>
    ''' Sets the cancel flag before closing; FormClosing sets it again and also saves the settings.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        mCancelProcessing = True
        Me.Close()

    End Sub

    Private Sub btnClearList_Click(sender As Object, e As EventArgs) Handles btnClearList.Click
        ' An empty list needs no clearing, and a running decode still reads its rows, so both
        ' cases leave at once.
        If GridView1.DataRowCount = 0 Then Exit Sub
        If _IsDecoding Then Exit Sub
        Try
            mdtFiles.Clear()
            GridView1.RefreshData()
        Catch ex As Exception

        End Try

        ' Convert and Clear stay usable only while rows are left to process.
        If GridView1.DataRowCount = 0 Then
            btnConvert.Enabled = False
            btnClearList.Enabled = False
        End If
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = PriraVan.IsolatedStorage.ConfigurationManager.GetConfigurationManager("PriraVan1")

    End Sub
    Private Sub frmAtmosDecode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        _LastFolderSelected = ConfigManager.Read("LastDecodeFolder", "")
        _LastChannelLayout = ConfigManager.Read("LastDecodeChannelLayout", "")
        ' Any value other than 16, 8, 6 or 2 falls back to 16, the setting that passes every
        ' layout check in btnConvert_Click.
        _TruehdDecPresentation = GetInt(ConfigManager.Read("LastDecodeChannelLayout", "16"))
        If _TruehdDecPresentation <> 16 And _TruehdDecPresentation <> 8 And _TruehdDecPresentation <> 6 And _TruehdDecPresentation <> 2 Then
            _TruehdDecPresentation = 16
        End If
        ' When nothing is saved, the default install folder is used, and the existence check below
        ' decides which buttons the user gets.
        gDolbyRefPlayerFolder = ConfigManager.Read("DolbyRefPlayerFolder", "C:\Program Files\Dolby\Dolby Reference Player")

        _CreateMCHInterleavedOutput = ConfigManager.ReadBoolean("DecodeMCHOutput", True)
        chkRearChannelsBeforeSides.Checked = ConfigManager.ReadBoolean("DecodeSideBeforeRear", False)
        chkSplitMKV.Checked = ConfigManager.ReadBoolean("DecodeSplitMKVwithChapters", False)
        _ChannelGain = GetDecimal(ConfigManager.Read("DecodeChannelGainDB", "0.0"))
        _AutoCalculateGainToApply = ConfigManager.ReadBoolean("DecodeAutoCalculateGain", True)
        chkApplyAutoGain.Checked = _AutoCalculateGainToApply
        _TargetPeakGain = GetDecimal(ConfigManager.Read("DecodeTargetPeakGain", "-1.0"))


        cboChannelLayout.Text = _LastChannelLayout.Trim
        cbolTHDChannelPres.Text = _TruehdDecPresentation
        spinChannelGain.Value = _ChannelGain
        spinTargetPeakGain.Value = _TargetPeakGain
        EnableDisableControls()

        If _CreateMCHInterleavedOutput Then
            chkOutputMCH.Checked = True
            chkOutputMono.Checked = False
        Else
            chkOutputMono.Checked = True
            chkOutputMCH.Checked = False
        End If
        ' Adding files needs the reference player, so the add buttons are enabled only when its
        ' folder exists; otherwise the locate button is shown so the user can set it first.
        If System.IO.Directory.Exists(gDolbyRefPlayerFolder) Then
            btnOpenMKVFile.Enabled = True
            btnOpenFolders.Enabled = True
        Else
            btnGetDRPLocation.Visible = True
            btnGetDRPLocation.Enabled = True
        End If

        'enable sides before rears only for 7.x and 9.x formats
        EnableDisableSidesBeforeRears()

        ' The table is built here and not in the constructor, so it only exists once the form
        ' loads; the three hidden columns carry the stream type, stream number and video track
        ' count that decoding needs but the user does not.
        mdtFiles = New DataTable
        With mdtFiles.Columns
            .Add("FileName", GetType(String))
            .Add("Folder", GetType(String))
            .Add("CodecInfo", GetType(String))
            .Add("AtmosStreamType", GetType(String))
            .Add("AtmosStreamNo", GetType(Integer))
            .Add("VideoCount", GetType(Integer))
            .Add("DialNorm", GetType(String))
            .Add("MaxPeak", GetType(String))
            .Add("OutputFile", GetType(String))

        End With

        ' Binding comes before the column setup, because GridView1 only creates its columns from
        ' the bound table's schema.
        Me.GridControl1.DataSource = mdtFiles

        With GridView1
            .Columns("FileName").Width = 160
            .Columns("FileName").Caption = "Input File Name"
            .Columns("FileName").OptionsColumn.ReadOnly = True

            .Columns("Folder").Width = 160
            .Columns("Folder").OptionsColumn.ReadOnly = True

            .Columns("CodecInfo").Width = 100
            .Columns("CodecInfo").Caption = "Audio Stream"
            .Columns("CodecInfo").OptionsColumn.ReadOnly = True

            .Columns("AtmosStreamType").Visible = False
            .Columns("AtmosStreamNo").Visible = False
            .Columns("VideoCount").Visible = False


            .Columns("DialNorm").Caption = "DN"
            .Columns("DialNorm").Width = 30
            .Columns("DialNorm").OptionsColumn.ReadOnly = True

            .Columns("MaxPeak").Width = 70
            .Columns("MaxPeak").OptionsColumn.FixedWidth = True
            .Columns("MaxPeak").Caption = "Peak Vol (db)"
            .Columns("MaxPeak").OptionsColumn.ReadOnly = True

            .Columns("OutputFile").Width = 160
            .Columns("OutputFile").OptionsColumn.ReadOnly = True


        End With
        ' Lets files and folders from the desktop be dropped onto the grid; gridControl1_DragOver
        ' and gridControl1_DragDrop handle them.
        GridControl1.AllowDrop = True

    End Sub

    ''' <summary>
    ''' Saves the layout, gain, output and split choices from the controls' current state, so
    ''' whatever the user last set is restored on the next Load.
    ''' </summary>
    Private Sub frmAtmosDecode_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        mCancelProcessing = True
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
        ConfigManager.Write("LastDecodeChannelLayout", _LastChannelLayout)

        ConfigManager.Write("DecodeMCHOutput", chkOutputMCH.Checked)
        ConfigManager.Write("DecodeSideBeforeRear", chkRearChannelsBeforeSides.Checked)
        ConfigManager.Write("DecodeSplitMKVwithChapters", chkSplitMKV.Checked)
        ConfigManager.Write("DecodeChannelGainDB", spinChannelGain.Value.ToString)
        ConfigManager.Write("DecodeAutoCalculateGain", chkApplyAutoGain.Checked)
        ConfigManager.Write("DecodeTargetPeakGain", spinTargetPeakGain.Value.ToString)

        ConfigManager.Persist()

    End Sub
    ''' <summary>
    ''' Always opens the browse dialog; the add buttons become usable only when a valid folder was
    ''' chosen.
    ''' </summary>
    Private Sub btnGetDDELocation_Click(sender As Object, e As EventArgs) Handles btnGetDRPLocation.Click
        If GetDRPFileLocation(True) Then
            btnOpenMKVFile.Enabled = True
            btnOpenFolders.Enabled = True
        End If
    End Sub

    Private Sub btnGetDDELocation_VisibleChanged(sender As Object, e As EventArgs) Handles btnGetDRPLocation.VisibleChanged
        ' Shows the current folder in the tooltip so the user can see what the button would
        ' replace.
        btnGetDRPLocation.ToolTip = "Set to: " & gDolbyRefPlayerFolder
    End Sub

    ''' <summary>
    ''' Returns True when a usable reference player folder is set. Unless pForceBrowseDialog is set,
    ''' the dialog opens only when the global folder is empty or has no drp.exe; a path that makes
    ''' the existence check throw counts as missing. Opening the dialog without the force flag first
    ''' explains why it appeared. The shared XtraAddFilesDialog gets its filter set back to empty on
    ''' every exit path after it is used.
    ''' </summary>
    Private Function GetDRPFileLocation(Optional pForceBrowseDialog As Boolean = False) As Boolean

        Try
            Dim mMustDo As Boolean = False
            If gDolbyRefPlayerFolder = "" Then
                mMustDo = True
            Else
                Try
                    ' A folder that exists but lacks drp.exe is treated like an empty setting, so
                    ' the user is asked again.
                    If IO.File.Exists(IO.Path.Combine(gDolbyRefPlayerFolder, "drp.exe")) = False Then mMustDo = True
                Catch ex As Exception
                    mMustDo = True

                End Try

            End If
            If mMustDo Or pForceBrowseDialog Then
                If pForceBrowseDialog = False Then
                    XtraMessageBox.Show("You must Set the location of the Dolby Reference Player (drp.exe) file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                XtraAddFilesDialog.Title = "Please select your Drp.exe file"
                XtraAddFilesDialog.Multiselect = False
                XtraAddFilesDialog.Filter = "drp.exe|drp.exe"
                If XtraAddFilesDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    Dim mSelectedFile As New IO.FileInfo(XtraAddFilesDialog.FileName)
                    ' The folder, not the file, is stored, since later code joins other executable
                    ' names onto it.
                    gDolbyRefPlayerFolder = mSelectedFile.Directory.FullName

                    'check to see if it is DRP and not Dolby Digital Encoder 
                    If IsThereAGstlaunchExeFileInDeeFolder(gDolbyRefPlayerFolder) = False Then
                        XtraMessageBox.Show("No 'gst-launch-1.0.exe' file in the Dolby Reference Player folder" &
                                            vbCrLf & "Your DRP version is not compatible with EVDETRA Atmos Decoding ", "Version Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        gDolbyRefPlayerFolder = ""
                        XtraAddFilesDialog.Filter = ""
                        Return False
                    End If

                    ' Persisted at once, so a crash later in the session still keeps the chosen
                    ' folder.
                    ConfigManager.Write("DolbyRefPlayerFolder", gDolbyRefPlayerFolder)
                    ConfigManager.Persist()
                    XtraAddFilesDialog.Filter = ""
                    Return True
                Else
                    XtraAddFilesDialog.Filter = ""
                    XtraMessageBox.Show("You must Set the location of the Dolby Reference Player (drp.exe) file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' True only when gst-launch-1.0.exe exists in the given folder; a path that makes the check
    ''' throw gives False.
    ''' </summary>
    Private Function IsThereAGstlaunchExeFileInDeeFolder(pDolbyEncoderFolder As String) As Boolean

        Try
            If IO.File.Exists(IO.Path.Combine(pDolbyEncoderFolder, "gst-launch-1.0.exe")) Then Return True Else Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub cboChannelLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChannelLayout.SelectedIndexChanged
        EnableDisableSidesBeforeRears()
    End Sub

    ''' <summary>
    ''' Keeps the multichannel and mono output choices mutually exclusive. Checking MCH unchecks
    ''' Mono; Mono's handler then sees itself unchecked and sets MCH to checked, which it already
    ''' is, so no further event fires and the two handlers stop there.
    ''' </summary>
    Private Sub chkOutputMCH_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputMCH.CheckedChanged
        If chkOutputMCH.Checked Then
            chkOutputMono.Checked = False
            _CreateMCHInterleavedOutput = True
        Else
            chkOutputMono.Checked = True
            _CreateMCHInterleavedOutput = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the MCH handler; between them exactly one of the two boxes ends up checked and
    ''' _CreateMCHInterleavedOutput follows MCH.
    ''' </summary>
    Private Sub chkOutputMono_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputMono.CheckedChanged
        If chkOutputMono.Checked Then
            chkOutputMCH.Checked = False
            _CreateMCHInterleavedOutput = False
        Else
            chkOutputMCH.Checked = True
            _CreateMCHInterleavedOutput = True
        End If
    End Sub

    Private Sub chkSidesChannelsBeforeRears_CheckedChanged(sender As Object, e As EventArgs) Handles chkRearChannelsBeforeSides.CheckedChanged
        If chkRearChannelsBeforeSides.Checked Then
            _RearChannelsBeforeSides = True
        Else
            _RearChannelsBeforeSides = False
        End If
    End Sub

    Private Sub chkApplyAutoGain_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyAutoGain.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub spinChannelGain_EditValueChanged(sender As Object, e As EventArgs) Handles spinChannelGain.EditValueChanged
        _ChannelGain = spinChannelGain.Value
    End Sub
    ''' <summary>
    ''' With auto gain on, the fixed gain editor is disabled and the target peak editor enabled, and
    ''' the reverse when it is off. Convert and Clear follow the grid's row count.
    ''' </summary>
    Private Sub EnableDisableControls()
        If chkApplyAutoGain.Checked Then
            ' Auto gain to apply is checked - set the control settings accordingly
            spinChannelGain.Enabled = False
            lblApplyChannelGain.Enabled = False
            lblTargetPeak.Enabled = True
            spinTargetPeakGain.Enabled = True
        Else
            spinChannelGain.Enabled = True
            lblApplyChannelGain.Enabled = True
            lblTargetPeak.Enabled = False
            spinTargetPeakGain.Enabled = False

        End If

        If GridView1.DataRowCount > 0 Then
            btnConvert.Enabled = True
            btnClearList.Enabled = True
        Else
            btnConvert.Enabled = False
            btnClearList.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The rears-before-sides option only matters for layouts that have both side and rear pairs,
    ''' so it is enabled for 7.1, 7.1.2, 7.1.4, 9.1.4 and 9.1.6 and disabled for every other layout
    ''' text.
    ''' </summary>
    Private Sub EnableDisableSidesBeforeRears()
        Dim mEnable As Boolean = False
        Select Case cboChannelLayout.Text.Trim
            Case "7.1", "7.1.2", "7.1.4", "9.1.4", "9.1.6"
                mEnable = True
            Case Else
                mEnable = False
        End Select
        chkRearChannelsBeforeSides.Enabled = mEnable
    End Sub
    ''' <summary>
    ''' mMustDo becomes True when the saved folder exists or when GetDRPFileLocation sets a usable
    ''' one, so files are only read once the decoder tools can be found.
    ''' </summary>
    Private Sub btnOpenMKVFile_Click(sender As Object, e As EventArgs) Handles btnOpenMKVFile.Click
        Dim mMustDo As Boolean = False
        If gDolbyRefPlayerFolder = "" Then
            mMustDo = GetDRPFileLocation()
        Else
            If System.IO.Directory.Exists(gDolbyRefPlayerFolder) = False Then
                mMustDo = GetDRPFileLocation()
            Else
                mMustDo = True
            End If
        End If
        'make sure we have a DRP location before trying to process files
        If mMustDo Then
            ' The layout is remembered here so FormClosing saves what was chosen when files were
            ' last added.
            _ChannelLayout = cboChannelLayout.Text.Trim
            _LastChannelLayout = _ChannelLayout
            Me.FilesToProcess = New List(Of modUtils.FileToProcess)
            Try
                _LastFolderSelected = modUtils.GetInitialDirectory(_LastFolderSelected)
                If _LastFolderSelected <> "" Then
                    If System.IO.Directory.Exists(_LastFolderSelected) Then
                    End If
                End If

                XtraOpenMKVFile.Multiselect = True
                XtraOpenMKVFile.Title = "Please select your file(s) with Atmos streams to Decode to WAV"
                XtraOpenMKVFile.Filter = "Matroska & Audio Files (*.MKV;*.MKA;*.MP4*;.M4A;*.MLP;*.EAC3;*.THD;*.TRUEHD;|" _
                        & "*.mkv;*.mka;*.mp4;*.m4a;*.mlp;*.eac3;*.thd;*.truehd;"
                If XtraOpenMKVFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' With several files picked, the first file's folder is remembered as the next
                    ' starting folder, and every file goes through ProcessInputFile in the order
                    ' the dialog returns them.
                    If XtraOpenMKVFile.FileNames.Count > 1 Then
                        For i = 0 To XtraOpenMKVFile.FileNames.Count - 1
                            If i = 0 Then
                                Dim mSelectedFile As New System.IO.FileInfo(XtraOpenMKVFile.FileNames(0))
                                _LastFolderSelected = mSelectedFile.DirectoryName
                            End If
                            ProcessInputFile(XtraOpenMKVFile.FileNames(i))
                        Next
                        ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
                        ConfigManager.Persist()
                    ElseIf XtraOpenMKVFile.FileName <> "" Then
                        Dim mSelectedFile As New System.IO.FileInfo(XtraOpenMKVFile.FileName)
                        _LastFolderSelected = mSelectedFile.DirectoryName
                        ProcessInputFile(XtraOpenMKVFile.FileName)
                        ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
                        ConfigManager.Persist()
                    End If
                End If

            Catch ex As Exception
                XtraMessageBox.Show("Import Error. Opening file:  " & ex.Message)
                Exit Sub
            End Try
            ' Buttons are enabled only when rows exist, since every picked file can be rejected
            ' for having no usable stream.
            If GridView1.RowCount > 0 Then
                btnConvert.Enabled = True
                btnClearList.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same tool check as btnOpenMKVFile_Click, then scans each chosen folder's top level for
    ''' supported files.
    ''' </summary>
    Private Sub btnOpenFolders_Click(sender As Object, e As EventArgs) Handles btnOpenFolders.Click
        Dim mMustDo As Boolean = False
        If gDolbyRefPlayerFolder = "" Then
            mMustDo = GetDRPFileLocation()
        Else
            If System.IO.Directory.Exists(gDolbyRefPlayerFolder) = False Then
                mMustDo = GetDRPFileLocation()
            Else
                mMustDo = True
            End If
        End If
        'make sure we have a DRP location before trying to process files
        If mMustDo Then
            XtraFolderBrowserDialog1.Reset()
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            ' Starts the dialog in the last folder when that folder still exists.
            _LastFolderSelected = modUtils.GetInitialDirectory(_LastFolderSelected)
            If _LastFolderSelected <> "" Then
                If System.IO.Directory.Exists(_LastFolderSelected) Then
                    XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
                End If
            End If

            Try
                XtraFolderBrowserDialog1.Multiselect = True
                XtraFolderBrowserDialog1.ShowNewFolderButton = False
                If XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                    ' The last folder in the selection becomes the remembered folder, and files in
                    ' each folder are handled in name order, so the grid lists them alphabetically
                    ' per folder.
                    For Each S As String In XtraFolderBrowserDialog1.SelectedPaths
                        _LastFolderSelected = S
                        Dim dir As New System.IO.DirectoryInfo(S)
                        For Each fi As IO.FileInfo In dir.GetFiles("*.*").OrderBy(Function(x) x.Name)
                            ' Extension matching lower-cases the extension and adds "*" to compare
                            ' with the list entries, so "Movie.MKV" becomes "*.mkv" and matches,
                            ' while a file without an extension gives "*" and is skipped.
                            If mSupportedFileTypesForProcessing.Split(";"c).Contains("*" & fi.Extension.ToLower) Then
                                ProcessInputFile(fi.FullName)
                            End If
                        Next

                    Next

                End If
            Catch ex As Exception
                XtraMessageBox.Show("Error: " & ex.Message)
            End Try
            ' Saved even when the dialog is cancelled, which stores the starting folder that was
            ' worked out above.
            ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
            ConfigManager.Persist()
            If GridView1.RowCount > 0 Then
                btnConvert.Enabled = True
                btnClearList.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reads the file's audio streams and counts those whose info text contains "Atmos" or
    ''' "E-AC-3". With exactly one, it is added directly; with more, the user picks one; with none,
    ''' the file is reported and skipped. A Nothing stream list adds nothing and shows no message.
    ''' </summary>
    Private Sub ProcessInputFile(pInputFile As String)
        Dim mAtmosCount As Integer = 0
        Dim mAudioTracks As List(Of clsAudioStream) = GetMediaAudioStreamInfo(pInputFile)
        If Not mAudioTracks Is Nothing Then

            For Each A As clsAudioStream In mAudioTracks
                If A.StreamInfo.Contains("Atmos") Or A.StreamInfo.Contains("E-AC-3") Then
                    mAtmosCount += 1
                End If
            Next
            Dim mFI As New IO.FileInfo(pInputFile)
            If mAtmosCount = 1 Then
                'check if the atmos track is TrueHD or E_EAC3
                For Each A As clsAudioStream In mAudioTracks
                    ' Only the first matching stream is used. It is typed TrueHD when its info
                    ' also contains "TrueHD"; otherwise, if it contains "E-AC-3", it is typed
                    ' EAC3. A stream matched on "Atmos" alone, with neither of those, adds no row.
                    If A.StreamInfo.Contains("Atmos") Or A.StreamInfo.Contains("E-AC-3") Then
                        If A.StreamInfo.Contains("TrueHD") Then
                            AddRecordToGridView(mFI.Name, mFI.DirectoryName, A.StreamInfo, "TrueHD", A.StreamNo, A.VideoCount, A.DialNorm)
                        ElseIf A.StreamInfo.Contains("E-AC-3") Then
                            AddRecordToGridView(mFI.Name, mFI.DirectoryName, A.StreamInfo, "EAC3", A.StreamNo, A.VideoCount, A.DialNorm)
                        End If
                        Exit For
                    End If
                Next
            ElseIf mAtmosCount > 1 Then
                'show a dialog to select which stream to decode
                Dim FilteredList As New List(Of clsAudioStream)
                For Each s As clsAudioStream In mAudioTracks
                    If s.StreamInfo.Contains("Atmos") Or s.StreamInfo.Contains("E-AC-3") Then
                        FilteredList.Add(s)
                    End If
                Next

                Dim fStreamSelect As New frmSelectAudioStream
                fStreamSelect.AudioStreams = FilteredList
                fStreamSelect.OutputFormat = ""
                fStreamSelect.ShowDialog(Me)
                Dim mSelectedStream As Integer = fStreamSelect.SelectedStream

                ' A SelectedStream of -1 or less means nothing was chosen; any other value is
                ' matched against the StreamNo of the filtered streams.
                If mSelectedStream > -1 Then
                    For Each s As clsAudioStream In FilteredList
                        If s.StreamNo = mSelectedStream Then
                            If s.StreamInfo.Contains("TrueHD") Then
                                AddRecordToGridView(mFI.Name, mFI.DirectoryName, s.StreamInfo, "TrueHD", s.StreamNo, s.VideoCount, s.DialNorm)
                            ElseIf s.StreamInfo.Contains("E-AC-3") Then
                                AddRecordToGridView(mFI.Name, mFI.DirectoryName, s.StreamInfo, "EAC3", s.StreamNo, s.VideoCount, s.DialNorm)
                            End If
                            Exit For
                        End If
                    Next
                Else
                    XtraMessageBox.Show("You must select an Atmos Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else
                XtraMessageBox.Show("File does not contain an Atmos Stream. It will be ignored:" & vbCrLf & pInputFile, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one grid row; MaxPeak and OutputFile stay empty until btnConvert_Click fills them
    ''' during conversion.
    ''' </summary>
    Private Sub AddRecordToGridView(pMediaFileName As String, pFolder As String, pCodecInfo As String, pAtmosStreamType As String, pAtmosStreamNo As Integer, pVideoCount As Integer, pDialNorm As String)
        Dim aRow As DataRow = mdtFiles.NewRow
        aRow("FileName") = pMediaFileName
        aRow("Folder") = pFolder
        aRow("CodecInfo") = pCodecInfo
        aRow("AtmosStreamType") = pAtmosStreamType
        aRow("AtmosStreamNo") = pAtmosStreamNo
        aRow("VideoCount") = pVideoCount
        aRow("DialNorm") = pDialNorm
        mdtFiles.Rows.Add(aRow)
    End Sub
    ''' <summary>
    ''' Layouts 5.1.4 and up need the full presentation, so picking one of them sets the TrueHD
    ''' presentation to 16. In VB each Case ends before the next, so Stereo, 5.1, 7.1 and 5.1.2
    ''' leave the presentation as it is.
    ''' </summary>
    Private Sub cboChannelLayout_EditValueChanged(sender As Object, e As EventArgs) Handles cboChannelLayout.EditValueChanged
        Select Case cboChannelLayout.Text
            Case "Stereo"
            Case "5.1"
            Case "7.1"
            Case "5.1.2"
            Case "5.1.4"
                cbolTHDChannelPres.Text = 16
            Case "7.1.2"
                cbolTHDChannelPres.Text = 16
            Case "7.1.4"
                cbolTHDChannelPres.Text = 16
            Case "9.1.4"
                cbolTHDChannelPres.Text = 16
            Case "9.1.6"
                cbolTHDChannelPres.Text = 16
        End Select

    End Sub

    ''' <summary>
    ''' Returns True when the file is gone afterwards, whether it was deleted or never existed; on
    ''' failure it shows the error and returns False.
    ''' </summary>
    Private Function DeleteFile(pFileName As String) As Boolean
        Try
            If System.IO.File.Exists(pFileName) Then System.IO.File.Delete(pFileName)
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & pFileName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Deletes matching files in the folder's top level only, without entering subfolders; the
    ''' first failure stops the loop, shows the file and error, and returns False.
    ''' </summary>
    Private Function DeleteAllFilesInFolder(pFolder As String, Optional pFileSpec As String = "*.*")
        Dim dir As New System.IO.DirectoryInfo(pFolder)
        Dim fi As System.IO.FileInfo = Nothing
        Try
            For Each fi In dir.GetFiles(pFileSpec)
                System.IO.File.Delete(fi.FullName)
            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & fi.FullName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads the channel count of the first audio stream through MediaInfo; 0 comes back when the
    ''' file cannot be read or the value does not parse.
    ''' </summary>
    Private Function GetMediaChannels(pMusicFile As String) As Integer


        Try
            Using MI As New MediaInfo(pMusicFile)
                Return GetInt(MI.Get_(StreamKind.Audio, 0, "Channels", InfoKind.Text, InfoKind.Name))
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMusicFile & vbCrLf & ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Accepts only file drops, so other dragged data shows no drop effect.
    ''' </summary>
    Private Sub grid_DragOver(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All

        End If
    End Sub

    ''' <summary>
    ''' A drag starts only after the left button moves the pointer outside a drag-size rectangle
    ''' centred on the press point. With a 4x4 drag size and a press at (100, 50), the rectangle
    ''' spans 98-102 by 48-52, and moving to (103, 50) starts the drag.
    ''' </summary>
    Private Sub gridView1_MouseMove(sender As Object, e As MouseEventArgs) Handles GridView1.MouseMove
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.Button = MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            Dim dragRect As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)
            If Not dragRect.Contains(New Point(e.X, e.Y)) Then
                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)
                downHitInfo = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the drop cursor only for file drops from outside the grid.
    ''' </summary>
    Private Sub gridControl1_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(Windows.Forms.DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' Dropped folders are expanded to their supported files, and each supported path goes through
    ''' ProcessInputFile in drop order. Any error is swallowed, so a bad drop adds nothing and shows
    ''' no message.
    ''' </summary>
    Private Sub gridControl1_DragDrop(sender As Object, e As DragEventArgs) Handles GridControl1.DragDrop
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim GC As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
                Dim hi As GridHitInfo = TryCast(GC.MainView, DevExpress.XtraGrid.Views.Grid.GridView).CalcHitInfo(GC.PointToClient(New Point(e.X, e.Y)))

                Dim paths As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
                If paths.Count > 0 Then
                    ' Each dropped folder that yields files is replaced by those files; other items are kept.
                    paths = modUtils.GetFilesIfDraggedObjectsAreFolders(paths, mSupportedFileTypesForProcessing)
                End If
                Dim pList As New List(Of String)

                ' Only a supported item at index 0 updates the remembered folder; when the first
                ' item is unsupported, the folder stays as it was for the whole drop.
                For i = 0 To paths.Count - 1
                    Dim mFI As New IO.FileInfo(paths(i))
                    If mSupportedFileTypesForProcessing.Split(";"c).Contains("*" & mFI.Extension.ToLower) Then
                        If i = 0 Then
                            _LastFolderSelected = mFI.DirectoryName
                            ConfigManager.Write("LastDecodeFolder", _LastFolderSelected)
                            ConfigManager.Persist()
                        End If
                        ProcessInputFile(paths(i))
                    End If
                Next

            End If
            ' Convert and Clear are re-evaluated after a drop, since rows may have been added.
            EnableDisableControls()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs an external program and blocks until it exits, so it must not run on the UI thread;
    ''' RunExeBGAndGetOutput moves it onto a background task.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)
        Dim mPath As String
        ' A name containing a backslash counts as a full path; a bare name is looked up in the
        ' application's base folder, so "tool.exe" becomes BaseDirectory\tool.exe.
        If pFileName.Contains("\") Then
            mPath = pFileName
        Else
            mPath = IO.Path.Combine(System.AppContext.BaseDirectory, pFileName)
        End If

        Try
            Using exeProcess = New Process()
                ' gst-launch gets a console window and no redirection; every other program runs
                ' without a window.
                If pFileName.Contains("gst-launch") Then
                    exeProcess.StartInfo.CreateNoWindow = False
                Else
                    exeProcess.StartInfo.CreateNoWindow = True
                End If
                exeProcess.StartInfo.UseShellExecute = False
                ' For python, both output streams are redirected but only standard output is read
                ' asynchronously; no handlers are attached.
                If pFileName.Contains("python") Then
                    exeProcess.StartInfo.RedirectStandardOutput = True
                    exeProcess.EnableRaisingEvents = False
                    exeProcess.StartInfo.RedirectStandardError = True

                ElseIf pFileName.Contains("gst-launch") Then
                    exeProcess.StartInfo.RedirectStandardOutput = False
                Else
                    ' For other programs, the handlers are attached before Start, since lines
                    ' arriving before they exist would be lost.
                    exeProcess.StartInfo.RedirectStandardOutput = True
                    exeProcess.EnableRaisingEvents = True
                    exeProcess.StartInfo.RedirectStandardError = True
                    AddHandler exeProcess.ErrorDataReceived, AddressOf OnErrorReceived
                    AddHandler exeProcess.OutputDataReceived, AddressOf OnDataReceived
                End If

                ' Programs run in the temporary folder, so relative file names in their arguments
                ' resolve there.
                exeProcess.StartInfo.WorkingDirectory = _TempFolder
                exeProcess.StartInfo.FileName = mPath
                exeProcess.StartInfo.Arguments = pArguments
                exeProcess.Start()

                ' Asynchronous reading can only begin after Start; for other programs it is the
                ' error stream that feeds OnErrorReceived.
                If pFileName.Contains("python") Then
                    exeProcess.BeginOutputReadLine()
                ElseIf pFileName.Contains("gst-launch") Then
                    'do nothing
                Else
                    exeProcess.BeginErrorReadLine()
                End If
                ' Waits here until the program ends, so the handlers are removed only after the
                ' last output has been handled.
                exeProcess.WaitForExit()
                If pFileName.Contains("python") = False And pFileName.Contains("gst-launch") = False Then
                    RemoveHandler exeProcess.ErrorDataReceived, AddressOf OnErrorReceived
                    RemoveHandler exeProcess.OutputDataReceived, AddressOf OnDataReceived
                End If
            End Using


        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


    ''' <summary>
    ''' Handles error-stream lines from external programs. Lines ending " %)" are skipped; a "Peak
    ''' level dB: " line stores the value after the first colon, so "Peak level dB: -0.8" gives
    ''' -0.8; a "Frames" line shows its text up to and including the first "]"; a "Source" line is
    ''' shown whole.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        ' A null line marks the end of the stream and is ignored.
        If Not e.Data Is Nothing Then

            Dim mLine As String
            Try
                mLine = e.Data.Trim
            Catch ex As Exception
                Exit Sub
            End Try
            Try
                If Not mLine.EndsWith(" %)") Then
                    If mLine.Contains("Peak level dB: ") Then
                        _CurrentFileMaxVolume = GetSingle(mLine.Split(":")(1).Trim)
                    ElseIf mLine.StartsWith("Frames") Then
                        ' These events arrive on a pool thread, so the label update is marshalled
                        ' to the UI thread through Invoke.
                        Me.lblProgress.Invoke(Sub()
                                                  Me.lblProgress.Text = mLine.Substring(0, mLine.IndexOf("]") + 1)
                                              End Sub)
                    ElseIf mLine.StartsWith("Source") Then
                        Me.lblProgress.Invoke(Sub()
                                                  Me.lblProgress.Text = mLine
                                              End Sub)

                    End If
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Handles standard-output lines; a line ending " %)" is read as a progress percentage for
    ''' ProgressBar1, and parse or Invoke failures are swallowed so a bad line does not stop the
    ''' reader.
    ''' </summary>
    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Dim pc As Single = 0.0

        If Not e.Data Is Nothing Then
            Dim mLine As String
            Try
                mLine = e.Data.Trim
            Catch ex As Exception
                Exit Sub
            End Try

            Try
                If mLine.EndsWith(" %)") Then
                    pc = CType(mLine.Substring((mLine.LastIndexOf("(")), mLine.Length - 2).Trim, Single)
                    Me.ProgressBar1.Invoke(Sub()
                                               Me.ProgressBar1.EditValue = pc
                                           End Sub)
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Decides whether the conversion run raises AddingFilesFromDecoder and AddFileToEncoder.
    ''' </summary>
    Private Sub chkAutoAddToEncoder_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoAddToEncoder.CheckedChanged
        _AutoAddDecodedFilesToEncoder = chkAutoAddToEncoder.Checked
    End Sub


    ''' <summary>
    ''' The decoder can raise progress off the UI thread, so the update goes through Invoke.
    ''' </summary>
    Private Sub _AtmosFileDecoder_DecodeProgress(value As Integer) Handles _AtmosFileDecoder.DecodeProgress
        Me.ProgressBar2.Invoke(Sub()
                                   Me.ProgressBar2.EditValue = value
                               End Sub)
    End Sub


    Private Sub _AtmosFileDecoder_DecodeError(value As String) Handles _AtmosFileDecoder.DecodeError

    End Sub
    ''' <summary>
    ''' Checks the run's settings, clears the temp folder, then processes every grid row in passes:
    ''' decode, measure the peak if auto gain is on, then create the final WAV. The final pass must
    ''' follow all measurements, because gain comes from the highest peak of every row in the same
    ''' folder.
    ''' </summary>
    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click

        If _IsDecoding Then Exit Sub
        Dim mChLayout = ""
        ' The temp folder is found once and reused for the rest of the form's life; without one,
        ' nothing can be decoded.
        If _TempFolder = "" Then
            _TempFolder = GetDecoderTempFolder()
            If _TempFolder = "" Then
                XtraMessageBox.Show("EVDETRA unable to get its Temporary Folder", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If
        ' Each run starts a fresh log list and points the log file into the temp folder.
        gLogFileName = IO.Path.Combine(_TempFolder, "DecoderLog.txt")
        gLogList = New ConcurrentBag(Of String)

        mChLayout = cboChannelLayout.Text.Trim
        _TruehdDecPresentation = GetInt(cbolTHDChannelPres.Text.Trim)
        _TargetPeakGain = GetDecimal(spinTargetPeakGain.Value)
        _SplitMKVIntoChapterFiles = chkSplitMKV.Checked
        _ChannelGain = GetDecimal(spinChannelGain.Value)
        _AutoGainToApply = 0.0

        ' Validation happens before _IsDecoding is set, so a rejected run leaves the form ready
        ' for another try.
        If mChLayout = "" Then
            XtraMessageBox.Show("You must set the Output Channel Layout", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If _TruehdDecPresentation <> 16 And _TruehdDecPresentation <> 8 And _TruehdDecPresentation <> 6 And _TruehdDecPresentation <> 2 Then
            XtraMessageBox.Show("TrueHD Channel Presentation is not valid", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        _RearChannelsBeforeSides = False
        _CurrentDecodeSessionMaxVolume = -100

        Dim mOkToDecode As Boolean = True
        ' Maps the layout to a channel configuration ID and checks the TrueHD presentation against
        ' it. Stereo accepts any presentation, 5.1 needs at least 6, 7.1 and 5.1.2 need at least
        ' 8, and the rest need 16. For example, 7.1.4 with presentation 8 gives ID 16 but blocks
        ' the run. Layout text not listed here keeps the previous ID and is not blocked.
        Select Case mChLayout
            Case "Stereo"
                _ChannelConfigID = 0
            Case "5.1"
                _ChannelConfigID = 7
                If _TruehdDecPresentation < 6 Then mOkToDecode = False
            Case "7.1"
                _ChannelConfigID = 11
                If _TruehdDecPresentation < 8 Then mOkToDecode = False
            Case "5.1.2"
                _ChannelConfigID = 13
                If _TruehdDecPresentation < 8 Then mOkToDecode = False
            Case "5.1.4"
                _ChannelConfigID = 14
                If _TruehdDecPresentation <> 16 Then mOkToDecode = False
            ' Rears-before-sides is reset to False above and, for this pass, taken from the
            ' checkbox only for 7.1.2, 7.1.4, 9.1.4 and 9.1.6.
            Case "7.1.2"
                _ChannelConfigID = 15
                If _TruehdDecPresentation <> 16 Then mOkToDecode = False
                _RearChannelsBeforeSides = chkRearChannelsBeforeSides.Checked
            Case "7.1.4"
                _ChannelConfigID = 16
                If _TruehdDecPresentation <> 16 Then mOkToDecode = False
                _RearChannelsBeforeSides = chkRearChannelsBeforeSides.Checked
            Case "9.1.4"
                _ChannelConfigID = 19
                If _TruehdDecPresentation <> 16 Then mOkToDecode = False
                _RearChannelsBeforeSides = chkRearChannelsBeforeSides.Checked

            Case "9.1.6"
                _ChannelConfigID = 20
                If _TruehdDecPresentation <> 16 Then mOkToDecode = False
                _RearChannelsBeforeSides = chkRearChannelsBeforeSides.Checked

        End Select
        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("No Atmos files are in the Files to Process list", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If Not mOkToDecode Then
            XtraMessageBox.Show("TrueHD Channel Presentation to set too low for your selected Channel Layout", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Set only after every check passes, so the early exits above leave the form usable.
        _IsDecoding = True
        gLogList.Add("Deleting Temp Folder: " & _TempFolder)
        ' Clears leftovers from the previous run, which are otherwise still in the folder when
        ' this run's decoding starts.
        DeleteAllFilesInFolder(_TempFolder, "*.*")

        ' Highest measured peak per input folder, keyed by the row's Folder value.
        Dim mPeakGainLookup As New Dictionary(Of String, Decimal)

        Try
            ' The rows are copied first, so the passes below work on a fixed list and index i
            ' matches the same row in each pass.
            Dim rowArr As New ArrayList
            Dim i As Integer
            For i = 0 To GridView1.DataRowCount - 1
                rowArr.Add(GridView1.GetDataRow(i))
            Next
            Dim OfTotal As Integer = rowArr.Count

            ' Raised once, before any file is decoded, when auto-add is on and there is work to
            ' do.
            If rowArr.Count > 0 And _AutoAddDecodedFilesToEncoder Then
                RaiseEvent AddingFilesFromDecoder(True)
            End If

            If _NewPROCESSQUEUE Then
                Dim mPrevFolder As String

                For Each row As DataRow In rowArr
                    mPrevFolder = row.Item("Folder")
                    Dim mFileName As String = IO.Path.Combine(mPrevFolder, row.Item("FileName"))
                    'need to care for multiple video tracks in .mkvs 
                    Dim mAudioTrackNo As Integer = GetInt(row.Item("AtmosStreamNo"))
                    ' For .mkv input, the stream number is shifted by the video track count, so
                    ' stream 1 in a file with one video track becomes track 2.
                    If mFileName.ToLower.EndsWith(".mkv") Then
                        mAudioTrackNo = mAudioTrackNo + GetInt(row.Item("VideoCount"))
                    End If
                    Dim mFileDecodeSettings As New FileDecodeSettings With {
                         .FileName = mFileName,
                         .FolderName = mPrevFolder,
                         .AtmosStreamNo = mAudioTrackNo,
                         .AtmosStreamType = GetString(row.Item("AtmosStreamType")),
                         .ChannelConfigID = _ChannelConfigID,
                         .DialNorm = GetString(row.Item("DialNorm")),
                         .TruehdDecPresentation = _TruehdDecPresentation
                        }
                    _DolbyDeccodeBatchController.AddFileDecodeSettings(mFileDecodeSettings)

                Next

                ' Session-wide settings are read straight from the controls, unlike the per-row
                ' path, which uses the fields set above.
                Dim mDecodeSessionSettings As New BatcheDecodeSettings With
                    {
                        .ApplyAutoGain = chkApplyAutoGain.Checked,
                        .ChannelConfigID = _ChannelConfigID,
                        .DialNorm = "",
                        .ChannelGain = _ChannelGain,
                        .CreateMCHInterleavedOutput = chkOutputMCH.Checked,
                        .RearChannelsBeforeSides = chkRearChannelsBeforeSides.Checked,
                        .TargetPeakGain = _TargetPeakGain,
                        .TruehdDecPresentation = _TruehdDecPresentation,
                        .SplitMKVIntoChapterFiles = chkSplitMKV.Checked
                    }
                _DolbyDeccodeBatchController.AddBatchDecodeSettings(mDecodeSessionSettings)
            End If
            i = 0
            For Each row As DataRow In rowArr
                If _NewPROCESSQUEUE Then

                Else
                    ' ProgressBar1 counts files, from 0 up to the row count; ProgressBar2 shows
                    ' the current file's decode progress.
                    ProgressBar1.Properties.Minimum = 0
                    ProgressBar1.Properties.Maximum = OfTotal
                    If i = 0 Then ProgressBar1.EditValue = 0
                    ProgressBar1.Visible = True
                    lblProgress.Text = "Decoding/Converting..."
                    Application.DoEvents()
                    Me.ProgressBar2.EditValue = 0
                    Me.ProgressBar2.Visible = True
                    ' Each file is awaited before the next one starts, so files decode one at a
                    ' time and DoEvents keeps the form painting in between.
                    Await DecodeFileAsync(i, row, OfTotal)
                    Me.ProgressBar2.Visible = False
                    Application.DoEvents()
                End If
                'Try to get the Peak volume level if selected
                If chkApplyAutoGain.Checked Then
                    Me.MarqueeProgressBarControl1.Visible = True
                    Dim mMaxVolume As Decimal = Await GetMaxPeakVolumeAsync(i, row, OfTotal)
                    row.Item("MaxPeak") = mMaxVolume.ToString
                    Me.MarqueeProgressBarControl1.Visible = False
                    Application.DoEvents()
                    'for them MCH or Mono interleaved gain, we need to the Max Peak per folder and apply same gain to all files
                    Dim mFolder As String = row.Item("Folder")
                    Dim mMaxPeakGain As Decimal = 0
                    ' Keeps the highest peak per folder. With peaks of -6 and -4 in one folder,
                    ' the entry ends at -4.
                    If mPeakGainLookup.TryGetValue(mFolder, mMaxPeakGain) Then
                        mPeakGainLookup(mFolder) = Math.Max(mMaxPeakGain, mMaxVolume)
                    Else
                        mPeakGainLookup.Add(mFolder, mMaxVolume)
                    End If

                End If
                i += 1
                Me.ProgressBar1.Increment(1)
            Next
            ' The bar is reused for the output pass, so it restarts at 0 with the same maximum.
            Me.ProgressBar1.EditValue = 0
            i = 0
            Dim mOutputFile As String
            For Each row As DataRow In rowArr

                Me.MarqueeProgressBarControl1.Visible = True
                Me.lblProgress.Text = "Creating Final 24bit WAV file(s)"
                Application.DoEvents()
                ' Gain is the target minus the folder's highest peak, so a -1 target with a
                ' highest peak of -4 gives +3 dB for every file in that folder. When no folder
                ' entry exists, the value left from the previous row is kept, starting from 0.
                If chkApplyAutoGain.Checked Then
                    Dim mFolder As String = row.Item("Folder")
                    Dim mMaxPeakGain As Decimal = 0
                    If mPeakGainLookup.TryGetValue(mFolder, mMaxPeakGain) Then
                        _AutoGainToApply = _TargetPeakGain - mMaxPeakGain
                    End If
                End If

                ' The output name returned by the converter is written back into the same row, at
                ' index i in the fixed row list.
                mOutputFile = Await CreateFinalWavFileAsync(i, row, OfTotal)
                Dim aRow As DataRow = rowArr.Item(i)
                aRow("OutputFile") = GetString(mOutputFile)
                i += 1
                ' Only multichannel output with a non-empty name is handed to the encoder, joined
                ' onto the row's folder; failures raising the event are ignored so the remaining
                ' rows still finish.
                If _AutoAddDecodedFilesToEncoder And chkOutputMCH.Checked And mOutputFile <> "" Then
                    Try
                        RaiseEvent AddFileToEncoder(New IO.FileInfo(IO.Path.Combine(aRow.Item("Folder"), mOutputFile)))
                    Catch ex As Exception

                    End Try

                End If
                Me.ProgressBar1.Increment(1)
            Next
            Me.MarqueeProgressBarControl1.Visible = False
            Application.DoEvents()
            Me.lblProgress.Text = "Done"
            mCancelProcessing = True

        Catch ex As Exception
            Me.MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs whether the passes finished or failed, so the form always becomes usable again.
        Me.ProgressBar1.Visible = False
        _IsDecoding = False
    End Sub
    ''' <summary>
    ''' Builds the full path, stream type, stream number and dial norm from the row, updates the
    ''' progress text and awaits the decode. It returns 1 whatever the outcome and skips the decode
    ''' when the row is Nothing.
    ''' </summary>
    Private Async Function DecodeFileAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of Integer)
        If Not pRow Is Nothing Then
            Dim mFileName As String = ""
            Dim mOutFileName As String = ""
            Dim mAtmosStreamType As String = ""
            Dim mAtmosStreamNo As Integer
            Dim mDialNorm As String = ""
            Dim mFullPath As String = ""

            With pRow
                mFileName = IO.Path.Combine(.Item("Folder"), .Item("FileName"))
                mAtmosStreamType = GetString(.Item("AtmosStreamType"))
                mAtmosStreamNo = GetInt(.Item("AtmosStreamNo"))
                mDialNorm = GetString(.Item("DialNorm"))
                'need to care for multiple video tracks in .mkvs 
                If mFileName.ToLower.EndsWith(".mkv") Then
                    mAtmosStreamNo = mAtmosStreamNo + GetInt(pRow.Item("VideoCount"))
                End If


            End With
            lblProgress.Text = "Decoding file: " & i + 1 & " of " & pOfTotal
            gLogList.Add("Decoding file: " & i + 1 & " of " & pOfTotal)
            Application.DoEvents()

            Await DoDecodeFileAsync(mFileName, i, mAtmosStreamType, mAtmosStreamNo, mDialNorm)
        End If
        Return 1
    End Function
    ''' <summary>
    ''' A new decoder is created per file and assigned to the WithEvents field so its progress
    ''' reaches ProgressBar2, then it is released once the file is done; the decoder's result is not
    ''' checked and True is returned.
    ''' </summary>
    Private Async Function DoDecodeFileAsync(pFileName As String, i As Integer, pAtmosStreamType As String, pAtmosStreamNo As Integer, pDialNorm As String) As Task(Of Boolean)
        _AtmosFileDecoder = New clsAtmosFileDecoder
        Dim mResult = Await _AtmosFileDecoder.DecodeFileAsync(pFileName, i, pAtmosStreamType, pAtmosStreamNo, pDialNorm, _ChannelConfigID, _TruehdDecPresentation)
        _AtmosFileDecoder = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Measures the peak through a separate decoder instance that is not WithEvents, so it raises
    ''' no progress updates; the file name has illegal characters removed before it is joined onto
    ''' the folder, and a Nothing row sends an empty name.
    ''' </summary>
    Private Async Function GetMaxPeakVolumeAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of Decimal)
        Dim mFileName As String = ""
        lblProgress.Text = "Measuring Peak Volume: " & i + 1 & " of " & pOfTotal
        Application.DoEvents()

        If Not pRow Is Nothing Then
            With pRow
                mFileName = IO.Path.Combine(.Item("Folder"), RemoveIllegalFileNameCharacters(.Item("FileName")))
            End With
        End If

        Dim mAtmosFileDecoder As New clsAtmosFileDecoder
        Return Await mAtmosFileDecoder.GetMaxPeakVolumeAsync(mFileName)
    End Function
    ''' <summary>
    ''' Builds the final output in the input's folder, using the current control values plus
    ''' _AutoGainToApply for this row's folder and the MaxPeak measured earlier; it returns the
    ''' converter's output file name.
    ''' </summary>
    Private Async Function CreateFinalWavFileAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of String)
        Dim mFileName As String = ""
        Dim mOutPath As String = ""

        If Not pRow Is Nothing Then
            With pRow
                mFileName = IO.Path.Combine(.Item("Folder"), .Item("FileName"))
                mOutPath = .Item("Folder")
            End With
        End If
        lblProgress.Text = "Creating Final Output file: " & i + 1 & " of " & pOfTotal
        Application.DoEvents()


        Dim mAudioWavConvertor As New clsWavConverter With
            {
                .ApplyAutoGain = chkApplyAutoGain.Checked,
                .AutolGainTarget = _AutoGainToApply,
                .FileMaxPeak = GetDecimal(pRow.Item("MaxPeak")),
                .FixedChannelGain = spinChannelGain.Value,
                .RearChannelsBeforeSides = _RearChannelsBeforeSides,
                .SplitMKVIntoChapterFiles = _SplitMKVIntoChapterFiles
            }

        Dim mOutputFile = Await mAudioWavConvertor.CreateFinalOutputForDecodedWavs(mFileName, i, mOutPath,
                                                                             chkOutputMCH.Checked,
                                                                             cboChannelLayout.Text)
        Return mOutputFile

    End Function

    ''' <summary>
    ''' Runs RunExe on a long-running task so its blocking wait stays off the UI thread; True means
    ''' the task finished, and only an exception escaping the task shows a message and gives False.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)
        Try
            Dim mTask As New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            mTask.Start()
            Await mTask
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

End Class
