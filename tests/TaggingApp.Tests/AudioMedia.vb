Imports System.Reflection

''' <summary>
''' Set-up shared by the tests of the audio tools (Penteo files, folder renaming, batch audio
''' tools, remix, MKV audio extraction): a work folder, settings kept there, media made with ffmpeg
''' and mkvmerge, probes, reflection access to the screens' private steps, and message boxes that
''' are answered (and remembered) as they open.
''' </summary>
Friend Module AudioMedia

    Friend ReadOnly Work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "audiojobs2-tests-" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>Texts of the message boxes shown so far (caption and text).</summary>
    Friend ReadOnly Messages As New Concurrent.ConcurrentQueue(Of String)
    ''' <summary>The answer given to the next message boxes.</summary>
    Friend Answer As DialogResult = DialogResult.Yes

    ''' <summary>What to do when a window of the named type opens modally (choose, then close it).</summary>
    Friend ReadOnly Dialogs As New Concurrent.ConcurrentDictionary(Of String, Action(Of Form))

    ' A background watcher (not a window timer) sees each box as soon as it opens, so its text is
    ' remembered even when another test module's closer answers it first; the answer itself is
    ' given on the window's own thread.
    Private ReadOnly mWatcher As New Threading.Thread(AddressOf WatchWindows) With {.IsBackground = True}
    Private ReadOnly mHandled As New HashSet(Of Form)

    Sub New()
        gAppDataPath = Path.Combine(Work, "settings")
        Environment.SetEnvironmentVariable("PATH", AppContext.BaseDirectory & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.CurrentDirectory = AppContext.BaseDirectory
        mWatcher.Start()
        ' An exception a screen does not catch is remembered (unhandled, Mono would close every window).
        AddHandler Application.ThreadException, Sub(s, e) Messages.Enqueue("EXCEPTION " & e.Exception.ToString)
    End Sub

    Private Sub WatchWindows()
        Do
            Threading.Thread.Sleep(5)
            Try
                For Each lForm In Application.OpenForms.Cast(Of Form).ToList
                    If Not lForm.IsHandleCreated OrElse mHandled.Contains(lForm) Then Continue For
                    If lForm.GetType.Name = "MessageBoxForm" Then
                        mHandled.Add(lForm)
                        Messages.Enqueue(lForm.Text & ": " & CStr(lForm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(lForm)))
                        lForm.BeginInvoke(Sub() lForm.DialogResult = Answer)
                    ElseIf lForm.GetType Is GetType(Form) AndAlso lForm.Modal Then
                        ' The program's auto-closing message box (ShowAutoCloseMessageBox).
                        mHandled.Add(lForm)
                        Messages.Enqueue(lForm.Text & ": " & String.Join(" ", lForm.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Label)).Select(Function(l) l.Text)))
                        lForm.BeginInvoke(Sub() lForm.Close())
                    ElseIf Dialogs.ContainsKey(lForm.GetType.Name) AndAlso lForm.Visible Then
                        mHandled.Add(lForm)
                        Dim lHandler = Dialogs(lForm.GetType.Name)
                        lForm.BeginInvoke(Sub() lHandler(lForm))
                    End If
                Next
            Catch ex As Exception
                ' The window list changed while it was read: look again.
            End Try
        Loop
    End Sub

    Private mService As Process
    Private mServiceUrlBefore As String

    ''' <summary>
    ''' Starts the local web stand-in (MusicBrainz, fanart.tv, images) from the repository's
    ''' stubs/StubService build on a port of its own, and points the clients at it.
    ''' </summary>
    Friend Sub StartStubService()
        If mService IsNot Nothing Then Exit Sub
        Dim lFolder = New DirectoryInfo(AppContext.BaseDirectory)
        Dim lExe As String = ""
        While lFolder IsNot Nothing AndAlso lExe = ""
            Dim lCandidate = Path.Combine(lFolder.FullName, "stubs", "StubService", "bin", "Debug", "net48", "StubService.exe")
            If File.Exists(lCandidate) Then lExe = lCandidate
            lFolder = lFolder.Parent
        End While
        Dim lPort = 18000 + Process.GetCurrentProcess.Id Mod 1000
        mServiceUrlBefore = Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
        Environment.SetEnvironmentVariable("MMH_STUB_SERVICE_URL", $"http://127.0.0.1:{lPort}/")
        mService = Process.Start(New ProcessStartInfo("mono", $"""{lExe}"" --port {lPort}") With {.UseShellExecute = False})
        ' Until it answers (at most 30 s).
        For i = 1 To 300
            Try
                Using lClient As New Net.Sockets.TcpClient("127.0.0.1", lPort)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Friend Sub StopStubService()
        If mService IsNot Nothing AndAlso Not mService.HasExited Then mService.Kill()
        mService = Nothing
        ' Other tests in the run may have their own service.
        Environment.SetEnvironmentVariable("MMH_STUB_SERVICE_URL", mServiceUrlBefore)
    End Sub

    ''' <summary>
    ''' A concert video: a small picture, a 5.1 FLAC stream and a stereo AC-3 stream, and one
    ''' chapter per title given, pSeconds each.
    ''' </summary>
    Friend Function MakeConcertMkv(pFile As String, pTitles As String(), Optional pSeconds As Integer = 3) As String
        Dim lMeta = Path.ChangeExtension(pFile, ".ffmeta")
        Dim lLines As New List(Of String) From {";FFMETADATA1", "title=Live at Harbour Hall", "artist=The Paper Lanterns"}
        For i = 0 To pTitles.Length - 1
            lLines.AddRange({"[CHAPTER]", "TIMEBASE=1/1000", $"START={i * pSeconds * 1000}", $"END={(i + 1) * pSeconds * 1000}", "title=" & pTitles(i)})
        Next
        File.WriteAllLines(lMeta, lLines)
        Dim lDuration = pTitles.Length * pSeconds
        Run("ffmpeg", $"-v error -y -f lavfi -i color=c=navy:s=160x90:r=5:d={lDuration} -f lavfi -i sine=frequency=440:duration={lDuration}:sample_rate=48000 -i ""{lMeta}"" " &
            $"-filter_complex ""[1]pan=5.1|c0=0.9*c0|c1=0.5*c0|c2=0.4*c0|c3=0.1*c0|c4=0.3*c0|c5=0.2*c0[s];[1]pan=stereo|c0=c0|c1=0.5*c0[t]"" " &
            $"-map 0:v -map [s] -map [t] -map_metadata 2 -map_chapters 2 -c:v mpeg4 -c:a:0 flac -c:a:1 ac3 ""{pFile}""")
        Assert.True(File.Exists(pFile), "ffmpeg did not write " & pFile)
        Return pFile
    End Function

    Friend Function NewFolder(pName As String) As String
        Return Directory.CreateDirectory(Path.Combine(Work, pName & "-" & Guid.NewGuid().ToString("N").Substring(0, 6), pName)).FullName
    End Function

    Friend Function Run(pExe As String, pArguments As String) As String
        Using lProcess As Process = Process.Start(New ProcessStartInfo(pExe, pArguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim lError = lProcess.StandardError.ReadToEndAsync()
            Dim lOutput As String = lProcess.StandardOutput.ReadToEnd()
            lProcess.WaitForExit()
            Return lOutput & lError.Result
        End Using
    End Function

    ''' <summary>
    ''' A sine (each channel at its own level, so silent and moved channels can be told apart) of
    ''' pSeconds in the ffmpeg layout given (stereo, quad, 5.0, 5.1, 7.1, or "6c"), 48 kHz.
    ''' pSilent lists channels (from 0) that are all zero.
    ''' </summary>
    Friend Function MakeAudio(pFile As String, pLayout As String, pChannels As Integer, Optional pSeconds As Integer = 3, Optional pTags As String = "", Optional pSilent As Integer() = Nothing) As String
        Dim lPan = pLayout & String.Concat(Enumerable.Range(0, pChannels).Select(Function(c) $"|c{c}={If(pSilent IsNot Nothing AndAlso pSilent.Contains(c), 0, 0.9 / (c + 1)).ToString(Globalization.CultureInfo.InvariantCulture)}*c0"))
        Run("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=440:duration={pSeconds}:sample_rate=48000 -af ""pan={lPan}"" {pTags} ""{pFile}""")
        Assert.True(File.Exists(pFile), "ffmpeg did not write " & pFile)
        Return pFile
    End Function

    ''' <summary>"rate channels layout duration" of the first audio stream, e.g. "48000 6 5.1 3".</summary>
    Friend Function Probe(pFile As String) As String
        Dim lOut = Run("ffprobe", $"-v error -select_streams a:0 -show_entries stream=channels,channel_layout,sample_rate:format=duration -of default=nw=1:nk=1 ""{pFile}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Return String.Join(" ", lOut.Take(3)) & " " & Math.Round(Double.Parse(lOut(3), Globalization.CultureInfo.InvariantCulture)).ToString
    End Function

    ''' <summary>Peak level in dB of each channel, by ffmpeg astats ("-inf" for silence).</summary>
    Friend Function ChannelPeaks(pFile As String) As List(Of String)
        Dim lOut = Run("ffmpeg", $"-hide_banner -i ""{pFile}"" -af astats=measure_overall=none:measure_perchannel=Peak_level -f null -")
        Return lOut.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("Peak level dB:")).Select(Function(l) l.Substring(l.IndexOf(":") + 1).Trim).ToList
    End Function

    ''' <summary>The value of a Vorbis comment of a FLAC (metaflac), "" when absent.</summary>
    Friend Function FlacTag(pFile As String, pName As String) As String
        Dim lLine = Run("metaflac", $"--show-tag={pName} ""{pFile}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault
        Return If(lLine Is Nothing, "", lLine.Substring(lLine.IndexOf("=") + 1))
    End Function

    Friend Function CallPrivate(pTarget As Object, pName As String, ParamArray pArguments As Object()) As Object
        Return pTarget.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).First(Function(m) m.Name = pName AndAlso m.GetParameters.Length = pArguments.Length).Invoke(pTarget, pArguments)
    End Function

    Friend Function GetPrivate(pTarget As Object, pName As String) As Object
        Return pTarget.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pTarget)
    End Function

    ''' <summary>A control the designer declared Private.</summary>
    Friend Function Ctl(pForm As Object, pName As String) As Object
        Return pForm.GetType().GetProperty(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pForm)
    End Function

    Friend Sub SetPrivate(pTarget As Object, pName As String, pValue As Object)
        pTarget.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(pTarget, pValue)
    End Sub

    ''' <summary>Lets the forms handle their messages until pDone holds (or the time is up).</summary>
    Friend Sub PumpUntil(pDone As Func(Of Boolean), Optional pSeconds As Integer = 120)
        Dim lUntil = DateTime.Now.AddSeconds(pSeconds)
        While Not pDone() AndAlso DateTime.Now < lUntil
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(pDone(), "timed out; messages: " & String.Join(" / ", Messages))
    End Sub

    ''' <summary>Clicks a button's handler as the screen would and waits for a message box containing pDoneText.</summary>
    Friend Sub ClickAndWait(pForm As Form, pHandler As String, pDoneText As String, Optional pSeconds As Integer = 120)
        Dim lCount = Messages.Count
        CallPrivate(pForm, pHandler, Nothing, EventArgs.Empty)
        PumpUntil(Function() Messages.Skip(lCount).Any(Function(m) m.Contains(pDoneText)), pSeconds)
    End Sub

    Friend Function ShowForm(Of T As {Form})(pForm As T) As T
        pForm.Show()
        Application.DoEvents()
        Return pForm
    End Function

End Module

''' <summary>The tests share the settings file and the Windows Forms thread: one at a time.</summary>
<CollectionDefinition("Audio", DisableParallelization:=True)>
Public Class AudioCollection
End Class
