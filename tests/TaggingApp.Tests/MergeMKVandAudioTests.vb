''' <summary>
''' Merge Video &amp; FLAC files (frmMergeMKVandAudio): each video of a folder is remuxed with the
''' FLAC of the same place in name order into MergedMKVs, the video's old FLAC left out and the new
''' one made the default stream; a folder whose video and audio counts differ is refused.
''' </summary>
<Collection("ConcertVideo")>
Public Class MergeMKVandAudioTests

    Private Shared Function MakePairs(pName As String, pFlacs As Integer) As String
        Dim lFolder = CVFolder(pName)
        For Each lName In {"01 Opening", "02 Encore"}
            MakeConcertVideo(Path.Combine(lFolder, lName & ".mkv"), pSecondCodec:="flac")
        Next
        For Each lName In {"01 Opening", "02 Encore"}.Take(pFlacs)
            CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=550:duration=24:sample_rate=48000 -ac 2 -c:a flac ""{Path.Combine(lFolder, lName & ".flac")}""")
        Next
        Return lFolder
    End Function

    <Fact>
    Public Sub MergesEachVideoWithItsFlacIntoMergedMKVs()
        Dim lFolder = MakePairs("merge", 2)
        Using lForm = CVShow(New frmMergeMKVandAudio(False))
            Assert.Equal(2, CVCall(lForm, "ProcessInputFolderMediaFiles", New DirectoryInfo(lFolder)))
            lForm.cboOutputFormat.Text = "MKV"
            CVClickAndWait(lForm, "btnConvert_Click", "Completed")
        End Using
        For Each lName In {"01 Opening", "02 Encore"}
            Dim lMerged = Path.Combine(lFolder, "MergedMKVs", lName & ".mkv")
            Assert.Equal("AVC/H.264/MPEG-4p10:0 AC-3:0 FLAC:1", MkvTracks(lMerged))
            Assert.Equal("Opening Song|Second Song|Encore", MkvChapterNames(lMerged))
        Next
    End Sub

    <Fact>
    Public Sub APairThatCannotBeMergedIsReported()
        For Each lFormat In {"MKV", "MP4"}
            Dim lFolder = MakePairs("mergefail", 2)
            File.WriteAllText(Path.Combine(lFolder, "02 Encore.flac"), "not a FLAC file")
            Dim lCount = CVMessages.Count
            Using lForm = CVShow(New frmMergeMKVandAudio(False))
                Assert.Equal(2, CVCall(lForm, "ProcessInputFolderMediaFiles", New DirectoryInfo(lFolder)))
                lForm.cboOutputFormat.Text = lFormat
                CVClickAndWait(lForm, "btnConvert_Click", "Completed")
            End Using
            Dim lErrors = CVMessages.Skip(lCount).Where(Function(m) m.Contains("Error")).ToList
            Assert.Single(lErrors)
            Assert.Contains("02 Encore.mkv", lErrors(0))
        Next
    End Sub

    <Fact>
    Public Sub AFolderWithMoreVideosThanFlacsIsRefused()
        Dim lFolder = MakePairs("uneven", 1)
        Dim lCount = CVMessages.Count
        Using lForm = CVShow(New frmMergeMKVandAudio(False))
            Assert.Equal(0, CVCall(lForm, "ProcessInputFolderMediaFiles", New DirectoryInfo(lFolder)))
            Assert.Equal(0, lForm.GridView1.DataRowCount)
        End Using
        Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("Number of input Video files not same as Number of Audio files"))
    End Sub

End Class
