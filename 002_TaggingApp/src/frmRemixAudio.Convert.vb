' Starts a batch remix of the audio files queued in the grid. It first checks the invert-phase
' channel choice, the user-defined mapping and the output destination, then saves these choices to
' configuration. When the special option is checked, files run one at a time through
' DoSpecialRemixResampleReencode; otherwise they run concurrently through DoRemixAsync, with at
' most _NoOfProcessors files at once. Both paths copy the grid rows first, read compression and
' resample rate from the form, use mStopProcessing for cancellation and
' _ConversionListBeingProcessed while busy, and report the elapsed time. The click handler sets
' _ChannelsSelectedToInvert, _BackUpParentFolder and _NoOfProcessors before either path starts.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.Utils.Diagram.Helpers
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ButtonsPanelControl
Imports DevExpress.XtraEditors.Controls
Imports MMHDatabase
Imports NAudio
Imports NAudio.CoreAudioApi
Imports TagLib.Riff
Imports TaggingApp.clsAppDatabase

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        If GridView1.DataRowCount = 0 Then
            XtraMessageBox.Show("No music files added to the queue", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Reset on every click so no channel tags remain from a previous run; when the option is
        ' unchecked it stays empty.
        _ChannelsSelectedToInvert = ""
        If chkInvertChannelPhase.Checked = True Then
            'Get the user channel choices (for Invert Phase)
            Dim ListBoxItem As CheckedListBoxItem
            For Each ListBoxItem In chkComboChannels.Properties.Items
                If ListBoxItem.CheckState = CheckState.Checked Then
                    ' Tags of the checked items are joined in list order with no separator, so
                    ' checking the items tagged "1" and "3" gives "13".
                    _ChannelsSelectedToInvert = _ChannelsSelectedToInvert & ListBoxItem.Tag.ToString
                End If
            Next
            If _ChannelsSelectedToInvert = "" Then
                XtraMessageBox.Show("When Inverting Phase you must select at least " &
                                     "one Channel to invert", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        If ChkRemixUserDefined.Checked = True Then
            ' A zero input-channel count is the sign that no usable mapping has been loaded, so
            ' the run is refused.
            If _UserDefinedRemixNoOfInputChannels = 0 Then
                XtraMessageBox.Show("There's no User Defined channel mapping or current mapping not valid", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        'Get the output type and output folder (if there is one)
        Select Case cboOutputFiles.Text.Trim
            Case "Overwrite Source Files"
                ' An empty folder means results overwrite the sources, the "#REMIXED#" marker
                ' means a folder under each source, and anything else is the user's existing
                ' folder.
                _BackUpParentFolder = ""
            Case "Remix Folder (under Source)"
                _BackUpParentFolder = "#REMIXED#"
            Case "User Defined Folder"
                If Not txtDestination.Text.Trim = "" Then
                    If Directory.Exists(txtDestination.Text.Trim) Then
                        _BackUpParentFolder = txtDestination.Text.Trim
                    Else
                        XtraMessageBox.Show("User Defined Output Folder does not " &
                                             "exist: " & txtDestination.Text.Trim, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Else
                    'Warning that user hasn't selected user output folder
                    XtraMessageBox.Show("No User Defined Output Folder selected", "Warning",
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

            ' Any other combo text, including empty, stops the run before any settings are saved.
            Case Else
                'Warning that no output option is set
                _BackUpParentFolder = ""
                XtraMessageBox.Show("No Output (Remixed) Option is set", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
        End Select

        ' Strips one trailing backslash so later path building sees "D:\Out" rather than
        ' "D:\Out\".
        If _BackUpParentFolder.EndsWith("\") = True Then
            _BackUpParentFolder = _BackUpParentFolder.Substring(0, _BackUpParentFolder.Length - 1)
        End If

        'Save the user options
        ConfigManager.Write("LastOutputFileLoc", cboOutputFiles.Text.Trim)

        ' Saved even when the output option is not the user folder, so the last typed path is
        ' restored next time.
        ConfigManager.Write("LastRemixOutputFolder", txtDestination.Text.Trim)

        'Save the no. of processes
        _NoOfProcessors = SpinEditProcessors.Value
        ConfigManager.Write("RemixNoOfProcesses", _NoOfProcessors)

        'Save the UsesEAC flag
        ConfigManager.Write("UsesEAC", _UsesEAC3)

        ' Settings are persisted before conversion starts, so they are kept even if the conversion
        ' later throws.
        ConfigManager.Persist()

        Try
            If chkRemixSpecial.Checked = True Then
                Await DoNoParallelConversions()
            Else
                Await DoConversionsInParallel()
            End If
        Catch ex As Exception
            ' Either conversion path can throw; this restores the idle UI state that the path
            ' would normally restore at its end.
            _ConversionListBeingProcessed = False
            MarqueeProgressBarControl1.Visible = False
            btnConvert.Enabled = True
            btnStop.Enabled = False
            Me.Label1.Text = "Ready"
            XtraMessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Async Function DoNoParallelConversions() As Task(Of Integer)
        'Do no parallel (one at a time) conversions
        Dim Compression As Integer = -1

        Try
            ' Compression ends as 0 when the combo is empty, the parsed value otherwise, or stays
            ' -1 if parsing throws, since the empty Catch swallows the error.
            If cboCompression.Text.Trim = "" Then
                'No compression selected
                Compression = 0
            Else
                'Get Lossy OGG compression 0-10
                Compression = GetInt(cboCompression.Text)
            End If
        Catch ex As Exception

        End Try

        'Get the user selected resample Rate
        Dim strResampleRate As String = ""
        ' Turns a choice like "48 kHz" into "48000"; an empty choice stays empty and means each
        ' file keeps its own rate.
        strResampleRate = GetString(cboResampleRate.Text).Replace(" kHz", "000").Trim

        'For user cancel
        mStopProcessing = False
        btnStop.Enabled = True
        btnConvert.Enabled = False
        Label1.Text = "Processing..."
        ' Lets the form repaint and handle input before the loop starts.
        Application.DoEvents()

        MarqueeProgressBarControl1.Visible = True

        Dim StopWatch As New Stopwatch

        Dim convTimeTot As String = ""
        _ConversionListBeingProcessed = True

        StopWatch.Start()
        Label1.Text = "Processing..."
        Application.DoEvents()

        ' Rows are copied out first so the loop works on a fixed list rather than on the live grid
        ' view.
        Dim DataRows As New ArrayList
        Dim x As Integer

        For x = 0 To GridView1.DataRowCount - 1
            DataRows.Add(GridView1.GetDataRow(x))
        Next

        Dim NoOfFilesTotal As Integer = DataRows.Count
        Label1.Text = "Processing file: 1 of " & NoOfFilesTotal
        Application.DoEvents()

        For x = 0 To DataRows.Count - 1
            Dim dr As DataRow = DataRows(x)
            Application.DoEvents()

            Dim fullPath As String = ""
            Dim Channels As String = ""
            Dim SampleRate As String = ""
            Dim TargetResampleRate As String = ""

            With dr
                ' The full path is the row's folder joined with the file name plus its type, e.g.
                ' "C:\Music" and "Song" & ".flac" give "C:\Music\Song.flac".
                fullPath = Path.Combine(.Item("Folder"), .Item("MediaFileName") & .Item("Type"))

                Channels = GetString(.Item("Channels"))
                SampleRate = GetString(.Item("Rate"))
                'Decide which Resample Rate to use 
                If strResampleRate = "" Then
                    TargetResampleRate = SampleRate
                Else
                    TargetResampleRate = strResampleRate
                End If
            End With
            RaiseEvent UpdateLabel1("Processing file: " & x + 1 & " of " & GridView1.DataRowCount)
            Application.DoEvents()

            ' With _UsesEAC3 set, -1 is passed instead of the user's OGG compression value.
            If _UsesEAC3 = True Then
                Await DoSpecialRemixResampleReencode(fullPath, SampleRate, TargetResampleRate, Channels, -1)
            Else
                'Use user selected Lossy OGG Compression
                Await DoSpecialRemixResampleReencode(fullPath, SampleRate, TargetResampleRate, Channels, Compression)
            End If

            Application.DoEvents()

            'For user cancel
            If mStopProcessing = True Then
                ' x is the zero-based index of the file just finished, so adding one makes it a
                ' count: stopping after the third of five files (x = 2) reports "Completed 3 of
                ' 5". Without a stop the For loop leaves x equal to the row count.
                x += 1
                Exit For
            End If
        Next

        If GridView1.DataRowCount > 0 Then
            StopWatch.Stop()
            Dim elTime As TimeSpan = StopWatch.Elapsed
            ' Duration makes the span non-negative; "mm\:ss" shows minutes and seconds, so 125
            ' seconds shows as "02:05".
            elTime = elTime.Duration
            convTimeTot = elTime.ToString("mm\:ss")
        End If

        _ConversionListBeingProcessed = False
        ' Thread.Sleep blocks the UI thread here for one second before and after the completion
        ' message.
        Thread.Sleep(1000)
        MarqueeProgressBarControl1.Visible = False
        If mStopProcessing = True Then
            RaiseEvent UpdateLabel1("Stopped by User - Completed " & x & " of " & NoOfFilesTotal & " files " & "(in " & convTimeTot & " min:sec)")
            XtraMessageBox.Show("Stopped by User - Completed " & x & " of " & NoOfFilesTotal & " files " & "(in " & convTimeTot & " min:sec)")
        Else
            RaiseEvent UpdateLabel1("Completed " & x & " files (in " & convTimeTot & " minutes)")
            XtraMessageBox.Show("Completed " & x & " files " & "(in " & convTimeTot & " minutes)")
        End If
        Thread.Sleep(1000)
        btnConvert.Enabled = True
        btnStop.Enabled = False
        Me.Label1.Text = "Ready"
        Return 1
    End Function

    Private Async Function DoConversionsInParallel() As Task(Of Integer)
        'Default to parallel conversions
        Dim Compression As Integer = -1

        Try
            If cboCompression.Text.Trim = "" Then
                'No compression selected
                Compression = 0
            Else
                'Get Lossy OGG compression 0-10
                Compression = GetInt(cboCompression.Text)
            End If
        Catch ex As Exception

        End Try

        'Get the user selected resample Rate
        Dim strResampleRate As String = ""
        strResampleRate = GetString(cboResampleRate.Text).Replace(" kHz", "000").Trim

        'For user cancel
        mStopProcessing = False
        _ConversionListBeingProcessed = True

        ' Folder timestamps are restored after the run only when one of these three channel-move
        ' options is checked.
        If chk5pt1BackToSLSR.Checked Or chk5pt1SidesToBLBR.Checked Or chkQuadBackToSLSR.Checked Then
            _PreserveFileModifiedTimeStamps = True
        Else
            _PreserveFileModifiedTimeStamps = False
        End If

        'Transfer the grid data to a new arraylist (so don't interfere with the grid)
        Dim DataRows As New ArrayList
        For x = 0 To GridView1.DataRowCount - 1
            DataRows.Add(GridView1.GetDataRow(x))
        Next

        Dim totalFiles As Integer = DataRows.Count
        Label1.Text = "Processing file: 1 of " & totalFiles
        Application.DoEvents()

        Dim StopWatch As New Stopwatch

        Dim convTimeTot As String = ""

        StopWatch.Start()

        btnStop.Enabled = True
        btnConvert.Enabled = False

        'Processing flags
        Dim retConvFile As DoConvertResults

        Dim counter As Integer = 0

        'Fast conversions (unquantifiably) and calling multiple processors
        Dim tasks As New List(Of Task)()
        ' Each file takes one slot before starting and gives it back when its task ends, so with
        ' _NoOfProcessors = 4 the fifth file waits until one of the first four finishes.
        Dim semaphore As New SemaphoreSlim(_NoOfProcessors) ' Limit the max number of parallel files to the number of processors available
        Dim lastfolder As String = ""
        For Each dr As DataRow In DataRows
            ' Use semaphore to limit the max number of parallel files to the number of processors available
            Await semaphore.WaitAsync()
            ' counter counts files started, not finished, and is the number shown in the final
            ' message.
            counter += 1
            Label1.Text = "Processing (in Parallel " & _NoOfProcessors & " files) most recently started: " & counter & " of " & totalFiles

            'Do a parallel task for each file...
            tasks.Add(Task.Run(Async Function()
                                   Try
                                       Dim fullPath As String
                                       Dim Channels As String
                                       Dim SampleRate As String
                                       Dim TargetResampleRate As String

                                       With dr
                                           fullPath = Path.Combine(.Item("Folder"), .Item("MediaFileName") & .Item("Type"))

                                           Channels = GetString(.Item("Channels"))
                                           SampleRate = GetString(.Item("Rate"))
                                           'Decide which Resample Rate to use 
                                           If strResampleRate = "" Then
                                               TargetResampleRate = SampleRate
                                           Else
                                               TargetResampleRate = strResampleRate
                                           End If
                                       End With
                                       ' Each file's work goes to DoRemixAsync with the counter
                                       ' and its row; the path and rate values worked out above
                                       ' are local to the task.
                                       retConvFile = Await DoRemixAsync(counter, dr)
                                   Finally
                                       ' Released in Finally so a file that throws still frees its
                                       ' slot and the loop cannot wait forever.
                                       semaphore.Release()
                                   End Try
                               End Function))
            'Pause to ensure we get all the multi-conversions (from a file) from a separate folder(s) to avoid processing the same conversions from 2 folders
            If Not lastfolder = CStr(dr("Folder")) Then
                ' The pause happens only when the folder differs from the previous row, blocking
                ' the UI thread for 400 ms before the next folder's first file starts.
                Thread.Sleep(400)
            End If
            lastfolder = CStr(dr("Folder"))
            ' A stop only prevents further files from starting; tasks already running are still
            ' awaited below.
            If mStopProcessing = True Then Exit For
        Next

        ' Waits for every started file, so timestamps and timing below cover the whole batch.
        Await Task.WhenAll(tasks)

        If _PreserveFileModifiedTimeStamps = True Then
            ' Every folder recorded in _FoldersProcessed gets its last-write time set back to the
            ' stored date after all files are written.
            For Each entry As KeyValuePair(Of String, Date) In _FoldersProcessed
                Dim di As New IO.DirectoryInfo(entry.Key)
                di.LastWriteTime = entry.Value
            Next
        End If

        Label1.Text = ""
        StopWatch.Stop()
        Dim elTime As TimeSpan = StopWatch.Elapsed
        elTime = elTime.Duration
        convTimeTot = elTime.ToString("mm\:ss")

        _ConversionListBeingProcessed = False
        ' Task.Delay waits without blocking the UI, unlike the Thread.Sleep calls in the
        ' one-at-a-time path.
        Await Task.Delay(300)
        If mStopProcessing = True Then
            Label1.Text = "Stopped by User - Completed " & counter & " of " & totalFiles & " files " & "(in " & convTimeTot & " min:sec)"
            XtraMessageBox.Show("Stopped by User - Completed " & counter & " of " & totalFiles & " files " & "(in " & convTimeTot & " min:sec)")
        Else
            Label1.Text = "Completed " & counter & " files " & "(in " & convTimeTot & " minutes)"
            XtraMessageBox.Show("Completed " & counter & " files " & "(in " & convTimeTot & " minutes)")
        End If
        Await Task.Delay(300)
        btnConvert.Enabled = True
        btnStop.Enabled = False
        Me.Label1.Text = "Ready"

        Return 1
    End Function
End Class
