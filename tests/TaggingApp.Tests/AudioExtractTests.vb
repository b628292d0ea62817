''' <summary>
''' Extract Audio from MKV (frmConvertMKVtoFLAC): a chaptered MKV split into per-chapter audio
''' from a chosen stream, whole files converted, output tracks tagged and renamed,
''' ReplayGain added to the output folder; and the chapter-to-track naming rule.
''' </summary>
<Collection("Audio")>
Public Class AudioExtractTests
    Implements IDisposable

    ' The answers given to this class's windows do not reach other tests.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Clear()
    End Sub

    Private Shared Function Dump(pForm As frmConvertMKVtoFLAC) As String
        Return String.Join(" || ", DirectCast(GetPrivate(pForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" | ", r.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & "=" & CStr(If(TypeOf r(c) Is DBNull, "", r(c)))))))
    End Function

    <Fact>
    Public Sub SplitsAChapteredMkvTagsAndRenamesTheTracksThenAddsReplayGain()
        Dim lFolder = NewFolder("extract")
        Dim lMkv = MakeConcertMkv(Path.Combine(lFolder, "The Paper Lanterns - Live at Harbour Hall.mkv"), {"Intro", "Lamplight", "Harbour Song"})
        ' Without a Title the album comes from the file name.
        Run("mkvpropedit", $"""{lMkv}"" --edit info --delete title")
        ' The stream list: the first stream (5.1 FLAC) is chosen.
        Dialogs("frmSelectAudioStream") = Sub(f)
                                              DirectCast(Ctl(f, "GridView1"), DevExpress.XtraGrid.Views.Grid.GridView).FocusedRowHandle = 0
                                              CallPrivate(f, "btnSelect_Click", Nothing, EventArgs.Empty)
                                          End Sub
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            lForm.cboOutputFormat.Text = "FLAC"
            Dim lTask = DirectCast(CallPrivate(lForm, "ProcessInputFile", lMkv), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.True(lTask.Result)
            Assert.Contains(Messages, Function(m) m.Contains("Split and Conversion Completed"))
            Dim lRows = DirectCast(GetPrivate(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).ToList
            Assert.Equal({"01. Intro.flac", "02. Lamplight.flac", "03. Harbour Song.flac"}, lRows.Select(Function(r) CStr(r("NewName"))).ToArray)
            Assert.Equal("48000 6 5.1 3", Probe(Path.Combine(lFolder, "Output-02.flac")))

            ' The tracks are tagged from the grid and renamed; a new name typed without its
            ' extension keeps the file's own.
            lRows(1)("NewName") = "02. Lamplight"
            ClickAndWait(lForm, "btnRename_Click", "Renaming and Tagging Completed")
            ' A CUE sheet for the renamed tracks.
            ClickAndWait(lForm, "btnSaveCue_Click_1", "Cue file Saved")
            ' ReplayGain for the output folder.
            CallPrivate(lForm, "btnReplayGain_Click", Nothing, EventArgs.Empty)
            PumpUntil(Function() FlacTag(Path.Combine(lFolder, "03. Harbour Song.flac"), "REPLAYGAIN_ALBUM_GAIN") <> "", 60)
            lForm.Close()
        End Using
        Dialogs.TryRemove("frmSelectAudioStream", Nothing)
        Dim lTrack = Path.Combine(lFolder, "02. Lamplight.flac")
        Assert.Equal("Lamplight", FlacTag(lTrack, "TITLE"))
        Assert.Equal("Live at Harbour Hall", FlacTag(lTrack, "ALBUM"))
        Assert.Equal("The Paper Lanterns", FlacTag(lTrack, "ARTIST"))
        Assert.Equal("02", FlacTag(lTrack, "TRACKNUMBER"))
        Assert.NotEqual("", FlacTag(lTrack, "REPLAYGAIN_TRACK_GAIN"))
        Assert.False(File.Exists(Path.Combine(lFolder, "Output-01.flac")))
        Dim lCue = File.ReadAllLines(Path.Combine(lFolder, "The Paper Lanterns - Live at Harbour Hall.cue"))
        Assert.Contains("TITLE ""Live at Harbour Hall""", lCue)
        Assert.Equal(3, lCue.Count(Function(l) l.StartsWith("FILE ")))
        Assert.Contains(lCue, Function(l) l.Contains("FILE ""03. Harbour Song.flac"""))
    End Sub

    <Fact>
    Public Sub ConvertsWholeFilesToAnotherFormat()
        Dim lFolder = NewFolder("convert")
        ' An upper-case extension too: the source stays and its output gets the new extension.
        Dim lFiles = {MakeAudio(Path.Combine(lFolder, "one.flac"), "5.1", 6, 2), MakeAudio(Path.Combine(lFolder, "two.flac"), "stereo", 2, 2), MakeAudio(Path.Combine(lFolder, "Three.FLAC"), "stereo", 2, 2)}
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            lForm.cboOutputFormat.Text = "WAV"
            ' As the open-file button does before it converts several files.
            SetPrivate(lForm, "_OutputMode", "WAV")
            Dim lTask = DirectCast(CallPrivate(lForm, "ProcessMultipleFileConversions", CObj(lFiles)), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.True(lTask.Result)
            Assert.Equal({"one.wav", "Three.wav", "two.wav"}, DirectCast(GetPrivate(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Original"))).OrderBy(Function(n) n).ToArray)
            lForm.Close()
        End Using
        Assert.Equal("48000 6 5.1 2", Probe(Path.Combine(lFolder, "one.wav")))
        Assert.Equal("48000 2 unknown 2", Probe(Path.Combine(lFolder, "two.wav")))
        Assert.Equal("48000 2 unknown 2", Probe(Path.Combine(lFolder, "Three.wav")))
        Assert.True(File.Exists(Path.Combine(lFolder, "Three.FLAC")))
    End Sub

    <Fact>
    Public Sub MlpFilesDroppedOnTheGridConvertToM4A()
        Dim lFolder = NewFolder("convertmlp")
        Dim lDropped = {"Side A.mlp", "Side B.mlp"}.Select(Function(n) Path.Combine(lFolder, n)).ToList
        For Each lMlp In lDropped
            Run("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=440:duration=2:sample_rate=48000 -ac 2 -c:a truehd -strict -2 ""{lMlp}""")
        Next
        ' and a stray text file
        lDropped.Add(Path.Combine(lFolder, "notes.txt"))
        File.WriteAllText(lDropped.Last, "")
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            lForm.cboOutputFormat.Text = "M4A"
            Dim lCount = Messages.Count
            CallPrivate(lForm, "gridControl1_DragDrop", Ctl(lForm, "GridControl1"), New DragEventArgs(New DataObject(DataFormats.FileDrop, lDropped.ToArray), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            PumpUntil(Function() Messages.Skip(lCount).Any(Function(m) m.Contains("Completed Conversion") OrElse m.Contains("MMH can only convert")))
            Assert.Equal({"Side A.m4a", "Side B.m4a"}, DirectCast(GetPrivate(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Original"))).OrderBy(Function(n) n).ToArray)
            lForm.Close()
        End Using
        Assert.Equal("48000 2 stereo 2", Probe(Path.Combine(lFolder, "Side B.m4a")))
    End Sub

    <Fact>
    Public Sub MlpOutputOfVideoFilesTakesTheirTrueHDTrack()
        ' Concert videos: the video track comes ahead of the TrueHD audio (in MP4 too).
        Dim lFolder = NewFolder("mlpvideo")
        Dim lFiles = {"Show A.mkv", "Show B.mkv", "Show C.mp4"}.Select(Function(n) Path.Combine(lFolder, n)).ToArray
        For Each lFile In lFiles
            Run("ffmpeg", $"-v error -y -f lavfi -i testsrc=d=3 -f lavfi -i sine=d=3 -ac 6 -c:v libx264 -c:a truehd -strict -2 ""{lFile}""")
        Next
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            lForm.cboOutputFormat.Text = "MLP"
            SetPrivate(lForm, "_OutputMode", "MLP")
            Dim lTask = DirectCast(CallPrivate(lForm, "ProcessMultipleFileConversions", CObj(lFiles)), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.True(lTask.Result)
            lForm.Close()
        End Using
        For Each lFile In lFiles
            Assert.Equal("truehd,6", Run("ffprobe", $"-v error -show_entries stream=codec_name,channels -of csv=p=0 ""{Path.ChangeExtension(lFile, ".mlp")}""").Trim)
        Next
    End Sub

    <Fact>
    Public Sub MpegHFilesGoThroughTheMpegHDecoder()
        Dim lFolder = NewFolder("convertmpegh")
        Dim lFiles = {"Track one", "Track two"}.Select(Function(n) MakeAudio(Path.Combine(lFolder, n & ".m4a"), "5.1", 6, 2)).ToArray
        ' ffmpeg writes no MPEG-H: the AAC sample entry and its box take MPEG-H's names (mhm1, mhaC),
        ' and MediaInfo reports the stream as MPEG-H 3D Audio.
        For Each lFile In lFiles
            Dim lBytes = File.ReadAllBytes(lFile)
            Dim lText = Text.Encoding.GetEncoding(28591).GetString(lBytes)
            Dim lAt = lText.IndexOf("stsd")
            For Each lName In {("mp4a", "mhm1"), ("esds", "mhaC")}
                lAt = lText.IndexOf(lName.Item1, lAt)
                Text.Encoding.ASCII.GetBytes(lName.Item2).CopyTo(lBytes, lAt)
            Next
            File.WriteAllBytes(lFile, lBytes)
        Next
        Dialogs("frmMpegH") = Sub(f) CallPrivate(f, "btnConvert_Click", Nothing, EventArgs.Empty)
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            SetPrivate(lForm, "_OutputMode", "FLAC")
            Dim lTask = DirectCast(CallPrivate(lForm, "ProcessMultipleFileConversions", CObj(lFiles)), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.True(lTask.Result)
            lForm.Close()
        End Using
        ' The decoder's output for "Same as Input", in a sub-folder named after the layout.
        For Each lName In {"Track one", "Track two"}
            Assert.StartsWith("48000 ", Probe(Path.Combine(lFolder, "convertmpegh (Same)", lName & ".flac")))
        Next
    End Sub

    <Fact>
    Public Sub ChapterTitlesNameTheSplitTracksAndAFlacStreamCannotBecomeMatroska()
        Dim lFolder = NewFolder("mka")
        Dim lMkv = MakeConcertMkv(Path.Combine(lFolder, "Live.mkv"), {"Intro", "Lamplight"})
        Dim lStream As Integer = 0
        Dialogs("frmSelectAudioStream") = Sub(f)
                                              DirectCast(Ctl(f, "GridView1"), DevExpress.XtraGrid.Views.Grid.GridView).FocusedRowHandle = lStream
                                              CallPrivate(f, "btnSelect_Click", Nothing, EventArgs.Empty)
                                          End Sub
        Using lForm = ShowForm(New frmConvertMKVtoFLAC)
            lForm.cboOutputFormat.Text = "MKA"
            ' The FLAC stream is refused for Matroska output.
            Dim lTask = DirectCast(CallPrivate(lForm, "ProcessInputFile", lMkv), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.False(lTask.Result)
            Assert.Contains(Messages, Function(m) m.Contains("A FLAC stream cannot be split into Matroska files"))

            ' Native output has no file type for a FLAC stream: one error for the file, not one per chapter.
            lForm.cboOutputFormat.Text = "Native"
            lTask = DirectCast(CallPrivate(lForm, "ProcessInputFile", lMkv), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.Single(Messages, Function(m) m.Contains("unsupported audio codec for native output: A_FLAC"))
            lForm.cboOutputFormat.Text = "MKA"

            ' The AC-3 stream is split into one Matroska audio file per chapter, named from the chapter titles.
            lStream = 1
            lTask = DirectCast(CallPrivate(lForm, "ProcessInputFile", lMkv), Task(Of Boolean))
            PumpUntil(Function() lTask.IsCompleted)
            Assert.True(lTask.Result)
            Dim lRows = DirectCast(GetPrivate(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).ToList
            Assert.Equal({"01. Intro.mka", "02. Lamplight.mka"}, lRows.Select(Function(r) CStr(r("NewName"))).ToArray)
            Assert.Equal("48000 2 stereo 3", Probe(Path.Combine(lFolder, CStr(lRows(1)("Original")))))
            ' A MusicBrainz lookup (by release ID) tags the rows and enables Get Artwork for the
            ' release's group, whose art fanart.tv serves.
            Dialogs("frmMusicBrainzTagging") = Async Sub(f)
                                                   DirectCast(f, frmMusicBrainzTagging).TextAlbum.Text = "87c44b32-368c-417e-9c1e-40882dad3a8a"
                                                   CallPrivate(f, "btnFind_Click", Nothing, EventArgs.Empty)
                                                   While GetPrivate(f, "CurrentRelease") Is Nothing
                                                       Await Task.Delay(100)
                                                   End While
                                                   CallPrivate(f, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                                               End Sub
            StartStubService()
            Try
                CallPrivate(lForm, "bbGetTracksFromMusicBrainz_ItemClick", Nothing, Nothing)
            Finally
                StopStubService()
            End Try
            Assert.True(lForm.btnGetArtwork.Enabled, String.Join(" / ", Messages))
            Assert.Equal("20b8c78d-234b-4edc-8c60-9d09ed41144f", GetPrivate(lForm, "_SelectedReleaseID"))
            ' Matroska tracks are renamed and, with the JRiver option, get JRiver XML tag files.
            SetPrivate(lForm, "_UseJRiverXMLfiles", True)
            ClickAndWait(lForm, "btnRename_Click", "Renaming and Tagging Completed")
            lForm.Close()
        End Using
        Dialogs.TryRemove("frmSelectAudioStream", Nothing)
        Assert.True(File.Exists(Path.Combine(lFolder, "01. Intro.mka")))
        Dim lSidecar = File.ReadAllText(Path.Combine(lFolder, "02. Lamplight_mka_JRSidecar.xml"))
        Assert.Contains("<Field Name=""Name"">Lamplight</Field>", lSidecar)
        Assert.Contains("<Field Name=""Album"">Live at Harbour Hall</Field>", lSidecar)
        ' and their own Matroska tags and one chapter each
        Dim lInfo = Run("ffprobe", $"-v error -show_entries format_tags -show_chapters ""{Path.Combine(lFolder, "02. Lamplight.mka")}""")
        For Each lTag In {"TITLE=Lamplight", "ARTIST=The Paper Lanterns", "ALBUM=Live at Harbour Hall"}
            Assert.Contains("TAG:" & lTag & vbLf, lInfo)
        Next
        Assert.Single(Text.RegularExpressions.Regex.Matches(lInfo, "\[CHAPTER\]"))
    End Sub

    ''' <summary>Finds the Lamplight releases (all formats) in the MusicBrainz window and waits for the first one to load.</summary>
    Private Shared Function FindLamplight(pForm As frmMusicBrainzTagging) As frmMusicBrainzTagging
        ' The window is driven here, not by an answer another test left for it.
        Dialogs.TryRemove("frmMusicBrainzTagging", Nothing)
        pForm.Artist = "The Paper Lanterns"
        pForm.Album = "Lamplight"
        ShowForm(pForm)
        pForm.cboReleaseFormat.Text = "All"
        CallPrivate(pForm, "btnFind_Click", Nothing, EventArgs.Empty)
        PumpUntil(Function() GetPrivate(pForm, "CurrentRelease") IsNot Nothing AndAlso Not CBool(GetPrivate(pForm, "_IsLoading")), 60)
        Return pForm
    End Function

    <Fact>
    Public Sub CopyTagsAfterAReleaseLookupFailedCopiesNothing()
        Dim lUrlBefore = Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
        StartStubService()
        Try
            Using lForm = FindLamplight(New frmMusicBrainzTagging(True, True))
                ' The service is gone when the second release is picked: its lookup fails.
                Dim lUrl = Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
                StopStubService()
                Environment.SetEnvironmentVariable("MMH_STUB_SERVICE_URL", lUrl)
                Dim lCount = Messages.Count
                lForm.lbxReleases.SelectedIndex = 1
                PumpUntil(Function() Messages.Skip(lCount).Any(Function(m) m.Contains("Error in GetAlbumInfo")) AndAlso GetPrivate(lForm, "CurrentRelease") Is Nothing, 30)
                CallPrivate(lForm, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                Assert.Null(lForm.SelectedRelease)
            End Using
        Finally
            StopStubService()
            Environment.SetEnvironmentVariable("MMH_STUB_SERVICE_URL", lUrlBefore)
        End Try
    End Sub

    <Fact>
    Public Sub AMistypedReleaseIdLeavesNoEarlierReleaseToCopy()
        StartStubService()
        Try
            Using lForm = FindLamplight(New frmMusicBrainzTagging(True, True))
                Dim lCount = Messages.Count
                lForm.TextAlbum.Text = "04be3d86-0459-415d-98d5-f03da601a699"
                CallPrivate(lForm, "btnFind_Click", Nothing, EventArgs.Empty)
                PumpUntil(Function() Messages.Skip(lCount).Any(Function(m) m.Contains("Error in GetReleaseByMusicBrainzReleaseID")), 30)
                CallPrivate(lForm, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                Assert.Null(lForm.SelectedRelease)
            End Using
        Finally
            StopStubService()
        End Try
    End Sub

End Class
