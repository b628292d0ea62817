''' <summary>
''' Jobs of the encoder window (frmAtmosEncode): the encode list, Atmos master file sets,
''' channel layouts, wrapping .mlp files, decoded files handed to the encoder; and the rules
''' they rest on (channel-layout choice, the DEE licence refusal).
''' </summary>
<Collection("Forms")>
Public Class EncoderWindowTests

    <Fact>
    Public Sub BuildsTheEncodeListFromAFolderLeavingOutStereoFiles()
        Dim lFolder = NewFolder("encodelist")
        MakeAudio(Path.Combine(lFolder, "concert 712.wav"), 10)
        MakeAudio(Path.Combine(lFolder, "stereo.wav"), 2)
        File.WriteAllText(Path.Combine(lFolder, "notes.txt"), "not audio")
        Using lForm = ShowEncoderWindow()
            CallPrivate(lForm, "ImportFolderFiles", New DirectoryInfo(lFolder), False)

            Dim lRow = Assert.Single(GridRows(lForm))
            Assert.Equal("concert 712.wav", lRow("FileName"))
            Assert.Equal("10", lRow("Channels"))
            Assert.Equal("48000", lRow("Rate"))
            Assert.Equal("24", lRow("BitDepth"))
            Assert.Equal("00:06.000", lRow("Duration"))
            Assert.True(lForm.btnCreate.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AFolderDroppedOnTheListAddsTheFilesInItsSubfolders()
        Dim lFolder = NewFolder("encodelistdrop")
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lFolder, "Disc 1")).FullName, "concert 712.wav"), 10)
        MakeAudio(Path.Combine(lFolder, "stereo.wav"), 2)
        Using lForm = ShowEncoderWindow()
            Dim lDrop As New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, New String() {lFolder})
            CallPrivate(lForm, "gridControl1_DragDrop", lForm.GridControl1, New System.Windows.Forms.DragEventArgs(lDrop, 0, 0, 0, System.Windows.Forms.DragDropEffects.Copy, System.Windows.Forms.DragDropEffects.Copy))

            Dim lRow = Assert.Single(GridRows(lForm))
            Assert.Equal("concert 712.wav", lRow("FileName"))
        End Using
    End Sub

    <Fact>
    Public Sub AFolderDroppedTogetherWithAFileAddsBoth()
        Dim lFolder = NewFolder("p1drop2")
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lFolder, "Disc 1")).FullName, "concert 712.wav"), 10)
        Dim lFile = MakeAudio(Path.Combine(NewFolder("p1drop2"), "encore.wav"), 10)
        Using lForm = ShowEncoderWindow()
            Dim lDrop As New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, New String() {lFolder, lFile})
            CallPrivate(lForm, "gridControl1_DragDrop", lForm.GridControl1, New System.Windows.Forms.DragEventArgs(lDrop, 0, 0, 0, System.Windows.Forms.DragDropEffects.Copy, System.Windows.Forms.DragDropEffects.Copy))

            Assert.Equal({"concert 712.wav", "encore.wav"}, GridRows(lForm).Select(Function(r) CStr(r("FileName"))))
        End Using
    End Sub

    <Fact>
    Public Sub AFileOfAnHourOrMoreShowsItsLengthInMinutes()
        Dim lFile = Path.Combine(NewFolder("encodelisthour"), "long concert.wav")
        Run("ffmpeg", $"-v error -y -f lavfi -i anullsrc=r=8000:cl=mono -t 3700 -c:a pcm_u8 ""{lFile}""")
        Using lForm = ShowEncoderWindow()
            Dim lArguments As Object() = {New FileInfo(lFile), "", "", "", ""}
            CallPrivate(lForm, "GetMediaInfo", lArguments)
            Assert.Equal("61:40.000", lArguments(4))
        End Using
    End Sub

    <Fact>
    Public Sub A24ChannelWavWithAnUpperCaseExtensionIsRemixedBesideIt()
        Dim lFolder = NewFolder("masterremix")
        Dim lSource = MakeAudio(Path.Combine(lFolder, "Concert.WAV"), 24)
        Using lForm = ShowEncoderWindow()
            Dim lRemixed = Pump(DirectCast(CallPrivate(lForm, "Remix24ChannelWav", lSource, 24), Task(Of String)))
            Assert.Equal(Path.Combine(lFolder, "Concert.temp.wav"), lRemixed)
            Assert.True(File.Exists(lSource))
            Assert.Equal("pcm_s24le s32 24", Probe(lRemixed))
        End Using
    End Sub

    <Fact>
    Public Sub CreatesAnAtmosMasterFileSetFromAWavAndAChannelLayout()
        Dim lFolder = NewFolder("master")
        MakeAudio(Path.Combine(lFolder, "Song. One.wav"), 12)
        Using lForm = ShowEncoderWindow()
            lForm.cboChannelLayouts.Text = "7.1.4"
            lForm.cboFormat.Text = "Dolby TrueHD"
            lForm.cboFrameRate.Text = "25"
            lForm.cboOutputFolder.Text = "Under Source in Sub-Folder"
            lForm.chkUseDolbyDEE.Checked = False

            Assert.True(Pump(DirectCast(CallPrivate(lForm, "DoFileProcessAsync", "Song. One.wav", lFolder, 48000, 24, 12, "00:06.000", False), Task(Of Boolean))))

            ' Output naming: ". " and spaces become "_", then the encode name (format and layout).
            Dim lPrefix = Path.Combine(lFolder, "AtmosEncoded", "Song_One_TrueHD_7.1.4")
            Assert.Equal("pcm_s24le s32 12", Probe(lPrefix & ".atmos.audio"))
            Assert.True(File.Exists(lPrefix & ".atmos.metadata"))
            Assert.True(File.Exists(lPrefix & ".atmos.dbmd"))
            Dim lMaster = File.ReadAllLines(lPrefix & ".atmos")
            Assert.Contains("    audio: Song_One_TrueHD_7.1.4.atmos.audio", lMaster)
            Assert.Contains("    metadata: Song_One_TrueHD_7.1.4.atmos.metadata", lMaster)
            Assert.Contains("    fps: 25", lMaster)
            Assert.Contains("sampleRate: 48000", lMaster)
        End Using
    End Sub

    <Fact>
    Public Sub ChannelLayoutsComeFromTheZipBesideTheProgram()
        Using lForm = ShowEncoderWindow()
            Dim lLayouts = lForm.cboChannelLayouts.Properties.Items.Cast(Of Object).Select(Function(i) i.ToString).ToList
            Assert.Contains("7.1.4", lLayouts)
            Assert.Contains("9.1.6", lLayouts)
            Dim lFolder = CStr(GetPrivate(lForm, "_ChannelLayoutDefsFolder"))
            Assert.True(File.Exists(Path.Combine(lFolder, "Version2.txt")))
            Assert.True(File.Exists(Path.Combine(lFolder, "7.1.4", "output.atmos")))
        End Using
    End Sub

    <Fact>
    Public Sub ChannelLayoutMustMatchEveryFilesChannelCount()
        Dim lFolder = NewFolder("layout")
        MakeAudio(Path.Combine(lFolder, "twelve.wav"), 12)
        Using lForm = ShowEncoderWindow()
            CallPrivate(lForm, "ImportFolderFiles", New DirectoryInfo(lFolder), False)
            For Each lLayoutCase In {("7.1.4", True), ("5.1.4", False), ("9.1.6", False), ("", False)}
                lForm.cboChannelLayouts.Text = lLayoutCase.Item1
                Assert.Equal(lLayoutCase.Item2, CBool(CallPrivate(lForm, "IsCheckValidChannelCountOk")))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DeeFolderWithoutALicenceFileIsRefused()
        ' The stand-in dee.exe sits in the test output folder, with no licence file beside it.
        Assert.True(File.Exists(Path.Combine(AppContext.BaseDirectory, "dee.exe")))
        Using lForm = ShowEncoderWindow()
            Assert.False(CBool(CallPrivate(lForm, "IsThereALicenseFileInDeeFolder", AppContext.BaseDirectory)))
            Assert.False(CBool(CallPrivate(lForm, "IsThereALicenseFileInDeeFolder", Path.Combine(Work, "no-such-folder"))))
        End Using
    End Sub

    <Fact>
    Public Sub WrapsAnMlpStreamIntoMkvMp4AndM4a()
        Dim lFolder = NewFolder("mlpwrap")
        MakeAudio(Path.Combine(lFolder, "live_set.mlp"), 6, "truehd -strict -2", "-f truehd")
        Using lForm = ShowEncoderWindow()
            lForm.chkOutputMKV.Checked = True
            lForm.chkOutputMP4.Checked = True
            lForm.chkOutputM4A.Checked = True
            Assert.True(CBool(CallPrivate(lForm, "ConvertFileProcess", "live_set.mlp", lFolder, False)))
        End Using
        For Each lExtension In {".mkv", ".mp4", ".m4a"}
            Assert.StartsWith("truehd s32 6", Probe(Path.Combine(lFolder, "EncodedFiles", "live set" & lExtension)))
        Next
    End Sub

    <Fact>
    Public Sub AFileFromTheDecoderIsAddedToTheEncodeList()
        Dim lFolder = NewFolder("decoded")
        Dim lDecoded = MakeAudio(Path.Combine(lFolder, "decoded.wav"), 12)
        Using lForm = ShowEncoderWindow()
            CallPrivate(lForm, "frmDecoder_AddFileToEncoder", New FileInfo(lDecoded))
            Assert.Equal("decoded.wav", Assert.Single(GridRows(lForm))("FileName"))
        End Using
    End Sub

End Class
