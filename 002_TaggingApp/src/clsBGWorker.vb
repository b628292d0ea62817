' Runs an external program with no window, either through a BackgroundWorker that the caller waits
' on while pumping UI messages, or on a long-running Task that the caller awaits. The worker path
' goes RunExeInBackGround, then RunExe, which stores the path and arguments in fields, then
' worker_DoWork and RunExeBG. RunWorkerCompleted sets _BGWorkerComplete, which ends the caller's
' loop, and reports the outcome through RunExeInBackGround_Complete. The Task path raises
' dot-style progress strings from a timer, while the worker path raises spinner strings from its
' wait loop.
Imports System.Threading
Imports System.Threading.Tasks

Public Class clsBGWorker

 Public WithEvents bgWorker As System.ComponentModel.BackgroundWorker

 Private _ExePathAndName As String
 Private _CommandLineArgs As String
 Private _HideExe As String = True
 Private _Wait As String = True

 Private _BGWorkerComplete As Boolean = False

 Public Event RunExeInBackGround_Complete(Success As Boolean)
 Public Event RunExeInBackGround_Progress(Toggle As String)
 Public Event RunExeInBackGround_ShowMsg(msg As String)

 WithEvents _Timer As Timers.Timer
 Private _TimeCount As Integer

 Sub New()

   bgWorker = New System.ComponentModel.BackgroundWorker

 End Sub


 ''' <summary>
 ''' _TimeCount starts at -1, so with 600 ms ticks the strings run "", ".", "..", "...", "....", and
 ''' then "....." on the sixth tick, which resets the count to -1. One full cycle takes 3.6 s.
 ''' Elapsed fires on a thread-pool thread, so this progress event is raised off the UI thread.
 ''' </summary>
 Private Sub OnTimedEvent(source As Object, e As Timers.ElapsedEventArgs) Handles _Timer.Elapsed


   _TimeCount += 1

   Select Case _TimeCount
     Case 0
       RaiseEvent RunExeInBackGround_Progress("")
     Case 1
       RaiseEvent RunExeInBackGround_Progress(".")
     Case 2
       RaiseEvent RunExeInBackGround_Progress("..")
     Case 3
       RaiseEvent RunExeInBackGround_Progress("...")
     Case 4
       RaiseEvent RunExeInBackGround_Progress("....")
     Case Is > 4
       RaiseEvent RunExeInBackGround_Progress(".....")
       _TimeCount = -1
   End Select

 End Sub

 ''' <summary>
 ''' Blocks the task thread until the program exits. Start failures are caught here and shown in a
 ''' message box, so they never reach the awaiting caller.
 ''' </summary>
 Private Sub RunExeInBackGroundNew(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String)
   Try
     Dim startInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)

     startInfo.CreateNoWindow = True
     startInfo.WindowStyle = ProcessWindowStyle.Hidden

     Using exeProcess As New Process
       exeProcess.StartInfo = startInfo

       exeProcess.Start()
       exeProcess.WaitForExit()
       exeProcess.Close()
       exeProcess.Dispose()
     End Using

   Catch ex As Exception
     DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program:  " & pExePathAndName & " " & ex.Message)
   End Try
 End Sub

 ''' <summary>
 ''' Blocks the caller until the worker finishes. When it is called from the UI thread, the worker's
 ''' completion is posted to the message queue, and the DoEvents calls deliver it so that
 ''' _BGWorkerComplete can become True. Each pass sleeps about 400 ms, and a spinner frame is raised
 ''' every second pass, about every 800 ms.
 ''' </summary>
 Public Sub RunExeInBackGround(ByVal pExeName As String, ByVal pCommandLineArgs As String)

   Dim ToggleCount As Integer = 0

   _Wait = True
   _BGWorkerComplete = False

   ' pExeName is resolved relative to the application's base directory.
   RunExe(System.IO.Path.Combine(AppContext.BaseDirectory, pExeName), pCommandLineArgs, True)


   Do Until _BGWorkerComplete = True
     ToggleCount += 1
     Application.DoEvents()
     Thread.Sleep(100)
     Application.DoEvents()
     Thread.Sleep(100)
     Application.DoEvents()
     Thread.Sleep(100)
     Application.DoEvents()
     Thread.Sleep(100)
     If ToggleCount = 2 Then
       RaiseEvent RunExeInBackGround_Progress(" |")
     ElseIf ToggleCount = 4 Then
       RaiseEvent RunExeInBackGround_Progress(" /")
     ElseIf ToggleCount = 6 Then
       RaiseEvent RunExeInBackGround_Progress(" -")
     ElseIf ToggleCount = 8 Then
       RaiseEvent RunExeInBackGround_Progress(" \")
       ToggleCount = 0
     End If

     Application.DoEvents()

   Loop

 End Sub


 ''' <summary>
 ''' The path and arguments go into fields because DoWork receives no arguments here. RunWorkerAsync
 ''' throws if the worker is already busy.
 ''' </summary>
 Private Sub RunExe(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String, Optional ByVal pHideExe As Boolean = True)

   _ExePathAndName = pExePathAndName
   _CommandLineArgs = pCommandLineArgs
   _HideExe = pHideExe

   bgWorker.RunWorkerAsync()

 End Sub

 Private Sub worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
   Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
   RunExeBG(_ExePathAndName, _CommandLineArgs, worker, e)
 End Sub

 Private Sub RunExeBG(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
   Try
     Dim startInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
     startInfo.CreateNoWindow = True
     startInfo.WindowStyle = ProcessWindowStyle.Hidden

     Using exeProcess As New Process
       exeProcess.StartInfo = startInfo
       exeProcess.Start()
       ' RunExeInBackGround sets _Wait to True, so completion means the program has exited.
       If CBool(_Wait) Then
         exeProcess.WaitForExit()
         exeProcess.Close()
         exeProcess.Dispose()
       End If
     End Using
   Catch ex As Exception
     DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program:  " & pExePathAndName & " " & ex.Message)
     ' Marks the run as cancelled, so RunWorkerCompleted raises Complete(False).
     e.Cancel = True
   End Try
 End Sub

 Private Sub bgWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged
   'Sorry that I doing nothing here :)
 End Sub


 Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted

   ' The flag is set before the branches, so the wait loop ends even when e.Error holds an
   ' exception, a case that raises no Complete event.
   _BGWorkerComplete = True

   If e.Error IsNot Nothing Then    'Show any error on the worker thread that might have happened
     DevExpress.XtraEditors.XtraMessageBox.Show(e.Error.Message)
   ElseIf e.Cancelled Then   'Check Cancel operation,  set when the external program could not be run
     RaiseEvent RunExeInBackGround_Complete(False)
   Else
     RaiseEvent RunExeInBackGround_Complete(True)
   End If

 End Sub

 ''' <summary>
 ''' A new timer is created on each call. It is disabled only after the awaited task ends, and the
 ''' function returns True whether or not the program started.
 ''' </summary>
 Public Async Function RunExeInBackGroundAsync(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String) As Task(Of Boolean)

   _Timer = New System.Timers.Timer With {
                   .Interval = 600,
                   .AutoReset = True
   }

   _TimeCount = -1

   _Timer.Enabled = True

   Dim backgroundTask As New Task(Sub()
                                    RunExeInBackGroundNew(pExePathAndName, pCommandLineArgs)
                                  End Sub, TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)

   backgroundTask.Start()

   Await backgroundTask

   _Timer.Enabled = False

   Return True

 End Function

End Class
