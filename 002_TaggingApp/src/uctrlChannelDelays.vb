' Lets the user enter a delay in milliseconds for each audio channel of one file, then writes a
' delayed copy of the file using sox, or ffmpeg when the flag is set. Setting FileName reads the
' channel count with MediaInfo, shows and labels one delay slot per channel, and narrows the
' control to fit. The apply button checks the values, builds the effect arguments and runs
' RunChannelDelayCommand on a background task. That method picks the working and temporary file
' names, may back up the original, runs the tool, trims DSF output and swaps the result in with
' its tags copied. Each sox run reports its exit code, failure text and progress through shared
' fields and an event, so every step reads those fields right after the call that set them.
Imports DevExpress.XtraEditors

Public Class uctrlChannelDelays

    Private WithEvents _BGWorker As New clsBGWorker
    Dim _FileName As String = ""
    Dim _NoOfChannels As Integer = 0
    Dim mUsingFFmpeg As Boolean = False
    ''' <summary>
    ''' _SoxErrorText, _SoxDataText and _SoxExitCode hold the results of the latest sox run and are
    ''' reset when each run starts. RunChannelDelayCommand reads them right after each call, so two
    ''' runs must not overlap.
    ''' </summary>
    Dim _SoxErrorText As String = ""
    Dim _SoxDataText As String = ""
    Dim _SoxExitCode As Integer = 0
    ''' <summary>
    ''' Largest entered delay in milliseconds. ApplyDelayToFile sets it before the background run,
    ''' and RunChannelDelayCommand reads it to work out how much to trim from the start of DSF
    ''' output.
    ''' </summary>
    Dim _maxDelayForTrim As Integer = 0
    ''' <summary>
    ''' Raised from the sox stderr reader with a whole percentage, so any handler runs on that
    ''' reader's thread, not on the UI thread.
    ''' </summary>
    Private Event UpdateProgressBar(pValue As Integer)
    Private mSupportedTaggingFileMediaTypes As String = "*.flac *.wav *.dsf"

    Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(Value As String)
            ' Only a non-empty name triggers the layout and channel read. Setting an empty name
            ' leaves the previous slots and caption as they were.
            _FileName = Value
            If _FileName <> "" Then
                ' Long paths keep only their last 120 characters, so the end of the path stays
                ' readable. For example, a 150-character path shows as "File:  ..." followed by
                ' characters 31 to 150.
                If _FileName.Length > 120 Then
                    GroupControl1.Text = "File:  ..." & _FileName.Substring(_FileName.Length - 120)
                Else
                    GroupControl1.Text = "File:  " & Value
                End If
                ' Any failure while reading channel data or laying out the slots is shown to the
                ' user here instead of escaping the property setter.
                Try
                    SetupControl()
                    Me.Refresh()
                Catch ex As Exception
                    XtraMessageBox.Show("Error reading channel data for file: " & ControlChars.NewLine & _FileName & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Application.DoEvents()
            End If
        End Set
    End Property
    ReadOnly Property NumberOfChannels() As Integer
        Get
            Return _NoOfChannels
        End Get
    End Property
    Private Sub SetupControl()
        ' The channel count comes back as text from MediaInfo and is copied back into the Integer
        ' field. A value that is not a number raises an error here, outside the local Try, so the
        ' FileName setter reports it.
        GetMediaInfo(_FileName, _NoOfChannels)
        'Set initial control width
        Dim saveWidth = Me.Width
        ' One slot step is the distance between the left edges of the first two slots. The control
        ' loses one step for each unused slot, for example 2 channels gives 8 - 2 = 6 steps
        ' removed.
        Dim margin As Integer = UctrlChannelDelay2.Left - UctrlChannelDelay1.Left
        Try
            ' Labels follow the usual channel order for each count. Case 8 shows all eight slots
            ' and keeps the current width.
            Select Case _NoOfChannels
                Case 1 'Mono
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "Mono"
                    Me.Width = saveWidth - margin * 7
                Case 2 'Stereo
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "L"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "R"
                    Me.Width = saveWidth - margin * 6
                Case 3
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "C"
                    Me.Width = saveWidth - margin * 5
                Case 4
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "SL"
                    UctrlChannelDelay4.Visible = True
                    UctrlChannelDelay4.GroupControl1.Text = "SR"
                    Me.Width = saveWidth - margin * 4
                Case 5
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "C"
                    UctrlChannelDelay4.Visible = True
                    UctrlChannelDelay4.GroupControl1.Text = "SL"
                    UctrlChannelDelay5.Visible = True
                    UctrlChannelDelay5.GroupControl1.Text = "SR"
                    Me.Width = saveWidth - margin * 3
                Case 6
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "C"
                    UctrlChannelDelay4.Visible = True
                    UctrlChannelDelay4.GroupControl1.Text = "LFE"
                    UctrlChannelDelay5.Visible = True
                    UctrlChannelDelay5.GroupControl1.Text = "SL"
                    UctrlChannelDelay6.Visible = True
                    UctrlChannelDelay6.GroupControl1.Text = "SR"
                    Me.Width = saveWidth - margin * 2
                Case 7
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "C"
                    UctrlChannelDelay4.Visible = True
                    UctrlChannelDelay4.GroupControl1.Text = "BL"
                    UctrlChannelDelay5.Visible = True
                    UctrlChannelDelay5.GroupControl1.Text = "BR"
                    UctrlChannelDelay6.Visible = True
                    UctrlChannelDelay6.GroupControl1.Text = "SL"
                    UctrlChannelDelay7.Visible = True
                    UctrlChannelDelay7.GroupControl1.Text = "SR"
                    Me.Width = saveWidth - margin

                Case 8
                    UctrlChannelDelay1.Visible = True
                    UctrlChannelDelay1.GroupControl1.Text = "FL"
                    UctrlChannelDelay2.Visible = True
                    UctrlChannelDelay2.GroupControl1.Text = "FR"
                    UctrlChannelDelay3.Visible = True
                    UctrlChannelDelay3.GroupControl1.Text = "C"
                    UctrlChannelDelay4.Visible = True
                    UctrlChannelDelay4.GroupControl1.Text = "LFE"
                    UctrlChannelDelay5.Visible = True
                    UctrlChannelDelay5.GroupControl1.Text = "BL"
                    UctrlChannelDelay6.Visible = True
                    UctrlChannelDelay6.GroupControl1.Text = "BR"
                    UctrlChannelDelay7.Visible = True
                    UctrlChannelDelay7.GroupControl1.Text = "SL"
                    UctrlChannelDelay8.Visible = True
                    UctrlChannelDelay8.GroupControl1.Text = "SR"

                ' Any other count, including 0 when MediaInfo found no audio stream, exits before
                ' the apply button is enabled.
                Case Else
                    XtraMessageBox.Show("Error in Number of expected Channels. MMH does Not support " & _NoOfChannels & " channels for file: " & ControlChars.NewLine & _FileName)
                    Exit Sub
            End Select
            btnApplyDelay.Enabled = True
        Catch ex As Exception
        End Try
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Opens the file with the MediaInfo library and reads the first audio stream's "Channel(s)"
    ''' and "ChannelLayout" fields as text. Both outputs are cleared first, so they stay empty if
    ''' the open or the read throws.
    ''' </summary>
    Private Sub GetMediaInfo(pMusicFileName As String, ByRef pChannels As String, Optional ByRef pChannelLayout As String = "")
        Dim MI As MediaInfo
        pChannels = ""
        pChannelLayout = ""
        Try
            MI = New MediaInfo
            MI.Open(pMusicFileName)
            pChannels = MI.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
            pChannelLayout = MI.Get_(StreamKind.Audio, 0, "ChannelLayout", InfoKind.Text, InfoKind.Name)
            MI.Close()
            MI = Nothing
            Application.DoEvents()
        Catch ex As Exception
            XtraMessageBox.Show("Error getting media file codec data: " & pMusicFileName & ControlChars.NewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Despite the name, this turns milliseconds into seconds, the unit the sox delay and trim
    ''' effects take. For example, 250 becomes 0.25.
    ''' </summary>
    Private Function ConvertTomSecs(pInput As Integer) As Single
        Try
            Return pInput * 0.001
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Runs the whole delay job for one file and returns True on success. It builds the names, runs
    ''' the tool into a "-temp" file, trims DSF output when sox was used, then copies tags and
    ''' replaces the working file with the result. Every failure path removes partial output and
    ''' reports to the user before it returns False.
    ''' </summary>
    Private Function RunChannelDelayCommand(pFileName As String, pRemixChannels As String) As Boolean
        Dim pWorkingFile As String = ""
        Dim pOutputFileName As String = ""
        Dim sOriginalFolder As String = ""
        Dim sOriginalExt As String = ""

        Try
            ' When a backup location is set, the working file is a copy of the original. Otherwise
            ' the original file itself is processed and later replaced.
            If Not GetFileNamesForConversion(pFileName, gVolumeBackupLocation, pWorkingFile, pOutputFileName, sOriginalFolder, sOriginalExt) Then
                'avoid error sent by getFileNamesForConversion, when Bitrate is msising...wait till tagging :)
                Return False
            End If
            Application.DoEvents()
            'the conversion
            RunExeAndSetChannelDelays(pWorkingFile, pOutputFileName, pRemixChannels)
            Application.DoEvents()
            ' A non-zero sox exit code counts as failure even if an output file was written, so
            ' the partial file is removed and the check below treats the run as failed.
            If _SoxExitCode <> 0 AndAlso IO.File.Exists(pOutputFileName) Then IO.File.Delete(pOutputFileName)
            If Not IO.File.Exists(pOutputFileName) Then
                ' In "#REMIXED#" mode the working file is a copy in the Remixed folder, so it is
                ' deleted on failure and the original is left untouched.
                If gVolumeBackupLocation.Contains("REMIXED") Then
                    If IO.File.Exists(pWorkingFile) Then
                        IO.File.Delete(pWorkingFile)
                        Application.DoEvents()
                    End If
                End If
                XtraMessageBox.Show("Sox failed to add delay to: " & ControlChars.NewLine & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            'When needed (when using SOX) then, 'trim' needed for dsf files where only 1 track and no delay
            If Not mUsingFFmpeg And (sOriginalExt.ToLowerInvariant().Contains("dsf")) Then
                Dim pWorkingTrimFile = pOutputFileName.Replace(sOriginalExt, "") & "-temp" & sOriginalExt
                ' Example: a largest delay of 250 ms gives 252 ms, which becomes "0.252" seconds.
                ' The invariant culture keeps the decimal point regardless of the user's locale.
                Dim ptimeForTrim As String = Me.ConvertTomSecs(_maxDelayForTrim + 2).ToString(System.Globalization.CultureInfo.InvariantCulture)

                ' The progress bar is reset through BeginInvoke because this code runs on the
                ' background task, not on the UI thread.
                ProgressBarControl1.BeginInvoke(Sub() ProgressBarControl1.EditValue = 0)
                Application.DoEvents()
                ' Given one position, sox trim drops everything before it. The result goes to a
                ' second temporary file, because sox cannot write over its own input.
                RunSoxExeAndGetOutput("""" & pOutputFileName & """ """ & pWorkingTrimFile & """ trim " & ptimeForTrim)
                Application.DoEvents()
                If _SoxErrorText <> "" Then
                    XtraMessageBox.Show("Error running external program: Sox.exe " & ControlChars.NewLine & _SoxErrorText, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                If _SoxExitCode <> 0 AndAlso IO.File.Exists(pWorkingTrimFile) Then IO.File.Delete(pWorkingTrimFile)
                ' A failed trim removes both temporary results, and the Remixed copy if there is
                ' one, so no half-finished file is left behind.
                If Not IO.File.Exists(pWorkingTrimFile) Then
                    If IO.File.Exists(pOutputFileName) Then
                        IO.File.Delete(pOutputFileName)
                        Application.DoEvents()
                    End If
                    If gVolumeBackupLocation.Contains("REMIXED") Then
                        If IO.File.Exists(pWorkingFile) Then
                            IO.File.Delete(pWorkingFile)
                            Application.DoEvents()
                        End If
                    End If
                    XtraMessageBox.Show("Sox failed to Trim start: " & ControlChars.NewLine & pFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' The trimmed file takes the place of the untrimmed output, so the steps below
                ' deal with a single output name.
                If IO.File.Exists(pOutputFileName) Then
                    IO.File.Delete(pOutputFileName)
                    Application.DoEvents()
                    IO.File.Move(pWorkingTrimFile, pOutputFileName)
                End If

            End If
            Application.DoEvents()
            If IO.File.Exists(pOutputFileName) Then
                ' Tags are copied from the working file before it is deleted, since the tool's
                ' output may not carry them over.
                CopyTags(pWorkingFile, pOutputFileName, False)
                Application.DoEvents()
                'now delete input file and rename ouput to Input
                IO.File.Delete(pWorkingFile)
                Application.DoEvents()
                IO.File.Move(pOutputFileName, pWorkingFile)
                Application.DoEvents()
            End If
            Application.DoEvents()
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error In RunChannelDelayCommand:" & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns False only when every one of the eight slots, hidden ones included, holds a delay of
    ''' 0.
    ''' </summary>
    Public Function ValidateGain() As Boolean
        If UctrlChannelDelay1.Delay = 0 And
               UctrlChannelDelay2.Delay = 0 And
               UctrlChannelDelay3.Delay = 0 And
                UctrlChannelDelay4.Delay = 0 And
               UctrlChannelDelay5.Delay = 0 And
               UctrlChannelDelay6.Delay = 0 And
               UctrlChannelDelay7.Delay = 0 And
                UctrlChannelDelay8.Delay = 0 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the command line from the working file, the output file and the effect arguments,
    ''' then runs ffmpeg in the background or sox synchronously. With sox, the exit code and error
    ''' text are left in the shared fields for the caller.
    ''' </summary>
    Private Sub RunExeAndSetChannelDelays(pFileName As String, pOutputFileName As String, pChannelVolArguments As String)
        Try

            If mUsingFFmpeg Then
                ' The filter arguments are the adelay string from ApplyDelayToFile, passed
                ' straight to -filter_complex.
                RunExeBG("ffmpeg.exe", "-i """ & pFileName & """ -filter_complex " & pChannelVolArguments & " """ & pOutputFileName & """")
            Else
                RunSoxExeAndGetOutput("""" & pFileName & """ """ & pOutputFileName & """ " & pChannelVolArguments)
                Application.DoEvents()
                If _SoxErrorText <> "" Then
                    XtraMessageBox.Show("Error running external program: Sox.exe " & ControlChars.NewLine & _SoxErrorText, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  Sox.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Fills in the working file, the temporary output name, the original folder and the extension.
    ''' It returns False when the backup fails, when the output path is longer than MAX_PATH, or
    ''' when the path cannot be parsed.
    ''' </summary>
    Private Function GetFileNamesForConversion(pFileName As String,
                                               pBackUpOriginalToFolder As String,
                                               ByRef pWorkingFile As String,
                                               ByRef pOutputFileName As String,
                                               ByRef pOriginalFolder As String,
                                               ByRef pFileExtension As String) As Boolean
        Dim mFileInfo As IO.FileInfo

        Try
            mFileInfo = New IO.FileInfo(pFileName)
            pOriginalFolder = mFileInfo.Directory.FullName
            Dim pOriginalFileName = mFileInfo.Name
            Dim pOriginalExt = mFileInfo.Extension
            pFileExtension = pOriginalExt
            ' An empty backup location means the file is processed in place. Any other value
            ' routes through MakeBackupOfOriginal first.
            If pBackUpOriginalToFolder <> "" Then
                pWorkingFile = MakeBackupOfOriginal(pFileName, pBackUpOriginalToFolder)
                If pWorkingFile = "" Then Return False
                ' The temporary name puts "-temp" before the extension, for example "song.flac"
                ' becomes "song-temp.flac". Replace removes every occurrence of the extension text
                ' from the whole path, not just the one at the end.
                pOutputFileName = pWorkingFile.Replace(pOriginalExt, "") & "-temp" & pOriginalExt
            Else
                pWorkingFile = pFileName
                pOutputFileName = IO.Path.Combine(pOriginalFolder, IO.Path.GetFileNameWithoutExtension(pFileName) & "-temp" & pOriginalExt)
            End If

            If pOutputFileName.Length > MAX_PATH Then
                XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & ControlChars.NewLine & _
                                    "MMH cannot process the file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Copies the original file to its backup place, overwriting any earlier copy, and returns the
    ''' new path. On any error it shows a message and returns "", which GetFileNamesForConversion
    ''' treats as failure.
    ''' </summary>
    Private Function MakeBackupOfOriginal(pOriginalFullFileName As String, pBackupParentFolder As String) As String
        Try
            Dim sFileExt As String
            Dim sOriginalFileName As String
            Dim sOriginalFolder As String
            Dim sAlbumName As String
            Dim sBackupAlbumFolder As String
            Dim sBackUpFileName As String

            Dim mBackupFileInfo As New IO.FileInfo(pOriginalFullFileName)
            sOriginalFolder = mBackupFileInfo.Directory.FullName
            sOriginalFileName = mBackupFileInfo.Name
            'backup folder:
            If pBackupParentFolder = "#REMIXED#" Then
                pBackupParentFolder = IO.Path.Combine(sOriginalFolder, "Remixed")
                If Not IO.Directory.Exists(pBackupParentFolder) Then
                    IO.Directory.CreateDirectory(pBackupParentFolder)
                End If
                sBackUpFileName = IO.Path.Combine(pBackupParentFolder, sOriginalFileName)
                IO.File.Copy(pOriginalFullFileName, sBackUpFileName, True)
                Return sBackUpFileName

            End If

            If Not IO.Directory.Exists(pBackupParentFolder) Then
                IO.Directory.CreateDirectory(pBackupParentFolder)
            End If

            ' Otherwise the backup mirrors the last two folder levels. For a file in Artist\Album,
            ' the copy goes to <backup>\Artist\Album under the same file name.
            sAlbumName = mBackupFileInfo.Directory.Parent.Name
            sBackupAlbumFolder = IO.Path.Combine(pBackupParentFolder, sAlbumName, mBackupFileInfo.Directory.Name)
            If Not IO.Directory.Exists(sBackupAlbumFolder) Then
                IO.Directory.CreateDirectory(sBackupAlbumFolder)
            End If
            sBackUpFileName = IO.Path.Combine(sBackupAlbumFolder, sOriginalFileName)
            IO.File.Copy(pOriginalFullFileName, sBackUpFileName, True)
            Return sBackUpFileName
        Catch ex As Exception
            XtraMessageBox.Show("Error Backing up Original file to: " & pBackupParentFolder & ControlChars.Lf & ControlChars.Cr & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Hands the program and its arguments to the clsBGWorker instance, and shows any exception
    ''' instead of passing it on.
    ''' </summary>
    Private Sub RunExeBG(pExeName As String, pCommandLineArgs As String)
        Try
            _BGWorker.RunExeInBackGround(pExeName, pCommandLineArgs)
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs sox.exe from the application folder and blocks until it exits. The exit code starts at
    ''' -1, so a run that never gets as far as reading ExitCode still counts as failed.
    ''' </summary>
    Private Sub RunSoxExeAndGetOutput(pCommandLineArgs As String)
        _SoxErrorText = ""
        _SoxDataText = ""
        _SoxExitCode = -1
        Try
            Using oProcess As New Process
                With oProcess.StartInfo
                    .CreateNoWindow = True
                    .UseShellExecute = False
                    .RedirectStandardOutput = True
                    oProcess.EnableRaisingEvents = True
                    oProcess.StartInfo.RedirectStandardError = True
                    AddHandler oProcess.ErrorDataReceived, AddressOf OnErrorReceived
                    .FileName = IO.Path.Combine(System.AppContext.BaseDirectory, "sox.exe")
                    ' The -S option makes sox print progress lines on stderr, which
                    ' OnErrorReceived parses into percentages.
                    .Arguments = "-S " & pCommandLineArgs
                    oProcess.Start()
                    ' Stderr is read asynchronously through the event while stdout is drained
                    ' here. Reading both streams keeps either pipe buffer from filling and
                    ' stalling sox before WaitForExit.
                    oProcess.BeginErrorReadLine()
                    oProcess.StandardOutput.ReadToEnd()
                    oProcess.WaitForExit()
                    _SoxExitCode = oProcess.ExitCode
                    RemoveHandler oProcess.ErrorDataReceived, AddressOf OnErrorReceived
                End With
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  Sox.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the process's stderr reader thread for each line. Progress lines become percentages,
    ''' and any other line containing "FAIL" is kept as the error text, so a later failure line
    ''' replaces an earlier one.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, xout As DataReceivedEventArgs)
        'SoX is progressing, e.g.:
        'In:0.5% 00:00:01.02 [00:02:02.98] Out:18.1k [      | ]            Hd:3.0 Clip:0
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.StartsWith("In:") Then
                Try
                    Application.DoEvents()
                    ' Characters 4 to 7 hold the percentage, for example "In:12.3%" gives "12.3"
                    ' and "In:100%" gives "100" once the % is trimmed. That text is converted to
                    ' the Integer argument.
                    RaiseEvent UpdateProgressBar(xout.Data.Substring(3, 4).TrimEnd("%"c))
                Catch ex As Exception
                    ' If the line is too short or the text does not convert, the bar is reported
                    ' as full.
                    RaiseEvent UpdateProgressBar(100)
                End Try
            Else
                'error has occured
                If xout.Data.Contains("FAIL") Then
                    ' The full sox.exe path is taken out of the message so the dialog shows only
                    ' what sox reported.
                    _SoxErrorText = xout.Data.Replace(IO.Path.Combine(System.AppContext.BaseDirectory, "sox.exe"), "")
                End If
            End If
        End If

    End Sub
    Private Sub OnDataReceived(sender As Object, xout As DataReceivedEventArgs)
        If String.IsNullOrEmpty(xout.Data) Then Return
    End Sub
    ''' <summary>
    ''' Updates the bar through BeginInvoke because progress arrives on the process reader thread.
    ''' Errors are swallowed so a progress update can never stop the conversion.
    ''' </summary>
    Private Sub sUpdateProgressBar(pValue As Integer)
        Try
            ProgressBarControl1.BeginInvoke(Sub() ProgressBarControl1.EditValue = pValue)
            ProgressBarControl1.BeginInvoke(Sub() ProgressBarControl1.Invalidate())
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks for at least one non-zero delay before starting, and shows "Done" only when the whole
    ''' job reports success.
    ''' </summary>
    Private Async Sub btnApplyDelay_Click(sender As Object, e As EventArgs) Handles btnApplyDelay.Click
        If Not ValidateGain() Then
            XtraMessageBox.Show("No channel Delay values entered. You must enter at least one none 0 value", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If Await ApplyDelayToFile() Then XtraMessageBox.Show("Done")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds the per-channel delay arguments from the visible slots and runs
    ''' RunChannelDelayCommand on a long-running task. The Await lets the UI keep working during the
    ''' conversion and resumes on the UI thread to hide the marquee.
    ''' </summary>
    Async Function ApplyDelayToFile() As Task(Of Boolean)

        If Not ValidateGain() Then
            Return False
        End If
        MarqueeProgressBarControl1.Visible = True
        Dim pChannelVolArguments As String = ""
        ' ffmpeg's adelay takes milliseconds separated by "|", one value per channel in slot
        ' order. For example, 2 channels with 0 and 20 give "adelay=0|20".
        If mUsingFFmpeg Then
            Select Case _NoOfChannels
                Case 1
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString
                Case 2
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString
                Case 3
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString
                Case 4
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString & "|" & UctrlChannelDelay4.Delay.ToString
                Case 5
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString & "|" & UctrlChannelDelay4.Delay.ToString & "|" & UctrlChannelDelay5.Delay.ToString
                Case 6
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString & "|" & UctrlChannelDelay4.Delay.ToString & "|" & UctrlChannelDelay5.Delay.ToString & "|" & UctrlChannelDelay6.Delay.ToString
                Case 7
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString & "|" & UctrlChannelDelay4.Delay.ToString & "|" & UctrlChannelDelay5.Delay.ToString & "|" & UctrlChannelDelay6.Delay.ToString & "|" & UctrlChannelDelay7.Delay.ToString
                Case 8
                    pChannelVolArguments = "adelay=" & UctrlChannelDelay1.Delay.ToString & "|" & UctrlChannelDelay2.Delay.ToString & "|" & UctrlChannelDelay3.Delay.ToString & "|" & UctrlChannelDelay4.Delay.ToString & "|" & UctrlChannelDelay5.Delay.ToString & "|" & UctrlChannelDelay6.Delay.ToString & "|" & UctrlChannelDelay7.Delay.ToString & "|" & UctrlChannelDelay8.Delay.ToString
            End Select
        Else 'sox
            ' sox's delay effect takes one value in seconds per channel, in order. For example, 0
            ' and 20 ms give "delay 0 0.02".
            Select Case _NoOfChannels
                Case 1
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString
                Case 2
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString
                Case 3
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString
                Case 4
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay4.Delay).ToString
                Case 5
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay4.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay5.Delay).ToString
                Case 6
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay4.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay5.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay6.Delay).ToString
                Case 7
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay4.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay5.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay6.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay7.Delay).ToString
                Case 8
                    pChannelVolArguments = "delay " & ConvertTomSecs(UctrlChannelDelay1.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay2.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay3.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay4.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay5.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay6.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay7.Delay).ToString & " " & ConvertTomSecs(UctrlChannelDelay8.Delay).ToString
            End Select
            'Get maximum no sampls delayed as needed to trim start for Sox dsf files
            _maxDelayForTrim = Math.Max(0, UctrlChannelDelay1.Delay)
            _maxDelayForTrim = Math.Max(_maxDelayForTrim, UctrlChannelDelay2.Delay)
            _maxDelayForTrim = Math.Max(_maxDelayForTrim, UctrlChannelDelay3.Delay)
            _maxDelayForTrim = Math.Max(_maxDelayForTrim, UctrlChannelDelay4.Delay)
            _maxDelayForTrim = Math.Max(_maxDelayForTrim, UctrlChannelDelay5.Delay)
            _maxDelayForTrim = Math.Max(_maxDelayForTrim, UctrlChannelDelay6.Delay)
        End If
        ProgressBarControl1.Visible = True  'sox
        ' The seconds were formatted with the current culture, so a comma decimal separator such
        ' as "0,02" is changed to "0.02" before the tool parses it.
        pChannelVolArguments = pChannelVolArguments.Replace(",", ".")
        Me.Invalidate()
        Dim mResult As Boolean = False
        ' The result is captured from inside the task and read only after the Await, so the task
        ' has finished before it is returned.
        Dim mTask = New Task(
            Sub()
                mResult = Me.RunChannelDelayCommand(_FileName, pChannelVolArguments)
            End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        mTask.Start()
        Await mTask
        MarqueeProgressBarControl1.Visible = False

        Return mResult
    End Function
    ''' <summary>
    ''' Runs sox on a background task, then shows any failure text it left behind. Errors are
    ''' reported only through that message, because the function returns True once the run has
    ''' finished.
    ''' </summary>
    Private Async Function RunSoxExeAndWait(pCommandLineArgs As String) As Task(Of Boolean)
        Dim sCommand As String = """" & IO.Path.Combine(System.AppContext.BaseDirectory, "sox.exe") & """"
        Dim mTask = New Task(
            Sub()
                Me.RunSoxExeAndGetOutput(pCommandLineArgs)
            End Sub)
        mTask.Start()
        Await mTask

        If _SoxErrorText <> "" Then
            XtraMessageBox.Show("Error running external program: Sox.exe " & ControlChars.NewLine & _SoxErrorText, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return True
    End Function
End Class
