' Turns files added one at a time into Dolby encode jobs and runs them with a bounded number in
' parallel, showing progress in a single queue window titled "Atmos Encoding Queue". Callers first
' stage files with AddFileEncodeSettings, then call AddBatchEncodeSettings, which opens or reuses
' the window, wraps each staged file in a DolbyEncodeFileProcess and raises BatchLoaded. The
' BatchLoaded handler starts a long-running listener loop, or cancels the wait of a listener that
' is already running, so the new jobs are picked up. The listener drains _ProcessJobList through a
' semaphore, waits for the running tasks, reports faults and batch completion, then polls for more
' work. A stop request, from the window or from StopJobQueue, discards the jobs still waiting.
Imports System.Collections.Concurrent
Imports System.Data.Common
Imports System.Threading
Imports PriraVan.Channels
Imports PriraVan.SharedUIConstants

Public Class DolbyEncodeBatchController

    ''' <summary>
    ''' ProcessError and ProcessCompleted forward the matching events of each job, and
    ''' BatchCompleted passes the stop flag as it stood when the queue ran empty.
    ''' </summary>
    Public Event ProcessError(pError As String)
    Public Event ProcessCompleted()
    Public Event BatchCompleted(pCancelledByUser As Boolean)
    ''' <summary>
    ''' Private events are handled inside this class: BatchLoaded starts or wakes the listener, and
    ''' ProcessQueueIsRunning is relayed to the queue window through the message channel.
    ''' </summary>
    Private Event BatchLoaded()
    Private Event ProcessQueueIsRunning(pValue As Boolean)
    Private Event ProcessQueueIsListening(pValue As Boolean)
    Private Event CancelAwait()

    ''' <summary>
    ''' Staging queue that holds files until AddBatchEncodeSettings turns them into jobs.
    ''' </summary>
    Private _ListOfFilesToEncode As ConcurrentQueue(Of FileEncodeSettings)
    ''' <summary>
    ''' Jobs waiting for a semaphore slot; the listener dequeues them, and a stop request clears
    ''' whatever is left.
    ''' </summary>
    Private _ProcessJobList As New ConcurrentQueue(Of IQueueProcess)
    ''' <summary>
    ''' Duplicate guard keyed by file name; it is cleared when the queue window closes or a new
    ''' window is created.
    ''' </summary>
    Private _ListOfFilesAddedInThisSession As New List(Of String)
    Private _BatchEncodeSettings As BatcheEncodeSettings
    Private WithEvents EncoderJobQueueUI As frmProcessQueue
    ''' <summary>
    ''' Set by the window's stop button or StopJobQueue, read by the listener loop, and reset once
    ''' the loop has acted on it.
    ''' </summary>
    Private _StopProcessing As Boolean = False
    Private _NoOfProcessesToRun As Integer
    Private _NoOfConversionRunning As Integer
    ''' <summary>
    ''' Zero means the parallel job count is derived from the processor count; any other value is
    ''' used as the count.
    ''' </summary>
    Private mNoOfEncodesToRun As Integer = 0
    Private BatchIsLoading As Boolean = False

    Private _ProcessQueueIsRunning As Boolean = False
    Private _ProcessQueueIsListening As Boolean = False

    ''' <summary>
    ''' True only while the listener awaits the running tasks, so OnBatchLoaded knows it must cancel
    ''' that wait to get newly added jobs started.
    ''' </summary>
    Private TaskWhenAllIsWaitng As Boolean = False

    ''' <summary>
    ''' Handles the QueueFormClosed event of the EncoderJobQueueUI control.
    ''' </summary>
    Private Sub EncoderJobQueueUI_QueueFormClosed() Handles EncoderJobQueueUI.QueueFormClosed
        ' Clearing the guard lets the same files be queued again after the window has been closed.
        _ListOfFilesAddedInThisSession.Clear()
    End Sub

    ''' <summary>
    ''' Handles the StopProcessong event of the _frmEncoderJobQueue control.
    ''' </summary>
    Private Sub _frmEncoderJobQueue_StopProcessong() Handles EncoderJobQueueUI.StopProcessong
        _StopProcessing = True
    End Sub

    Sub New()
        _ListOfFilesToEncode = New ConcurrentQueue(Of FileEncodeSettings)
    End Sub

    WriteOnly Property NoOfEncodesToRun As Integer
        Set(value As Integer)
            mNoOfEncodesToRun = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the file encode settings.
    ''' </summary>
    ''' <param name="pFileEncodeSettings">The p file encode settings.</param>
    Friend Sub AddFileEncodeSettings(pFileEncodeSettings As FileEncodeSettings)


        Dim lFileName = pFileEncodeSettings.FileName
        ' List.Contains uses default string equality, so the same path written in different letter
        ' case is accepted as a new file.
        If _ListOfFilesAddedInThisSession.Contains(lFileName) Then
            RaiseEvent ProcessError("Cannot add a file more than once to the Queue")
            Exit Sub
        End If
        _ListOfFilesAddedInThisSession.Add(lFileName)
        _ListOfFilesToEncode.Enqueue(pFileEncodeSettings)

    End Sub

    ''' <summary>
    ''' Adds the batch encode settings.
    ''' </summary>
    ''' <param name="pEncodeSettings">The encode settings.</param>
    Friend Sub AddBatchEncodeSettings(pEncodeSettings As BatcheEncodeSettings)

        ' Example: with 6 cores the 4-core check sets 2 and the 6-core check raises it to 3; the
        ' listener recomputes this value when it starts.
        If mNoOfEncodesToRun = 0 Then
            Dim lSystem_coreCount = Environment.ProcessorCount()
            If lSystem_coreCount >= 4 Then
                _NoOfProcessesToRun = 2
            End If

            If lSystem_coreCount >= 6 Then
                _NoOfProcessesToRun = 3
            End If

            If lSystem_coreCount >= 8 Then
                _NoOfProcessesToRun = 4
            End If
        Else

            _NoOfProcessesToRun = mNoOfEncodesToRun

        End If

        ' An empty stage only raises an error; the passed settings are not stored.
        If _ListOfFilesToEncode.IsEmpty Then
            RaiseEvent ProcessError("No files were added in the Workload")
            Exit Sub
        End If

        BatchIsLoading = True
        _BatchEncodeSettings = pEncodeSettings
        ' If the window cannot be shown, the staged files stay queued for a later call.
        If EnsureEncoderJobQueueUIisRunnin() Then

            Dim lFileSettings As FileEncodeSettings
            While (Not _ListOfFilesToEncode.IsEmpty)
                ' TryDequeue can fail only if another caller took the item first; the loop then
                ' just tests IsEmpty again.
                If _ListOfFilesToEncode.TryDequeue(lFileSettings) Then
                    Dim lDolbyEncodeProcessParent As New DolbyEncodeFileProcess
                    With lDolbyEncodeProcessParent
                        .SetFileEncodeSettings(lFileSettings)
                        .SetBatchEncoderSettingsings(_BatchEncodeSettings)
                        ' Each job gets its own progress row in the window, named after the job's
                        ' process name.
                        .ProcessProgressControl = EncoderJobQueueUI.AddProgressControl(.ProcessName)
                        AddHandler lDolbyEncodeProcessParent.ProcessError, AddressOf BatchError
                        ' Job events are forwarded so that callers subscribe only to this
                        ' controller.
                        AddHandler lDolbyEncodeProcessParent.ProcessCompleted, AddressOf AProcessHaseCompleted
                    End With
                    _ProcessJobList.Enqueue(lDolbyEncodeProcessParent)
                End If
            End While
            ' Raised once after every staged file has become a job, so the listener never sees a
            ' partly built batch.
            RaiseEvent BatchLoaded()
        End If


    End Sub
    ''' <summary>
    ''' Shared between OnBatchLoaded, which cancels it to wake the listener, and the listener, which
    ''' resets or replaces it after each cancelled wait.
    ''' </summary>
    Dim cancellationTokenSource As New CancellationTokenSource()
    Dim cancellationToken As Object = cancellationTokenSource.Token

    Private Sub BatchError(pError As String)
        RaiseEvent ProcessError(pError)

    End Sub

    Private Sub AProcessHaseCompleted()
        RaiseEvent ProcessCompleted()

    End Sub

    ''' <summary>
    ''' Wraps the type and data in a ChannelMessage and writes it to the shared ProcessQueueChannel
    ''' instance, which is how the queue window learns about state changes.
    ''' </summary>
    Public Shared Async Function SendMessageToProcessQueueFormAsync(pMessageType As String, pMessagedata As Object) As Task

        Dim customMessage As New ChannelMessage(New ProcessMessage With {.MessageType = pMessageType, .Messagedata = pMessagedata})

        ' Send the message asynchronously
        Await ProcessQueueChannel.Instance.Writer.WriteAsync(customMessage)
    End Function


    Private Async Sub OnBatchLoaded() Handles Me.BatchLoaded

        BatchIsLoading = False
        ' The short delays give a listener that is just finishing its dispatch loop time to set
        ' TaskWhenAllIsWaitng before the flag is checked.
        Await Task.Delay(50)
        If TaskWhenAllIsWaitng Then
            ' Cancelling makes the listener's wait throw, so it leaves the wait and returns to
            ' dequeuing the new jobs.
            cancellationTokenSource.Cancel()
            Await Task.Delay(100)
        End If


        If Not _ProcessQueueIsListening Then
            ' The listener is started on a LongRunning task because its loop never ends on its
            ' own.
            Dim lListeningTask = New Task(AddressOf StartListeningForNewQueueJobs, TaskCreationOptions.LongRunning)
            lListeningTask.Start()
        End If

    End Sub

    ''' <summary>
    ''' Called when [process queue is running changed].
    ''' </summary>
    ''' <param name="pValue">if set to <c>true</c> [p value].</param>
    Private Async Sub OnProcessQueueRunningChanged(ByVal pValue As Boolean) Handles Me.ProcessQueueIsRunning

        Await SendMessageToProcessQueueFormAsync("ProcessQueueIsRunning", pValue)

    End Sub
    Public Sub ShowQuequeUI()
        ' Does nothing until a batch has created the window.
        If IsNothing(EncoderJobQueueUI) Then
            Exit Sub
        End If
        EncoderJobQueueUI.Show()
    End Sub
    ''' <summary>
    ''' Starts the job queue.
    ''' </summary>
    Friend Sub StartJobQueue()


        ' Does nothing until a batch has created the queue window, or while a listener already runs.
        If EncoderJobQueueUI Is Nothing OrElse _ProcessQueueIsListening Then
            Exit Sub
        End If

        StartListeningForNewQueueJobs()
    End Sub


    ''' <summary>
    ''' Ensures the encoder job queue UIis runnin.
    ''' </summary>
    ''' <returns></returns>
    Private Function EnsureEncoderJobQueueUIisRunnin() As Boolean

        Try
            Dim lEncoderQueue As Boolean
            ' Every open frmProcessQueue is checked, and the one to reuse is chosen by its
            ' caption.
            Dim lOpenForms As List(Of frmProcessQueue) = Application.OpenForms.OfType(Of frmProcessQueue)().ToList()
            If lOpenForms.Count = 0 Then
                ' The form is not open, create a new instance
                EncoderJobQueueUI = New frmProcessQueue("Atmos Encoding Queue")
                _ListOfFilesAddedInThisSession.Clear()
                lEncoderQueue = True
            Else
                For Each sForm As frmProcessQueue In lOpenForms
                    If sForm.Text = "Atmos Encoding Queue" Then
                        lEncoderQueue = True
                        Exit For
                    End If
                Next
                ' No open queue window has the expected caption, so a new one is created and the
                ' duplicate guard starts empty.
                If Not lEncoderQueue Then
                    EncoderJobQueueUI = New frmProcessQueue("Atmos Encoding Queue")
                    _ListOfFilesAddedInThisSession.Clear()
                    lEncoderQueue = True
                End If
            End If

            'if the form is open then bring it to the front
            If EncoderJobQueueUI.Visible Then
                EncoderJobQueueUI.BringToFront()
            Else
                EncoderJobQueueUI.Show()
                EncoderJobQueueUI.BringToFront()
            End If


            ' True on every path that reaches here; False only when an exception was raised.
            Return lEncoderQueue

        Catch ex As Exception
            RaiseEvent ProcessError("Unable to load the Encoder Job Queue UI" & ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Stops the job queue.
    ''' </summary>
    Friend Sub StopJobQueue()
        _StopProcessing = True
    End Sub


    ''' <summary>
    ''' Starts the listening for new queue jobs.
    ''' </summary>
    ''' <returns></returns>
    Private Async Function StartListeningForNewQueueJobs() As Task(Of Integer)
        If mNoOfEncodesToRun = 0 Then
            Dim lSystem_coreCount = Environment.ProcessorCount()
            ' The default of 1 covers machines with fewer than 4 cores; each later check overrides
            ' the earlier one, so 8 or more cores gives 4.
            _NoOfProcessesToRun = 1
            If lSystem_coreCount >= 4 Then
                _NoOfProcessesToRun = 2
            End If

            If lSystem_coreCount >= 6 Then
                _NoOfProcessesToRun = 3
            End If

            If lSystem_coreCount >= 8 Then
                _NoOfProcessesToRun = 4
            End If
        Else

            _NoOfProcessesToRun = mNoOfEncodesToRun

        End If
        _StopProcessing = False
        cancellationToken = cancellationTokenSource.Token

        Try
            ' The semaphore's initial count caps how many StartProcess calls may run at the same
            ' time.
            Dim semaphore As New SemaphoreSlim(_NoOfProcessesToRun)
            Dim runningTasks As New List(Of Task)()

            _ProcessQueueIsListening = True

            Do

                While Not _ProcessJobList.IsEmpty And Not _StopProcessing

                    Dim lDolbyEncodeParentTaskJob As IQueueProcess

                    ' Instantiate the instance of the Interface that we will queue.
                    ' this is the first tine that the instance of the encoder is created
                    ' This makes better use of memory
                    Dim encoderTask As Task

                    _ProcessQueueIsRunning = True
                    RaiseEvent ProcessQueueIsRunning(True)
                    ' Blocks the dispatch loop until a slot is free, so later jobs stay in
                    ' _ProcessJobList, where a stop request can still discard them.
                    Await semaphore.WaitAsync
                    If _ProcessJobList.TryDequeue(lDolbyEncodeParentTaskJob) Then
                        encoderTask = Task.Run(Async Function()
                                                   Try
                                                       ' First await the StartProcess
                                                       ' Typically the lDolbyEncodeParentTaskJob will do its part and return
                                                       ' right away. It then creates a new Task(s) that will do the work
                                                       ' They are no longer avaliable to this procudure. However,
                                                       ' The will be created and run within the same TaskScheduler
                                                       Await lDolbyEncodeParentTaskJob.StartProcess()
                                                   Finally
                                                       ' Then release the semaphore in a finally block.
                                                       ' Not sure if this execute before the Assync completes or is passed to
                                                       ' The Task shceduler. I trust that this will get executed
                                                       ' Just before control is passed back to the system
                                                       semaphore.Release()
                                                   End Try
                                               End Function)

                        runningTasks.Add(encoderTask)

                    End If

                End While

                ' From here on, OnBatchLoaded will cancel this wait when new jobs arrive.
                TaskWhenAllIsWaitng = True

                Try

                    Await Task.WhenAll(runningTasks).Wait(cancellationToken)

                Catch ex As Exception
                    ' Reset the CancellationTokenSource.
                    If Not cancellationTokenSource.TryReset() Then
                        cancellationTokenSource = New CancellationTokenSource()
                    End If
                    cancellationToken = cancellationTokenSource.Token
                    ' Faulted tasks are reported by their innermost exception message, then all
                    ' completed tasks are dropped so they are not reported again.
                    For Each lFaultedTask In runningTasks.Where(Function(t) t.IsFaulted)
                        RaiseEvent ProcessError(lFaultedTask.Exception.GetBaseException().Message)
                    Next
                    runningTasks.RemoveAll(Function(t) t.IsCompleted)
                    ' Both branches tell the window the queue is idle; only an empty job list ends
                    ' the batch, and clearing _ProcessQueueIsRunning here stops the check below
                    ' from raising BatchCompleted a second time.
                    If Not _ProcessJobList.IsEmpty Then
                        RaiseEvent ProcessQueueIsRunning(False)
                    Else
                        RaiseEvent ProcessQueueIsRunning(False)
                        _ProcessQueueIsRunning = False
                        RaiseEvent BatchCompleted(_StopProcessing)
                    End If

                End Try

                TaskWhenAllIsWaitng = False

                ' The normal end of a batch: BatchCompleted is raised once, and after that the
                ' loop polls for new jobs every 1.5 seconds.
                If _ProcessJobList.IsEmpty Then
                    If _ProcessQueueIsRunning Then
                        RaiseEvent ProcessQueueIsRunning(False)
                        _ProcessQueueIsRunning = False
                        RaiseEvent BatchCompleted(_StopProcessing)
                    End If

                    _StopProcessing = False
                    Await Task.Delay(1500)
                Else
                    RaiseEvent ProcessQueueIsRunning(False)
                    ' On a stop request, jobs still waiting for a slot are dropped; jobs already
                    ' started are not touched.
                    If _StopProcessing Then
                        RaiseEvent ProcessQueueIsRunning(False)
                        _ProcessQueueIsRunning = False
                        _ProcessJobList.Clear()
                        Await Task.Delay(50)
                        _StopProcessing = False
                    End If
                    Await Task.Delay(100)
                End If

            Loop

        Catch ex As Exception


        End Try

        ' Reached only when an exception leaves the loop; clearing the flag lets OnBatchLoaded or
        ' StartJobQueue start a new listener.
        _ProcessQueueIsListening = False



    End Function

    Private Sub EncoderJobQueueUI_Closing() Handles EncoderJobQueueUI.Closing

    End Sub
End Class
