Imports System.Threading
''' <summary>
''' A master file set encoded through dee.exe (the stand-in in the output folder), called the
''' way DolbyEncodeBatchController hands a file to DolbyEncodeFileProcess (the window's own way in
''' stays behind the licence check); DEE progress parsing and output naming. The process
''' queue window.
''' </summary>
<Collection("Forms")>
Public Class EncodeJobTests

    ''' <summary>Errors the encode jobs report, shown when a test fails.</summary>
    Private Shared ReadOnly Errors As New Concurrent.ConcurrentQueue(Of String)

    ''' <summary>A 12-channel master file set (as the encoder window writes it) for "Live Song.wav" in a new folder.</summary>
    Private Shared Function MakeMasterSet(pEncodeName As String, ByRef pFolder As String, Optional pSong As String = "Live Song") As String
        pFolder = NewFolder("encode")
        Dim lPrefix = pSong.Replace(" ", "_") & "_" & pEncodeName
        MakeAudio(Path.Combine(pFolder, pSong & ".wav"), 12)
        MakeAudio(Path.Combine(pFolder, lPrefix & ".atmos.audio"), 12, "pcm_s24le", "-f caf")
        File.WriteAllLines(Path.Combine(pFolder, lPrefix & ".atmos"), {"master:", "    audio: " & lPrefix & ".atmos.audio", "sampleRate: 48000"})
        Return lPrefix
    End Function

    Private Shared Function MakeJob(pFolder As String, pPrefix As String, pFormat As String, pOutputFile As String, pEncodeName As String, Optional pSong As String = "Live Song") As FileEncodeSettings
        Return New FileEncodeSettings With {
            .FileName = Path.Combine(pFolder, pSong & ".wav"),
            .EncodeFormat = pFormat,
            .EncodeOutputFolder = pFolder,
            .OutputFileNameNoExtension = pPrefix,
            .OutputFileNameEncodeInfo = pEncodeName,
            .DDEProperties = New clsDEEPproperties With {
                .INPUTFILENAME = pPrefix & ".atmos", .INPUTPATH = """" & pFolder & """",
                .OUTPUTFILENAME = pOutputFile, .OUTPUTPATH = """" & pFolder & """", .TEMPPATH = """" & Path.GetTempPath() & """",
                .ENCODEFORMAT = "encode_to_dthd", .FRAMERATE = "25", .ENDTIME = "00:06.000", .DATARATE = "768", .OpimisedDATARATE = "false",
                .DIALNORM = "-31", .DRCPROFILE = "film_standard", .PREPEND = "0", .Channels = 12}}
    End Function

    Private Shared Function MakeProcess(pJob As FileEncodeSettings, pProgress As Concurrent.ConcurrentQueue(Of Integer)) As DolbyEncodeFileProcess
        Dim lControl As New utrlProcessProgress
        Dim lHandle = lControl.Handle
        AddHandler lControl.ProgressChanged, Sub(v) pProgress.Enqueue(v)
        Dim lProcess As New DolbyEncodeFileProcess With {.ProcessProgressControl = lControl}
        AddHandler lProcess.ProcessError, Sub(e) Errors.Enqueue(e)
        lProcess.SetFileEncodeSettings(pJob)
        lProcess.SetBatchEncoderSettingsings(New BatcheEncodeSettings With {
            .DolbyEncoderFolder = AppContext.BaseDirectory, .OutputMKV = True, .OutputMP4 = True, .OutputM4A = True})
        Return lProcess
    End Function

    <Fact>
    Public Sub EncodesAMasterToTrueHDAndWrapsItInMkvMp4AndM4a()
        Dim lFolder As String = Nothing
        Dim lPrefix = MakeMasterSet("TrueHD_7.1.4", lFolder)
        Dim lProgress As New Concurrent.ConcurrentQueue(Of Integer)
        Dim lProcess = MakeProcess(MakeJob(lFolder, lPrefix, "Dolby TrueHD", lPrefix & ".mlp", "TrueHD_7.1.4"), lProgress)

        Assert.True(Pump(lProcess.StartProcess()), String.Join(vbLf, Errors))

        Assert.StartsWith("truehd", Probe(Path.Combine(lFolder, lPrefix & ".mlp")))
        ' Output naming: the source name with " (encode info)" and the container's extension.
        For Each lExtension In {".mkv", ".mp4", ".m4a"}
            Assert.StartsWith("truehd", Probe(Path.Combine(lFolder, "Live Song (TrueHD 7.1.4)" & lExtension)))
        Next
        ' The master set is removed once encoded.
        Assert.False(File.Exists(Path.Combine(lFolder, lPrefix & ".atmos.audio")))
        Assert.Equal(100, lProgress.Last)
    End Sub

    <Fact>
    Public Sub AnUppercaseExtensionKeepsTheSourceAndNamesTheOutputsAfterIt()
        Dim lFolder As String = Nothing
        Dim lPrefix = MakeMasterSet("TrueHD_7.1.4", lFolder)
        File.Move(Path.Combine(lFolder, "Live Song.wav"), Path.Combine(lFolder, "Live Song.WAV"))
        Dim lJob = MakeJob(lFolder, lPrefix, "Dolby TrueHD", lPrefix & ".mlp", "TrueHD_7.1.4")
        lJob.FileName = Path.Combine(lFolder, "Live Song.WAV")
        Dim lProcess = MakeProcess(lJob, New Concurrent.ConcurrentQueue(Of Integer))

        Assert.True(Pump(lProcess.StartProcess()), String.Join(vbLf, Errors))

        Assert.Equal("pcm_s24le s32 12", Probe(Path.Combine(lFolder, "Live Song.WAV")))
        Assert.StartsWith("truehd", Probe(Path.Combine(lFolder, "Live Song (TrueHD 7.1.4).mkv")))
    End Sub

    <Fact>
    Public Sub TheJobXmlStaysWellFormedWithAnAmpersandInTheNames()
        Dim lFolder = NewFolder("encode & co")
        Dim lJob = MakeJob(lFolder, "Simon_&_Garfunkel_X", "Dolby TrueHD", "Simon_&_Garfunkel_X.mlp", "X")
        Dim lProcess As New DolbyEncodeFileProcess
        Dim lXml = CStr(CallPrivate(lProcess, "CreateDEEXMLfile", Path.Combine(AppContext.BaseDirectory, "dee_configTemplate.xml"), lJob.DDEProperties))

        Dim lJobXml = System.Xml.Linq.XDocument.Load(lXml)
        Assert.Equal({"Simon_&_Garfunkel_X.atmos", "Simon_&_Garfunkel_X.mlp"}, lJobXml.Descendants("file_name").Select(Function(e) e.Value))
        Assert.Equal(Chr(34) & lFolder & Chr(34), lJobXml.Descendants("storage_path").First.Value)
    End Sub

    <Fact>
    Public Sub DeeProgressLinesMoveTheJobsProgress()
        Dim lProgress As New Concurrent.ConcurrentQueue(Of Integer)
        Dim lProcess = MakeProcess(MakeJob(Work, "x", "Dolby TrueHD", "x.mlp", "x"), lProgress)
        For Each lLine In {"Encoding x.atmos.audio", "Overall progress: 42.5%", "Overall progress: 7.0%", "Overall progress: n/a%"}
            Dim lArgs = Activator.CreateInstance(GetType(DataReceivedEventArgs), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {lLine}, Nothing)
            CallPrivate(lProcess, "OnDataReceived", Nothing, lArgs)
        Next
        ' The job hands each value to its progress control on the window thread.
        Pump(Task.Delay(300).ContinueWith(Function(t) True))
        Assert.Equal({42, 7}, lProgress.ToArray)
    End Sub

    <Fact>
    Public Sub DolbyDigitalPlusOnlineEndsAsAnEac3StreamNamedAfterTheSource()
        Dim lFolder As String = Nothing
        Dim lPrefix = MakeMasterSet("DDP_768_7.1.4", lFolder)
        Dim lProcess = MakeProcess(MakeJob(lFolder, lPrefix, "Dolby Digital Plus (Online)", lPrefix & ".mp4", "DDP_768_7.1.4"), New Concurrent.ConcurrentQueue(Of Integer))

        Assert.True(Pump(lProcess.StartProcess()), String.Join(vbLf, Errors))

        Assert.StartsWith("eac3", Probe(Path.Combine(lFolder, "Live Song (DDP 768 7.1.4).eac3")))
        Assert.False(File.Exists(Path.Combine(lFolder, lPrefix & ".mp4")))
    End Sub

    <Fact>
    Public Sub AnUnknownFormatIsNotEncoded()
        Dim lFolder As String = Nothing
        Dim lPrefix = MakeMasterSet("X", lFolder)
        Dim lErrors As New Concurrent.ConcurrentQueue(Of String)
        Dim lProcess As New DolbyEncodeFileProcess
        AddHandler lProcess.ProcessError, Sub(e) lErrors.Enqueue(e)
        lProcess.SetFileEncodeSettings(MakeJob(lFolder, lPrefix, "Dolby Digital", lPrefix & ".ac3", "X"))

        Assert.False(Pump(lProcess.StartProcess()))
        Assert.Contains("Encoding Format not supported: Dolby Digital", lErrors)
    End Sub

    <Fact>
    Public Sub TheQueueWindowShowsEachJobsProgressAndStopsTheJobsNotStarted()
        Dim lController As New DolbyEncodeBatchController With {.NoOfEncodesToRun = 1}
        Dim lOutputs As New List(Of String)
        For Each lSong In {"Song A", "Song B", "Song C"}
            Dim lFolder As String = Nothing
            Dim lPrefix = MakeMasterSet("TrueHD_7.1.4", lFolder, lSong)
            lController.AddFileEncodeSettings(MakeJob(lFolder, lPrefix, "Dolby TrueHD", lPrefix & ".mlp", "TrueHD_7.1.4", lSong))
            lOutputs.Add(Path.Combine(lFolder, lPrefix & ".mlp"))
        Next
        lController.AddBatchEncodeSettings(New BatcheEncodeSettings With {.DolbyEncoderFolder = AppContext.BaseDirectory})

        Dim lQueue = DirectCast(GetPrivate(lController, "_EncoderJobQueueUI"), frmProcessQueue)
        Try
            Assert.Equal("Atmos Encoding Queue", lQueue.Text)
            Dim lJobs = DirectCast(GetPrivate(lQueue, "_QueueProgressControls"), utrlProcessProgress())
            Assert.Equal(3, lJobs.Length)
            ' Stop once the queue runs (its stop button is enabled): the jobs not yet started are dropped.
            Pump(Task.Run(Function() SpinWait.SpinUntil(Function() lQueue.btnStopProcessing.Enabled, 60000)))
            lQueue.btnStopProcessing.PerformClick()
            Pump(Task.Delay(8000).ContinueWith(Function(t) True))
            Assert.Equal(100, lJobs(0).Progress)
            Assert.True(File.Exists(lOutputs(0)))
            Assert.False(File.Exists(lOutputs(2)))
        Finally
            lQueue.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AClosedQueueWindowLeavesTheQueueMessagesToTheNextOne()
        Dim lOldQueue As New frmProcessQueue("Atmos Encoding Queue")
        lOldQueue.Show()
        lOldQueue.Dispose()
        Dim lQueue As New frmProcessQueue("Atmos Encoding Queue")
        Try
            lQueue.Show()
            Pump(DolbyEncodeBatchController.SendMessageToProcessQueueFormAsync("ProcessQueueIsRunning", True).ContinueWith(Function(t) True))
            Pump(Task.Delay(1000).ContinueWith(Function(t) True))
            Assert.True(lQueue.btnStopProcessing.Enabled)
        Finally
            lQueue.Dispose()
        End Try
    End Sub

End Class
