' Drives the per-file channel volume screen: buttons and checkboxes push gain targets,
' normalisation and rear-balance checks into every loaded uctrlChannelVolumes entry in
' mVolumeControls. The first entry in that array is the reference for copying gains and for where
' the DR report goes. Output-folder and limiter choices are kept both in form fields and in shared
' g-prefixed variables, and they are written to ConfigManager when the form closes.
' CreateDRFileForAlbum builds the DR text report in a fixed order: header, then one row per track,
' then the footer, then optional per-channel statistics. Each writer appends to the same file.
Imports System.Globalization
Imports System.IO
Imports DevExpress.XtraEditors
Imports TaggingApp.IsolatedStorage
Partial Public Class frmChannelVolume
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Copies all 24 channel gains from the first loaded file to every file, itself included. This
    ''' needs at least one entry in mVolumeControls, and every entry must report the same
    ''' NumberOfChannels.
    ''' </summary>
    Private Sub btnCopyGain_Click(sender As Object, e As EventArgs) Handles btnCopyGain.Click

        ' Becomes True as soon as any of the 24 captured gains is non-zero. An all-zero first file
        ' is treated as having nothing to copy.
        Dim GainEntered As Boolean = False
        ' The first file's channel count is the reference that every other file is compared
        ' against before anything is written.
        Dim NumberOfChannels As Integer = mVolumeControls(0).NumberOfChannels
        ' All 24 gains are read up front, so the values copied are the ones the first file had
        ' before the loop starts. Its own re-assignment in the copy loop sets the same values.
        Dim Gain1 As Double = mVolumeControls(0).uctrlChannelVolume1.Gain
        Dim Gain2 As Double = mVolumeControls(0).uctrlChannelVolume2.Gain
        Dim Gain3 As Double = mVolumeControls(0).uctrlChannelVolume3.Gain
        Dim Gain4 As Double = mVolumeControls(0).uctrlChannelVolume4.Gain
        Dim Gain5 As Double = mVolumeControls(0).uctrlChannelVolume5.Gain
        Dim Gain6 As Double = mVolumeControls(0).uctrlChannelVolume6.Gain
        Dim Gain7 As Double = mVolumeControls(0).uctrlChannelVolume7.Gain
        Dim Gain8 As Double = mVolumeControls(0).uctrlChannelVolume8.Gain
        Dim Gain9 As Double = mVolumeControls(0).uctrlChannelVolume9.Gain
        Dim Gain10 As Double = mVolumeControls(0).uctrlChannelVolume10.Gain
        Dim Gain11 As Double = mVolumeControls(0).uctrlChannelVolume11.Gain
        Dim Gain12 As Double = mVolumeControls(0).uctrlChannelVolume12.Gain
        Dim Gain13 As Double = mVolumeControls(0).uctrlChannelVolume13.Gain
        Dim Gain14 As Double = mVolumeControls(0).uctrlChannelVolume14.Gain
        Dim Gain15 As Double = mVolumeControls(0).uctrlChannelVolume15.Gain
        Dim Gain16 As Double = mVolumeControls(0).uctrlChannelVolume16.Gain
        Dim Gain17 As Double = mVolumeControls(0).uctrlChannelVolume17.Gain
        Dim Gain18 As Double = mVolumeControls(0).uctrlChannelVolume18.Gain
        Dim Gain19 As Double = mVolumeControls(0).uctrlChannelVolume19.Gain
        Dim Gain20 As Double = mVolumeControls(0).uctrlChannelVolume20.Gain
        Dim Gain21 As Double = mVolumeControls(0).uctrlChannelVolume21.Gain
        Dim Gain22 As Double = mVolumeControls(0).uctrlChannelVolume22.Gain
        Dim Gain23 As Double = mVolumeControls(0).uctrlChannelVolume23.Gain
        Dim Gain24 As Double = mVolumeControls(0).uctrlChannelVolume24.Gain

        'Get the Gains entered for the first file only
        If Not Gain1 = 0 Then
            ' The ElseIf chain stops at the first non-zero gain. For example, if Gain1 to Gain4
            ' are 0 and Gain5 is -2.5, the result is True and Gain6 to Gain24 are never tested.
            GainEntered = True
        ElseIf Not Gain2 = 0 Then
            GainEntered = True
        ElseIf Not Gain3 = 0 Then
            GainEntered = True
        ElseIf Not Gain4 = 0 Then
            GainEntered = True
        ElseIf Not Gain5 = 0 Then
            GainEntered = True
        ElseIf Not Gain6 = 0 Then
            GainEntered = True
        ElseIf Not Gain7 = 0 Then
            GainEntered = True
        ElseIf Not Gain8 = 0 Then
            GainEntered = True
        ElseIf Not Gain9 = 0 Then
            GainEntered = True
        ElseIf Not Gain10 = 0 Then
            GainEntered = True
        ElseIf Not Gain11 = 0 Then
            GainEntered = True
        ElseIf Not Gain12 = 0 Then
            GainEntered = True
        ElseIf Not Gain13 = 0 Then
            GainEntered = True
        ElseIf Not Gain14 = 0 Then
            GainEntered = True
        ElseIf Not Gain15 = 0 Then
            GainEntered = True
        ElseIf Not Gain16 = 0 Then
            GainEntered = True
        ElseIf Not Gain17 = 0 Then
            GainEntered = True
        ElseIf Not Gain18 = 0 Then
            GainEntered = True
        ElseIf Not Gain19 = 0 Then
            GainEntered = True
        ElseIf Not Gain20 = 0 Then
            GainEntered = True
        ElseIf Not Gain21 = 0 Then
            GainEntered = True
        ElseIf Not Gain22 = 0 Then
            GainEntered = True
        ElseIf Not Gain23 = 0 Then
            GainEntered = True
        ElseIf Not Gain24 = 0 Then
            GainEntered = True
        End If

        If Not GainEntered Then
            XtraMessageBox.Show("No Gain entered for any Channel in the first file. Nothing to copy")
        Else
            'Check no. of Channels
            For Each volumeControl As uctrlChannelVolumes In mVolumeControls
                ' A single mismatch aborts the whole copy before any gain is changed, so files are
                ' never left half-updated by this check.
                If Not NumberOfChannels = volumeControl.NumberOfChannels Then
                    XtraMessageBox.Show("Can not copy Gains: No. of Channels not same for all files added")
                    Exit Sub
                End If
            Next
            'GooD to copy Gains
            For Each volumeControl As uctrlChannelVolumes In mVolumeControls
                ' All 24 gains are assigned whatever the channel count. Slots beyond
                ' NumberOfChannels receive the first file's values for those slots, which are
                ' normally 0.
                volumeControl.uctrlChannelVolume1.Gain = Gain1
                volumeControl.uctrlChannelVolume2.Gain = Gain2
                volumeControl.uctrlChannelVolume3.Gain = Gain3
                volumeControl.uctrlChannelVolume4.Gain = Gain4
                volumeControl.uctrlChannelVolume5.Gain = Gain5
                volumeControl.uctrlChannelVolume6.Gain = Gain6
                volumeControl.uctrlChannelVolume7.Gain = Gain7
                volumeControl.uctrlChannelVolume8.Gain = Gain8
                volumeControl.uctrlChannelVolume9.Gain = Gain9
                volumeControl.uctrlChannelVolume10.Gain = Gain10
                volumeControl.uctrlChannelVolume11.Gain = Gain11
                volumeControl.uctrlChannelVolume12.Gain = Gain12
                volumeControl.uctrlChannelVolume13.Gain = Gain13
                volumeControl.uctrlChannelVolume14.Gain = Gain14
                volumeControl.uctrlChannelVolume15.Gain = Gain15
                volumeControl.uctrlChannelVolume16.Gain = Gain16
                volumeControl.uctrlChannelVolume17.Gain = Gain17
                volumeControl.uctrlChannelVolume18.Gain = Gain18
                volumeControl.uctrlChannelVolume19.Gain = Gain19
                volumeControl.uctrlChannelVolume20.Gain = Gain20
                volumeControl.uctrlChannelVolume21.Gain = Gain21
                volumeControl.uctrlChannelVolume22.Gain = Gain22
                volumeControl.uctrlChannelVolume23.Gain = Gain23
                volumeControl.uctrlChannelVolume24.Gain = Gain24
            Next
            XtraMessageBox.Show("Gains copied from first file completed")
        End If
    End Sub

    ''' <summary>
    ''' Maps the chosen output mode onto _BackUpParentFolder and mirrors it into
    ''' gVolumeBackupLocation for code outside this form. It is skipped while _IsLoading is set, so
    ''' restoring saved settings does not trigger it.
    ''' </summary>
    Private Sub cboOutputFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOutputFiles.SelectedIndexChanged

        If Not _IsLoading Then
            Dim sSelectedItem As String = cboOutputFiles.Text.Trim

            Select Case sSelectedItem
                Case "Overwrite Source Files"
                    ' An empty folder value stands for writing back over the source files.
                    _BackUpParentFolder = ""
                Case "Remix Folder (under Source)"
                    ' This marker value asks for a remix folder under each source folder, rather
                    ' than naming a real path.
                    _BackUpParentFolder = "#REMIXED#"
                Case "User Defined Folder"
                    If Not txtDestination.Text.Trim = "" Then
                        ' The typed path is only accepted if the directory exists. Otherwise the
                        ' placeholder text is stored, and no message is shown in that case.
                        If Directory.Exists(txtDestination.Text.Trim) Then
                            _BackUpParentFolder = txtDestination.Text.Trim
                        Else
                            _BackUpParentFolder = "Not Output Folder Selected"
                        End If
                    Else
                        _BackUpParentFolder = "Not Output Folder Selected"
                        XtraMessageBox.Show("No User Defined Output Folder selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

            End Select
            ' Any text that matches none of the three cases leaves _BackUpParentFolder as it was,
            ' and that earlier value is still copied into the global.
            gVolumeBackupLocation = _BackUpParentFolder
        End If

    End Sub

    ''' <summary>
    ''' Keeps the backup location in step while the user types or browses. Only a non-empty path to
    ''' an existing directory replaces the current value, so partial typing leaves the previous
    ''' folder in place.
    ''' </summary>
    Private Sub txtDestination_EditValueChanged(sender As Object, e As EventArgs) Handles txtDestination.EditValueChanged

        If Not _IsLoading Then
            Try
                If Not txtDestination.Text.Trim = "" Then
                    If Directory.Exists(txtDestination.Text.Trim) Then
                        _BackUpParentFolder = txtDestination.Text.Trim
                        gVolumeBackupLocation = _BackUpParentFolder
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves the form layout first, then the target, limiter and output settings. Persist is called
    ''' outside the Try, so any keys written before a failed Write are still saved.
    ''' </summary>
    Private Sub frmChannelVolume_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ConfigManager.WriteFormSettings(Me)
        Try
            ' GetString converts each spin value for storage. The rear spin is stored under the
            ' key "ChannelVolSideTarget".
            ConfigManager.Write("ChannelVolFrontTarget", GetString(spinFrontTarget.Value))
            ConfigManager.Write("ChannelVolCTarget", GetString(spinCentreTarget.Value))
            ConfigManager.Write("ChannelVolLFETarget", GetString(spinLFETarget.Value))
            ConfigManager.Write("ChannelVolSideTarget", GetString(spinRearTarget.Value))
            ConfigManager.Write("ChannelVolIndChannels", _UseIndividualChannelTargets)
            ' Both the output-mode text and the destination folder are saved, so the next load can
            ' restore the combo box and the text box together.
            ConfigManager.Write("LastVolOutputFileLoc", cboOutputFiles.Text.Trim)
            ConfigManager.Write("LastVolumeOutputFolder", txtDestination.Text.Trim)

            ConfigManager.Write("ChannelVolApplyLimiter", _ApplyLimiter)
            ConfigManager.Write("ChannelVolLimiterMode", _LimiterMode)
            ConfigManager.Write("ChannelVolLimiterTarget", GetString(spinLimiterTarget.Value))

            ConfigManager.Write("ChannelNormTarget", GetString(spinNormaliseTarget.Value))

        Catch ex As Exception
            XtraMessageBox.Show("Error: " + ex.Message)
        End Try

        ConfigManager.Persist()

    End Sub

    ''' <summary>
    ''' Resets the form to an empty state: it removes every file's control, hides the DR result, and
    ''' stops any channel playback process still running.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click

        Dim numFiles As Integer = mVolumeControls.Length

        Try
            ' Each control is hidden before it is removed from the form's Controls collection. If
            ' an exception occurs part way through, it ends the loop and is ignored.
            For Each volControl As Control In mVolumeControls
                volControl.Visible = False
                Me.Controls.Remove(volControl)
            Next
        Catch ex As Exception

        End Try

        ' An empty array rather than Nothing, so later For Each loops over mVolumeControls simply
        ' do nothing.
        mVolumeControls = {}

        lblDR.Visible = False
        Invalidate()
        ' Run after the array is emptied, so enable states are worked out for the no-files case.
        EnableDisableControls()

        ' kill any channel play that might be still going on
        Try
            ' Playback processes are found by the name stored in gLastChannelPlayProcessName.
            ' Every process with that name is killed, not just one started by this form.
            Dim channelPlay() As Process = Process.GetProcessesByName(gLastChannelPlayProcessName)
            For Each fproc As Process In channelPlay
                ' Each kill has its own Try, so a process that has already exited or cannot be
                ' stopped does not prevent the rest from being killed.
                Try
                    fproc.Kill()
                    ' Blocks until the process has really exited, so the files it was playing are
                    ' released before the user loads new ones.
                    fproc.WaitForExit()
                Catch exKill As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Re-arranges the per-file controls whenever the window size changes.
    ''' </summary>
    Private Sub frmChannelVolume_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        LayoutControls()
    End Sub

    ''' <summary>
    ''' Sends the four target spins to every file, along with the individual-channel flag. The
    ''' targets are applied when at least one of them is non-zero. If all four are 0, only the
    ''' warning is shown.
    ''' </summary>
    Private Sub btnApplyTargets_Click(sender As Object, e As EventArgs) Handles btnApplyTargets.Click

        If spinFrontTarget.Value <> 0 Or spinCentreTarget.Value <> 0 Or spinLFETarget.Value <> 0 Or spinRearTarget.Value <> 0 Then
            For Each channelControl As uctrlChannelVolumes In mVolumeControls
                channelControl.SetGainTargets(spinFrontTarget.Value, spinCentreTarget.Value, spinLFETarget.Value, spinRearTarget.Value, _UseIndividualChannelTargets)
            Next
            ' Repaints the form so the new gain targets are drawn.
            Invalidate()
        Else
            XtraMessageBox.Show("Only Targets < 0 can be applied", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Passes the normalisation target in the first target slot and 1 in the other three, together
    ''' with the same individual-channel flag used by btnApplyTargets.
    ''' </summary>
    Private Sub btnCalcNormalisation_Click(sender As Object, e As EventArgs) Handles btnCalcNormalisation.Click
        For Each channelControl As uctrlChannelVolumes In mVolumeControls
            channelControl.SetGainTargets(spinNormaliseTarget.Value, 1, 1, 1, _UseIndividualChannelTargets)
        Next
    End Sub

    ''' <summary>
    ''' Stores the front/rear disparity limit on each file's control, then runs that control's rear
    ''' balance check with the same value.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles btnDisparityCheck.Click
        For Each channelControl As uctrlChannelVolumes In mVolumeControls
            channelControl.CheckDifference = spinFRDisparity.Value
            channelControl.CheckRearBalance(spinFRDisparity.Value)
        Next
    End Sub

    Private Sub chkTargetIndividualChannels_CheckedChanged(sender As Object, e As EventArgs) Handles chkTargetIndividualChannels.CheckedChanged
        ' Only updates the flag. It takes effect the next time targets or normalisation are
        ' applied.
        _UseIndividualChannelTargets = chkTargetIndividualChannels.Checked
    End Sub

    ''' <summary>
    ''' Shows the copy cursor only for a file-list drag. Any other data type is refused with
    ''' DragDropEffects.None.
    ''' </summary>
    Private Sub XtraScrollableControl1_DragOver(sender As Object, e As DragEventArgs) Handles XtraScrollableControl1.DragOver

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick the output folder, starting from the last used folder if it still exists.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            If _LastOutputFolder <> "" Then
                If Directory.Exists(_LastOutputFolder) Then
                    ' A stale or deleted remembered folder is ignored, and the dialog opens at its
                    ' default position under My Computer.
                    XtraFolderBrowserDialog1.SelectedPath = _LastOutputFolder
                End If
            End If
            Dim dlgResult As DialogResult = XtraFolderBrowserDialog1.ShowDialog(Me)
            If dlgResult = DialogResult.OK Then
                Dim DirInfo As New IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                ' DirectoryInfo.FullName normalises the chosen path before it is remembered.
                _LastOutputFolder = DirInfo.FullName
                ' Setting the text fires txtDestination_EditValueChanged, which updates
                ' _BackUpParentFolder and gVolumeBackupLocation when the form is not loading.
                txtDestination.Text = _LastOutputFolder
                ' This is saved straight away under "LastRemixOutputFolder", separately from the
                ' "LastVolumeOutputFolder" key written when the form closes.
                ConfigManager.Write("LastRemixOutputFolder", _LastOutputFolder)
                ConfigManager.Persist()
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the limiter on or off, mirrors the flag into gApplyVolumeLimiter, and enables the
    ''' three mode checkboxes only while the limiter is on.
    ''' </summary>
    Private Sub chkApplyLimiter_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyLimiter.CheckedChanged

        _ApplyLimiter = chkApplyLimiter.Checked
        gApplyVolumeLimiter = _ApplyLimiter

        chkLimiterOptionUseMin.Enabled = _ApplyLimiter
        chkLimiterOptionUseAve.Enabled = _ApplyLimiter
        chkLimiterOptionUseUserDefined.Enabled = _ApplyLimiter
        If _ApplyLimiter Then
            ' Restores the tick that matches the stored mode. Setting each Checked value fires
            ' that checkbox's handler, which re-applies the same mode. Any value other than 1, 2
            ' or 3 leaves the boxes and the spin as they were.
            Select Case _LimiterMode
                Case 1
                    chkLimiterOptionUseMin.Checked = True
                    chkLimiterOptionUseAve.Checked = False
                    chkLimiterOptionUseUserDefined.Checked = False
                    spinLimiterTarget.Enabled = False
                Case 2
                    chkLimiterOptionUseMin.Checked = False
                    chkLimiterOptionUseAve.Checked = True
                    chkLimiterOptionUseUserDefined.Checked = False
                    spinLimiterTarget.Enabled = False
                Case 3
                    chkLimiterOptionUseMin.Checked = False
                    chkLimiterOptionUseAve.Checked = False
                    chkLimiterOptionUseUserDefined.Checked = True
                    ' Only mode 3 (user defined) lets the user edit the limiter target.
                    spinLimiterTarget.Enabled = True
            End Select
        Else
            ' With the limiter off, the target spin is always disabled, whatever mode is stored.
            spinLimiterTarget.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Mode 1. Unticking this box does nothing here, so _LimiterMode keeps its last value even when
    ''' no box is ticked.
    ''' </summary>
    Private Sub chkLimiterOptionUseMin_CheckedChanged(sender As Object, e As EventArgs) Handles chkLimiterOptionUseMin.CheckedChanged
        'Checkboxes behave like radio buttons so we must insure only one is set at any one time.
        'The first Click will trigger this as the Min option is checked and the Average is not checked
        ' so the seccond then cvause the  change and the first function to fire....

        If chkLimiterOptionUseMin.Checked Then
            ' The form field and the shared gLimiterMode are always set together, so the limiter
            ' code and the saved setting agree.
            _LimiterMode = 1
            gLimiterMode = 1

            'Below statements trigger the other CheckedChanged functions so make sure the sequence of operations set the others false an then set this checkbox Checked = True
            chkLimiterOptionUseAve.Checked = False
            ' Clearing the user-defined box fires its handler, which also disables the target
            ' spin. The explicit disable below makes sure of it.
            chkLimiterOptionUseUserDefined.Checked = False
            spinLimiterTarget.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mode 2 works the same way as mode 1. Unticking leaves the stored mode unchanged.
    ''' </summary>
    Private Sub chkLimiterOptionUseAve_CheckedChanged(sender As Object, e As EventArgs) Handles chkLimiterOptionUseAve.CheckedChanged
        'Checkboxes behave like radio buttons so we must insure only one is set at any one time.
        'The first Click will trigger this as the Min option is checked and the Average is not checked
        ' so the seccond then cvause the  change and the first function to fire....

        If chkLimiterOptionUseAve.Checked Then
            _LimiterMode = 2
            gLimiterMode = 2

            'Below statements trigger the other CheckedChanged functions so make sure the sequence of operations set the others false an then set this checkbox Checked = True
            chkLimiterOptionUseMin.Checked = False
            ' Clearing the other boxes fires their handlers with Checked False. In the min and
            ' average handlers that does nothing, so the events do not bounce back.
            chkLimiterOptionUseUserDefined.Checked = False
            spinLimiterTarget.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mode 3. Unlike the other two handlers, this one also controls the target spin when it is
    ''' unticked.
    ''' </summary>
    Private Sub chkLimiterOptionUseUserDefined_CheckedChanged(sender As Object, e As EventArgs) Handles chkLimiterOptionUseUserDefined.CheckedChanged

        If chkLimiterOptionUseUserDefined.Checked Then
            _LimiterMode = 3
            gLimiterMode = 3

            'Below statements trigger the other CheckedChanged functions so make sure the sequence of operations set the others false an then set this checkbox Checked = True
            chkLimiterOptionUseMin.Checked = False
            chkLimiterOptionUseAve.Checked = False
        End If
        ' The spin is editable exactly while this box is ticked, including when it has just been
        ' cleared by another mode's handler.
        spinLimiterTarget.Enabled = chkLimiterOptionUseUserDefined.Checked
    End Sub

    Private Sub spinLimiterTarget_EditValueChanged(sender As Object, e As EventArgs) Handles spinLimiterTarget.EditValueChanged
        ' Pushed to the shared value on every edit, so the limiter always sees the current user
        ' target without a save step.
        gLimiterUserTarget = spinLimiterTarget.Value
    End Sub

    ''' <summary>
    ''' Opens the DR report that sits in the same folder as the first loaded file. If the report is
    ''' not there yet, it is generated first.
    ''' </summary>
    Private Sub lblDR_DoubleClick(sender As Object, e As EventArgs) Handles lblDR.DoubleClick
        Dim DRFilePath As String = ""
        Dim OpenThisFileName As String = ""

        Try
            ' This throws when no files are loaded, and the exception is reported by the Catch
            ' below.
            Dim channelControl As uctrlChannelVolumes = mVolumeControls(0)
            OpenThisFileName = channelControl.FileName
            Dim fInfo As FileInfo = New FileInfo(OpenThisFileName)
            DRFilePath = Path.Combine(fInfo.DirectoryName, "mmh_dr.txt")
            If Not File.Exists(DRFilePath) Then
                ' CreateDRFileForAlbum handles its own errors, so the check below is run again
                ' rather than assuming the file now exists.
                CreateDRFileForAlbum()
            End If

            If File.Exists(DRFilePath) Then
                ' Opens the report with the Windows Notepad process.
                Process.Start("Notepad.exe", DRFilePath) 'Open in external app - Notepad here
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error opening DR file: " + DRFilePath + ControlChars.NewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the DR report for the folder of the first loaded file from every loaded file. It
    ''' returns quietly when nothing is loaded.
    ''' </summary>
    Private Sub CreateDRFileForAlbum()
        Dim DRFilePath As String = ""
        Dim artistName As String = ""
        Dim albumName As String = ""

        If mVolumeControls.Count = 0 Then Exit Sub
        Try
            Dim codec As String
            Dim InputFileName As String = mVolumeControls(0).FileName
            Dim fInfo As FileInfo = New FileInfo(InputFileName)
            Dim DirName As String = fInfo.DirectoryName
            ' The folder's timestamp is captured before the report is written, so it can be put
            ' back afterwards.
            Dim lastWriteTime As DateTime = fInfo.Directory.LastWriteTime
            DRFilePath = Path.Combine(DirName, "mmh_dr.txt")
            Dim ext As String = fInfo.Extension.ToLower
            ' Common extensions are mapped directly to a codec label. Any other extension asks
            ' GetDefaultAudioStreamCodec to read the codec from the file itself.
            Select Case ext
                Case ".flac"
                    codec = "FLAC"
                Case ".dsf"
                    codec = "DSF"
                Case ".wav"
                    codec = "WAVE"
                Case Else
                    codec = GetDefaultAudioStreamCodec(InputFileName)
            End Select
            ' assume all files in a folder are for the same artist and album
            GetArtistAndAlbumName(InputFileName, artistName, albumName)

            ' The old report is removed so the appends below start from an empty file.
            ' WriteHeaderToDRFile deletes it again as well.
            If File.Exists(DRFilePath) Then File.Delete(DRFilePath)
            WriteHeaderToDRFile(DRFilePath, artistName, albumName)
            WriteTracksToDRFile(DRFilePath)
            ' The footer takes the file count, the summary DR text shown in lblDR, and the first
            ' file's sample rate, channels, bit depth and bit rate, as the format of the whole
            ' album.
            WriteFooterToDRFile(DRFilePath, mVolumeControls.Count, lblDR.Text, mVolumeControls(0).Samplerate, mVolumeControls(0).NumberOfChannels, mVolumeControls(0).BitDepth, mVolumeControls(0).BitRate, codec)

            If gSaveChannelLevelsToDRFile Then
                ' Per-channel statistics go after the footer, and only when
                ' gSaveChannelLevelsToDRFile is set.
                WriteTracksLevelsToDRFile(DRFilePath)
            End If
            ' Restoring the folder's last-write time means creating the report does not make the
            ' folder look modified.
            fInfo.Directory.LastWriteTime = lastWriteTime

        Catch ex As Exception
            XtraMessageBox.Show("Error in Exporting DR file: " + DRFilePath + ControlChars.NewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new report file containing the title line, the log date, the Analyzed artist/album
    ''' line and the column headings. The separator lines are 80 dashes wide.
    ''' </summary>
    Private Sub WriteHeaderToDRFile(pDRFileName As String, pArtist As String, pAlbum As String)

        'let's write the headers into the DR file
        Try
            If File.Exists(pDRFileName) Then
                File.Delete(pDRFileName)
            End If
            ' AppendText creates the file when it does not exist, so the Exists check below passes
            ' for a newly created file.
            Using sw As StreamWriter = File.AppendText(pDRFileName)
                If File.Exists(pDRFileName) Then
                    sw.Write("foobar2000 1.6.6 / Dynamic Range Meter 1.1.1 compatible (Music Media Helper)")
                    sw.Write(Environment.NewLine)
                    ' The date is built from numeric parts without zero padding, so a single-digit
                    ' month or day is written as one digit.
                    sw.Write("log date: " + Now.Year.ToString + "-" + Now.Month.ToString + "-" + Now.Day.ToString)
                    sw.Write(Environment.NewLine)
                    sw.Write(Environment.NewLine)
                    sw.Write("--------------------------------------------------------------------------------")
                    sw.Write(Environment.NewLine)
                    sw.Write("Analyzed: " + pArtist + " / " + pAlbum)
                    sw.Write(Environment.NewLine)
                    sw.Write("--------------------------------------------------------------------------------")
                    sw.Write(Environment.NewLine)
                    sw.Write(Environment.NewLine)
                    ' These column headings line up with the widths used in WriteTracksToDRFile:
                    ' DR in 6 characters, Peak and RMS in 12 each, and Duration in 10.
                    sw.Write("DR         Peak         RMS     Duration Track")
                    sw.Write(Environment.NewLine)
                    sw.Write("--------------------------------------------------------------------------------")
                    sw.Write(Environment.NewLine)
                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteHeaderToDRFile: " + pDRFileName + ControlChars.NewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one row per loaded file, in the order of mVolumeControls, after the header.
    ''' </summary>
    Private Sub WriteTracksToDRFile(pDRFileName As String)

        'let's write the tracks into the DR file
        Dim cultureUS As New CultureInfo("en-US")
        Try
            Using sw As StreamWriter = File.AppendText(pDRFileName)

                If File.Exists(pDRFileName) Then

                    For Each channelControl As uctrlChannelVolumes In mVolumeControls

                        ' The DR is rounded to a whole number with halves going away from zero.
                        ' For example, 11.5 becomes "DR12" and 11.49 becomes "DR11".
                        Dim currentTrackDR As String = "DR" + Math.Round(channelControl.DR, MidpointRounding.AwayFromZero).ToString
                        ' The peak is rounded to two places, halves away from zero, so -0.125
                        ' becomes "-0.13". A comma decimal separator from the current culture is
                        ' turned into a dot.
                        Dim currentTrackPeak As String = (Math.Round(channelControl.OverallPeak, 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") + " dB"
                        Dim currentTrackRMS As String = (Math.Round(channelControl.OverallRMS, 2, MidpointRounding.AwayFromZero).ToString("0.00").Replace(",", ".") + " dB")

                        ' DR is left-aligned and cut to 6 characters. Peak, RMS and duration are
                        ' right-aligned in 12, 12 and 10 characters but never cut. The file name
                        ' follows after one space.
                        sw.Write(FixedLengthStringL(currentTrackDR, 6) +
                                 FixedLengthStringR(currentTrackPeak, 12) +
                                 FixedLengthStringR(currentTrackRMS, 12) +
                                 FixedLengthStringR(channelControl.Duration, 10) + " " + channelControl.FileNameOnlyNoPath.Replace(". ", "-"))
                        sw.Write(Environment.NewLine)
                    Next

                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTracksToDRFile: " + pDRFileName + ControlChars.NewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a statistics block for each file: its name, duration and DR, then a table with one
    ''' column per channel and rows for Peak Value, Avg RMS and DR channel.
    ''' </summary>
    Private Sub WriteTracksLevelsToDRFile(pDRFileName As String)

        'let's write the track dynamic and dc values into the DR file

        Dim cultureUS As New CultureInfo("en-US")

        Try
            Using sw As StreamWriter = File.AppendText(pDRFileName)

                If File.Exists(pDRFileName) Then

                    For Each channelControl As uctrlChannelVolumes In mVolumeControls
                        sw.Write("--------------------------------------------------------------------------------")
                        sw.Write(Environment.NewLine)
                        sw.Write("Statistics for: " + channelControl.FileNameOnlyNoPath)
                        sw.Write(Environment.NewLine)
                        sw.Write("Duration:       " + channelControl.Duration)
                        sw.Write(Environment.NewLine)
                        sw.Write("Dynamic Range:  " + "DR" + Math.Round(channelControl.DR, MidpointRounding.AwayFromZero).ToString)
                        sw.Write(Environment.NewLine)
                        sw.Write(Environment.NewLine)
                        ' Twelve spaces match the 12-character row labels below, so each "Channel
                        ' n" heading sits over its 13-character value column.
                        sw.Write("            ")
                        'headings -channel1, channel 2,  etc
                        For col As Integer = 1 To channelControl.NumberOfChannels
                            sw.Write(FixedLengthStringR("Channel " + col.ToString, 13))
                        Next
                        sw.Write(Environment.NewLine)
                        'Columns to the first column item 
                        sw.Write(FixedLengthStringL("Peak Value:", 12))
                        For col As Integer = 1 To channelControl.NumberOfChannels
                            ' Channels are fetched by their 1-based number, up to this file's own
                            ' NumberOfChannels, so files with different channel counts produce
                            ' tables of different widths.
                            Dim channelDataRow As uctrlChannelVolume = channelControl.GetChannelControl(col)
                            ' GetDecimal converts the channel's stored peak before rounding. The
                            ' rounding and comma-to-dot formatting are the same as on the track
                            ' rows.
                            Dim currentTrackPeak As String = (Math.Round(GetDecimal(channelDataRow.Peak), 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") + " dB"
                            sw.Write(FixedLengthStringR(currentTrackPeak, 13))
                        Next
                        sw.Write(Environment.NewLine)
                        sw.Write(FixedLengthStringL("Avg RMS:", 12))
                        For col As Integer = 1 To channelControl.NumberOfChannels
                            Dim channelDataRow As uctrlChannelVolume = channelControl.GetChannelControl(col)
                            Dim currentTrackRMS As String = (Math.Round(GetDecimal(channelDataRow.RMS), 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") + " dB"
                            sw.Write(FixedLengthStringR(currentTrackRMS, 13))
                        Next
                        sw.Write(Environment.NewLine)
                        sw.Write(FixedLengthStringL("DR channel:", 12))

                        For col As Integer = 1 To channelControl.NumberOfChannels
                            Dim channelDataRow As uctrlChannelVolume = channelControl.GetChannelControl(col)
                            Dim currentTrackDR As String = ""
                            ' A channel DR is printed only when it is between 0 and 30 (exclusive)
                            ' and the channel peak is above -30 dB. For example, DR 8.4 with a
                            ' peak of -0.5 gives "DR8", while the same DR with a peak of -40
                            ' leaves the cell blank.
                            If channelDataRow.DR > 0 And channelDataRow.DR < 30 And GetDecimal(channelDataRow.Peak) > -30 Then
                                currentTrackDR = "DR" + Math.Round(channelDataRow.DR, MidpointRounding.AwayFromZero).ToString
                            Else
                                currentTrackDR = ""
                            End If

                            sw.Write(FixedLengthStringR(currentTrackDR, 13))
                        Next
                        sw.Write(Environment.NewLine)
                    Next
                    ' One extra blank line is written after the last file's block.
                    sw.Write(Environment.NewLine)
                End If
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTracksLevelsToDRFile: " + pDRFileName + ControlChars.NewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Pads or truncates to exactly pLength characters, left-aligned. For example, "DR9" at width 6
    ''' becomes "DR9   ", and "Peak Value:" at width 12 gains one space.
    ''' </summary>
    Private Function FixedLengthStringL(pIn As String, pLength As Integer) As String
        Return pIn.PadRight(pLength).Substring(0, pLength)
    End Function

    ''' <summary>
    ''' Right-aligns in pLength characters without ever truncating, so a value longer than pLength
    ''' is written whole and widens that row.
    ''' </summary>
    Private Function FixedLengthStringR(pIn As String, pLength As Integer) As String
        Return pIn.PadLeft(pLength)
    End Function

End Class
