' Collects per-file decode settings, turns them into decode jobs shown on a queue form, and runs
' those jobs with a cap on how many run at once. File settings must be added before
' AddBatchDecodeSettings, because only files still in the bag at that moment become jobs. A batch
' starts from the form's start request or from StartJobQueue. A stop request from the form or from
' StopJobQueue prevents new jobs from launching, but jobs already running are not interrupted.
' BatchCompleted fires after every launched job has ended.
Imports System.Threading

Public Class DolbyDecodeBatchController

    Private _ListOfFilesToDecode As System.Collections.Concurrent.ConcurrentBag(Of FileDecodeSettings)
    Private _BatchDecodeSettings As BatcheDecodeSettings
    Private _ProcessJobList As New List(Of IQueueProcess)

    Private WithEvents DecoderJobQueueUI As frmProcessQueue
    ''' <summary>
    ''' Reset at the start of each batch and checked only between job launches.
    ''' </summary>
    Private _StopProcessing As Boolean = False
    Private _NoOfConversionRunning As Integer

    Public Event ProcessError(pError As String)
    Public Event ProcessCompleted()
    Public Event BatchCompleted(pCancelledByUser As Boolean)

    Private Sub BatchError(pError As String)
        RaiseEvent ProcessError(pError)
    End Sub
    Private Sub AProcessHaseCompleted()
        RaiseEvent ProcessCompleted()
    End Sub

    Private Sub _frmEncoderJobQueue_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DecoderJobQueueUI.Closing
    End Sub

    Private Sub _frmEncoderJobQueue_StopProcessong() Handles DecoderJobQueueUI.StopProcessong
        _StopProcessing = True
    End Sub

    Public Sub New()
        _ListOfFilesToDecode = New System.Collections.Concurrent.ConcurrentBag(Of FileDecodeSettings)
    End Sub
    ''' <summary>
    ''' Zero means StartBatchProcessing chooses the limit from the processor count; any other value
    ''' is used as the limit directly.
    ''' </summary>
    Private mNoOfConversionsToRun As Integer = 0
    Public WriteOnly Property NoOfConversionsToRun As Integer
        Set(value As Integer)
            mNoOfConversionsToRun = value
        End Set
    End Property

    Friend Sub AddFileDecodeSettings(pFileDecodeSettings As FileDecodeSettings)
        _ListOfFilesToDecode.Add(pFileDecodeSettings)
    End Sub

    Friend Sub AddBatchDecodeSettings(pDecodeSettings As BatcheDecodeSettings)
        _BatchDecodeSettings = pDecodeSettings
        ' The form is created only once, so later calls add more progress rows to the same window.
        If DecoderJobQueueUI Is Nothing Then
            DecoderJobQueueUI = New frmProcessQueue("Atmos Decoding Queue")
        End If
        ' Jobs follow the order the bag hands files out, which need not match the order files
        ' were added. Each file is taken from the bag so it gets only one job.
        Dim Settings As FileDecodeSettings = Nothing
        While _ListOfFilesToDecode.TryTake(Settings)
            Dim ConvertFileProcess As New DolbyDecodeFileProcess
            With ConvertFileProcess
                .SetDecoderSettings(Settings)
                .SetBatchDecoderSettingsings(pDecodeSettings)
                .ProcessProgressControl = DecoderJobQueueUI.AddProgressControl(.ProcessName)
                ' Job errors and completions are forwarded to listeners of this controller as its
                ' own events.
                AddHandler ConvertFileProcess.ProcessError, AddressOf BatchError
                AddHandler ConvertFileProcess.ProcessCompleted, AddressOf AProcessHaseCompleted
            End With
            _ProcessJobList.Add(ConvertFileProcess)
        End While
        DecoderJobQueueUI.Show()
    End Sub

    Public Sub ShowQuequeUI()
        If Not DecoderJobQueueUI Is Nothing Then
            DecoderJobQueueUI.Show()
        End If
    End Sub
    Friend Sub StopJobQueue()
        _StopProcessing = True
    End Sub

    Private Async Sub _frmEncoderJobQueue_StartProcessing() Handles DecoderJobQueueUI.StartProcessing
        Await StartBatchProcessing()

    End Sub

    Public Async Function StartBatchProcessing() As Task(Of Integer)
        Dim NoOfConversionsToRun As Integer = 1
        ' For example, 6 cores give 3 concurrent jobs, 4 or 5 cores give 2, and fewer than 4 give
        ' 1.
        If mNoOfConversionsToRun = 0 Then
            Dim NoOfCores = Environment.ProcessorCount
            If NoOfCores >= 4 Then NoOfConversionsToRun = 2
            If NoOfCores >= 6 Then NoOfConversionsToRun = 3
            If NoOfCores >= 8 Then NoOfConversionsToRun = 4
        Else
            NoOfConversionsToRun = mNoOfConversionsToRun
        End If
        _StopProcessing = False
        Dim TaskList As New List(Of Task)
        ' Each job takes a slot before it starts and frees it in Finally, so a job that fails
        ' still makes room for the next one.
        Dim TaskSemaphore As New SemaphoreSlim(NoOfConversionsToRun)
        Dim NoOfFilesConverted As Integer = 1
        _NoOfConversionRunning = 0
        For Each ConvertFileProcess As IQueueProcess In _ProcessJobList
            DecoderJobQueueUI.ProcessQueIsRunning = True
            ' Blocks while the limit is reached, so the next job launches only after a running one
            ' finishes.
            Await TaskSemaphore.WaitAsync
            _NoOfConversionRunning += 1
            ' Checked after the wait, so a stop requested while the loop was waiting launches no
            ' further jobs.
            If _StopProcessing Then
                Exit For
            End If
            TaskList.Add(Task.Run(
                Async Function()
                    Try
                        Await ConvertFileProcess.StartProcess
                    Finally
                        TaskSemaphore.Release()
                    End Try
                End Function))
            _NoOfConversionRunning -= 1
            If _StopProcessing Then
                Exit For
            End If
            NoOfFilesConverted += 1
        Next
        ' Waits for the jobs already launched even after a stop, and BatchCompleted reports
        ' whether a stop was requested.
        Await Task.WhenAll(TaskList)
        DecoderJobQueueUI.ProcessQueIsRunning = False
        RaiseEvent BatchCompleted(_StopProcessing)
    End Function

    Friend Async Function StartJobQueue() As Task(Of Integer)
        ' If no batch settings were ever added, there is no form and no job list, so nothing
        ' starts and the function returns 0.
        If Not DecoderJobQueueUI Is Nothing Then
            Await Task.Delay(50)
            Return Await StartBatchProcessing()
        End If
    End Function

End Class
