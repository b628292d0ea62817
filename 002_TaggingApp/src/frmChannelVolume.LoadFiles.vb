' Loads audio files into per-file volume controls on the form, either from whole folders or from a
' file picker, and then computes DR values for them. Both paths follow the same sequence: create
' one control per file on the UI thread, lay the controls out, size the progress bar to the number
' of new controls, run one load task per new control with a processor-based concurrency limit,
' await them all, and then call CalculateDRforAllfiles. New controls are told apart from existing
' ones by the count of mVolumeControls taken before any are added. A separate routine appends a
' summary footer to a DR text file.
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports VelsaVo.modArray

Partial Public Class frmChannelVolume
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Appends a fixed-layout block of dashes, track count, DR value, format details and a line of
    ''' equals signs to the DR file. File.AppendText creates the file when it is missing, so the
    ''' file exists once the writer is open and the block is written. Errors are shown in a message
    ''' box and not rethrown, so the caller cannot tell whether the write succeeded.
    ''' </summary>
    Private Sub WriteFooterToDRFile(pDRFileName As String, pNoOfTracks As String, pDR As String, pSampeRate As String, pChannels As String, pBits As String, pBitrate As String, pCodec As String)
        Try
            Using sw As System.IO.StreamWriter = System.IO.File.AppendText(pDRFileName)
                If System.IO.File.Exists(pDRFileName) Then
                    sw.Write("--------------------------------------------------------------------------------")
                    sw.Write(System.Environment.NewLine)
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Number of tracks:  " & pNoOfTracks)
                    sw.Write(System.Environment.NewLine)
                    ' Every colon is removed from the DR text, so a value passed as "DR:12" is
                    ' written as "DR12".
                    sw.Write("Official DR value: " & pDR.Replace(":", ""))
                    sw.Write(System.Environment.NewLine)
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Samplerate:        " & pSampeRate & " Hz")
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Channels:          " & pChannels)
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Bits per sample:   " & pBits)
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Bitrate:           " & pBitrate & " kbps")
                    sw.Write(System.Environment.NewLine)
                    sw.Write("Codec:             " & pCodec)
                    sw.Write(System.Environment.NewLine)
                    sw.Write("================================================================================")
                    sw.Write(System.Environment.NewLine)
                    sw.Write(System.Environment.NewLine)
                End If

            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteFooterToDRFile: " & pDRFileName & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the preferences dialog modally with this form as owner, so this handler waits until
    ''' the dialog is closed.
    ''' </summary>
    Private Sub Preferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

        Dim volumePreferences As New frmChannelVolumePreferences
        volumePreferences.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Returns True when the folder exists and enumeration, loading and DR calculation all
    ''' complete; otherwise it returns False after showing a message.
    ''' </summary>
    Public Async Function LoadFilesForFolderName(pFolderName As String) As Task(Of Boolean)

        Me._NoOfFilesLoading = 0
        Dim lCount As Integer = 0
        ' Snapshot of how many controls existed before this call. Controls beyond this count are
        ' the ones this call creates, and only they are loaded and counted by the progress bar.
        lCount = Me.mVolumeControls.Count

        If Not System.IO.Directory.Exists(pFolderName) Then
            XtraMessageBox.Show("Error: Folder does not exist: " & vbNewLine & pFolderName, "Error")
            Return False
        End If

        Dim lDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(pFolderName)
        Dim lFile As System.IO.FileInfo
        Dim lFileVolume As uctrlChannelVolumes
        Dim lExtension As String
        Dim lResult As Boolean = True

        Try

            ' GetFiles without a SearchOption reads only the top level of the folder, and the
            ' files are ordered by name with OrderByNatural before controls are created.
            For Each lFile In lDirInfo.GetFiles("*.*").OrderByNatural(Function(x) x.Name)

                System.Windows.Forms.Application.DoEvents()

                ' The supported-types list is searched for "*" plus the lowercased extension plus
                ' a space, with a space appended to the list so its last entry also matches. For
                ' example, ".WAV" gives "*.wav ", which matches an entry "*.wav" but not "*.wave".
                ' Entries in the list must therefore be lowercase and space-separated.
                lExtension = lFile.Extension

                ' Create control and add to UI thread
                If (Me.mSupportedFileMediaTypesForProcessing & " ").Contains("*" & lExtension.ToLower & " ") = True Then

                    System.Windows.Forms.Application.DoEvents()

                    lFileVolume = Me.AddNewFileVolumeControl()
                    lFileVolume.FileName = lFile.FullName

                    AddHandler lFileVolume.ChannelPlayStarted, AddressOf ChannelPlayer_StartedToPlay

                    ' The disparity spinner sets the difference threshold for each new control,
                    ' and zero or negative values become 0.0.
                    If Me.spinFRDisparity.Value > 0 Then lFileVolume.CheckDifference = Me.spinFRDisparity.Value Else lFileVolume.CheckDifference = 0.0

                End If
            Next

            ' Continue on the UI thread
            Me.LayoutControls()
            With Me.ProgressBarControl1
                .Properties.Minimum = 0
                ' For example, with 5 controls already present and 12 matching files added, the
                ' maximum is 17 - 5 = 12.
                .Properties.Maximum = Me.mVolumeControls.Count - lCount
                .EditValue = 0
                .Visible = True
            End With

            ' Then, parallelize the FileVolume without UI Controls

            Dim cores As Integer = System.Environment.ProcessorCount
            ' Concurrency limit by processor count: 1 to 3 gives 2, 4 to 5 gives 4, 6 to 7 gives
            ' 6, 8 to 15 gives 8, and 16 or more gives 12. For example, 12 processors gives 8.
            Dim maxConcurrent As Integer = 2
            If cores >= 4 Then maxConcurrent = 4
            If cores >= 6 Then maxConcurrent = 6
            If cores >= 8 Then maxConcurrent = 8
            If cores >= 16 Then maxConcurrent = 12

            Dim loadTasks As New List(Of Task)()
            Dim semaphore As New System.Threading.SemaphoreSlim(maxConcurrent)

            Dim lCounter As Integer = 1
            For Each ctrl In Me.mVolumeControls

                ' lCounter is 1-based, so with lCount = 5 the first new control is at counter 6.
                If lCounter > lCount Then
                    ' Waiting before starting a task suspends this loop while the limit is
                    ' reached, so no more than maxConcurrent loads run at once.
                    Await semaphore.WaitAsync()

                    ' Each lambda captures its own ctrl, because a VB For Each loop gives lambdas
                    ' a fresh variable on each iteration.
                    loadTasks.Add(Task.Run(
                        Async Function()
                            Try
                                Await ctrl.LoadFileAsync()
                                ' The load runs on a thread-pool thread, so the progress bar
                                ' update is marshalled back to the UI thread with Invoke.
                                Me.Invoke(Sub()
                                              Me.ProgressBarControl1.Increment(1)
                                          End Sub)
                            Finally
                                ' Releasing in Finally returns the slot even when a load throws,
                                ' so the waiting loop can still start the remaining loads.
                                semaphore.Release()
                            End Try
                        End Function))
                End If

                lCounter += 1
            Next

            ' If any load throws, WhenAll rethrows. The DR calculation below is then skipped, and
            ' the Catch shows the message.
            Await Task.WhenAll(loadTasks)

            Me.ProgressBarControl1.Visible = False

            ' DR values are calculated only after every new file has finished loading.
            Await Me.CalculateDRforAllfiles()

        Catch ex As Exception

            XtraMessageBox.Show("Error: " & ex.Message)
            lResult = False

        End Try

        ' This is reached after any exception past the folder check, so the bar is hidden. False
        ' is returned when the folder is missing or an exception was caught.
        Me.ProgressBarControl1.Visible = False

        ' Runs on both the success path and the failure path that follows a caught exception.
        Me.EnableDisableControls()

        Return lResult

    End Function

    ''' <summary>
    ''' Lets the user pick several folders and loads them one after another. Each folder's load and
    ''' DR calculation are awaited before the next folder starts.
    ''' </summary>
    Private Async Sub btnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddFolderFiles.Click
        Dim lParentFolderPath As String = ""

        Try

            Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
            Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Compact

            Me._LastFolderSelected = GetInitialDirectory(Me._LastFolderSelected)
            If Me._LastFolderSelected <> "" Then Me.XtraFolderBrowserDialog1.SelectedPath = Me._LastFolderSelected
            Me.XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
            Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Compact
            Me.XtraFolderBrowserDialog1.Multiselect = True
            If Me.XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                ' The Boolean result of each folder load is not checked, so a failed folder does
                ' not stop the remaining ones.
                For Each lParentFolderPath In Me.XtraFolderBrowserDialog1.SelectedPaths

                    Dim lDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(lParentFolderPath)
                    Me._LastFolderSelected = lDirInfo.FullName
                    Await Me.LoadFilesForFolderName(Me._LastFolderSelected)
                Next

                ' With one folder selected, that folder is saved. With several, the saved value
                ' comes from GetInitialDirectory applied to the last folder path with
                ' "ForceParentDir" appended.
                If Me.XtraFolderBrowserDialog1.SelectedPaths.Count = 1 Then
                    Me.ConfigManager.Write("LastVolumeFolder", Me._LastFolderSelected)
                    Me.ConfigManager.Persist()
                ElseIf Me.XtraFolderBrowserDialog1.SelectedPaths.Count > 1 Then
                    Me.ConfigManager.Write("LastVolumeFolder", GetInitialDirectory(Me._LastFolderSelected & "ForceParentDir"))
                    Me.ConfigManager.Persist()
                End If
            End If

            ' Multiselect is turned back off after the dialog. This line is skipped if an
            ' exception occurs earlier, and the next click sets it again in either case.
            Me.XtraFolderBrowserDialog1.Multiselect = False

        Catch ex As Exception

            XtraMessageBox.Show("Error: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same create, lay out, load in parallel and calculate DR sequence as folder loading,
    ''' but for files chosen in an open dialog. Here the only filtering is the dialog's filter, not
    ''' the supported-types list.
    ''' </summary>
    Private Async Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click

        Dim lFileVolume As uctrlChannelVolumes

        Try

            ' The first filter entry combines all accepted types, and FLAC-only and WAV-only
            ' entries follow.
            Me.XtraAddFilesDialog.Filter = "Music Files (*.flac;*.wav;*.w64;*.wv;*.dsf;*.m4a;*.mka;*.mkv;*.mp4)|*.FLAC;*.WAV;*.W64;*.WV;*.DSF;*.M4A;*.MKA;*.MKV;*.MP4|FLAC Files (*.flac)|*.FLAC|WAV Files (*.wav)|*.WAV"

            Dim lLastFileCount As Integer = 0
            lLastFileCount = Me.mVolumeControls.Count
            Me._LastFolderSelected = GetInitialDirectory(Me._LastFolderSelected)
            If Me._LastFolderSelected <> "" Then Me.XtraAddFilesDialog.InitialDirectory = Me._LastFolderSelected

            If Me.XtraAddFilesDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                If Me.XtraAddFilesDialog.FileNames.Count > 0 Then

                    ' FileName is the first selected file. Its directory is saved as the last
                    ' folder before any file is loaded.
                    Dim lFileInfo As New System.IO.FileInfo(Me.XtraAddFilesDialog.FileName)
                    Me._LastFolderSelected = lFileInfo.DirectoryName
                    Me.ConfigManager.Write("LastVolumeFolder", Me._LastFolderSelected)
                    Me.ConfigManager.Persist()

                    ' Set to the number of picked files, whereas folder loading resets it to 0.
                    Me._NoOfFilesLoading = Me.XtraAddFilesDialog.FileNames.Count

                    ' First add all UI controls synchronously or collect them

                    For Each lFileName In Me.XtraAddFilesDialog.FileNames

                        Dim lFile As New System.IO.FileInfo(lFileName)

                        ' Create control and añadir al UI thread
                        lFileVolume = Me.AddNewFileVolumeControl()
                        lFileVolume.FileName = lFile.FullName

                        AddHandler lFileVolume.ChannelPlayStarted, AddressOf ChannelPlayer_StartedToPlay

                        If Me.spinFRDisparity.Value > 0 Then lFileVolume.CheckDifference = Me.spinFRDisparity.Value Else lFileVolume.CheckDifference = 0.0

                    Next

                    ' Continúa en UI thread
                    Me.LayoutControls()
                    With Me.ProgressBarControl1
                        .Properties.Minimum = 0
                        ' Counts only the controls added by this selection, using the snapshot
                        ' taken before the dialog opened.
                        .Properties.Maximum = Me.mVolumeControls.Count - lLastFileCount
                        .EditValue = 0
                        .Visible = True
                    End With

                    ' Ahora paraleliza la carga usando semaphoreslim

                    Dim cores As Integer = System.Environment.ProcessorCount
                    Dim maxConcurrent As Integer = 2
                    If cores >= 4 Then maxConcurrent = 4
                    If cores >= 6 Then maxConcurrent = 6
                    If cores >= 8 Then maxConcurrent = 8
                    If cores >= 16 Then maxConcurrent = 12

                    Dim loadTasks As New List(Of Task)()
                    Dim semaphore As New System.Threading.SemaphoreSlim(maxConcurrent)

                    Dim lCounter As Integer = 1
                    For Each ctrl In Me.mVolumeControls

                        If lCounter > lLastFileCount Then
                            ' This uses the same throttle as folder loading: the loop waits here
                            ' while maxConcurrent loads are running.
                            Await semaphore.WaitAsync()

                            loadTasks.Add(Task.Run(Async Function()
                                                       Try
                                                           Await ctrl.LoadFileAsync()
                                                           Me.Invoke(Sub()
                                                                         Me.ProgressBarControl1.Increment(1)
                                                                     End Sub)
                                                       Finally
                                                           ' Frees the slot even when LoadFileAsync throws, so
                                                           ' the other loads can proceed until WhenAll
                                                           ' rethrows.
                                                           semaphore.Release()
                                                       End Try
                                                   End Function))
                        End If

                        lCounter += 1
                    Next

                    Await Task.WhenAll(loadTasks)

                    Me.ProgressBarControl1.Visible = False

                    ' Runs after every picked file has loaded.
                    Await Me.CalculateDRforAllfiles()

                End If

                ' Runs only when the dialog returns OK. A cancelled dialog or a caught exception
                ' leaves the control states unchanged.
                Me.EnableDisableControls()

            End If

        Catch ex As Exception

            ' Shows errors from control creation, loading or DR calculation. The progress bar is
            ' not hidden on this path.
            XtraMessageBox.Show("Error: " & ex.Message)

        End Try


    End Sub

End Class
