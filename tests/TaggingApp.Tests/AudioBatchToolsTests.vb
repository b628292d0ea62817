''' <summary>
''' Batch Audio Tools (frmMusicAudioBatchLauncher): ReplayGain analysed, written and removed,
''' cover and disc art checked, album DR reported and DR files made, MusicBrainz IDs
''' reported, silent channels found; and the rules they rest on (bs1770gain output parsing,
''' silent-channel detection).
''' </summary>
<Collection("Audio")>
Public Class AudioBatchToolsTests

    ''' <summary>Music\Lanterns - Harbour Lights (two stereo tracks, a cover) and Music\Surround (a 5.1 track with a silent centre).</summary>
    Private Shared Function MakeMusicTree(pName As String) As String
        Dim lRoot = NewFolder(pName)
        Dim lAlbum = Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns - Harbour Lights")).FullName
        For i = 1 To 2
            MakeAudio(Path.Combine(lAlbum, $"0{i} Song {i}.flac"), "stereo", 2, 3,
                      $"-metadata title=""Song {i}"" -metadata artist=Lanterns -metadata album=""Harbour Lights"" -metadata MUSICBRAINZ_ALBUMID=d6095421-2889-44df-89b8-25e02a00ae5b")
        Next
        Run("convert", $"-size 50x40 xc:navy ""{Path.Combine(lAlbum, "folder.jpg")}""")
        Dim lSurround = Directory.CreateDirectory(Path.Combine(lRoot, "Surround")).FullName
        MakeAudio(Path.Combine(lSurround, "01 Wide.flac"), "5.1", 6, 3, "-metadata title=Wide -metadata artist=Lanterns -metadata album=Surround", {2})
        Return lRoot
    End Function

    Private Shared Function OpenBatchTools(pRoot As String, pOption As Func(Of frmMusicAudioBatchLauncher, DevExpress.XtraEditors.CheckEdit)) As frmMusicAudioBatchLauncher
        Dim lForm = ShowForm(New frmMusicAudioBatchLauncher)
        Ctl(lForm, "tbSource").Text = pRoot
        pOption(lForm).Checked = True
        Return lForm
    End Function

    ' Each test closes the screen (not only disposes it): closing detaches it from the shared
    ' processors' row events, as when the user closes it.
    Private Shared Function Rows(pForm As frmMusicAudioBatchLauncher) As List(Of DataRow)
        Return DirectCast(GetPrivate(pForm, "mdtSources"), DataTable).Rows.Cast(Of DataRow).ToList
    End Function

    Private Shared Function Dump(pForm As frmMusicAudioBatchLauncher) As String
        Return String.Join(" || ", Rows(pForm).Select(Function(r) String.Join(" | ", r.ItemArray.Select(Function(v) CStr(If(TypeOf v Is DBNull, "", v))))))
    End Function

    <Fact>
    Public Sub AnalysesWritesAndRemovesReplayGain()
        Dim lRoot = MakeMusicTree("replaygain")
        Dim lSong = Path.Combine(lRoot, "Lanterns - Harbour Lights", "01 Song 1.flac")
        Using lForm = OpenBatchTools(lRoot, Function(f) f.rbtnAnalyzeReplyGain)
            lForm.chkAnalyzeReplayGain.Checked = True
            ClickAndWait(lForm, "btnStartProcessing_Click", "Finished Processing")
            Dim lRow = Rows(lForm).Single(Function(r) CStr(r("FileName")) = "01 Song 1.flac")
            Assert.EndsWith(" db", CStr(lRow("TrackGain")))
            Assert.True(Double.TryParse(CStr(lRow("TrackGain")).Replace(" db", ""), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing))
            Assert.Equal(3, Rows(lForm).Count)
            Assert.False(File.Exists(Path.Combine(lRoot, "Surround", "ReplayGain.txt")))

            lForm.GridView1.SelectAll()
            ClickAndWait(lForm, "btnUpdateReplayGain_Click", "ReplayGain Update Completed")
            Assert.Equal(CStr(lRow("TrackGain")), FlacTag(lSong, "REPLAYGAIN_TRACK_GAIN"))
            Assert.Equal(CStr(lRow("AlbumGain")), FlacTag(lSong, "REPLAYGAIN_ALBUM_GAIN"))
            Assert.Equal("Song 1", FlacTag(lSong, "TITLE"))

            lForm.chkRemoveReplayGain.Checked = True
            ClickAndWait(lForm, "btnUpdateReplayGain_Click", "ReplayGain Update Completed")
            lForm.Close()
        End Using
        Assert.Equal("", FlacTag(lSong, "REPLAYGAIN_TRACK_GAIN"))
        Assert.Equal("Song 1", FlacTag(lSong, "TITLE"))
    End Sub

    <Fact>
    Public Sub ReplayGainIsReadFromTheMetersReportPerTrackAndForTheAlbum()
        Dim lFolder = NewFolder("rg")
        File.WriteAllLines(Path.Combine(lFolder, "ReplayGain.txt"), {
            "[1/2] 01 Song 1.flac", "  integrated (momentary mean): -20.79 LUFS / 2.79 LU",
            "[2/2] 02 Song 2.flac", "  integrated (momentary mean): -24,50 LUFS / -1,50 LU",
            "[COLLECTION]", "  integrated (momentary mean): -22.10 LUFS / 0.90 LU", "done."})
        Dim lFound As List(Of ReplayGainFileInfo) = Nothing
        Dim lReader As New RunReplyaGainAndCaptureOutput
        AddHandler lReader.FolderAnalyzed, Sub(l) lFound = l
        ' The meter here is "true", which writes nothing: the report already in the folder is read.
        lReader.RunExeBGAndGetOutput("true", "", lFolder)
        Assert.Equal({"01 Song 1.flac", "02 Song 2.flac", "ALBUM"}, lFound.Select(Function(i) i.FileNameInfo).ToArray)
        Assert.Equal("-24,50 LUFS / -1,50 LU", lFound(1).ReplayGainInfo.Substring(lFound(1).ReplayGainInfo.IndexOf(":") + 1).Trim)

        ' No report at all: the user is told and nothing is reported.
        Dim lEmpty = NewFolder("rg-none")
        lFound = Nothing
        lReader.RunExeBGAndGetOutput("true", "", lEmpty)
        Assert.Null(lFound)
        Assert.Contains(Messages, Function(m) m.Contains("ReplayGain Tag File not found"))
    End Sub

    <Fact>
    Public Sub ReportsCoverAndDiscArt()
        Dim lRoot = MakeMusicTree("coverart")
        Using lForm = OpenBatchTools(lRoot, Function(f) f.rbtnAnalyzeAlbumArt)
            ClickAndWait(lForm, "btnStartProcessing_Click", "Completed check for Cover Art")
            Assert.Equal({"40x50", "40x50", "No Cover File"}, Rows(lForm).Select(Function(r) CStr(r(3))).OrderBy(Function(s) s).ToArray)
            lForm.rbtnAnalyzeDiscArt.Checked = True
            ClickAndWait(lForm, "btnStartProcessing_Click", "Completed check for Disc Art")
            Assert.Equal({"Missing", "Missing"}, Rows(lForm).Select(Function(r) CStr(r(1))).ToArray)
            lForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WriteModeEmbedsTheFolderCoverInEveryTrack()
        Dim lAlbum = Path.Combine(MakeMusicTree("writeart"), "Lanterns - Harbour Lights")
        Dim lProcessor As New clsAlbumArtFolderProcessor With {.OnlyCheckForMissingArt = False}
        Dim lTask = lProcessor.ProcessAlbumArtMediaFilesAsync(New DirectoryInfo(lAlbum), False)
        PumpUntil(Function() lTask.IsCompleted, 60)
        Assert.Equal("Updated (folder.jpg)", lTask.Result(2))
        For Each lTrack In Directory.GetFiles(lAlbum, "*.flac")
            Assert.Contains("type: 3 (Cover (front))", Run("metaflac", $"--list --block-type=PICTURE ""{lTrack}"""))
        Next
    End Sub

    <Fact>
    Public Sub ReportsAlbumDrAndCreatesDrFiles()
        Dim lRoot = NewFolder("albumdr")
        Dim lAlbum = Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns - Noise")).FullName
        ' drmeter needs music that changes; a steady sine gives no value.
        Run("ffmpeg", $"-v error -y -f lavfi -i anoisesrc=d=20:r=48000:a=0.3 -af ""volume='0.2+0.8*abs(sin(t))':eval=frame"" -metadata artist=Lanterns -metadata album=Noise ""{Path.Combine(lAlbum, "01 Noise.flac")}""")
        ' A note without an extension beside the track is no track.
        File.WriteAllText(Path.Combine(lAlbum, "README"), "ripped 2024")
        Using lForm = OpenBatchTools(lRoot, Function(f) f.rbtnGetDynamicRange)
            lForm.chkCreateNewDRFiles.Checked = True
            ClickAndWait(lForm, "btnStartProcessing_Click", "Completed getting Dynamic Range", 300)
            Dim lRow = Assert.Single(Rows(lForm))
            Assert.Equal("DR3", CStr(lRow(1)))
            lForm.Close()
        End Using
        Assert.Contains("Official DR value: DR3", File.ReadAllText(Path.Combine(lAlbum, "mmh_dr.txt")))
    End Sub

    <Fact>
    Public Sub ReportsMusicBrainzIds()
        Dim lRoot = MakeMusicTree("musicbrainz")
        ' A damaged file before the album's tracks leaves them listed.
        File.WriteAllText(Path.Combine(lRoot, "Lanterns - Harbour Lights", "00 Damaged.flac"), "not audio")
        Using lForm = OpenBatchTools(lRoot, Function(f) f.rbtnMusicBrainzIDs)
            ClickAndWait(lForm, "btnStartProcessing_Click", "Completed check for Musicbrainz IDs")
            Assert.Equal(3, Rows(lForm).Count)
            Assert.Equal("d6095421-2889-44df-89b8-25e02a00ae5b", Rows(lForm).Single(Function(r) CStr(r(1)) = "02 Song 2.flac")(6))
            Assert.Equal("", CStr(Rows(lForm).Single(Function(r) CStr(r(1)) = "01 Wide.flac")(6)))
            lForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FindsSilentChannels()
        Dim lRoot = MakeMusicTree("silent")
        Using lForm = OpenBatchTools(lRoot, Function(f) f.rbtnCheckSilentChannels)
            ClickAndWait(lForm, "btnStartProcessing_Click", "Completed check for Silent Channel Check", 300)
            Dim lWide = Rows(lForm).Single(Function(r) CStr(r(1)) = "01 Wide.flac")
            Assert.Equal("6", lWide(5))
            Assert.Equal("3", CStr(lWide(6)).Trim)
            Assert.Equal("", CStr(Rows(lForm).Single(Function(r) CStr(r(1)) = "01 Song 1.flac")(6)).Trim)
            lForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SilentChannelsAreThoseSoxMeasuresWithoutLevel()
        Dim lFolder = NewFolder("silent")
        Dim lChecker As New SilentChannelChecker
        Assert.True(lChecker.GetAudioFileStats(MakeAudio(Path.Combine(lFolder, "quad.flac"), "quad", 4, 2, pSilent:={0, 3})).Result)
        Assert.Equal("1 4", lChecker.SilentChannels.Trim)
        ' A file sox cannot read reports no silent channel, not those of the file before.
        File.WriteAllText(Path.Combine(lFolder, "broken.flac"), "not audio")
        Assert.True(lChecker.GetAudioFileStats(Path.Combine(lFolder, "broken.flac")).Result)
        Assert.Equal("", lChecker.SilentChannels)
        Assert.True(lChecker.GetAudioFileStats(MakeAudio(Path.Combine(lFolder, "loud.flac"), "5.1", 6, 2)).Result)
        Assert.Equal("", lChecker.SilentChannels)
    End Sub

End Class
