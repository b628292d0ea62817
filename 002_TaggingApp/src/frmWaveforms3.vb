' Shows an audio file's channels as stacked waveform panes and plays them through a channel
' player, with a line on the X axis marking the playback position. The constructor creates the
' player and shows or hides panes by channel count. The caller then sets the per-channel point
' lists and the end time, and calls CreateWaveForms to fill the series. The play, stop,
' output-selection and double-click handlers start or stop playback on background tasks, and the
' player's progress events move the position line on the UI thread. The stop button's Enabled
' state serves as the record of whether playback is running, and the X axis's first constant line
' is the shared playhead.
Imports System.IO
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors

Public Class frmWaveforms3

    Private _FileName As String = ""
    Private _NoOfChannels As Integer
    ''' <summary>
    ''' Declared WithEvents so its FileProgress events reach _ChannelPlayer_FileProgress. It is
    ''' created once in the constructor with the channel count and set to Nothing when the form
    ''' closes.
    ''' </summary>
    Private WithEvents _ChannelPlayer As clsChannelPlayer

    ''' <summary>
    ''' Holds the last position reported by FileProgress, as a seconds string.
    ''' Channel_Output_Changed passes it to restart playback from the current point.
    ''' </summary>
    Private _LastChannelPlayerPos As String = ""
    Private _LastDoubleClickPlayerPos As String = ""
    ''' <summary>
    ''' Holds the key passed to PlaySelectedChannels, mapped from the combo text in
    ''' Channel_Output_Changed. "All" is the default and the fallback.
    ''' </summary>
    Private _ChannelsToPlay As String = "All"
    ''' <summary>
    ''' Stays True until SetupChannelsPanes has loaded the play-channel combo, so that any
    ''' Channel_Output_Changed event raised while the combo is being filled is ignored.
    ''' </summary>
    Private _IsSettingUp As Boolean = True

    Public Event ChannelPlayStarted(pFileName As String)

    Private _Diagram As DevExpress.XtraCharts.SwiftPlotDiagram
    Private _NoOfFileProgressEvenst As Integer = 0
    ''' <summary>
    ''' A value of 0 means no pane has been picked. 1 means the default pane, and N means Panes(N -
    ''' 2). ChartControl1_ObjectSelected sets it, and the double-click handler reads it.
    ''' </summary>
    Private _SelectedChannel As Integer = 0
    Private _NowPlayingSingleChannel As Boolean = False
    ''' <summary>
    ''' Counts FileProgress events so that only every fifth one moves the playhead.
    ''' </summary>
    Private _ProgressCount As Integer = 0

    ''' <summary>
    ''' Entry i supplies the points for chart series i. CreateWaveForms reads the first eight
    ''' entries.
    ''' </summary>
    Private _ChannelsSampleLists As List(Of ChannelSampleList)
    Private _LastTs As TimeSpan = New TimeSpan

    ''' <summary>
    ''' A public delegate type declared with this form.
    ''' </summary>
    Public Delegate Sub DoPlayLineCallback()

    ''' <summary>
    ''' Must be set before CreateWaveForms is called. If it is still Nothing, the loop there throws
    ''' and the error is shown in a message box.
    ''' </summary>
    Public WriteOnly Property ChannelsSampleLists As List(Of ChannelSampleList)
        Set(value As List(Of ChannelSampleList))
            _ChannelsSampleLists = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the end of both the whole and the visible X range in CreateWaveForms, so it should be
    ''' the duration of the longest channel.
    ''' </summary>
    Public WriteOnly Property LastTs As TimeSpan
        Set(value As TimeSpan)
            _LastTs = value
        End Set
    End Property

    ''' <summary>
    ''' This and the next seven properties each return the point collection of one fixed series
    ''' index (0 to 7), by casting that series' DataAdapter to SeriesPointCollectionDataAdapter. If
    ''' the designer gives a series a different adapter type, the cast throws.
    ''' </summary>
    Private ReadOnly Property LeftChannelPoints As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(0).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property RightChannelPoints As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(1).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel3Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(2).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel4Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(3).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel5Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(4).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel6Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(5).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel7Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(6).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Private ReadOnly Property Channel8Points As SeriesPointCollection
        Get
            Return CType(ChartControl1.Series(7).DataAdapter, SeriesPointCollectionDataAdapter).Points
        End Get
    End Property

    Sub New(pFileName As String, pNoOfChannels As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ChartControl1.UseDirectXPaint = True
        Me.DoubleBuffered = True

        ' ConfigManager must be assigned here, before Load, because Load reads the saved form
        ' settings through it and FormClosing writes them back.
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        _FileName = pFileName
        _NoOfChannels = pNoOfChannels

        ' Only the channel count is given to the player. The file name is passed on each play call
        ' instead.
        _ChannelPlayer = New clsChannelPlayer(pNoOfChannels)

        Me.Text = "Waveforms: " & pFileName

        ' Play is enabled from the start, while Stop stays disabled until something plays. The
        ' rest of the form treats a disabled Stop button as "nothing is playing".
        uctrlChannelPlayer1.btnPlay.Enabled = True

        ' Runs before the form is shown, so the pane layout and the channel combo are ready before
        ' the user can act on them.
        SetupChannelsPanes(_NoOfChannels)

    End Sub
    ''' <summary>
    ''' Per-application settings store, keyed by Application.ProductName, used to restore and save
    ''' this form's settings.
    ''' </summary>
    Private ConfigManager As IsolatedStorage.ConfigurationManager

    Private Sub frmWaveForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)
        ' Cached once here. _Diagram is used by the playhead, border and double-click code, so
        ' those handlers depend on Load having run.
        _Diagram = CType(ChartControl1.Diagram, SwiftPlotDiagram)
    End Sub

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            ' Tells the DevExpress form to show itself only after initialization is complete.
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' Saves the settings, drops the chart cache and the player, and then ends any external
    ''' playback processes.
    ''' </summary>
    Private Sub frmWaveForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ConfigManager.WriteFormSettings(Me)
        ChartControl1.ClearCache()
        _Diagram = Nothing

        _ChannelPlayer = Nothing

        Try
            ' Kills every process whose name matches gLastChannelPlayProcessName and waits for
            ' each one to exit. A failure on one process is ignored so the rest are still handled.
            For Each p As Process In Process.GetProcessesByName(gLastChannelPlayProcessName)
                Try
                    p.Kill()
                    p.WaitForExit()
                Catch exKill As Exception
                End Try
            Next
        Catch ex As Exception
            'do nothing
        End Try

    End Sub

    ''' <summary>
    ''' The default pane is channel 1, and Panes(i) is channel i + 2. Each case makes Panes(0) to
    ''' Panes(count - 2) visible and hides the rest. For example, 6 channels leaves Panes(0) to
    ''' Panes(4) visible and hides Panes(5) and Panes(6). A count outside 1 to 8 matches no case and
    ''' leaves the designer's visibility as it is.
    ''' </summary>
    Private Sub SetupChannelsPanes(pNoOfChannels As Integer)
        Dim chartDiagram As XYDiagram2D
        chartDiagram = TryCast(ChartControl1.Diagram, XYDiagram2D)

        ChartControl1.Titles(0).TextColor = gSkinColorText

        chartDiagram.DefaultPane.Title.Font = New Font("Tahoma", 10, FontStyle.Bold)
        chartDiagram.DefaultPane.Title.Margins.Top = 0
        chartDiagram.DefaultPane.Title.Margins.Bottom = 0
        chartDiagram.DefaultPane.Title.TextColor = gSkinColorText
        ' Gives every extra pane the same title style as the default pane before any titles are
        ' changed.
        For Each p In chartDiagram.Panes
            p.Title.Font = New Font("Tahoma", 10, FontStyle.Bold)
            p.Title.Margins.Top = 0
            p.Title.Margins.Bottom = 0
            p.Title.TextColor = gSkinColorText
        Next

        Select Case pNoOfChannels
            Case 1
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 2
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 3
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 4
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                ' With 4 channels, the second and third extra panes are titled as surrounds, and
                ' Panes(0) keeps its designer title.
                chartDiagram.Panes(1).Title.Text = "Left Surround"
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Title.Text = "Right Surround"
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 5
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Title.Text = "LFE Channel"
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(3).Title.Text = "Left Surround"
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(4).Title.Text = "Right Surround"
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 6
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Title.Text = "C Channel"
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Title.Text = "LFE Channel"
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(3).Title.Text = "Left Surround"
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(4).Title.Text = "Right Surround"
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 7
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Title.Text = "C Channel"
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Title.Text = "Left Back"
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(3).Title.Text = "Right Back"
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(4).Title.Text = "Left Surround"
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(5).Title.Text = "Right Surround"
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Hidden
            Case 8
                chartDiagram.Panes(0).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(1).Title.Text = "C Channel"
                chartDiagram.Panes(2).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(2).Title.Text = "LFE Channel"
                chartDiagram.Panes(3).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(3).Title.Text = "Left Back"
                chartDiagram.Panes(4).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(4).Title.Text = "Right Back"
                chartDiagram.Panes(5).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(5).Title.Text = "Left Surround"
                chartDiagram.Panes(6).Visibility = DevExpress.XtraCharts.ChartElementVisibility.Visible
                chartDiagram.Panes(6).Title.Text = "Right Surround"
        End Select

        With uctrlChannelPlayer1
            ' Fills the output combo for this channel count. _IsSettingUp stays True until this
            ' returns, which suppresses the change event.
            LoadPlayChannelCombo(.cboPlayChannels, _NoOfChannels)
        End With

        _IsSettingUp = False

    End Sub

    ''' <summary>
    ''' Sets the time axis to run from 0 to _LastTs and then copies each channel's points into its
    ''' series. Caching, manual layout and no runtime hit testing lower the redraw cost for large
    ''' point sets. Any failure is shown in a message box rather than thrown.
    ''' </summary>
    Public Sub CreateWaveForms()
        Try
            Dim chart = CType(ChartControl1.Diagram, SwiftPlotDiagram)

            ' Formats axis labels as hours:minutes:seconds.hundredths, so 75.5 seconds shows as
            ' 0:1:15.50.
            chart.AxisX.Label.TextPattern = "{%h\:m\:ss\.ff}"

            chart.AxisX.WholeRange.SetMinMaxValues(TimeSpan.FromSeconds(0), _LastTs)
            chart.AxisX.VisualRange.SetMinMaxValues(TimeSpan.FromSeconds(0), _LastTs)

            chart.AxisX.GridLines.Visible = False

            ChartControl1.AutoLayout = False
            ChartControl1.RefreshDataOnRepaint = False
            ChartControl1.CacheToMemory = True

            ChartControl1.RuntimeHitTesting = False

            ' Lists beyond the eighth fall through the Select without a matching case and are
            ' never drawn.
            For I = 0 To _ChannelsSampleLists.Count - 1
                Select Case I
                    Case 0
                        ' Turning resampling off makes the chart plot every supplied point instead
                        ' of a reduced set.
                        ChartControl1.Series(I).AllowResample = False
                        LeftChannelPoints.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 1
                        ChartControl1.Series(I).AllowResample = False
                        RightChannelPoints.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 2
                        ChartControl1.Series(I).AllowResample = False
                        Channel3Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 3
                        ChartControl1.Series(I).AllowResample = False
                        Channel4Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 4
                        ChartControl1.Series(I).AllowResample = False
                        Channel5Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 5
                        ChartControl1.Series(I).AllowResample = False
                        Channel6Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 6
                        ChartControl1.Series(I).AllowResample = False
                        Channel7Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                    Case 7
                        ChartControl1.Series(I).AllowResample = False
                        Channel8Points.AddRange(_ChannelsSampleLists(I).ChannelPoints.ToArray)
                End Select
            Next

        Catch ex As Exception

            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' The file type is chosen by a case-insensitive extension check. A .flac file is decoded by
    ''' flac.exe, with -f letting it overwrite the output. Any other file goes through ffmpeg.exe as
    ''' 16-bit little-endian PCM. Paths are wrapped in quotes so that names with spaces survive.
    ''' </summary>
    Private Sub RunExeAndConverToWav(pFileName As String, pOutputFileName As String, pBitDepth As Integer)

        If pFileName.ToLower.EndsWith(".flac") Then
            RunExe("flac.exe", "-d """ & pFileName & """ -o """ & pOutputFileName & """ -f")
            Exit Sub
        End If

        RunExe("ffmpeg.exe", "-i """ & pFileName & """ -c:a pcm_s16le """ & pOutputFileName & """")

    End Sub

    ''' <summary>
    ''' Starts the given program from the application's base directory with no window, and blocks
    ''' until it exits. A start failure is reported in a message box rather than thrown.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)
        Try
            Using oProcess As New Process

                oProcess.StartInfo.CreateNoWindow = True
                oProcess.StartInfo.UseShellExecute = False
                oProcess.StartInfo.RedirectStandardOutput = True
                oProcess.EnableRaisingEvents = True
                oProcess.StartInfo.RedirectStandardError = True

                oProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, pFileName)
                oProcess.StartInfo.Arguments = pArguments

                oProcess.Start()

                ' Begins asynchronous reading of standard error while WaitForExit blocks.
                oProcess.BeginErrorReadLine()

                oProcess.WaitForExit()

                oProcess.Close()
                oProcess.Dispose()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' A pane named "Pane N" selects channel N + 1, so "Pane 3" gives 4. If the name lookup fails,
    ''' that failure is swallowed. Selecting the diagram itself, which holds the default pane,
    ''' selects channel 1.
    ''' </summary>
    Private Sub ChartControl1_ObjectSelected(ByVal sender As Object, ByVal e As DevExpress.XtraCharts.HotTrackEventArgs) Handles ChartControl1.ObjectSelected
        Try
            Try
                If e.Object.name.startswith("Pane") Then
                    _SelectedChannel = modUtils.GetInt(e.Object.name.replace("Pane ", "")) + 1
                End If
            Catch ex As Exception

            End Try

            If e.[Object].TypeNameSerializable = "SwiftPlotDiagram" Then
                _SelectedChannel = 1
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the borders on the default pane and on every extra pane. Any exception is swallowed,
    ''' including the one raised when _Diagram is not yet set before Load.
    ''' </summary>
    Private Sub ResetHighlightedBorders()
        Try
            TryCast(ChartControl1.Diagram, XYDiagram2D).DefaultPane.BorderVisible = False
            For Each p In _Diagram.Panes
                p.BorderVisible = False
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same numbering as the pane setup: channel 1 is the default pane, and Panes(i) is
    ''' channel i + 2. For example, {1, 3} outlines the default pane and Panes(1) and clears every
    ''' other border.
    ''' </summary>
    Private Sub HighLightPlayingChannelBorders(pChannelsPlaying As List(Of Integer))

        Dim chartDiagram As XYDiagram2D
        chartDiagram = TryCast(ChartControl1.Diagram, XYDiagram2D)
        If pChannelsPlaying.Contains(1) Then
            chartDiagram.DefaultPane.BorderVisible = True
            chartDiagram.DefaultPane.BorderColor = Color.Salmon
        Else
            chartDiagram.DefaultPane.BorderVisible = False
        End If
        Dim x = 1
        For Each p In _Diagram.Panes

            If pChannelsPlaying.Contains(x + 1) Then

                p.BorderVisible = True
                p.BorderColor = Color.Salmon

            Else
                p.BorderVisible = False
            End If
            x += 1
        Next

    End Sub

    ''' <summary>
    ''' Throttles playhead updates. Events 1 to 4 only pause for 10 ms, and the fifth resets the
    ''' counter and moves the line to the latest reported position. Every event still records the
    ''' position in _LastChannelPlayerPos.
    ''' </summary>
    Private Async Sub _ChannelPlayer_FileProgress(pTime As String) Handles _ChannelPlayer.FileProgress
        _LastChannelPlayerPos = pTime
        _ProgressCount += 1
        Try

            If _ProgressCount > 4 Then

                _ProgressCount = 0

                Await DoPlayLine(_LastChannelPlayerPos).ConfigureAwait(False)

                Await System.Threading.Tasks.Task.Delay(10)

                _ProgressCount = 0

            Else
                Await System.Threading.Tasks.Task.Delay(10)

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Converts a seconds string into an hh:mm:ss.fff axis value and sets it on the first X-axis
    ''' constant line. For example, "75.5" becomes 00:01:15.500. Math.Abs turns a negative reading
    ''' into a positive time.
    ''' </summary>
    Private Async Function DoPlayLine(pLastChannelPlayerPos As String) As Task(Of Boolean)

        Try

            Dim lTs As TimeSpan = TimeSpan.FromSeconds(Math.Abs(modUtils.GetSingle(pLastChannelPlayerPos)))
            Dim ln As String = lTs.Hours.ToString.PadLeft(2, "0"c) & ":" & lTs.Minutes.ToString.PadLeft(2, "0"c) & ":" & lTs.Seconds.ToString.PadLeft(2, "0"c) & "." & lTs.Milliseconds.ToString.PadLeft(3, "0"c)
            ' BeginInvoke moves the chart update onto the UI thread. The caller resumes with
            ' ConfigureAwait(False), so it may not be on that thread. If the constant line is
            ' missing, for example after Stop has cleared it, the failed update is swallowed.
            Me.BeginInvoke(Sub()
                               Try
                                   _Diagram.AxisX.ConstantLines.Item(0).AxisValue = ln
                               Catch ex As Exception

                               End Try
                           End Sub)

            Await System.Threading.Tasks.Task.Delay(5)

            Return True

        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' A double-click has two cases. When nothing is playing (Stop disabled), it starts the
    ''' selected output from the clicked time. When something is playing and a pane has been
    ''' selected, it plays that one channel from the clicked time and outlines its pane.
    ''' </summary>
    Private Async Sub ChartControl1_DoubleClick(sender As Object, e As EventArgs) Handles ChartControl1.DoubleClick

        If _Diagram.AxisX.ConstantLines.Count = 0 Then
            _Diagram.AxisX.ConstantLines.Add(New ConstantLine(""))
        End If

        If uctrlChannelPlayer1.btnStop.Enabled = False Then
            ' Converts the cursor position into a chart time and stores its total seconds as a
            ' string. For example, a click at 0:01:30 stores "90".
            _LastDoubleClickPlayerPos = (CType(ChartControl1.Diagram, XYDiagram2D).PointToDiagram(ChartControl1.PointToClient(System.Windows.Forms.Cursor.Position))).TimeSpanArgument.TotalSeconds
            ResetHighlightedBorders()
            uctrlChannelPlayer1.btnStop.Enabled = True
            uctrlChannelPlayer1.btnStop.Invalidate()

            ' Started on the thread pool and not awaited, so the UI stays responsive while the
            ' player starts.
            System.Threading.Tasks.Task.Run(Sub() _ChannelPlayer.PlaySelectedChannels(_FileName, _ChannelsToPlay, _LastDoubleClickPlayerPos).ConfigureAwait(False))

            Await System.Threading.Tasks.Task.Delay(5)

            Exit Sub
        End If

        If _SelectedChannel > 0 Then
            _NowPlayingSingleChannel = True
            _LastDoubleClickPlayerPos = (CType(ChartControl1.Diagram, XYDiagram2D).PointToDiagram(ChartControl1.PointToClient(System.Windows.Forms.Cursor.Position))).TimeSpanArgument.TotalSeconds

            System.Threading.Tasks.Task.Run(Sub() _ChannelPlayer.PlayFilesChannel(_FileName, _SelectedChannel, _LastDoubleClickPlayerPos).ConfigureAwait(False))

            Await System.Threading.Tasks.Task.Delay(5)

            uctrlChannelPlayer1.btnStop.Enabled = True

            Dim chartDiagram As XYDiagram2D
            chartDiagram = TryCast(ChartControl1.Diagram, XYDiagram2D)
            ' Channel 1 lives on the default pane and every other channel on an extra pane, so
            ' only the pane for _SelectedChannel keeps a border.
            If _SelectedChannel = 1 Then
                chartDiagram.DefaultPane.BorderVisible = True
                chartDiagram.DefaultPane.BorderColor = Color.Salmon

                For Each p In _Diagram.Panes
                    p.BorderVisible = False
                Next

            Else

                Dim x = 1
                chartDiagram.DefaultPane.BorderVisible = False
                For Each p In _Diagram.Panes
                    If x + 1 = _SelectedChannel Then

                        p.BorderVisible = True
                        p.BorderColor = Color.Salmon

                    Else
                        p.BorderVisible = False
                    End If
                    x += 1
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Plays the chosen output with an empty start position, clears the single-channel borders and
    ''' raises ChannelPlayStarted for listeners.
    ''' </summary>
    Private Async Sub uctrlChannelPlayer1_Play_Click() Handles uctrlChannelPlayer1.Play_Click
        If _Diagram.AxisX.ConstantLines.Count = 0 Then
            _Diagram.AxisX.ConstantLines.Add(New ConstantLine(""))
        End If

        uctrlChannelPlayer1.btnStop.Enabled = True

        _NowPlayingSingleChannel = False

        ResetHighlightedBorders()

        System.Threading.Tasks.Task.Run(Sub()
                                            _ChannelPlayer.PlaySelectedChannels(_FileName, _ChannelsToPlay, "").ConfigureAwait(False)
                                        End Sub)

        Await System.Threading.Tasks.Task.Delay(5)

        uctrlChannelPlayer1.btnStop.Enabled = True
        RaiseEvent ChannelPlayStarted(_FileName)

    End Sub

    ''' <summary>
    ''' Awaits the player's stop, then removes the playhead line and disables Stop. A disabled Stop
    ''' is what the double-click and output-change handlers read as "not playing".
    ''' </summary>
    Private Async Sub uctrlChannelPlayer1_Stop_Click() Handles uctrlChannelPlayer1.Stop_Click
        Try
            Await _ChannelPlayer.StopPlayer()

            _Diagram.AxisX.ConstantLines.Clear()
            _NowPlayingSingleChannel = False
            uctrlChannelPlayer1.btnStop.Enabled = False
            ResetHighlightedBorders()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the combo text to a player key. Any other text, including "All", maps to "All". Changes
    ''' that arrive during setup are ignored.
    ''' </summary>
    Private Async Sub uctrlChannelPlayer1_Channel_Output_Changed(ChannelToPlay As String) Handles uctrlChannelPlayer1.Channel_Output_Changed
        If _IsSettingUp = True Then Exit Sub
        Select Case ChannelToPlay
            Case "All Fronts"
                _ChannelsToPlay = "AllFronts"
            Case "Front Stereo"
                _ChannelsToPlay = "FrontsStereo"
            Case "Sides Only"
                _ChannelsToPlay = "SidesOnly"
            Case "Rears Only"
                _ChannelsToPlay = "RearsOnly"
            Case Else
                _ChannelsToPlay = "All"
        End Select
        ' While playing, the restart continues from the last reported position. Otherwise it
        ' passes an empty position, as the Play button does.
        Dim lCurrentTime As String = ""
        If uctrlChannelPlayer1.btnStop.Enabled = True Then
            lCurrentTime = _LastChannelPlayerPos
        End If
        If _Diagram.AxisX.ConstantLines.Count = 0 Then
            _Diagram.AxisX.ConstantLines.Add(New ConstantLine(""))
        End If
        ResetHighlightedBorders()

        System.Threading.Tasks.Task.Run(Sub() _ChannelPlayer.PlaySelectedChannels(_FileName, _ChannelsToPlay, lCurrentTime).ConfigureAwait(False))

        Await System.Threading.Tasks.Task.Delay(5)

        uctrlChannelPlayer1.btnStop.Enabled = True
        _NowPlayingSingleChannel = False
        ' The outlined panes come from the player's ChannelsPlaying list, read after the short
        ' delay that follows the background start.
        HighLightPlayingChannelBorders(_ChannelPlayer.ChannelsPlaying)

    End Sub

End Class
