' Runs mkvmerge, mkvextract or another executable from the application folder off the caller's
' thread, and raises ProgressChanged with the percentage parsed from each "Progress:" line on
' standard output. The wrapper functions run RunExeBGAndGetOutput on a long-running task; it
' blocks until exit and keeps the live process in _CurrentProcess. RunExeAndGetOutputAsync instead
' awaits exit with a token from _CancellationTokenSource. Setting CancelProcess reaches both paths
' by cancelling the token and killing the recorded process. Failures come back as ErrorEvent plus
' a False result.
Imports System.IO
Imports System.Threading
Public Class RunMKVMergeWithProgress
    Public Event ProgressChanged(pProgress As Integer)
    Public Event ProcessID(pProcessID As Integer)
    Public Event ErrorEvent(pErrorMsg As String)
    Private _CurrentProcess As Process
    Private _CancelProcess As Boolean = False
    Private _CancellationTokenSource As CancellationTokenSource = Nothing
    Public WriteOnly Property CancelProcess As Boolean
        Set(value As Boolean)
            _CancelProcess = value

            ' Cancelling the token makes the pending WaitForExitAsync throw, which kills the
            ' process on the async path; the Kill below covers the blocking path.
            If value = True And _CancellationTokenSource IsNot Nothing Then _CancellationTokenSource.Cancel()
            ' Kill can throw, for example when the process has already exited, and that failure is
            ' ignored.
            Try
                If _CancelProcess = True AndAlso _CurrentProcess IsNot Nothing Then
                    _CurrentProcess.Kill()
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property
    Private Function RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String) As Boolean
        ' Resetting here keeps a cancel from an earlier run from making this run report False.
        _CancelProcess = False

        Try
            Dim oProcessStartInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs) With {.CreateNoWindow = True, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}

            Using process As New Process()
                process.EnableRaisingEvents = True
                process.StartInfo.RedirectStandardError = True
                process.StartInfo.RedirectStandardOutput = True
                AddHandler process.OutputDataReceived, AddressOf OnDataReceived

                process.StartInfo = oProcessStartInfo.ForMono()
                process.Start()
                ' _CurrentProcess is set only after Start, so a cancel that arrives earlier finds
                ' no process to kill, though the flag still makes the run report False.
                _CurrentProcess = process
                process.BeginOutputReadLine()
                ' Standard error is read too, but only OutputDataReceived has a handler, so error
                ' text is drained and dropped.
                process.BeginErrorReadLine()
                process.WaitForExit()
                RemoveHandler process.OutputDataReceived, AddressOf OnDataReceived

                _CurrentProcess = Nothing
            End Using
            ' A killed process also returns from WaitForExit, so the flag separates completion
            ' from cancellation: the result is True only if CancelProcess was not set during the
            ' run.
            Return Not _CancelProcess
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: " & ex.Message)
        End Try
        Return False
    End Function
    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Try
            If e.Data IsNot Nothing Then
                Dim pText = e.Data
                ' Example: "Progress: 42%" loses its prefix and percent sign, leaving "42" for
                ' GetInt; a line that fails to parse is skipped without raising anything.
                If pText.StartsWith("Progress:") Then
                    Dim pProgress As Integer
                    Try
                        pProgress = GetInt((pText.Replace("Progress: ", "").Replace("%", "")).Trim)
                        RaiseEvent ProgressChanged(pProgress)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Async Function RunRunMKVExtractAndGetOutputAsync(pCommandLineArgs As String) As Task(Of Boolean)
        Dim pExeName As String = """" & System.IO.Path.Combine(AppContext.BaseDirectory, "mkvextract.exe") & """"
        ' LongRunning asks the scheduler for a dedicated thread, since WaitForExit blocks for the
        ' whole run.
        Dim t As New Task(Of Boolean)(Function() RunExeBGAndGetOutput(pExeName, pCommandLineArgs), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        t.Start()
        Return Await t
    End Function
    Public Async Function RunRunMKVMergeAndGetOutputAsync(pCommandLineArgs As String) As Task(Of Boolean)
        Dim pExeName As String = """" & System.IO.Path.Combine(AppContext.BaseDirectory, "mkvmerge.exe") & """"
        ' Here "--priority highest" goes ahead of the caller's arguments, which the mkvextract
        ' call does not add.
        Dim t As New Task(Of Boolean)(Function() RunExeBGAndGetOutput(pExeName, "--priority highest " & pCommandLineArgs), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        t.Start()
        Return Await t
    End Function
    Public Async Function RunMKVMergeAsync(pCommandLineArgs As String) As Task(Of Boolean)
        Dim pExeName As String = """" & System.IO.Path.Combine(AppContext.BaseDirectory, "mkvmerge.exe") & """"
        Dim t As New Task(Of Boolean)(Function() RunExeBGAndGetOutput(pExeName, "--priority highest " & pCommandLineArgs), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        t.Start()
        Return Await t
    End Function
    Public Async Function RunExeAndGetOutputAsync(pExeName As String, pCommandLineArgs As String) As Task(Of Boolean)
        ' The name is resolved against the application base directory, not the search path.
        Dim pExePathAndName As String = """" & System.IO.Path.Combine(AppContext.BaseDirectory, pExeName) & """"

        ' This replaces any earlier source, so CancelProcess reaches only the most recent call of
        ' this method.
        _CancellationTokenSource = New CancellationTokenSource()
        Try
            Dim oProcessStartInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs) With {.CreateNoWindow = True, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}

            Using process As New Process()
                process.EnableRaisingEvents = True
                process.StartInfo.RedirectStandardError = True
                process.StartInfo.RedirectStandardOutput = True
                AddHandler process.OutputDataReceived, AddressOf OnDataReceived

                process.StartInfo = oProcessStartInfo.ForMono()
                process.Start()
                process.BeginOutputReadLine()
                process.BeginErrorReadLine()

                Try
                    Await process.WaitForExitAsync(_CancellationTokenSource.Token)
                Catch ex As OperationCanceledException
                    Try
                        process.Kill()
                    Catch
                    End Try
                    ' Rethrowing sends cancellation to the outer Catch, so a cancelled run raises
                    ' ErrorEvent and returns False.
                    Throw
                End Try

                RemoveHandler process.OutputDataReceived, AddressOf OnDataReceived
            End Using
            _CancellationTokenSource.Dispose()
            _CancellationTokenSource = Nothing

            ' True is returned on any exit, whatever the tool's exit code.
            Return True
        Catch ex As Exception
            If _CancellationTokenSource IsNot Nothing Then
                _CancellationTokenSource.Dispose()
                _CancellationTokenSource = Nothing
            End If
            RaiseEvent ErrorEvent("Error running external program: " & ex.Message)
        End Try
        Return False

    End Function
End Class
