''' <summary>
''' Split &amp; Rename Concerts (frmRenameMusicVideos opened with NoSpltMKVOption False, as the
''' launcher does): a chaptered MKV split into per-chapter MKVs, per-chapter MP4s with the
''' chosen audio stream; a file with a FLAC stream is refused.
''' </summary>
<Collection("ConcertVideo")>
Public Class RenameMusicVideosSplitTests

    Private Shared Function Split(pName As String, pFormat As String, pSecondCodec As String, pStream As Integer) As String
        Dim lFolder = CVFolder(pName)
        Dim lFile = MakeConcertVideo(Path.Combine(lFolder, "Harbour Hall.mkv"), True, pSecondCodec)
        CVPickStream = pStream
        Using lForm = CVShow(New frmRenameMusicVideos With {.NoSpltMKVOption = False})
            lForm.cboOutputFormat.Text = pFormat
            CVAwait(lForm, "ProcessSplitMKV", lFile)
            Return lFolder
        End Using
    End Function

    <Fact>
    Public Sub SplitsAChapteredMkvIntoChapterFiles()
        Dim lFolder = Split("mkvsplit", "MKV", "aac", 0)
        Dim lParts = Directory.GetFiles(lFolder, "Output-*.mkv").OrderBy(Function(f) f).ToList
        Assert.Equal(3, lParts.Count)
        Assert.Equal(8, Duration(lParts(1)))
        Assert.Equal("AVC/H.264/MPEG-4p10:0 AC-3:1 AAC:0", MkvTracks(lParts(0)))
    End Sub

    <Fact>
    Public Sub SplitsIntoChapterMp4sWithTheChosenAudioStream()
        Dim lFolder = Split("mp4split", "MP4", "aac", 1)
        Dim lParts = Directory.GetFiles(lFolder, "Output-*.mp4").OrderBy(Function(f) f).ToList
        Assert.Equal(3, lParts.Count)
        Assert.Equal({"h264", "aac,1"}, CVRun("ffprobe", $"-v error -show_entries stream=codec_name,channels -of csv=p=0 ""{lParts(2)}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub AFileWithoutChaptersThatCannotBecomeAnMp4IsReportedAndNotListed()
        ' VP8 video, which the MP4 container does not take
        Dim lFile = Path.Combine(CVFolder("t38vp8"), "Harbour Hall.mkv")
        CVRun("ffmpeg", $"-v error -y -f lavfi -i testsrc=size=160x120:rate=25:duration=4 -f lavfi -i sine=duration=4 -c:v libvpx -c:a ac3 ""{lFile}""")
        Dim lCount = CVMessages.Count
        CVPickStream = 0
        Using lForm = CVShow(New frmRenameMusicVideos With {.NoSpltMKVOption = False})
            lForm.cboOutputFormat.Text = "MP4"
            Assert.False(CBool(CVAwait(lForm, "ProcessSplitMKV", lFile)))
            Assert.Empty(DirectCast(CVGet(lForm, "mdtFiles"), DataTable).Rows)
        End Using
        Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("could not be converted to .mp4"))
    End Sub

    <Fact>
    Public Sub AFileWithAFlacStreamIsNotSplit()
        Dim lCount = CVMessages.Count
        Dim lFolder = Split("flac", "MKV", "flac", 0)
        Assert.Empty(Directory.GetFiles(lFolder, "Output-*"))
        Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("Matroska files with FLAC streams cannot be split"))
    End Sub

End Class
