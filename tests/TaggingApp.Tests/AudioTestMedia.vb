Imports System.Reflection

''' <summary>
''' Audio files the audio-tool tests make with Debian's ffmpeg in a temporary folder, what ffprobe
''' says of them, and access to the members of screens that the program keeps Friend or Private.
''' </summary>
Public MustInherit Class AudioTestMedia
    Implements IDisposable

    Protected ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "mmh-audio-" & Guid.NewGuid().ToString("N"))).FullName

    Shared Sub New()
        ' Tools started by bare name (clsBGWorker) are looked up on PATH, as the program's Main arranges.
        Environment.SetEnvironmentVariable("PATH", AppContext.BaseDirectory & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("SDL_AUDIODRIVER", "dummy")
    End Sub

    Protected Shared Function Run(pTool As String, pArguments As String, Optional pFolder As String = Nothing) As String
        Using p = Process.Start(New ProcessStartInfo(pTool, pArguments) With {.UseShellExecute = False, .WorkingDirectory = If(pFolder, Path.GetTempPath()),
                                .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim lErr = p.StandardError.ReadToEndAsync()
            Dim lOut = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, pTool & " " & pArguments & " failed: " & lErr.Result)
            Return lOut
        End Using
    End Function

    ''' <summary>Pink noise whose level swells and falls (so the DR meter has something to measure), one source per channel.</summary>
    Protected Function MakeNoise(pName As String, pChannels As Integer, pSeconds As Integer, Optional pExtra As String = "") As String
        Dim lInputs = String.Concat(Enumerable.Range(1, pChannels).Select(Function(i) $"-f lavfi -i anoisesrc=color=pink:duration={pSeconds}:amplitude=0.{i + 1}:seed={i} "))
        Dim lLayout = If(pChannels = 6, "5.1", If(pChannels = 2, "stereo", pChannels & "c"))
        Dim lJoin = String.Concat(Enumerable.Range(0, pChannels).Select(Function(i) $"[{i}]")) & $"join=inputs={pChannels}:channel_layout={lLayout},tremolo=f=0.5:d=0.8"
        Dim lFile = Path.Combine(Folder, pName)
        Run("ffmpeg", $"-v error -y {lInputs} -filter_complex ""{lJoin}"" {pExtra} ""{lFile}""")
        Return lFile
    End Function

    ''' <summary>A tone of pSeconds as 16-bit stereo at 44.1 kHz (or the format pExtra asks for).</summary>
    Protected Function MakeTone(pName As String, pSeconds As Double, Optional pExtra As String = "-ar 44100 -ac 2 -sample_fmt s16") As String
        Dim lFile = Path.Combine(Folder, pName)
        Run("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=440:duration={pSeconds.ToString(Globalization.CultureInfo.InvariantCulture)} {pExtra} ""{lFile}""")
        Return lFile
    End Function

    ''' <summary>ffprobe's value of one stream or format entry, e.g. Probe(f, "stream=channels").</summary>
    Protected Shared Function Probe(pFile As String, pEntry As String) As String
        Return Run("ffprobe", $"-v error -select_streams a:0 -show_entries {pEntry} -of default=nw=1:nk=1 ""{pFile}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)(0).Trim
    End Function

    Protected Shared Function Seconds(pFile As String) As Double
        Return Double.Parse(Probe(pFile, "format=duration"), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A line of a tool's standard error as the screens' readers get it.</summary>
    Protected Shared Function StdErrLine(pText As String) As DataReceivedEventArgs
        Return CType(GetType(DataReceivedEventArgs).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic)(0).Invoke({pText}), DataReceivedEventArgs)
    End Function

    ''' <summary>The length of the audio actually decoded (a stream-copied FLAC keeps its source's length in its header).</summary>
    Protected Shared Function DecodedSeconds(pFile As String) As Double
        Dim lPsi As New ProcessStartInfo("ffmpeg", $"-hide_banner -i ""{pFile}"" -f null -") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p = Process.Start(lPsi)
            Dim lText = p.StandardError.ReadToEnd()
            p.WaitForExit()
            Dim lTime = lText.Substring(lText.LastIndexOf("time=") + 5, 11)
            Return TimeSpan.Parse(lTime, Globalization.CultureInfo.InvariantCulture).TotalSeconds
        End Using
    End Function

    Private Const AnyInstance As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Calls a Friend or Private method of a screen, as its own buttons do.</summary>
    Protected Shared Function CallMember(pTarget As Object, pName As String, ParamArray pArgs() As Object) As Object
        Dim lMethod = pTarget.GetType().GetMethods(AnyInstance).First(Function(m) m.Name = pName AndAlso m.GetParameters().Length = pArgs.Length)
        Try
            Return lMethod.Invoke(pTarget, pArgs)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Protected Shared Function GetMember(pTarget As Object, pName As String) As Object
        Dim lType = pTarget.GetType()
        Do While lType IsNot Nothing
            Dim lProperty = lType.GetProperty(pName, AnyInstance Or BindingFlags.DeclaredOnly)
            If lProperty IsNot Nothing Then Return lProperty.GetValue(pTarget)
            Dim lField = lType.GetField(pName, AnyInstance Or BindingFlags.DeclaredOnly)
            If lField IsNot Nothing Then Return lField.GetValue(pTarget)
            lType = lType.BaseType
        Loop
        Throw New MissingMemberException(pTarget.GetType().Name, pName)
    End Function

    Protected Shared Sub SetMember(pTarget As Object, pName As String, pValue As Object)
        Dim lType = pTarget.GetType()
        Do While lType IsNot Nothing
            Dim lProperty = lType.GetProperty(pName, AnyInstance Or BindingFlags.DeclaredOnly)
            If lProperty IsNot Nothing Then lProperty.SetValue(pTarget, pValue) : Return
            Dim lField = lType.GetField(pName, AnyInstance Or BindingFlags.DeclaredOnly)
            If lField IsNot Nothing Then lField.SetValue(pTarget, pValue) : Return
            lType = lType.BaseType
        Loop
        Throw New MissingMemberException(pTarget.GetType().Name, pName)
    End Sub

    ''' <summary>Lets queued BeginInvoke work of the controls run until pDone holds or the time is up.</summary>
    Protected Shared Sub PumpUntil(pDone As Func(Of Boolean), Optional pSeconds As Integer = 60)
        Dim sw = Stopwatch.StartNew()
        Do Until pDone() OrElse sw.Elapsed.TotalSeconds > pSeconds
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Application.DoEvents()
    End Sub

    Private Shared mUiThreadControl As Control

    ''' <summary>
    ''' Runs a test's body on one thread kept for all screens, with its own message loop, as the
    ''' program runs its screens on one UI thread (Mono's WinForms serves a single UI thread).
    ''' </summary>
    Protected Shared Sub OnUiThread(pBody As Action)
        SyncLock GetType(AudioTestMedia)
            If mUiThreadControl Is Nothing Then
                Dim lReady As New Threading.ManualResetEventSlim
                Dim lStartError As Exception = Nothing
                Dim lThread As New Threading.Thread(Sub()
                                                        Try
                                                            mUiThreadControl = New Control
                                                            mUiThreadControl.CreateControl()
                                                        Catch ex As Exception
                                                            lStartError = ex : mUiThreadControl = Nothing
                                                        End Try
                                                        lReady.Set()
                                                        If lStartError Is Nothing Then Application.Run()
                                                    End Sub) With {.IsBackground = True}
                lThread.SetApartmentState(Threading.ApartmentState.STA)
                lThread.Start()
                lReady.Wait()
                If lStartError IsNot Nothing Then Throw New InvalidOperationException("The UI thread did not start", lStartError)
            End If
        End SyncLock
        Dim lError As Exception = Nothing
        mUiThreadControl.Invoke(Sub()
                                    Try
                                        pBody()
                                    Catch ex As Exception
                                        lError = ex
                                    End Try
                                End Sub)
        If lError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(lError).Throw()
    End Sub

    ''' <summary>
    ''' The result of a screen's task. A screen made on this thread puts its awaits back on this
    ''' thread's message loop, so the loop is run while the task goes on (as the program's own loop would).
    ''' </summary>
    Protected Shared Function Done(Of T)(pTask As Task(Of T), Optional pSeconds As Integer = 120) As T
        PumpUntil(Function() pTask.IsCompleted, pSeconds)
        Return pTask.Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
