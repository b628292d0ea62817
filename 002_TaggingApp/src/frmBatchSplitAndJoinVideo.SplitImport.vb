' Collects MKV files into a split list and runs the external tools that process them. Files come
' from a single folder, a folder tree or a multi-file picker. Each file's chapter count is read,
' and a row with a warning for 0 or 1 chapter is added to mdtSplitFiles. After each import, the
' status label and buttons are refreshed from GridView1.DataRowCount. _LastSplitFolderSelected is
' shared by all three import paths and saved under "LastBatchSplitFolder". The FFmpeg runner reads
' the tool's stderr and turns the "time=" figures into ProgressChanged percentages against
' _DurationOfFile, while GetMediaInfo2 builds a format summary with MediaInfo.
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraBars.Command
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository.SlideGrid
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class frmBatchSplitAndJoinVideo
    Inherits DevExpress.XtraEditors.XtraForm

    ' MKVmerge related

    Private Sub AddSplitSubFolderFiles()
        ' search subfolders to find sub-folders that contain media files to rip.
        Dim lDirectory As DirectoryInfo
        ' Cleared before the walk so a stop requested in an earlier run does not report this run
        ' as stopped at the check after ProcessDirectoryTree.
        mStopProcessing = False
        Try
            ' Browse for folder
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            ' GetInitialDirectory may replace the remembered folder, and the dialog is only
            ' preselected when the result is non-empty.
            _LastSplitFolderSelected = GetInitialDirectory(_LastSplitFolderSelected)
            If _LastSplitFolderSelected <> "" Then XtraFolderBrowserDialog1.SelectedPath = _LastSplitFolderSelected
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                ' An OK with an empty path leaves at once and skips the label and button refresh
                ' below.
                If XtraFolderBrowserDialog1.SelectedPath = "" Then
                    Exit Sub
                End If
                lDirectory = New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastSplitFolderSelected = lDirectory.FullName
                ' Write followed by Persist stores the folder under the same key the other import
                ' paths use, so every picker opens here next time.
                ConfigManager.Write("LastBatchSplitFolder", _LastSplitFolderSelected)
                ConfigManager.Persist()

                ' Stop is enabled only while the tree walk runs, and it is disabled again below
                ' even when the dialog was cancelled.
                btnStop.Enabled = True
                ProcessDirectoryTree(lDirectory)
            End If
            btnStop.Enabled = False

            If mStopProcessing Then
                Label1.Text = "Stopped by User"
                XtraMessageBox.Show("Stopped by User")
            End If
            ' DataRowCount includes rows from earlier imports, so the label shows the running
            ' total, not just this folder's files.
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file To process (You can add another folder Or individual files)"
            Else
                Label1.Text = $"{GridView1.DataRowCount} files To process (You can add another folder Or individual files)"
            End If
            ' Buttons are only switched on here, never off, so an empty import leaves them as they
            ' were.
            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    Private Sub AddSplitFolderFiles()
        ' search folder for media files to rip.
        Dim lDirectory As DirectoryInfo

        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            ' The remembered folder is used only if it still exists, so a deleted folder leaves
            ' the dialog at its default.
            If _LastSplitFolderSelected <> "" AndAlso Directory.Exists(_LastSplitFolderSelected) Then
                XtraFolderBrowserDialog1.SelectedPath = _LastSplitFolderSelected
            End If
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                lDirectory = New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastSplitFolderSelected = lDirectory.FullName
                ConfigManager.Write("LastBatchSplitFolder", _LastSplitFolderSelected)
                ConfigManager.Persist()

                ImportFolderFiles(lDirectory, False)
            End If
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You can add another folder or individual files)"
            Else
                Label1.Text = $"{GridView1.DataRowCount} files to process (You can add another folder or more files)"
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
    ''' Reads only the top level of pDirectory, adds one grid row per MKV and shows a message when
    ''' nothing was added, unless the caller suppresses it.
    ''' </summary>
    Private Sub ImportSplitFolderFiles(pDirectory As DirectoryInfo, Optional pSuppressNoMediaFilesMessage As Boolean = False)
        Try
            Dim lFileCount As Integer = 0

            ' GetFiles with a pattern searches only this directory, and OrderByNatural orders the
            ' rows by file name before they are added.
            For Each lFileInfo As FileInfo In pDirectory.GetFiles("*.mkv").OrderByNatural(Function(x) x.Name, Nothing)
                ' Lets the form repaint and respond between files, since each chapter probe runs
                ' on the UI thread.
                Application.DoEvents()
                ' StartsWith here is case-sensitive, so only names beginning exactly with
                ' "Output-" are skipped.
                If lFileInfo.Name.StartsWith("Output-") Then Continue For
                Dim lChapters = GetNumberOfChapters(lFileInfo.FullName)
                Dim lWarning As String
                ' A file with 0 or 1 chapter still gets a row but carries a warning; 3 chapters,
                ' for example, gives an empty warning.
                Select Case lChapters
                    Case 0
                        lWarning = "No Chapters - will be ignored"
                    Case 1
                        lWarning = "Only 1 Chapter - will be ignored"
                    Case Else
                        lWarning = ""
                End Select
                AddChapterToGridvieww(lFileInfo.Name, lChapters, lFileInfo.DirectoryName, lWarning)
                lFileCount += 1
            Next
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You may add more)"
            Else
                Label1.Text = $"{GridView1.DataRowCount} files to process (You may add more)"
            End If
            ' lFileCount counts only rows added, so a folder holding nothing but Output- files
            ' still triggers the message.
            If lFileCount = 0 And pSuppressNoMediaFilesMessage = False Then XtraMessageBox.Show("Folder does not contain any supported media files")

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    Private Sub AddSplitFiles()
        Try
            XtraAddFilesDialog.Filter = "MKV Files (*.MKV)|*.MKV"
            If _LastSplitFolderSelected <> "" AndAlso Directory.Exists(_LastSplitFolderSelected) Then
                Me.XtraAddFilesDialog.InitialDirectory = _LastSplitFolderSelected
            End If
            If XtraAddFilesDialog.ShowDialog = DialogResult.OK Then
                If XtraAddFilesDialog.FileNames.Count > 0 Then
                    ' The folder is remembered from the first selected file, because one dialog
                    ' selection always comes from a single folder.
                    Dim lFileInfo As New FileInfo(XtraAddFilesDialog.FileName)
                    _LastSplitFolderSelected = lFileInfo.DirectoryName
                    ConfigManager.Write("LastBatchSplitFolder", _LastSplitFolderSelected)
                    ConfigManager.Persist()
                    For Each lFileName In XtraAddFilesDialog.FileNames
                        ' Uses the same Output- filter as the folder import, so the grid gets no
                        ' files whose names start with that prefix.
                        If Path.GetFileName(lFileName).StartsWith("Output-") Then Continue For
                        lFileInfo = New FileInfo(lFileName)
                        Application.DoEvents()
                        Dim lChapters = GetNumberOfChapters(lFileInfo.FullName)
                        Dim lWarning As String
                        Select Case lChapters
                            Case 0
                                lWarning = "No Chapters - will be ignored"
                            Case 1
                                lWarning = "Only 1 Chapter - will be ignored"
                            Case Else
                                lWarning = ""
                        End Select
                        AddChapterToGridvieww(lFileInfo.Name, lChapters, lFileInfo.DirectoryName, lWarning)
                    Next
                End If
                If GridView1.DataRowCount = 1 Then
                    Label1.Text = "1 file to process (You may add more)"
                Else
                    Label1.Text = $"{GridView1.DataRowCount} files to process (You may add more)"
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
    ''' Fills columns by position (0 name, 1 chapter count as text, 2 folder, 3 warning), so this
    ''' order must match the column layout of mdtSplitFiles.
    ''' </summary>
    Private Sub AddChapterToGridvieww(pMediaFileName As String, pChapters As Integer, pFolder As String, Optional pWarning As String = "")
        Dim row As DataRow

        row = mdtSplitFiles.NewRow

        row(0) = pMediaFileName
        row(1) = pChapters.ToString
        row(2) = pFolder
        row(3) = pWarning
        mdtSplitFiles.Rows.Add(row)

    End Sub
    ''' <summary>
    ''' Blocks the calling thread until the program exits, without reading its output or exit code,
    ''' and labels any start failure as MKVmerge whatever program was passed.
    ''' </summary>
    Private Sub RunExeBG(pExePathAndName As String, pCommandLineArgs As String)
        Try
            Dim lProcessInfo As ProcessStartInfo = New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            lProcessInfo.CreateNoWindow = True
            lProcessInfo.UseShellExecute = False
            Dim lProcess As New Process With {
                .StartInfo = lProcessInfo
            }
            lProcess.Start()
            lProcess.WaitForExit()
            lProcess.Close()
            lProcess.Dispose()
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & "MKVmerge " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a text summary of all audio streams and fills the ByRef values. With two streams the
    ''' result has the form "1.&lt;format&gt; &lt;n&gt;Ch &lt;depth&gt;/&lt;rate&gt;
    ''' 2.&lt;format&gt; &lt;n&gt;Ch &lt;rate&gt;". The ByRef audio values end up holding the last
    ''' stream's figures.
    ''' </summary>
    Private Function GetMediaInfo2(pMusicFile As FileInfo, Optional ByRef pResolution As String = "", Optional ByRef pBitDepth As String = "",
                          Optional ByRef pSamplingRate As String = "", Optional ByRef pChannels As String = "", Optional ByRef pPlayTimeSecs As String = "", Optional ByRef pBitRate As String = "") As Object
        ' Uses MediaInfo to get the resolution, bit depth , sampling rate and number of channels from the audio file. Also gets video details.
        Dim lMediaInfo As MediaInfo
        Dim lFormat As String = ""
        Dim lSoundFormat As String = ""
        Dim lFormatCommercial As String = ""
        Dim lHDRFormat As String

        Try
            lMediaInfo = New MediaInfo
            lMediaInfo.Open(pMusicFile.FullName)

            ' StreamCount is read from the first audio stream and gives how many audio streams the
            ' loop below visits.
            Dim lAudioCount As Integer = GetInt(lMediaInfo.Get_(StreamKind.Audio, 0, "StreamCount", InfoKind.Text, InfoKind.Name))

            pBitDepth = lMediaInfo.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name)
            pSamplingRate = Replace(ConvertTokHz(lMediaInfo.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name)), " ", "")
            pSamplingRate = Replace(pSamplingRate, "000", "kHz")
            pChannels = lMediaInfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
            Dim pChannelLayout = lMediaInfo.Get_(StreamKind.Audio, 0, "ChannelLayout", InfoKind.Text, InfoKind.Name)
            lFormatCommercial = lMediaInfo.Get_(StreamKind.Audio, 0, "Format_Commercial", InfoKind.Text, InfoKind.Name)
            ' Known commercial names are shortened to compact labels, and any other name passes
            ' through unchanged.
            Select Case lFormatCommercial
                Case "DTS-HD Master Audio"
                    lSoundFormat = "DTS-HDMA"
                Case "DTS-HD MA + DTS:X"
                    lSoundFormat = "DTS:X"
                Case "DTS"
                    lSoundFormat = "DTS"
                Case "Dolby TrueHD with Dolby Atmos"
                    lSoundFormat = "Dolby Atmos (TrueHD)"
                Case "Dolby TrueHD"
                    lSoundFormat = "TrueHD"
                Case "Dolby Digital Plus with Dolby Atmos"
                    lSoundFormat = "Dolby Atmos (DDP)"
                Case "Dolby Digital Plus"
                    lSoundFormat = "DDP"
                Case "Dolby Digital"
                    lSoundFormat = "Dolby Digital"
                Case Else
                    lSoundFormat = lFormatCommercial
            End Select


            ' Duration comes from the first audio stream in MediaInfo's text form, not from the
            ' video or the container.
            pPlayTimeSecs = lMediaInfo.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name)

            Dim Bs As String
            ' When no bit depth is reported, only the sampling rate is shown, without the "depth/"
            ' prefix.
            If pBitDepth.Trim = "" Then
                Bs = pSamplingRate
            Else
                Bs = String.Format("{0}/{1}", pBitDepth, pSamplingRate)
            End If
            lFormat = String.Format("{0} {1}Ch {2}", lSoundFormat, pChannels, Bs).Trim
            ' The "1." numbering is added only when more than one audio stream exists, so
            ' single-stream files get no index.
            If lAudioCount > 1 Then
                lFormat = "1." & lFormat.Trim
                ' Streams 1 to count-1 overwrite the ByRef values on each pass, and each stream's
                ' text is appended with its 1-based number.
                For bitrateChannelLoop = 1 To lAudioCount - 1

                    pBitDepth = lMediaInfo.Get_(StreamKind.Audio, bitrateChannelLoop, "BitDepth", InfoKind.Text, InfoKind.Name)
                    pSamplingRate = Replace(ConvertTokHz(lMediaInfo.Get_(StreamKind.Audio, bitrateChannelLoop, "SamplingRate", InfoKind.Text, InfoKind.Name)), " ", "")
                    pSamplingRate = Replace(pSamplingRate, "000", "kHz")
                    pChannels = lMediaInfo.Get_(StreamKind.Audio, bitrateChannelLoop, "Channel(s)", InfoKind.Text, InfoKind.Name)
                    Dim pChannelLayout2 = lMediaInfo.Get_(StreamKind.Audio, bitrateChannelLoop, "Channel(s)_Original", InfoKind.Text, InfoKind.Name)
                    lFormatCommercial = lMediaInfo.Get_(StreamKind.Audio, bitrateChannelLoop, "Format_Commercial", InfoKind.Text, InfoKind.Name)

                    Select Case lFormatCommercial
                        Case "DTS-HD Master Audio"
                            lSoundFormat = "DTS-HDMA"
                        Case "DTS-HD MA + DTS:X"
                            lSoundFormat = "DTS:X"
                        Case "DTS"
                            lSoundFormat = "DTS"
                        Case "Dolby TrueHD with Dolby Atmos"
                            lSoundFormat = "Dolby Atmos (TrueHD)"
                        Case "Dolby TrueHD"
                            lSoundFormat = "TrueHD"
                        Case "Dolby Digital Plus with Dolby Atmos"
                            lSoundFormat = "Dolby Atmos (DDP)"
                        Case "Dolby Digital Plus"
                            lSoundFormat = "DDP"
                        Case "Dolby Digital"
                            lSoundFormat = "Dolby Digital"
                        Case Else
                            lSoundFormat = lFormatCommercial
                    End Select

                    If pBitDepth.Trim = "" Then
                        Bs = pSamplingRate
                    Else
                        Bs = String.Format("{0}/{1}", pBitDepth, pSamplingRate)
                    End If
                    lFormat = String.Format("{0} {1}.{2} {3}Ch {4}", lFormat, bitrateChannelLoop + 1, lSoundFormat, pChannels, Bs).Trim
                Next
            End If
            lFormat = Replace(lFormat, "000", "kHz")
        Catch ex As Exception
            ' On any audio failure, all outputs are blanked, but the video section below still
            ' runs.
            pBitDepth = ""
            pSamplingRate = ""
            pChannels = ""
            pPlayTimeSecs = ""
            pResolution = ""
            lFormat = ""
        End Try

        ' Get Video details
        lHDRFormat = ""
        ' The inner Try lets a video read failure set the resolution to "unknown" while the audio
        ' string is still returned.
        Try
            Try
                ' get video details
                If lMediaInfo.Get_(StreamKind.Visual, 0, "Format", InfoKind.Text, InfoKind.Name).Contains("HEVC") Then    ' HDR formats are currently only supported for HEVC (253)
                    ' Only HEVC video gets a commercial name and HDR label; other formats leave
                    ' the HDR part empty.
                    lFormatCommercial = lMediaInfo.Get_(StreamKind.Visual, 0, "Format_Commercial", InfoKind.Text, InfoKind.Name).ToString
                    lHDRFormat = lMediaInfo.Get_(StreamKind.Visual, 0, "HDR_Format_Commercial", InfoKind.Text, InfoKind.Name).ToString
                Else
                    lFormatCommercial = ""
                End If
                ' Builds a value such as "1920x1080 AVC"; the final Trim drops the trailing space
                ' when the HDR label is empty.
                pResolution = $"{lMediaInfo.Get_(StreamKind.Visual, 0, "Width", InfoKind.Text, InfoKind.Name)}x{lMediaInfo.Get_(StreamKind.Visual, 0, "Height", InfoKind.Text, InfoKind.Name)} {lMediaInfo.Get_(StreamKind.Visual, 0, "Format", InfoKind.Text, InfoKind.Name)} {lHDRFormat}".Trim
            Catch ex As Exception
                pResolution = "unknown"
            End Try

            lMediaInfo.Close()
            lMediaInfo = Nothing
            Return lFormat
        Catch ex As Exception
            ' Even when closing fails, the audio summary built so far is returned.
            Return lFormat
        End Try
    End Function
    ''' <summary>
    ''' Invoke moves the update onto the progress bar's thread, because progress is raised from the
    ''' process's stream-reading callbacks.
    ''' </summary>
    Private Sub s_ProgressChanged(ByVal pProgress As Integer)
        ProgressBarMKVMerge.Invoke(Sub()
                                       Me.ProgressBarMKVMerge.Value = pProgress
                                   End Sub)
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns True once FFmpeg exits, whatever its exit code, and False only when starting or
    ''' waiting throws. A duration of 0 makes the stderr handler take the length from FFmpeg's own
    ''' "Duration" line.
    ''' </summary>
    Public Function RunFFMpegExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String, Optional pDurationOfFile As Long = 0) As Boolean
        ' Runs the FFMpeg exe to process the audio file. Fires the ProgressChanged event.

        _DurationOfFile = pDurationOfFile

        Try
            Dim lProcessInfo As ProcessStartInfo = New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            lProcessInfo.CreateNoWindow = True
            lProcessInfo.UseShellExecute = False

            ' The following commands are needed to redirect the standard output.
            ' This means that it will be redirected to the Process.StandardOutput StreamReader.
            lProcessInfo.RedirectStandardError = True
            ' Both streams must be redirected before Start, or the asynchronous line reads below
            ' cannot be begun.
            lProcessInfo.RedirectStandardOutput = True

            Dim lProcess As New Process() With {
                .EnableRaisingEvents = True
            }

            ' Set our event handlers to asynchronously read the output.
            AddHandler lProcess.OutputDataReceived, AddressOf OnDataReceived
            ' Handlers are attached before Start so no early output lines are missed.
            AddHandler lProcess.ErrorDataReceived, AddressOf OnErrorReceived

            lProcess.StartInfo = lProcessInfo
            lProcess.Start()

            ' Start the asynchronous read of the output streams.
            lProcess.BeginOutputReadLine()
            ' Begin*ReadLine must come after Start, and each callback then runs off the UI thread.
            lProcess.BeginErrorReadLine()
            ' The parameterless WaitForExit also waits until the redirected asynchronous output
            ' has been fully delivered, so the last progress line is handled before the handlers
            ' are removed.
            lProcess.WaitForExit()
            ' Detaching the handlers drops the process's references to this form's methods before
            ' the process is released.
            RemoveHandler lProcess.OutputDataReceived, AddressOf OnDataReceived
            RemoveHandler lProcess.ErrorDataReceived, AddressOf OnErrorReceived

            lProcess.Close()
            lProcess.Dispose()
            ' The result is set through the function name, and the Catch branch sets False
            ' instead.
            RunFFMpegExeBGAndGetOutput = True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & "FFmpeg: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RunFFMpegExeBGAndGetOutput = False
        End Try
    End Function
    ''' <summary>
    ''' Forwards each stdout line to DebugPrint prefixed with "Data:", and any exception is silently
    ''' swallowed.
    ''' </summary>
    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Dim lDataReceived As String

        Try
            ' Raise the DebugPrint Event
            lDataReceived = GetString(e.Data)
            RaiseEvent DebugPrint("Data:" & lDataReceived)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        ' FFMPEG writes all output to the Error stream
        ' Cannot pick up text from Output Stream because text are separated by CR not LF

        Dim lDataReceived As String
        Dim lPercentComplete As String
        Try
            ' If GetString throws, the line is dropped without any progress or debug event.
            lDataReceived = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            If lDataReceived.Contains("time=") = True Then
                ' InStr is 1-based, so adding 4 gives the 0-based index just after "time=". In
                ' "frame=10 time=00:01:30.50", InStr returns 10 and Substring(14, 11) gives
                ' "00:01:30.50". 90500 ms of 181000 then raises 50. With a duration of 0, the
                ' division yields infinity, CInt throws, and the Catch reports it.
                lPercentComplete = lDataReceived.Substring(InStr(lDataReceived, "time=") + 4, 11)
                ' raise the Progress event
                RaiseEvent ProgressChanged(CInt(GetMilliSecondsFromHHMMSSmsmFFmpeg(lPercentComplete) / _DurationOfFile * 100))
            ElseIf (_DurationOfFile = 0 AndAlso lDataReceived.Contains("Duration")) Then
                ' Used only when no duration was supplied. "  Duration: 00:03:01.00, start: 0"
                ' becomes "00:03:01.00" after removing the label, trimming and keeping 11
                ' characters.
                lPercentComplete = lDataReceived.Replace("Duration:", "").Trim.Substring(0, 11)
                _DurationOfFile = GetMilliSecondsFromHHMMSSmsmFFmpeg(lPercentComplete)
            End If
        Catch ex As Exception
            ' Lines too short for the 11-character cut, or times that fail to parse, are reported
            ' only through DebugPrint and never shown to the user.
            RaiseEvent DebugPrint("Error: " & ex.Message)
        End Try
    End Sub
End Class
