' Runs bundled command-line tools to repackage audio files into other containers, and handles the
' form's folder picking, format selection, decoder hand-off and grid drag-and-drop.
' ConvertFileProcess works out the output paths and calls RunFFmpeg or RunMP4box for each output
' type that is selected. Both runners start their executable from the application folder with no
' window and wait for it to finish. Folder selection and drag-and-drop each save the last folder
' under "LastConvertFolder" in ConfigManager and persist it. The decoder handlers set
' _InAutoDecodeMode according to whether files come from the decoder form or from the user.
Imports System.IO
Imports DevExpress.XtraEditors
Imports PriraVan.IsolatedStorage
Imports PriraVan.Utils

Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Starts ffmpeg.exe from the application's base directory and blocks the calling thread until
    ''' it exits. The exit code is never read, so a tool that runs but fails raises no error here.
    ''' Only a failure to start the process is reported, in a message box, and the caller is not
    ''' told about it.
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String)
        Try
            Dim args As ProcessStartInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), pArguments)
            args.CreateNoWindow = True
            ' CreateNoWindow only takes effect when UseShellExecute is False, so both settings are
            ' needed to keep the console hidden.
            args.UseShellExecute = False
            args.WindowStyle = ProcessWindowStyle.Hidden

            Using pProcess As New Process() With {.StartInfo = args}
                pProcess.Start()
                pProcess.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program ffmpeg " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as RunFFmpeg, but starts MP4Box.exe: it blocks until the process exits,
    ''' ignores the exit code and only shows start failures.
    ''' </summary>
    Private Sub RunMP4box(pArguments As String)
        Try
            Dim args As ProcessStartInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "MP4Box.exe"), pArguments)
            args.CreateNoWindow = True
            args.UseShellExecute = False
            args.WindowStyle = ProcessWindowStyle.Hidden

            Using pProcess As New Process() With {.StartInfo = args}
                pProcess.Start()
                pProcess.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program mb4box " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick several folders at once and passes each one to ImportFolderFiles with
    ''' True. The folder that was handled last is saved as the starting point for the next time the
    ''' dialog opens.
    ''' </summary>
    Private Sub btnConvertMLPFiles_Click(sender As Object, e As EventArgs) Handles btnConvertMLPFiles.Click
        Me.XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        Me._LastFolderSelected = GetInitialDirectory(Me._LastFolderSelected)
        If Not (Me._LastFolderSelected = "") AndAlso IO.Directory.Exists(Me._LastFolderSelected) Then
            ' Setting SelectedPath is wrapped in its own Try, so a path the dialog rejects only
            ' leaves the dialog at its default location.
            Try
                Me.XtraFolderBrowserDialog1.SelectedPath = Me._LastFolderSelected
            Catch
            End Try
        End If
        Try
            'Run the standard file dialog
            Me.XtraFolderBrowserDialog1.Multiselect = True
            If Me.XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                For Each pFolder As String In Me.XtraFolderBrowserDialog1.SelectedPaths
                    'Get the folder chosen
                    Dim PFolderInfo As New IO.DirectoryInfo(pFolder)
                    ' This is overwritten on every pass, so after the loop it holds the last
                    ' folder in SelectedPaths.
                    Me._LastFolderSelected = PFolderInfo.FullName
                    ImportFolderFiles(PFolderInfo, True)
                Next
                ConfigManager.Write("LastConvertFolder", Me._LastFolderSelected)
                ConfigManager.Persist()
            End If
            Me.XtraFolderBrowserDialog1.Multiselect = False
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes up to three outputs (.mkv, .mp4, .m4a), either beside the source or in an
    ''' "EncodedFiles" subfolder. An output is produced when its checkbox is checked or disabled, so
    ''' a disabled checkbox counts as selected. Each output has its own Try, so a failure in one
    ''' still lets the others run. The function returns False only when the folder or FileInfo setup
    ''' fails or the path is too long. Otherwise it returns True, even if a tool produced nothing.
    ''' </summary>
    Private Function ConvertFileProcess(pFileName As String, pFolder As String, Optional pDoNotAddSubFolder As Boolean = False) As Boolean
        Dim sSourceFile As String = Path.Combine(pFolder, pFileName)
        Dim sOutputFolder As String = pFolder
        'Create the output filename
        If pDoNotAddSubFolder Then
            sOutputFolder = pFolder
        Else
            sOutputFolder = Path.Combine(pFolder, "EncodedFiles")
        End If
        Dim FI As FileInfo
        Try
            If Not IO.Directory.Exists(sOutputFolder) Then
                IO.Directory.CreateDirectory(sOutputFolder)
            End If
            FI = New FileInfo(sSourceFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error creating Output folder: " & sOutputFolder & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        ' The extension is swapped by a string Replace on the name, and then underscores become
        ' spaces. For example, "Movie_Mix.mlp" becomes "Movie Mix.mkv".
        Dim sOutputMKVFile As String = Path.Combine(sOutputFolder, FI.Name.Replace(FI.Extension, ".mkv").Replace("_", " "))
        Dim sOutputMP4File As String = Path.Combine(sOutputFolder, FI.Name.Replace(FI.Extension, ".mp4").Replace("_", " "))
        Dim sOutputM4AFile As String = Path.Combine(sOutputFolder, FI.Name.Replace(FI.Extension, ".m4a").Replace("_", " "))

        'Windows cannot handle paths longer than MAX_PATH
        If sOutputMKVFile.Length > MAX_PATH Then
            XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf & "EVDETRA cannot create output files", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim sArguments As String

        Try
            If chkOutputMKV.Checked Or (Not chkOutputMKV.Enabled) Then
                ' Any existing output is deleted first, so the tool never meets an existing file
                ' at the target path.
                If File.Exists(sOutputMKVFile) Then
                    File.Delete(sOutputMKVFile)
                End If
                ' "-c:a copy" copies the audio stream into the MKV container without re-encoding
                ' it.
                sArguments = "-i """ & sSourceFile & """ -c:a copy """ & sOutputMKVFile & """"
                RunFFmpeg(sArguments)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error creating Output file: " & sOutputMKVFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try

            ' The MP4 step is skipped when the source is already .mp4. Only .mlp and .ec3 sources
            ' reach MP4Box. For any other extension, an old .mp4 output is still deleted but
            ' nothing replaces it.
            If (chkOutputMP4.Checked Or (Not chkOutputMP4.Enabled)) AndAlso FI.Extension.ToLower <> ".mp4" Then
                If File.Exists(sOutputMP4File) Then
                    File.Delete(sOutputMP4File)
                End If
                If FI.Extension.ToLower = ".mlp" Then
                    sArguments = "-add """ & sSourceFile & """ -new """ & sOutputMP4File & """"
                    RunMP4box(sArguments)
                ElseIf FI.Extension.ToLower = ".ec3" Then
                    sArguments = "-add """ & sSourceFile & """ -new """ & sOutputMP4File & """"
                    RunMP4box(sArguments)
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error creating Output file: " & sOutputMP4File & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            If chkOutputM4A.Checked Or (Not chkOutputM4A.Enabled) Then
                ' An .mp4 source only needs a copy under the .m4a name. Other sources are first
                ' muxed by MP4Box into a temporary file and then moved onto the .m4a name.
                If FI.Extension.ToLower = ".mp4" Then
                    If File.Exists(sOutputM4AFile) Then
                        File.Delete(sOutputM4AFile)
                    End If
                    If File.Exists(sSourceFile) Then
                        File.Copy(sSourceFile, sOutputM4AFile, True)
                    End If
                Else
                    If File.Exists(sOutputM4AFile) Then
                        File.Delete(sOutputM4AFile)
                    End If
                    ' The temporary name comes from the MP4 output path. For example, "Movie
                    ' Mix.mp4" becomes "Movie Mix-temp.mp4" in the same folder.
                    Dim sOutputM4ATemp As String = sOutputMP4File.Replace(".mp4", "-temp.mp4")
                    If File.Exists(sOutputM4ATemp) Then
                        File.Delete(sOutputM4ATemp)
                    End If
                    If FI.Extension.ToLower = ".mlp" Then
                        sArguments = "-add """ & sSourceFile & """ -new """ & sOutputM4ATemp & """"
                        RunMP4box(sArguments)
                    ElseIf FI.Extension.ToLower = ".ec3" Then
                        sArguments = "-add """ & sSourceFile & """ -new """ & sOutputM4ATemp & """"
                        RunMP4box(sArguments)
                    End If

                    ' The move happens only if MP4Box actually created the temporary file, so a
                    ' failed run leaves no .m4a behind, because the old one was already deleted.
                    If File.Exists(sOutputM4ATemp) Then
                        FileMove(sOutputM4ATemp, sOutputM4AFile, True)

                    End If
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error creating Output file: " & sOutputM4AFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ConvertFileProcess = True
    End Function

    ''' <summary>
    ''' Runs mkvmerge.exe from the base directory with stdout and stderr redirected, and blocks
    ''' until it exits.
    ''' </summary>
    Private Sub RunFMKVMergeAndGetOutput(pArguments As String)
        Try

            Using pProcess As New Process()
                With pProcess.StartInfo
                    .CreateNoWindow = True
                    .UseShellExecute = False
                    .RedirectStandardOutput = True
                    pProcess.EnableRaisingEvents = True
                    .RedirectStandardError = True
                    .FileName = Path.Combine(AppContext.BaseDirectory, "mkvmerge.exe")
                    .Arguments = pArguments
                End With
                pProcess.Start()
                ' The asynchronous reads keep both redirected pipes draining while WaitForExit
                ' blocks. No OutputDataReceived or ErrorDataReceived handler is attached here, so
                ' the lines read are not kept.
                pProcess.BeginOutputReadLine()
                pProcess.BeginErrorReadLine()
                pProcess.WaitForExit()
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' TrueHD uses the optimise toggle and no bitrate list. Blu-ray Digital Plus offers 1152 to
    ''' 1664, and Online offers the 640 to 1024 values held in DDPOnlineRates. Any other text leaves
    ''' the controls as they were.
    ''' </summary>
    Private Sub cboFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFormat.SelectedIndexChanged

        ' Both rate lists are rebuilt on every selection change and are only used to fill the
        ' bitrate combo's items.
        Dim DDPOnlineRates As New List(Of Integer) From {
            640,
            768,
            1024
        }
        Dim EC3Rates As New List(Of Integer) From {
            1152,
            1280,
            1536,
            1664
        }

        Dim sFormat As String = cboFormat.Text
        Select Case sFormat
            Case "Dolby TrueHD"
                blOptimiseBitRate.Enabled = True
                tsOptimiseBiteRate.Enabled = True
                lblBitrate.Enabled = False
                cboBitRate.Enabled = False
                cboBitRate.Properties.Items.Clear()
            Case "Dolby Digital Plus (Blu-ray)"
                blOptimiseBitRate.Enabled = False
                tsOptimiseBiteRate.Enabled = False
                lblBitrate.Enabled = True
                cboBitRate.Enabled = True
                ' The text is cleared before the list is reloaded, so a rate chosen under the
                ' other Digital Plus format does not stay selected.
                cboBitRate.Text = ""
                cboBitRate.Properties.Items.Clear()
                For Each iRate In EC3Rates
                    cboBitRate.Properties.Items.Add(iRate.ToString())
                Next
            Case "Dolby Digital Plus (Online)"
                blOptimiseBitRate.Enabled = False
                tsOptimiseBiteRate.Enabled = False
                lblBitrate.Enabled = True
                cboBitRate.Enabled = True
                cboBitRate.Text = ""
                cboBitRate.Properties.Items.Clear()
                For Each iRate In DDPOnlineRates
                    cboBitRate.Properties.Items.Add(iRate.ToString())
                Next
        End Select
    End Sub

    Private Sub btnGetDDELocation_Click(sender As Object, e As EventArgs) Handles btnGetDDELocation.Click
        ' The checkbox follows whatever GetDDEFileLocation(True) returns, so it is checked only
        ' when that call reports success.
        chkUseDolbyDEE.Checked = GetDDEFileLocation(True)
    End Sub

    Private Sub btnGetDDELocation_VisibleChanged(sender As Object, e As EventArgs) Handles btnGetDDELocation.VisibleChanged
        ' The tooltip is rebuilt each time the button's visibility changes, so it shows the
        ' current value of _DolbyEncoderFolder.
        btnGetDDELocation.ToolTip = "Set to: " & _DolbyEncoderFolder
    End Sub


#Region "Atmos Decoder Functions"

    ''' <summary>
    ''' Each click creates a new decoder form and shows it modelessly, owned by this form. Assigning
    ''' the WithEvents field moves the Handles frmDecoder handlers below to the new instance.
    ''' </summary>
    Private Sub btnDecode_Click(sender As Object, e As EventArgs) Handles btnDecode.Click
        'Create the decoder form and run it
        frmDecoder = New frmAtmosDecode
        frmDecoder.Show(Me)
        _InAutoDecodeMode = False
    End Sub

    Private Sub frmDecoder_AddFileToEncoder(ByVal pFileInfo As FileInfo) Handles frmDecoder.AddFileToEncoder
        ' Each file the decoder hands over goes into the grid, and the form switches to
        ' auto-decode mode.
        LoadFileIntoGrid(pFileInfo, False)
        _InAutoDecodeMode = True
    End Sub

    Private Sub frmDecoder_AddingFilesFromDecoder(ByVal Status As Boolean) Handles frmDecoder.AddingFilesFromDecoder
        'This is called from the decoder module when all the decoding has been completed before all the files can be encoded
        'Clear the grid of all rows
        ClearGrid(True)
    End Sub

    ''' <summary>
    ''' Accepts dropped files and folders, adds each file with a supported extension to the grid,
    ''' and then updates the buttons.
    ''' </summary>
    Private Async Sub gridControl1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragDrop
        Try
            'Get the position that is dragged to
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim GridControl As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
                Dim View As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                Dim HitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = View.CalcHitInfo(GridControl.PointToClient(New Point(e.X, e.Y)))

                Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

                'The next section is required as we cannot get the path of the file in
                'a subfolder if the parent folder is dragged on (only one folder can be hit with the pointer)
                'Get the files from the parent and children folders
                If files.Count > 0 Then
                    ' Folders in the drop are expanded into the supported files they contain,
                    ' including files in child folders, because only the top-level dropped paths
                    ' are given.
                    files = GetFilesIfDraggedObjectsAreFolders(files, mSupportedFileMediaTypesForProcessing)
                End If


                Dim iFiles As Integer = 0

                For iItem As Integer = 0 To files.Count - 1

                    Dim pFileInfo As New FileInfo(files(iItem))
                    ' Extensions are compared in lower case against
                    ' mSupportedFileMediaTypesForProcessing, and files without an extension are
                    ' skipped.
                    If pFileInfo.Extension <> "" AndAlso mSupportedFileMediaTypesForProcessing.Contains(pFileInfo.Extension.ToLower) Then
                        iFiles += 1
                        _LastFolderSelected = pFileInfo.DirectoryName
                        LoadFileIntoGrid(pFileInfo, False)
                    End If
                Next
                ' The last folder is saved only when at least one file was accepted, so a drop
                ' with nothing supported leaves the setting unchanged.
                If iFiles > 0 Then
                    ConfigManager.Write("LastConvertFolder", _LastFolderSelected)
                    ConfigManager.Persist()
                End If

                ' Once the grid has rows, the buttons for working on them are enabled and folder
                ' conversion is disabled. The Create caption changes only when a channel layout
                ' has been chosen.
                If GridView1.DataRowCount > 0 Then
                    GridView1.OptionsView.ColumnAutoWidth = True
                    btnClear.Enabled = True
                    btnRemove.Enabled = True
                    btnCreate.Enabled = True
                    btnConvertMLPFiles.Enabled = False
                    If cboChannelLayouts.Text.Trim() <> "" Then
                        btnCreate.Text = "Create Atmos Files"
                    End If
                End If
            End If
            Await Task.Delay(20)
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Async Sub btnCreate_Click(sender As Object, e As EventArgs) Handles btnCreate.Click
        ' The auto-decode flag is cleared first, so this run counts as started by the user before
        ' RunEncodingProcess is awaited.
        _InAutoDecodeMode = False
        Await RunEncodingProcess()
    End Sub

#End Region

End Class
