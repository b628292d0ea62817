Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Test set-up shared by the PriraVan tests: a work folder, media made with ffmpeg, settings kept
''' in the work folder, the tools (ffmpeg.exe, dee.exe, gst-launch-1.0.exe … stand-ins) from the
''' test output folder, and reflection access to the forms' private steps.
''' </summary>
Friend Module TestMedia

    Friend ReadOnly Work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "priravan-tests-" & Guid.NewGuid().ToString("N"))).FullName

    Sub New()
        gAppDataPath = Path.Combine(Work, "settings")
        gDolbyRefPlayerFolder = AppContext.BaseDirectory
        Directory.CreateDirectory(Path.Combine(FileIO.SpecialDirectories.Temp, "EVDETRA"))
    End Sub

    ''' <summary>A new empty folder under the work folder.</summary>
    Friend Function NewFolder(pName As String) As String
        Return Directory.CreateDirectory(Path.Combine(Work, pName & "-" & Guid.NewGuid().ToString("N").Substring(0, 6))).FullName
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

    ''' <summary>A 6-second sine in pChannels channels, written by ffmpeg with pCodec (e.g. pcm_s24le, eac3).</summary>
    Friend Function MakeAudio(pFile As String, pChannels As Integer, Optional pCodec As String = "pcm_s24le", Optional pExtra As String = "") As String
        Dim lPads = Enumerable.Range(0, pChannels).Select(Function(c) $"[c{c}]").ToArray
        Run("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=440:duration=6:sample_rate=48000 -filter_complex ""[0]asplit={pChannels}{String.Concat(lPads)};{String.Concat(lPads)}amerge=inputs={pChannels},volume=0.5"" -c:a {pCodec} {pExtra} ""{pFile}""")
        Assert.True(File.Exists(pFile) AndAlso New FileInfo(pFile).Length > 1000, "ffmpeg did not write " & pFile)
        Return pFile
    End Function

    ''' <summary>codec name, channel count and sample format of the first audio stream, e.g. "truehd s32 6".</summary>
    Friend Function Probe(pFile As String) As String
        Return Run("ffprobe", $"-v error -select_streams a:0 -show_entries stream=codec_name,channels,sample_fmt -of default=nw=1:nk=1 ""{pFile}""").Replace(vbLf, " ").Trim
    End Function

    Friend Function CallPrivate(pTarget As Object, pName As String, ParamArray pArguments As Object()) As Object
        Return pTarget.GetType().GetMethod(pName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pTarget, pArguments)
    End Function

    Friend Function GetPrivate(pTarget As Object, pName As String) As Object
        Return pTarget.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pTarget)
    End Function

    Friend Sub SetPrivate(pTarget As Object, pName As String, pValue As Object)
        pTarget.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(pTarget, pValue)
    End Sub

    ''' <summary>Waits for a task started on the UI thread while letting the forms handle their messages.</summary>
    Friend Function Pump(Of T)(pTask As Task(Of T), Optional pSeconds As Integer = 120) As T
        Dim lUntil = DateTime.Now.AddSeconds(pSeconds)
        While Not pTask.IsCompleted AndAlso DateTime.Now < lUntil
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(pTask.IsCompleted, "timed out")
        Return pTask.Result
    End Function

    ''' <summary>The encoder window, shown (so its Load has run: settings, channel layouts).</summary>
    Friend Function ShowEncoderWindow() As frmAtmosEncode
        Dim lForm As New frmAtmosEncode()
        lForm.Show()
        Application.DoEvents()
        Return lForm
    End Function

    Friend Function GridRows(pForm As Form) As DataRow()
        Return DirectCast(GetPrivate(pForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).ToArray
    End Function

End Module

''' <summary>The tests share the decoder temp folder, the settings file and the Windows Forms thread: one at a time.</summary>
<CollectionDefinition("Forms", DisableParallelization:=True)>
Public Class FormsCollection
End Class
