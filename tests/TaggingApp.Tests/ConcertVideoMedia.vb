Imports System.Reflection

''' <summary>
''' Set-up shared by the tests of the concert-video tools: a work folder,
''' concert videos with chapters and two audio streams made with ffmpeg, the local web stand-in,
''' reflection access to the screens' private steps, and the dialogs they open answered as they
''' appear (message boxes, the audio-stream picker, the album-tag dialog).
''' </summary>
Friend Module ConcertVideoMedia

    Friend ReadOnly CVWork As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "concertvideo-tests-" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>Texts of the message boxes shown so far (caption: text); one watcher (AudioMedia) answers them for every test.</summary>
    Friend ReadOnly Property CVMessages As IEnumerable(Of String)
        Get
            Return AudioMedia.Messages
        End Get
    End Property
    ''' <summary>The audio stream (from 0) the stream picker chooses.</summary>
    Friend CVPickStream As Integer = 0

    Private WithEvents mDialogCloser As New Timer With {.Interval = 100}

    Sub New()
        AudioMedia.Answer = DialogResult.Yes
        gAppDataPath = Path.Combine(CVWork, "settings")
        Environment.SetEnvironmentVariable("PATH", AppContext.BaseDirectory & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.CurrentDirectory = AppContext.BaseDirectory
        mDialogCloser.Start()
    End Sub

    Private Sub mDialogCloser_Tick(sender As Object, e As EventArgs) Handles mDialogCloser.Tick
        For Each lForm In Application.OpenForms.Cast(Of Form).ToList
            If AudioMedia.Dialogs.ContainsKey(lForm.GetType.Name) Then Continue For
            Select Case lForm.GetType.Name
                Case "frmSelectAudioStream"
                    Dim lStreams = DirectCast(CVGet(lForm, "mAudioStreamList"), List(Of clsAudioStream))
                    If lStreams Is Nothing OrElse lStreams.Count = 0 Then Continue For
                    Dim lStream = lStreams(CVPickStream)
                    CVSet(lForm, "mSelectedStreamNo", lStream.StreamNo)
                    CVSet(lForm, "mSelectedStreamInfo", lStream.StreamInfo)
                    DirectCast(CVGet(lForm, "mSelectedStreams"), List(Of clsAudioStream)).Add(lStream)
                    lForm.DialogResult = DialogResult.OK
                Case "frmMusicCUEInfo"
                    CVCall(lForm, "btnSave_Click", Nothing, EventArgs.Empty)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Starts the local web stand-in on a port of its own and points the TMDb client and the
    ''' program's WebServiceURL setting (image addresses) at it.
    ''' </summary>
    Friend Sub CVStartService()
        AudioMedia.StartStubService()
        With TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager("TaggingApp")
            .Write("WebServiceURL", Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL"))
            .Persist()
        End With
    End Sub

    Friend Sub CVStopService()
        AudioMedia.StopStubService()
    End Sub

    Friend Function CVFolder(pName As String) As String
        Return Directory.CreateDirectory(Path.Combine(CVWork, Guid.NewGuid().ToString("N").Substring(0, 6), pName)).FullName
    End Function

    Friend Function CVRun(pExe As String, pArguments As String) As String
        Using lProcess As Process = Process.Start(New ProcessStartInfo(pExe, pArguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim lError = lProcess.StandardError.ReadToEndAsync()
            Dim lOutput As String = lProcess.StandardOutput.ReadToEnd()
            lProcess.WaitForExit()
            Return lOutput & lError.Result
        End Using
    End Function

    ''' <summary>
    ''' A 24-second concert video: H.264, an AC-3 stereo stream and an AAC (or pSecondCodec) mono
    ''' stream, chapters "Opening Song", "Second Song", "Encore" every 8 seconds (none when
    ''' pChapters is False), and artist/title tags.
    ''' </summary>
    Friend Function MakeConcertVideo(pFile As String, Optional pChapters As Boolean = True, Optional pSecondCodec As String = "aac") As String
        Dim lMeta = Path.Combine(CVWork, Guid.NewGuid().ToString("N") & ".txt")
        Dim lText = ";FFMETADATA1" & vbLf & "title=Harbour Hall Live" & vbLf & "artist=The Lanterns" & vbLf
        If pChapters Then
            For Each lChapter In {"0|Opening Song", "8000|Second Song", "16000|Encore"}
                Dim lStart = CInt(lChapter.Split("|"c)(0))
                lText &= $"[CHAPTER]{vbLf}TIMEBASE=1/1000{vbLf}START={lStart}{vbLf}END={lStart + 8000}{vbLf}title={lChapter.Split("|"c)(1)}{vbLf}"
            Next
        End If
        File.WriteAllText(lMeta, lText)
        CVRun("ffmpeg", $"-v error -y -f lavfi -i testsrc=size=160x120:rate=25:duration=24 -f lavfi -i sine=frequency=440:duration=24:sample_rate=48000 " &
                        $"-f lavfi -i sine=frequency=660:duration=24:sample_rate=48000 -i ""{lMeta}"" -map 0:v -map 1:a -map 2:a -map_metadata 3 -map_chapters 3 " &
                        $"-c:v libx264 -preset ultrafast -g 25 -c:a:0 ac3 -ac:a:0 2 -c:a:1 {pSecondCodec} ""{pFile}""")
        Assert.True(File.Exists(pFile), "ffmpeg did not write " & pFile)
        Return pFile
    End Function

    ''' <summary>mkvmerge's chapter names of a Matroska file ("a|b|c").</summary>
    Friend Function MkvChapterNames(pFile As String) As String
        Return String.Join("|", CVRun("mkvextract", $"""{pFile}"" chapters -s").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
                           Where(Function(l) l.Contains("NAME=")).Select(Function(l) l.Substring(l.IndexOf("=") + 1).Trim))
    End Function

    ''' <summary>"codec:default" of each track of a Matroska file, e.g. "AVC/H.264/MPEG-4p10:0 AC-3:1".</summary>
    Friend Function MkvTracks(pFile As String) As String
        Dim lJson = Newtonsoft.Json.Linq.JObject.Parse(CVRun("mkvmerge", $"-J ""{pFile}"""))
        Return String.Join(" ", lJson("tracks").Select(Function(t) t("codec").ToString & ":" & If(CBool(t("properties")("default_track")), "1", "0")))
    End Function

    ''' <summary>ffprobe's duration in whole seconds.</summary>
    Friend Function Duration(pFile As String) As Integer
        Return CInt(Math.Round(Double.Parse(CVRun("ffprobe", $"-v error -show_entries format=duration -of default=nw=1:nk=1 ""{pFile}""").Trim, Globalization.CultureInfo.InvariantCulture)))
    End Function

    Friend Function CVCall(pTarget As Object, pName As String, ParamArray pArguments As Object()) As Object
        Try
            Return pTarget.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).First(Function(m) m.Name = pName AndAlso m.GetParameters.Length = pArguments.Length).Invoke(pTarget, pArguments)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Friend Function CVGet(pTarget As Object, pName As String) As Object
        Dim lType = pTarget.GetType
        Do While lType IsNot Nothing
            Dim lField = lType.GetField(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If lField IsNot Nothing Then Return lField.GetValue(pTarget)
            Dim lProperty = lType.GetProperty(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If lProperty IsNot Nothing Then Return lProperty.GetValue(pTarget)
            lType = lType.BaseType
        Loop
        Throw New MissingMemberException(pTarget.GetType.Name, pName)
    End Function

    Friend Sub CVSet(pTarget As Object, pName As String, pValue As Object)
        Dim lType = pTarget.GetType
        Do While lType IsNot Nothing
            Dim lField = lType.GetField(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If lField IsNot Nothing Then lField.SetValue(pTarget, pValue) : Return
            Dim lProperty = lType.GetProperty(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If lProperty IsNot Nothing Then lProperty.SetValue(pTarget, pValue) : Return
            lType = lType.BaseType
        Loop
        Throw New MissingMemberException(pTarget.GetType.Name, pName)
    End Sub

    ''' <summary>Lets the forms handle their messages until pDone holds (or the time is up).</summary>
    Friend Sub CVPumpUntil(pDone As Func(Of Boolean), Optional pSeconds As Integer = 120)
        AudioMedia.PumpUntil(pDone, pSeconds)
    End Sub

    ''' <summary>Runs a screen's async step (a Task-returning private method) to its end while the forms pump messages.</summary>
    Friend Function CVAwait(pTarget As Object, pName As String, ParamArray pArguments As Object()) As Object
        Dim lTask = DirectCast(CVCall(pTarget, pName, pArguments), Task)
        CVPumpUntil(Function() lTask.IsCompleted)
        If lTask.IsFaulted Then Throw lTask.Exception.InnerException
        Return lTask.GetType.GetProperty("Result")?.GetValue(lTask)
    End Function

    ''' <summary>Clicks a button handler and waits for a message box containing pDoneText.</summary>
    Friend Sub CVClickAndWait(pForm As Form, pHandler As String, pDoneText As String, Optional pSeconds As Integer = 120)
        Dim lCount = CVMessages.Count
        CVCall(pForm, pHandler, Nothing, EventArgs.Empty)
        CVPumpUntil(Function() CVMessages.Skip(lCount).Any(Function(m) m.Contains(pDoneText)), pSeconds)
    End Sub

    Friend Function CVShow(Of T As {Form})(pForm As T) As T
        Return AudioMedia.ShowForm(pForm)
    End Function

End Module

''' <summary>The concert-video tests share the settings file and the Windows Forms thread: one at a time.</summary>
<CollectionDefinition("ConcertVideo", DisableParallelization:=True)>
Public Class ConcertVideoCollection
    Implements ICollectionFixture(Of ConcertVideoService)
End Class

''' <summary>Stops the web stand-in when the collection is done (the test host does not always raise ProcessExit).</summary>
Public Class ConcertVideoService
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        CVStopService()
    End Sub
End Class
