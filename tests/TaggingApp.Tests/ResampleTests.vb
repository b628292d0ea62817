''' <summary>Resample (frmReSample runs clsConversion.DoReSampling per file).</summary>
Public Class ResampleTests
    Inherits AudioTestMedia

    <Fact>
    Public Sub ResampleWritesTheNewRateAndDepthIntoRemixed()
        Dim lSource = MakeTone("song.flac", 3, "-ar 44100 -ac 2 -sample_fmt s16 -metadata ARTIST=Band -metadata TITLE=Song")

        Assert.True(New clsConversion().DoReSampling(lSource, "96", "24", "#REMIXED#"))

        Dim lOutput = Path.Combine(Folder, "Remixed", "song.flac")
        Assert.Equal("96000", Probe(lOutput, "stream=sample_rate"))
        Assert.Equal("24", Probe(lOutput, "stream=bits_per_raw_sample"))
        Assert.Equal("Band", Probe(lOutput, "format_tags=ARTIST"))
        Assert.InRange(Seconds(lOutput), 2.95, 3.05)
        ' The source stays as it was.
        Assert.Equal("44100", Probe(lSource, "stream=sample_rate"))
    End Sub

    <Fact>
    Public Sub ResampleOutputGoesInPlaceOrUnderTheChosenFolder()
        Dim lSource = MakeTone("in place.wav", 2, "-ar 48000 -ac 2 -c:a pcm_s24le")
        Dim lOther = MakeTone("other.flac", 2)
        Dim lChosen = Directory.CreateDirectory(Path.Combine(Folder, "chosen")).FullName

        ' No folder: the file itself is replaced.
        Assert.True(New clsConversion().DoReSampling(lSource, "44.1", "16", ""))
        Assert.Equal("44100", Probe(lSource, "stream=sample_rate"))
        Assert.Equal("s16", Probe(lSource, "stream=sample_fmt"))
        ' A chosen folder gets the source's folder name under it.
        Assert.True(New clsConversion().DoReSampling(lOther, "192kHz", "24", lChosen))
        Assert.Equal("192000", Probe(Path.Combine(lChosen, Path.GetFileName(Folder), "other.flac"), "stream=sample_rate"))
    End Sub

    <Fact>
    Public Sub AFolderTreeAddsItsAudioFilesButNotStrayOrHiddenOnes()
        AudioMedia.Answer = DialogResult.OK
        MakeTone("song.flac", 1)
        File.WriteAllText(Path.Combine(Folder, "README"), "notes")
        Directory.CreateDirectory(Path.Combine(Folder, ".trash"))
        MakeTone(Path.Combine(".trash", "old.flac"), 1)
        OnUiThread(Sub()
            Using lForm As New frmReSample
                lForm.Show()
                CallMember(lForm, "ProcessDirectoryTree", New DirectoryInfo(Folder))
                Assert.Equal(1, lForm.GridView1.DataRowCount)
                Assert.Equal("song", lForm.GridView1.GetDataRow(0)("MediaFileName"))
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub ResampleOfAMissingFileFails()
        Assert.False(New clsConversion().DoReSampling(Path.Combine(Folder, "gone.flac"), "96", "24", "#REMIXED#"))
        Assert.False(Directory.Exists(Path.Combine(Folder, "Remixed")))
    End Sub
End Class
