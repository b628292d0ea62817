' Lets the user pick .m4a files, one by one or a folder at a time, and lists only those where some
' audio stream's info mentions Atmos and the first audio stream's codec ID is "mlpa"; it then
' converts each listed file in turn. The file and folder buttons both feed ProcessInputFile, which
' checks the file with MediaInfo and adds a row to the DataTable bound to the grid. The Convert
' button turns the output option into _BackUpParentFolder, saves the settings and makes sure a
' temp folder exists. It then awaits ProcessFileAsync for each row, which hands the file to
' clsConvertMP4Atmos. mCancelProcessing is shared between the close paths and the convert loop,
' and the loop checks it only between files.
Imports System.IO
Imports DevExpress.XtraEditors
Imports MMHDatabase.DatabaseQueries
Imports VelsaVo

Public Class frmConvertMP4AtmosCodecIDs
    ''' <summary>
    ''' Created in the constructor and used from Load onward, so it must exist before the form
    ''' loads; it restores the layout, last folder and last output option, and saves them again.
    ''' </summary>
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Bound to the grid in Load; AddRecordToGridView writes by column index, so the column order
    ''' set in Load must not change.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' Holds semicolon-terminated wildcard patterns; the folder scan looks for "*" &amp; extension
    ''' &amp; ";" in it, so each entry needs its trailing semicolon to match.
    ''' </summary>
    Private mSupportedFileTypesForProcessing As String = "*.m4a;"
    Private mLastFolderSelected As String = ""
    Private _FilesToProcess As List(Of FileToProcess)
    ''' <summary>
    ''' Set True by the Close button and FormClosing; the convert loop reads it before and after
    ''' each awaited file, so a file already being converted finishes first.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    Private _TempFolder As String = ""
    Private _LastFolderSelected As String = ""
    ''' <summary>
    ''' Reset at the start of each file or folder pick and set by ProcessInputFile when a file has
    ''' stream info but no qualifying stream, giving one warning per pick instead of one per file.
    ''' </summary>
    Private _NotAllSelectedFilesHaveMLPACodec As Boolean = False
    Private _OutputFileLocation As String
    ''' <summary>
    ''' Empty means overwrite the source, "#REMIXED#" selects the remix option, and anything else is
    ''' a user folder path; it is passed unchanged to the converter.
    ''' </summary>
    Private _BackUpParentFolder As String = ""

    Friend Property FilesToProcess() As List(Of FileToProcess)
        Get
            Return _FilesToProcess
        End Get
        Set(ByVal Value As List(Of FileToProcess))
            _FilesToProcess = Value
        End Set
    End Property
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        mCancelProcessing = True
        Me.Close()
    End Sub

    Private Sub btnClearList_Click(sender As Object, e As EventArgs) Handles btnClearList.Click
        ' The buttons are disabled only when the grid really is empty afterwards, because
        ' exceptions from Clear are swallowed.
        If GridView1.DataRowCount <> 0 Then
            Try
                mdtFiles.Clear()
                GridView1.RefreshData()
            Catch ex As Exception

            End Try

            If GridView1.DataRowCount = 0 Then
                btnConvert.Enabled = False
                btnClearList.Enabled = False
            End If
        End If
    End Sub


    Public Sub New()
        InitializeComponent()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager("MMHMPEGHDecoder")
    End Sub
    Private Sub frmConvertMP4AtmosCodecIDs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form settings are restored before the saved folder is read; this is the same key that
        ' FormClosing writes.
        ConfigManager.ReadFormSettings(Me, False)
        _LastFolderSelected = ConfigManager.Read("LastMP4CodecIDFolder", "")
        ' The grid has no rows yet at this point, so the Clear button starts disabled.
        Me.EnableDisableControls()
        ' Columns by index: 0 FileName, 1 Folder, 2 CodecInfo, 3 OutputFile, 4 StreamNo; the last
        ' two are hidden and StreamNo is never filled by AddRecordToGridView, so it stays DBNull.
        mdtFiles = New DataTable
        With mdtFiles.Columns
            .Add("FileName", GetType(System.String))
            .Add("Folder", GetType(System.String))
            .Add("CodecInfo", GetType(System.String))
            .Add("OutputFile", GetType(System.String))
            .Add("StreamNo", GetType(System.Int32))
        End With
        GridControl1.DataSource = mdtFiles

        With GridView1
            .Columns("FileName").Width = 180
            .Columns("FileName").Caption = "Input File Name"
            .Columns("Folder").Width = 280
            .Columns("CodecInfo").Width = 70
            .Columns("CodecInfo").Caption = "Audio Stream"
            .Columns("OutputFile").Visible = False
            .Columns("StreamNo").Visible = False
        End With
        ' The restored text must equal one of the option strings tested in btnConvert_Click, or
        ' conversion stops with a warning.
        _OutputFileLocation = ConfigManager.Read("LastMP4OutputFileLoc", "")
        cboOutputFiles.Text = _OutputFileLocation

    End Sub

    Private Sub frmConvertMP4AtmosCodecIDs_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        mCancelProcessing = True
        Me.ConfigManager.WriteFormSettings(Me)
        ' _LastFolderSelected holds the folder of the last file that ProcessInputFile read stream
        ' info from, not necessarily the folder picked in the dialog.
        ConfigManager.Write("LastMP4CodecIDFolder", _LastFolderSelected)
        ConfigManager.Persist()
    End Sub
    Private Sub EnableDisableControls()
        If GridView1.DataRowCount = 0 Then
            btnClearList.Enabled = False
        Else
            btnClearList.Enabled = True
        End If
    End Sub

    Private Sub btnOpenMKVFile_Click(sender As Object, e As EventArgs) Handles btnOpenMKVFile.Click
        _NotAllSelectedFilesHaveMLPACodec = False

        _FilesToProcess = New List(Of FileToProcess)
        Try
            ' The returned folder is used as the dialog start only if it is non-empty and still
            ' exists.
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If (_LastFolderSelected <> "") Then
                If (Directory.Exists(_LastFolderSelected)) Then
                    XtraOpenMPEGFile.InitialDirectory = _LastFolderSelected
                End If
            End If

            Me.XtraOpenMPEGFile.Multiselect = True
            Me.XtraOpenMPEGFile.Title = "Please select your file(s) with Atmos mlpa streams to Convert to truehd"
            Me.XtraOpenMPEGFile.Filter = "MPEG Audio Files M4A|*.m4a"
            If XtraOpenMPEGFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' With several files selected FileNames holds them all; with one, FileName is
                ' used. For example, picking three files calls ProcessInputFile three times.
                If XtraOpenMPEGFile.FileNames.Count > 1 Then
                    For i As Integer = 0 To XtraOpenMPEGFile.FileNames.Count - 1
                        Me.ProcessInputFile(XtraOpenMPEGFile.FileNames(i))
                    Next
                ElseIf XtraOpenMPEGFile.FileName <> "" Then
                    Me.ProcessInputFile(XtraOpenMPEGFile.FileName)
                End If
            End If
        Catch ex As Exception
            ' Returns before the buttons are enabled, but rows added before the error stay in the
            ' grid.
            XtraMessageBox.Show("Import Error. Opening file:  " & ex.Message)
            Return
        End Try
        ' Rows left from earlier picks also enable Convert, even if this pick added none.
        If GridView1.RowCount > 0 Then
            btnConvert.Enabled = True
            btnClearList.Enabled = True
        End If

        If _NotAllSelectedFilesHaveMLPACodec = True Then
            XtraMessageBox.Show("Warning: Not all the input files selected have mlpa codecIDs - they weree ignored")
        End If
    End Sub

    Private Sub btnOpenFolders_Click(sender As Object, e As EventArgs) Handles btnOpenFolders.Click
        _NotAllSelectedFilesHaveMLPACodec = False
        Me.XtraFolderBrowserDialog1.Reset()
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        ' The folder dialog remembers its own folder in mLastFolderSelected, which is not saved,
        ' separately from the file dialog's _LastFolderSelected.
        mLastFolderSelected = GetInitialDirectory(mLastFolderSelected)

        If mLastFolderSelected.Trim <> "" Then
            Me.XtraFolderBrowserDialog1.SelectedPath = mLastFolderSelected
        End If
        Try
            ' Set the help text description for the FolderBrowserDialog.
            Me.XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
            Me.XtraFolderBrowserDialog1.Multiselect = True
            Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Compact
            Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False

            If XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                For Each path In XtraFolderBrowserDialog1.SelectedPaths
                    mLastFolderSelected = path

                    Dim dirInfo As System.IO.DirectoryInfo = New IO.DirectoryInfo(path)
                    ' GetFiles without a search option lists only the folder's own files, not
                    ' subfolders; the files are ordered by name through OrderByNatural before
                    ' checking.
                    For Each fi In dirInfo.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
                        ' The extension is lowercased first, so "song.M4A" yields "*.m4a;", which
                        ' is found in the supported list.
                        If mSupportedFileTypesForProcessing.Contains("*" & fi.Extension.ToLower & ";") Then
                            ProcessInputFile(fi.FullName)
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
        If _NotAllSelectedFilesHaveMLPACodec = True Then
            XtraMessageBox.Show("Warning: Not all the input files selected have mlpa codecIDs - they weree ignored")
        End If
    End Sub
    Private Sub ProcessInputFile(pInputFile As String)
        ' A Nothing result skips the file without setting the warning flag.
        Dim audioStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(pInputFile)
        If audioStreams IsNot Nothing Then
            ' The codec ID always comes from audio stream 0, whichever stream mentions Atmos, and
            ' it must equal "mlpa" exactly, case included.
            Dim mCodecID = GetMediaCodecID(pInputFile)
            Dim fi As FileInfo = New FileInfo(pInputFile)
            _LastFolderSelected = fi.Directory.FullName
            For Each audioStream As clsAudioStream In audioStreams
                ' Return after the first match adds at most one row per file; only when the loop
                ' ends without a match is the file counted as ignored.
                If audioStream.StreamInfo.Contains("Atmos") And mCodecID = "mlpa" Then
                    Me.AddRecordToGridView(fi.Name, fi.DirectoryName, mCodecID)
                    Return
                End If
            Next
            _NotAllSelectedFilesHaveMLPACodec = True
        End If
    End Sub
    Private Function GetMediaCodecID(pMusicFile As String) As String
        Dim CodecID As String = ""
        Try
            Using mi As New MediaInfo(pMusicFile)
                ' If MediaInfo throws, the error is shown and "" is returned, which never equals
                ' "mlpa", so the file is rejected.
                CodecID = GetString(mi.Get_(StreamKind.Audio, 0, "CodecID", InfoKind.Text, InfoKind.Name))
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaChannels: " & pMusicFile & ControlChars.NewLine & ex.Message)
        End Try
        Return CodecID
    End Function

    Private Sub AddRecordToGridView(pMediaFileName As String, pFolder As String, pCodecInfo As String)
        Dim dr As DataRow = mdtFiles.NewRow
        dr(0) = pMediaFileName
        dr(1) = pFolder
        dr(2) = pCodecInfo
        ' OutputFile gets an empty string and StreamNo is left unset.
        dr(3) = ""
        mdtFiles.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Runs ffmpeg.exe from the application folder with no window and blocks until it exits; only
    ''' exceptions from starting it are reported, and nothing about its result reaches the caller.
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String)
        Try
            Dim ProcessInfo As ProcessStartInfo
            Dim process As Process
            ProcessInfo = New ProcessStartInfo(IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), pArguments)
            ProcessInfo.CreateNoWindow = True
            ProcessInfo.UseShellExecute = False
            ProcessInfo.WindowStyle = ProcessWindowStyle.Hidden
            process = New Process() With {.StartInfo = ProcessInfo}
            process.Start()
            process.WaitForExit()
            process.Close()
            process.Dispose()

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program ffmpeg.4.4.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the file was deleted or did not exist, and False after showing the error.
    ''' </summary>
    Private Function DeleteFile(pFileName As String) As Boolean
        Try
            If File.Exists(pFileName) Then
                File.Delete(pFileName)
            End If
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & pFileName & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Deletes the matches one by one and returns True; on failure the message names the file that
    ''' failed, or the folder if listing failed, and files deleted before the failure stay deleted.
    ''' </summary>
    Private Function DeleteAllFilesInFolder(pFolder As String, Optional pFileSpec As String = "*.*")
        Dim di As New IO.DirectoryInfo(pFolder)
        Dim fi As IO.FileInfo = Nothing
        Try
            Dim aryFi As IO.FileInfo() = di.GetFiles(pFileSpec)

            For Each fi In aryFi
                IO.File.Delete(fi.FullName)
            Next
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting temp file: " & If(fi IsNot Nothing, fi.FullName, pFolder) & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        ' Matched against exact, trimmed combo text; any other text, including empty, stops with a
        ' warning.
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
                        XtraMessageBox.Show("User Defined Output Folder does not exist: " & txtDestination.Text.Trim, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If

                Else
                    XtraMessageBox.Show("No User Defined Output Folder selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
            Case Else
                _BackUpParentFolder = ""
                XtraMessageBox.Show("No Output (Converted) Option is set", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
        End Select

        ' Settings are saved only after a valid option was chosen, so a rejected choice is never
        ' stored.
        ConfigManager.Write("LastMP4OutputFileLoc", cboOutputFiles.Text.Trim)
        ConfigManager.Write("LastMP4AOutputFolder", txtDestination.Text.Trim)
        ConfigManager.Persist()

        ' The temp folder is looked up once and kept for the life of the form; an empty result
        ' stops the conversion.
        If _TempFolder = "" Then
            _TempFolder = GetConversionTempFolder()
            If _TempFolder = "" Then
                XtraMessageBox.Show("MMH unable to get its Temporary Folder", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End If

        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("No MPEG-H 3D files are in the Files to Process list", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim FolderList As New Dictionary(Of String, Decimal)

        Try

            ' Rows are copied into a list first, so the set of files to convert is fixed before
            ' the awaits start.
            Dim drArray As New ArrayList
            For ctr As Integer = 0 To GridView1.DataRowCount - 1
                drArray.Add(GridView1.GetDataRow(ctr))
            Next
            Dim iMax As Integer = drArray.Count
            ProgressBar1.Properties.Minimum = 0
            ' With 3 rows the maximum is 3, and each finished file moves the bar one step.
            ProgressBar1.Properties.Maximum = iMax
            ProgressBar1.EditValue = 0
            ProgressBar1.Visible = True
            Dim i As Integer = 0
            ProgressBar1.Visible = True
            mCancelProcessing = False
            For Each dr As DataRow In drArray
                If mCancelProcessing Then Exit For
                ' The Boolean result is not checked; a failed file still counts toward progress.
                Await ProcessFileAsync(i, dr, iMax)
                ' The form may have been closed during the await, so IsDisposed is checked before
                ' touching its controls.
                If mCancelProcessing OrElse Me.IsDisposed Then Exit For
                i += 1
                ProgressBar1.Increment(1)
            Next
            ' Left True after the loop ends normally as well as after a cancel.
            mCancelProcessing = True

        Catch ex As Exception
            XtraMessageBox.Show("Error:  " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If Not Me.IsDisposed Then ProgressBar1.Visible = False
    End Sub
    Private Async Function ProcessFileAsync(i As Integer, pRow As System.Data.DataRow, pOfTotal As Integer) As Task(Of Boolean)
        Dim inputFile As String = ""
        If pRow IsNot Nothing Then
            With pRow
                ' The full input path is Folder joined with FileName; a Nothing row leaves it "",
                ' and that is still passed to the converter.
                inputFile = IO.Path.Combine(CStr(.Item("Folder")), CStr(.Item("FileName")))
                Dim itemFolder As String = CStr(.Item("Folder"))
                Dim itemTrackNo As Integer = GetInt(.Item("StreamNo"))
            End With
        End If
        ' Lets the UI repaint and handle clicks such as Close before the next conversion starts.
        Application.DoEvents()
        Dim ChangeCodecID As New clsConvertMP4Atmos()
        ' A new converter is created for each file, and its Boolean result is returned to the
        ' loop.
        Return Await ChangeCodecID.ConvertCodecIDFromMLPAtoTRUEHD(inputFile, _BackUpParentFolder)
    End Function
End Class
