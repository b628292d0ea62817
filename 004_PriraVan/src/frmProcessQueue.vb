' Shows one progress row per queued job plus an overall bar, and tracks whether the queue is
' running. Callers add rows with AddProgressControl, and each row's ProgressChanged feeds
' CalculateTotalAnUpdateProgress, which averages all rows under _ProgressLock. Running and stop
' state arrive as messages on ProcessQueueChannel. ListenForQueueMseaggesAsync reads them from
' Load until the form is disposed. Start only raises an event, Stop also sets the stop flag, and
' Close waits for the running flag to clear before raising QueueFormClosed and disposing the form.
Imports PriraVan.IsolatedStorage
Imports System.Threading


Public Class frmProcessQueue
    Dim ConfigManager As ConfigurationManager
    ''' <summary>
    ''' Grown by one entry per AddProgressControl using ReDim Preserve under _ProgressLock; each
    ''' entry's index matches its Tag and the suffix of its Name.
    ''' </summary>
    Dim _QueueProgressControls() As utrlProcessProgress = {}
    Dim _ProcessJobList As New List(Of IQueueProcess)
    Dim _StopProcessing As Boolean = False
    Dim _ProcessQueIsRunning As Boolean = False
    Dim _NoOfConversionsToRun As Integer
    Private _NoOfConversionRunning As Integer
    Public Event StopProcessong()
    Public Event StartProcessing()
    Public Event QueueFormClosed()
    ''' <summary>
    ''' True while a row is being created, so the total calculation spins instead of reading a
    ''' half-built row.
    ''' </summary>
    Dim _AddingNewControls As Boolean = False
    Private ReadOnly _ProgressLock As New Object
    Private ReadOnly _ListenCts As New CancellationTokenSource
    ''' <summary>
    ''' Row layout state: Height is taken once from the first row plus 3 pixels of spacing, and
    ''' LastTop is the Top of the most recent row.
    ''' </summary>
    Private LastTop, Height As Integer
    Friend Sub New(pFormTitle As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = ConfigurationManager.GetConfigurationManager("PriraVan1")
        Me.Text = pFormTitle

    End Sub

    Private Sub frmProcessQueue_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        ListenForQueueMseaggesAsync()
    End Sub


    ''' <summary>
    ''' Called by the channel listener and sets controls directly, whereas the ProcessQueIsRunning
    ''' setter posts its control changes through BeginInvoke.
    ''' </summary>
    Private Sub ProcessQueIsRunningNew(value As Boolean)
        Try
            _ProcessQueIsRunning = value
            If value Then
                btnStopProcessing.Enabled = True
                btnClose.Enabled = False
                Me.Label1.Text = "Processing Workload"
                Me.Invalidate()
            Else
                btnStopProcessing.Enabled = False
                Me.Label1.Text = "Processing Finished"
                btnClose.Enabled = True
                ' The counter is set to 3 so the increment in CalculateTotalAnUpdateProgress
                ' returns 4, passes the guard, and forces a final recalculation.
                Me._CalculateTotalAnUpdateProgressCount = 3
                CalculateTotalAnUpdateProgress(100)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Unlike ProcessQueIsRunningNew, this setter leaves btnClose unchanged.
    ''' </summary>
    Public WriteOnly Property ProcessQueIsRunning As Boolean
        Set(value As Boolean)
            Try
                _ProcessQueIsRunning = value
                If value Then
                    btnStopProcessing.BeginInvoke(Sub() btnStopProcessing.Enabled = True)
                    Me.Label1.BeginInvoke(Sub() Me.Label1.Text = "Processing Workload")
                Else
                    btnStopProcessing.BeginInvoke(Sub() btnStopProcessing.Enabled = False)
                    Me.Label1.BeginInvoke(Sub() Me.Label1.Text = "Processing Finished")
                    Me._CalculateTotalAnUpdateProgressCount = 3
                    CalculateTotalAnUpdateProgress(100)
                End If

            Catch ex As Exception

            End Try
        End Set
    End Property


    ''' <summary>
    ''' Returns the new row so the caller can report its progress. The first row goes at Top 2, and
    ''' every later row is placed one Height below the previous row.
    ''' </summary>
    Public Function AddProgressControl(ProcessName As String) As utrlProcessProgress

        _AddingNewControls = True
        Dim Index As Integer = _QueueProgressControls.Length
        SyncLock _ProgressLock
            ReDim Preserve _QueueProgressControls(Index)

            _QueueProgressControls(Index) = New utrlProcessProgress
        End SyncLock

        With _QueueProgressControls(Index)
            .Name = "process" & Index
            .Tag = Index
            .Parent = XtraScrollableControl1
            If _QueueProgressControls.Length = 1 Then
                .Top = 2
                LastTop = 2
                Height = .Height + 3
            Else
                .Left = 1
                .Top = LastTop + Height
                LastTop = .Top
            End If
            .Width = XtraScrollableControl1.Width - 2
            .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
            .lblFileName.Text = ProcessName
            .Visible = True
        End With

        AddHandler _QueueProgressControls(Index).ProgressChanged, AddressOf CalculateTotalAnUpdateProgress
        _AddingNewControls = False
        Return _QueueProgressControls(Index)
    End Function

    Private _CalculateTotalAnUpdateProgressCount As Integer = 0
    Private Sub CalculateTotalAnUpdateProgress(pvalue As Integer)

        ' A call that gets 1 returns without resetting the counter, so the next call gets 2 and
        ' recomputes. For example, 0→1 returns early, then 1→2 recomputes and resets to 0.
        Dim CallCount As Integer = Interlocked.Increment(_CalculateTotalAnUpdateProgressCount)

        If CallCount <= 1 Then Exit Sub

        Try
            Dim Totpercent As Integer = 0
            If _AddingNewControls Then
                ' Waits for AddProgressControl to finish, because a new row is placed in the array
                ' before its setup completes.
                SpinWait.SpinUntil(Function() _AddingNewControls = False)
            End If
            Dim RowCount As Integer
            SyncLock _ProgressLock
                For Each _By As utrlProcessProgress In _QueueProgressControls
                    Totpercent += GetInt(_By.Progress)
                Next
                RowCount = _QueueProgressControls.Length
            End SyncLock

            If RowCount > 0 Then
                ' The bar shows the mean of all rows. For example, rows at 100, 50 and 0 give a
                ' total of 150, and 150 / 3 = 50.
                QueueProgressBarControl1.BeginInvokeSafe(Sub() QueueProgressBarControl1.EditValue = Totpercent / RowCount)
            End If
        Catch ex As Exception

        End Try
        ' Lets the next call count from 0 again; early returns skip this line.
        Interlocked.Exchange(_CalculateTotalAnUpdateProgressCount, 0)
    End Sub
    Private Sub btnStopProcessing_Click(sender As System.Object, e As System.EventArgs) Handles btnStopProcessing.Click
        RaiseEvent StopProcessong()
        _StopProcessing = True
        Me.Label1.Text = "Stop pending (waiting on currently running Jobs to complete)"
    End Sub

    ''' <summary>
    ''' Saves the form settings and detaches every row's handler, so that late progress events no
    ''' longer recompute the bar.
    ''' </summary>
    Private Sub frmProcessQueue_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
        Try
            For Each _By As utrlProcessProgress In _QueueProgressControls
                RemoveHandler _By.ProgressChanged, AddressOf CalculateTotalAnUpdateProgress
            Next
        Catch ex As Exception

        End Try

        e.Cancel = False
    End Sub

    Private Sub frmProcessQueue_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Cancelling the token makes the pending WaitToReadAsync throw OperationCanceledException,
        ' which the listener catches, ending the loop.
        _ListenCts.Cancel()
        For Each _By As utrlProcessProgress In _QueueProgressControls
            RemoveHandler _By.ProgressChanged, AddressOf CalculateTotalAnUpdateProgress
        Next
    End Sub

    Public Async Function ListenForQueueMseaggesAsync() As Task

        ' Runs until the channel is completed or the form is disposed; the inner loop drains every message already queued.
        Try
            ' WaitToReadAsync returns False once the channel is completed, which ends the outer
            ' loop.
            While Await ProcessQueueChannel.Instance.Reader.WaitToReadAsync(_ListenCts.Token)
                ' A placeholder that TryRead overwrites with each message it reads.
                Dim message As New ChannelMessage(Nothing)
                While Not _ListenCts.IsCancellationRequested AndAlso ProcessQueueChannel.Instance.Reader.TryRead(message)
                    ' Message types other than these two are read and ignored.
                    Select Case message.ProcessMessage.MessageType
                        Case "StopProcessing"
                            _StopProcessing = CBool(message.ProcessMessage.Messagedata)
                        Case "ProcessQueueIsRunning"
                            _ProcessQueIsRunning = CBool(message.ProcessMessage.Messagedata)
                            ProcessQueIsRunningNew(_ProcessQueIsRunning)
                    End Select
                End While
            End While
        Catch ex As OperationCanceledException

        End Try
    End Function

    Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        RaiseEvent StartProcessing()
    End Sub

    Private Async Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
        Try
            If _StopProcessing Then
                Me.Label1.Text = "This dialog will close the stopped"
            ElseIf _ProcessQueIsRunning Then
                Me.Label1.Text = "This dialog will close after all Jobs in queue have completed"
            End If
            Dim Counter As New SpinWait

            ' Polls every 100 ms and awaits between checks, so the listener can still clear the
            ' flag when a ProcessQueueIsRunning message of False arrives. If the flag never
            ' clears, the dialog stays open.
            While _ProcessQueIsRunning
                Counter.SpinOnce()
                Application.DoEvents()
                Await Task.Delay(100)
            End While

            RaiseEvent QueueFormClosed()
            Me.Dispose()
        Catch ex As Exception

        End Try

    End Sub
End Class
