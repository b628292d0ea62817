' Holds a queue of MPEG-H decode jobs, one progress control per job, and runs them in parallel
' with a concurrency limit based on the processor count. LoadDecodeJobToQueue adds and configures
' a control for each job, and btnStart_Click (or StartJobQueue) then runs every queued control
' through a SemaphoreSlim-throttled task loop. The controls' ProgressUpdate events feed
' CalculateTotalAnUpdateProgress, which averages their progress into the form's overall bar. The
' shared _StopProcessing flag lets Stop or Close keep any further jobs from launching.
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports TaggingApp.IsolatedStorage

Public Class frmMPEGHDecoderQueue

  Dim ConfigManager As ConfigurationManager

  Private mFileControls() As utrlMPEGHDecodeProgress = {}

  Private _StopProcessing As Boolean = False

  Private _NoOfConversionsToRun As Integer

  Private _NoOfConversionRunning As Integer

  Private _CalculateTotalAnUpdateProgressCount As Integer = 0

  Friend Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ConfigManager = ConfigurationManager.GetConfigurationManager("MMHMPEGHDecoder")

  End Sub

  Private Sub frmEncoderQueue_Load(sender As Object, e As EventArgs) Handles Me.Load

    ' Restores the saved form settings from the manager created in the constructor.
    ConfigManager.ReadFormSettings(Me, False)

  End Sub

  Public Function LoadDecodeJobToQueue(pFilename As String, pInputStreamNo As Integer, pOutputFolder As String, pTargetLoudness As Integer, pTempFolder As String, pChannelLayout As String, pConvertToFLAC As Boolean) As Boolean

    Dim NoOfFilesToProcess As Integer = mFileControls.Count
    Dim retVal As Boolean

    Try

      Dim errString As String = ""

      'There are files to process
      Dim vcJob As utrlMPEGHDecodeProgress = AddNewFileControl()

      ' DecoderSettings returns an empty string when the settings are accepted and an error
      ' message otherwise.
      errString = vcJob.DecoderSettings(pFilename, pInputStreamNo, pOutputFolder, pTargetLoudness, pTempFolder, pChannelLayout, pConvertToFLAC)

      ' A settings error is shown, the control is taken out of the queue and the function
      ' returns False.
      If errString <> "" Then
        XtraMessageBox.Show("Error: " & errString,
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' The control was appended last by AddNewFileControl, so shrinking the array by one drops
        ' exactly that control before it is disposed.
        ReDim Preserve mFileControls(mFileControls.Length - 2)
        vcJob.Dispose()
        Return False
      End If

      vcJob.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
      vcJob.Visible = True

      ' Each job's progress events drive the combined progress bar.
      AddHandler vcJob.ProgressUpdate, AddressOf CalculateTotalAnUpdateProgress

      retVal = True

    Catch ex As Exception
      XtraMessageBox.Show("Error in LoadEncodeJobToQueue: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      retVal = False
    End Try

    Return retVal

  End Function

  Private Sub MakeLog(pValue As String)

    ' The item is added through BeginInvokeSafe so that callers on worker threads can log to the
    ' list box.
    ListBoxControl1.BeginInvokeSafe(Sub() ListBoxControl1.Items.Add(pValue))

  End Sub

  Private Function AddNewFileControl() As utrlMPEGHDecodeProgress

    Dim FileNo As Integer
    FileNo = mFileControls.Length
    ReDim Preserve mFileControls(FileNo)

    mFileControls(FileNo) = New utrlMPEGHDecodeProgress
    With mFileControls(FileNo)
      .Name = "vcFile" & FileNo.ToString
      .Visible = False
      .Parent = XtraScrollableControl1

      If mFileControls.Length = 1 Then
        .Left = 1
        .Top = 2
      Else
        .Left = 1
        ' Controls stack downward using the first control's height plus a 3-pixel gap, so with a
        ' height of 50 the tops are 2, 55, 108.
        .Top = mFileControls(FileNo - 1).Top + mFileControls(0).Height + 3
      End If

      .Width = XtraScrollableControl1.Width - 2
      ' The tag stores the control's index in mFileControls.
      .Tag = FileNo
    End With

    Return mFileControls(FileNo)

  End Function

  Private Sub CalculateTotalAnUpdateProgress()

    _CalculateTotalAnUpdateProgressCount += 1

    ' The bar is refreshed only on every (_NoOfConversionRunning + 1)th event; for example, with 2
    ' running it updates on the third call and the counter then resets.
    If _CalculateTotalAnUpdateProgressCount > _NoOfConversionRunning Then
      _CalculateTotalAnUpdateProgressCount = 0

      Try
        Dim retValue As Integer
        retValue = 0
        If mFileControls.Length = 1 Then
          'Only 1 file being processed no need to avg progress
          ProgressBarControl1.BeginInvokeSafe(Sub() ProgressBarControl1.EditValue = mFileControls(0).Progress)
        Else
          For Each rec As utrlMPEGHDecodeProgress In mFileControls
            retValue += rec.Progress
          Next
          ' Integer sum divided by the job count, so controls at 40 and 60 show 50 percent.
          ProgressBarControl1.BeginInvokeSafe(Sub() ProgressBarControl1.EditValue = retValue / mFileControls.Length)
        End If
      Catch ex As Exception
      End Try
    End If

  End Sub

  Public Sub StartJobQueue()

    ' Runs the same path as a user click on btnStart.
    btnStart.PerformClick()

  End Sub

  Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

    _StopProcessing = True

    Me.Close()

  End Sub

  Private Sub btnStopProcessing_Click(sender As Object, e As EventArgs) Handles btnStopProcessing.Click

    _StopProcessing = True

    Label1.Text = "Stop pending (waiting on current file to complete)"

  End Sub

  Private Sub frmMPEGHDecoderQueue_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

    ConfigManager.WriteFormSettings(Me)

    ConfigManager.Persist()

  End Sub

  Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

    ' A run disables btnStart, so a second start during a run returns here.
    If btnStart.Enabled = False Then Exit Sub

    _StopProcessing = False

    With ProgressBarControl1
      .Properties.Minimum = 0
      .Properties.PercentView = True
      .Properties.Maximum = 100
      .EditValue = 0
      .Visible = True
    End With

    Invalidate()

    btnStopProcessing.Enabled = True
    btnClose.Enabled = False
    Label1.Text = "Processing Queue"

    btnStart.Enabled = False

    ' Yields to the message loop so the label, button and progress bar changes can paint before
    ' the jobs begin.
    Await Task.Delay(100)

    Dim queueFailed As Boolean = False

    Try

      'Start processing the job files
      '#####################################################################################################

      'Start the multitasker
      Dim vcTskSemaphore As SemaphoreSlim

      Dim NoOfProcessors As Integer
      Dim mTasks As List(Of Task)

      NoOfProcessors = Environment.ProcessorCount

      _NoOfConversionsToRun = 1
      ' The job limit scales with the cores, for example 6 processors give 3 concurrent decodes
      ' and fewer than 4 give 1.
      If NoOfProcessors >= 4 Then _NoOfConversionsToRun = 2
      If NoOfProcessors >= 6 Then _NoOfConversionsToRun = 3
      If NoOfProcessors >= 8 Then _NoOfConversionsToRun = 4

      mTasks = New List(Of Task)
      vcTskSemaphore = New SemaphoreSlim(_NoOfConversionsToRun)

      Dim NoOfTasksLaunched As Integer = 1
      _NoOfConversionRunning = 0

      For Each vcCnv As utrlMPEGHDecodeProgress In mFileControls
        If NoOfTasksLaunched <= mFileControls.Length Then
          ' A slot is acquired before each launch, so no more than _NoOfConversionsToRun decodes
          ' are active at once.
          Await vcTskSemaphore.WaitAsync()

          _NoOfConversionRunning += 1

          ' The stop flag is checked after the wait, so a stop requested while queued jobs are
          ' waiting for a slot keeps any further jobs from starting.
          If _StopProcessing Then Exit For

          mTasks.Add(Task.Run(Async Function()
                                Try
                                  Await vcCnv.RunDecoding(False)
                                Finally
                                  ' Releasing in Finally frees the slot even when a decode throws,
                                  ' so later jobs are not blocked.
                                  vcTskSemaphore.Release()
                                End Try
                              End Function))

          _NoOfConversionRunning -= 1
        End If

        NoOfTasksLaunched += 1

      Next

      ' Waits for every launched decode, including those already running when a stop was
      ' requested.
      Await Task.WhenAll(mTasks)

      ' Forces the bar to 100 because the averaged value is only refreshed on throttled progress
      ' events.
      ProgressBarControl1.EditValue = 100

    Catch ex As Exception
      queueFailed = True
      XtraMessageBox.Show("Error in btnStart_Click: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

    btnStopProcessing.Enabled = False
    btnClose.Enabled = True
    btnStart.Enabled = True

    ' A failure outranks a stop when choosing the final status text.
    If queueFailed Then
      Label1.Text = "Queue Failed"
    ElseIf _StopProcessing Then
      Label1.Text = "Queue Stopped"
    Else
      Label1.Text = "Queue Completed"
    End If

    Application.DoEvents()

  End Sub

End Class
