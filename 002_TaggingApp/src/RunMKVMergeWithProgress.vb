Imports System.Threading
Imports DevExpress.Utils.DirectXPaint.Svg
Imports DevExpress.XtraEditors
Imports VelsaVo.modUtils

''' <summary>
''' Runs a console program on a worker thread and turns its "Progress: NN%" output lines into
''' ProgressChanged events.
''' </summary>
Public Class RunMKVMergeWithProgress
    Public Event ProgressChanged(pProgress As Integer)
    Public Event ProcessID(pProcessID As Integer)

    Private _CancelProcess As Boolean = False

    Private Function RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String) As Boolean
        Dim percentage As Integer = 0

        ' Cleared at the start so a cancel from an earlier run does not kill this one.
        _CancelProcess = False

        Try
            ' Create the process start info.
            Dim processStartInfo As New Diagnostics.ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            processStartInfo.CreateNoWindow = True
            ' Must be False for the output streams to be redirected.
            processStartInfo.UseShellExecute = False
            processStartInfo.RedirectStandardError = True
            processStartInfo.RedirectStandardOutput = True

            Using exeProcess As New Diagnostics.Process
                exeProcess.StartInfo = processStartInfo
                exeProcess.Start()
                exeProcess.BeginErrorReadLine()

                While Not exeProcess.HasExited
                    Dim sLine As String = exeProcess.StandardOutput.ReadLine()
                    If sLine IsNot Nothing AndAlso sLine.StartsWith("Progress:") Then
                        Try
                            ' Example: "Progress: 42%" becomes "42" before GetInt.
                            percentage = GetInt(sLine.Replace("Progress: ", "").Replace("%", "").Trim)
                            RaiseEvent ProgressChanged(percentage)
                        Catch ex As Exception
                        End Try
                    End If
                    If _CancelProcess Then
                        exeProcess.Kill()
                    End If
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
            End Using

            ' True also after a failing exit code. False after a cancel or when an exception is
            ' thrown, such as when the program cannot start.
            RunExeBGAndGetOutput = Not _CancelProcess
        Catch ex As Exception
            RunExeBGAndGetOutput = False
        End Try
    End Function

    Public Sub CancelProcess()
        _CancelProcess = True
    End Sub

    ''' <summary>
    ''' Returns False after a cancel or when the program cannot start. ProgressChanged is raised on the worker thread, so UI handlers must
    ''' marshal to the UI thread.
    ''' </summary>
    Public Async Function RunExeBGAndGetOutputAsync(pExePathAndName As String, pCommandLineArgs As String) As Task(Of Boolean)

        ' Prevent mKV Merge from using 2 threads on Mono-Core CPUs
        If pExePathAndName.ToLower.Contains("mkvmerge.exe") Then pCommandLineArgs = "--priority highest " & pCommandLineArgs
        ' LongRunning because the polling loop holds its thread for the whole run.
        Dim myTask = New Task(Of Boolean)(
                Function()
                    Return Me.RunExeBGAndGetOutput(pExePathAndName, pCommandLineArgs)
                End Function,
                    TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        myTask.Start()
        Return Await myTask

    End Function

End Class
