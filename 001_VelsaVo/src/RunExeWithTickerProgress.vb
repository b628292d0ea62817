' Runs an external executable with hidden windows and, while it runs, raises a progress event
' every 600 ms whose text cycles through zero to five dots. Each public Async method creates a
' fresh timer and starts it. It then starts the process, stores it in _CurrentProcess while
' waiting for it to exit, and stops the timer afterwards. Setting CancelProcess to True kills
' whichever process is stored at that moment. Because the timer is a System.Timers.Timer with no
' synchronizing object, progress handlers run on thread-pool threads.
Imports System.Timers
Imports System.IO

Public Class RunExeWithTickerProgress

    Public Event RunExeTicker_Progress(ByVal Toggle As String)
    Public Event ErrorEvent(ByVal pErrorMsg As String)
    Private _CurrentProcess As System.Diagnostics.Process
    ''' <summary>
    ''' Declared WithEvents, so each new timer assigned here is wired to OnTimedEvent through its
    ''' Handles clause.
    ''' </summary>
    Private WithEvents _Timer As System.Timers.Timer

    Private _TimeCount As Integer
    Private _CancelProcess As Boolean = False
    '-----------Auto Timer to update progress periodically ----------------

    Public WriteOnly Property CancelProcess As Boolean
        Set(value As Boolean)
            _CancelProcess = value
            Try
                ' Kill only applies while a run is in progress; any exception, such as the process
                ' having already exited, is swallowed.
                If _CancelProcess AndAlso _CurrentProcess IsNot Nothing Then
                    _CurrentProcess.Kill()
                End If

            Catch ex As Exception
            End Try

        End Set
    End Property

    '--------------Run Progress with current thread------------------------
    Private Sub RunExeInBackGroundNew(pExePathAndName As String, pCommandLineArgs As String)
        ' Blocks the calling thread until the process exits. Failures are reported through
        ' ErrorEvent rather than thrown, so the awaiting caller still sees a normal completion.
        Try

            Dim _RunExeProcessStartInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            _RunExeProcessStartInfo.CreateNoWindow = True
            _RunExeProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Using exep As New System.Diagnostics.Process
                exep.StartInfo = _RunExeProcessStartInfo.ForMono()
                exep.Start()
                ' Stored only after Start, so CancelProcess can kill it, and cleared before the
                ' Using block disposes it.
                _CurrentProcess = exep
                exep.WaitForExit()   ' synchronously wait for process to end
                _CurrentProcess = Nothing
            End Using


        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: " & ex.Message)
        End Try
    End Sub

    '------------------------Timer Event------------------------------
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As ElapsedEventArgs) Handles _Timer.Elapsed
        ' The count starts at -1, so the first tick gives 0 and an empty string. The next ticks
        ' give "." through "....". At 5, "....." is raised and the count resets to -1, repeating a
        ' six-tick cycle of about 3.6 seconds.
        _TimeCount += 1
        Select Case _TimeCount
            Case 0
                RaiseEvent RunExeTicker_Progress("")
            Case 1
                RaiseEvent RunExeTicker_Progress(".")
            Case 2
                RaiseEvent RunExeTicker_Progress("..")
            Case 3
                RaiseEvent RunExeTicker_Progress("...")
            Case 4
                RaiseEvent RunExeTicker_Progress("....")
            Case Is > 4
                RaiseEvent RunExeTicker_Progress(".....")
                _TimeCount = -1

        End Select

    End Sub

    '---------------------------------------Run Exe---------------------------------------

    Public Async Function RunMP4boxFolderAsync(pWorkingFolder As String, pCommandLineArgs As String) As Task(Of Boolean)
        Try
            '--- Setup and start a timer to show progress "tickers"
            _Timer = New System.Timers.Timer
            ' Interval is 600 milliseconds; AutoReset keeps the timer firing until Enabled is set
            ' back to False.
            _Timer.Interval = 600
            _Timer.AutoReset = True
            ' Starts at -1 so the first Elapsed event increments it to 0 and shows an empty
            ' ticker.
            _TimeCount = -1
            _Timer.Enabled = True

            '----Do the conversion -----------
            Try

                ' The executable is taken from the application's base directory. The working
                ' directory is set to pWorkingFolder, so relative paths in the arguments resolve
                ' there.
                Dim _RunExeProcessStartInfo As New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "mp4box.exe"), pCommandLineArgs)
                _RunExeProcessStartInfo.CreateNoWindow = True
                _RunExeProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
                _RunExeProcessStartInfo.WorkingDirectory = pWorkingFolder

                Using exep As New System.Diagnostics.Process
                    exep.StartInfo = _RunExeProcessStartInfo.ForMono()
                    exep.Start()
                    _CurrentProcess = exep
                    ' If CancelProcess kills the process, this wait completes and the method still
                    ' returns True.
                    Await exep.WaitForExitAsync   ' asynchronously wait for process to end
                    _CurrentProcess = Nothing
                End Using

                _Timer.Enabled = False
                ' True only means the process was started and exited; its exit code is not
                ' examined.
                Return True
            Catch ex As Exception
                ' Reached when the process cannot be started, for example when the executable is
                ' missing; the method then returns False.
                _Timer.Enabled = False
            End Try


            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Async Function RunExeAsync(pExePathAndName As String, pCommandLineArgs As String) As Task(Of Boolean)
        Try
            '--- Setup and start a timer to show progress "tickers"
            _Timer = New System.Timers.Timer
            _Timer.Interval = 600
            _Timer.AutoReset = True
            _TimeCount = -1
            _Timer.Enabled = True

            '----Do the conversion -----------
            Try

                ' Unlike RunMP4boxFolderAsync, no working directory is set here, so the process
                ' uses the default one.
                Dim _RunMp4boxProcessStartInfo As New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
                _RunMp4boxProcessStartInfo.CreateNoWindow = True
                _RunMp4boxProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden

                Using exep As New System.Diagnostics.Process
                    exep.StartInfo = _RunMp4boxProcessStartInfo.ForMono()
                    exep.Start()
                    _CurrentProcess = exep
                    Await exep.WaitForExitAsync   ' asynchronously wait for process to end
                    _CurrentProcess = Nothing
                End Using

                _Timer.Enabled = False
                Return True
            Catch ex As Exception
                _Timer.Enabled = False
            End Try


            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Async Function RunExeInBackGroundAsync(pExePathAndName As String, pCommandLineArgs As String) As Task(Of Boolean)
        Try
            '--- Setup and start a timer to show progress "tickers"
            _Timer = New System.Timers.Timer
            _Timer.Interval = 600
            _Timer.AutoReset = True
            _TimeCount = -1
            _Timer.Enabled = True

            '----Do the conversion on a separate thread ---------
            Try
                ' LongRunning hints at a dedicated thread, since RunExeInBackGroundNew blocks on
                ' WaitForExit for the whole run.
                Dim RunExeTask = New Task(Sub() RunExeInBackGroundNew(pExePathAndName, pCommandLineArgs),
                                          TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
                RunExeTask.Start()
                Await RunExeTask
                _Timer.Enabled = False
                ' Returns True even when RunExeInBackGroundNew raised ErrorEvent, because it
                ' catches its own exceptions.
                Return True
            Catch ex As Exception
                _Timer.Enabled = False
            End Try


            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
