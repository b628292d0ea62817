Imports System.ComponentModel
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports System.Threading
Imports Timer = System.Threading.Timer

Public Class frmEncoderQueue
    Private ConfigManager As IsolatedStorage.ConfigurationManager

    Private mFileControls() As utrlEncodeProgress = {}

    ''' <summary>
    ''' Set to TRUE to cancel the current processing
    ''' </summary>
    ''' <remarks></remarks>
    Private _StopProcessing As Boolean = False

    ''' <summary>
    ''' Holds setting for the number of encodings we have ie No of CPU cores 
    ''' </summary>
    ''' <remarks></remarks>
    Private _NoOfConversionsToRun As Integer

    ''' <summary>
    ''' Gets this number of encodings currenty running
    ''' </summary>
    ''' <remarks></remarks>
    Private _NoOfConversionRunning As Integer

    Private _CalculateTotalAnUpdateProgressCount As Integer = 0

    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager("PriraVan1")


    End Sub

    Private Sub frmEncoderQueue_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Form settings are read here and written back in frmEncoderQueue_Closing.
        ConfigManager.ReadFormSettings(Me, False)

    End Sub

    Public Function LoadEncodeJobToQueue(ByVal pFilename As String, ByVal pDolbyEncoderFolder As String, ByVal pEncodeFormat As String, ByVal pDDEProperties As clsDEEPproperties, ByVal pEncodeOuputFolder As String, ByVal pOutputFilePrefix As String, ByVal pOutputMKV As Boolean, ByVal pOutputM4A As Boolean, ByVal pOutputMP4 As Boolean) As Boolean

        Dim lCount = mFileControls.Count
        Dim lReadFileJobInfoSuccessful = False
        Dim lReadFileJobInfoMessage = ""

        Try

            'Populate the file info
            Dim lFileControl = AddNewFileControl()

            lReadFileJobInfoMessage = lFileControl.EncoderSettings(pFilename, pDolbyEncoderFolder, pEncodeFormat, pDDEProperties)

            ' A non-empty message is shown, but the job is still added and the function still
            ' returns True.
            If lReadFileJobInfoMessage <> "" Then
                XtraMessageBox.Show("Error: " & lReadFileJobInfoMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            lFileControl.EncoderOutputFiles(pEncodeOuputFolder, pOutputFilePrefix, pOutputMKV, pOutputM4A, pOutputMP4)

            lFileControl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

            lFileControl.Visible = True

            'Add the event so we can calculate the total progress
            AddHandler lFileControl.ProgressUpdate, AddressOf CalculateTotalAnUpdateProgress

            Return True

        Catch ex As Exception

            XtraMessageBox.Show("Error in LoadEncodeJobToQueue: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False

        End Try

    End Function

    Private Sub MakeLog(ByVal pValue As String)
        'Add to the log
        ListBoxControl1.BeginInvokeSafe(Sub() ListBoxControl1.Items.Add(pValue))

    End Sub

    Private Function AddNewFileControl() As utrlEncodeProgress
        'Add a new file control

        'Increase array by 1
        Dim lCount = mFileControls.Length
        ' ReDim Preserve to upper bound lCount grows the array by one, e.g. from 2 to 3 elements,
        ' and keeps the existing controls.
        ReDim Preserve mFileControls(lCount)

        'Add the control
        mFileControls(lCount) = New utrlEncodeProgress
        With mFileControls(lCount)
            .Name = "vcFile" & lCount.ToString
            .Visible = False
            .Parent = XtraScrollableControl1


            If mFileControls.Length = 1 Then
                .Left = 1
                .Top = 2
            Else
                .Left = 1
                ' Stacks each control under the previous one using the first control's height plus
                ' a 3 pixel gap, e.g. height 60 gives tops 2, 65, 128.
                .Top = mFileControls(lCount - 1).Top + mFileControls(0).Height + 3
            End If

            ' Two pixels narrower than the scroll area to allow for the left offset of 1.
            .Width = XtraScrollableControl1.Width - 2
            .Tag = lCount

        End With

        Return mFileControls(lCount)
    End Function

    Private Sub CalculateTotalAnUpdateProgress()
        'When any of the file processors notifies that progress has changed, work out the total progress

        _CalculateTotalAnUpdateProgressCount += 1

        ' Recalculates only when the count passes _NoOfConversionRunning, so with 2 running only
        ' every third notification updates the bar.
        If _CalculateTotalAnUpdateProgressCount > _NoOfConversionRunning Then

            'Reset the count to limit the update
            _CalculateTotalAnUpdateProgressCount = 0

            'Update the controls on the screen
            Try

                'Perform the update on the UI thread
                Dim lTotal = 0
                If mFileControls.Length = 1 Then
                    'Only 1 file, so just set its progress
                    ProgressBarControl1.BeginInvokeSafe(Sub() Me.ProgressBarControl1.EditValue = mFileControls(0).Progress)
                Else
                    'Average across the files
                    For Each vc In mFileControls
                        lTotal += vc.Progress
                    Next
                    ' Averages the files' progress, e.g. files at 100, 50 and 0 give 150 / 3 = 50;
                    ' the division gives a Double.
                    ProgressBarControl1.BeginInvokeSafe(Sub() Me.ProgressBarControl1.EditValue = (lTotal / mFileControls.Length))
                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

    Public Sub StartJobQueue()
        btnStart.PerformClick()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        _StopProcessing = True
        Me.Close()
    End Sub

    Private Sub btnStopProcessing_Click(sender As Object, e As EventArgs) Handles btnStopProcessing.Click
        _StopProcessing = True
        ' Only sets the flag; running encodes are not interrupted.
        Label1.Text = "Stop pending (waiting on current file to complete)"
    End Sub

    Private Sub frmEncoderQueue_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Async Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

        ' The button stays disabled for the whole run, so this blocks a second start, including
        ' one from StartJobQueue.
        If btnStart.Enabled = False Then
            Exit Sub 'Processing already running
        End If

        ' Cleared so a stop from an earlier run does not skip this one.
        _StopProcessing = False

        ProgressBarControl1.Properties.Minimum = 0

        '''' NOTE: If the max is greater than 100, then the bar will not move properly, as the controls only do multiples of 'max / 100'
        ProgressBarControl1.Properties.PercentView = True
        ProgressBarControl1.Properties.Maximum = 100


        ProgressBarControl1.EditValue = 0
        ProgressBarControl1.Visible = True
        Me.Invalidate()

        btnStopProcessing.Enabled = True
        btnClose.Enabled = False

        Label1.Text = "Processing Queue"
        btnStart.Enabled = False

        'Allow the gui to update
        Await Task.Delay(100)

        Dim lQueueError As String = ""

        Try


            'Work out how many conversions to run at a time
            Dim lNoOfCores = Environment.ProcessorCount

            ' Concurrency from core count: 1-3 cores run 1 file, 4-5 run 2, 6-7 run 3, and 8 or
            ' more run 4.
            _NoOfConversionsToRun = 1

            If lNoOfCores >= 4 Then
                _NoOfConversionsToRun = 2
            End If

            If lNoOfCores >= 6 Then
                _NoOfConversionsToRun = 3
            End If

            If lNoOfCores >= 8 Then
                _NoOfConversionsToRun = 4
            End If

            Dim lTaskList As New List(Of Task)

            'Create a Semaphore to limit number of concurrent threads
            Dim lSemaphoreSlim As New SemaphoreSlim(_NoOfConversionsToRun)


            Dim x = 1: _NoOfConversionRunning = 0

            'Start converting
            For Each vc In mFileControls

                Dim i = x
                If i <= mFileControls.Length Then

                    'When a slot is available, run a thread
                    Await lSemaphoreSlim.WaitAsync

                    'Start a new thread (if we are current running the set number on threads, then this will wait until the thread that's been running longest completes)
                    If _StopProcessing = True Then
                        ' The stop flag is checked only once a slot is free, so files already
                        ' running finish and files not yet started are skipped.
                        Exit For
                    End If

                    'Flag as running
                    Interlocked.Increment(_NoOfConversionRunning)

                    ' Task.Run is not awaited here, so the loop goes straight on to wait for the
                    ' next free slot.
                    lTaskList.Add(Task.Run(
                        Async Function()

                            ' Finally releases the slot even if the encoding throws, otherwise a
                            ' later WaitAsync would never return.
                            Try
                                'Process the file
                                Dim lCreationResult = Await vc.RunEncoding
                            Finally
                                'Flag as no longer running
                                Interlocked.Decrement(_NoOfConversionRunning)
                                'Release to slot
                                lSemaphoreSlim.Release()
                            End Try

                        End Function))

                End If

                x += 1

            Next

            'Wait for all conversions to complete
            Await Task.WhenAll(lTaskList)

            'Force the progress update to display 100%
            If Not _StopProcessing Then
                ProgressBarControl1.EditValue = 100
            End If

            'End of procesing file

        Catch ex As Exception

            lQueueError = ex.Message
            MakeLog("Error: " & ex.Message)

        End Try

        btnStopProcessing.Enabled = False
        btnClose.Enabled = True
        btnStart.Enabled = True

        ' Shows "Queue Stopped" whenever stop was pressed, even if every file had already started.
        If lQueueError <> "" Then
            Label1.Text = "Queue Failed: " & lQueueError
        ElseIf _StopProcessing Then
            Label1.Text = "Queue Stopped"
        Else
            Label1.Text = "Queue Completed"
        End If

        'Allow the GUI to update
        Application.DoEvents()

    End Sub


End Class
