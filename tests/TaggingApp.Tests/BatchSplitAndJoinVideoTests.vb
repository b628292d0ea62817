''' <summary>
''' Split &amp; Join Media Files (frmBatchSplitAndJoinVideo): batch split of chaptered MKVs (a
''' file without chapters is flagged and skipped), batch join of each folder's files into one
''' chaptered file with a CUE, the preferences (a temporary working folder).
''' </summary>
<Collection("ConcertVideo")>
Public Class BatchSplitAndJoinVideoTests

    Private Shared Sub UseTemporaryFolder(pFolder As String)
        Using lPrefs = CVShow(New frmBatchSplitPreferences)
            lPrefs.rbtnUseSourceFolder.Checked = pFolder = ""
            lPrefs.rbtnUseTempFolder.Checked = pFolder <> ""
            lPrefs.txtTempFolder.Text = pFolder
            lPrefs.rbtnCopySourceToTemp.Checked = pFolder <> ""
            CVCall(lPrefs, "btnSave_Click", Nothing, EventArgs.Empty)
        End Using
    End Sub

    ''' <summary>Splits A\Lanterns.mkv and B\Solvang.mkv (B also holds a file without chapters); returns the root.</summary>
    Private Shared Function SplitTwoFolders(pName As String, pTemporaryFolder As String) As String
        UseTemporaryFolder(pTemporaryFolder)
        Dim lRoot = CVFolder(pName)
        MakeConcertVideo(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "A")).FullName, "Lanterns.mkv"))
        MakeConcertVideo(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "B")).FullName, "Solvang.mkv"))
        MakeConcertVideo(Path.Combine(lRoot, "B", "No Chapters.mkv"), False)
        Using lForm = CVShow(New frmBatchSplitAndJoinVideo)
            lForm.rbtnSplitMKVsIntoChapters.Checked = True
            CVCall(lForm, "ImportSplitFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "A")), True)
            CVCall(lForm, "ImportSplitFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "B")), True)
            Assert.Equal("No Chapters - will be ignored", lForm.GridView1.GetRowCellValue(1, "Warning"))
            CVClickAndWait(lForm, "btnConvert_Click", "Completed 2 source files")
        End Using
        Return lRoot
    End Function

    <Fact>
    Public Sub SplitsEachChapteredMkvBesideItsSource()
        Dim lRoot = SplitTwoFolders("batchsplit", "")
        For Each lFolder In {"A", "B"}
            Dim lParts = Directory.GetFiles(Path.Combine(lRoot, lFolder), "Output-*.mkv").OrderBy(Function(f) f).ToList
            Assert.Equal(3, lParts.Count)
            Assert.Equal(8, Duration(lParts(2)))
        Next
    End Sub

    <Fact>
    Public Sub PreferencesSplitInATemporaryFolder()
        Dim lTemporary = CVFolder("temp")
        Dim lRoot = SplitTwoFolders("splittemp", lTemporary)
        ' Preferences saved while the screen is open (its Preferences item) hold for its next split.
        Using lForm = CVShow(New frmBatchSplitAndJoinVideo)
            lForm.rbtnSplitMKVsIntoChapters.Checked = True
            CVCall(lForm, "ImportSplitFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "A")), True)
            UseTemporaryFolder(Path.Combine(lTemporary, "missing"))
            CVCall(lForm, "GetPreferenceSettings")
            CVClickAndWait(lForm, "btnConvert_Click", "The Temporary Folder does not Exist")
        End Using
        UseTemporaryFolder("")
        Assert.Equal(3, Directory.GetFiles(Path.Combine(lRoot, "A"), "Output-*.mkv").Length)
        Assert.Empty(Directory.GetFiles(lTemporary))
    End Sub

    <Fact>
    Public Sub TwoMkvsOfOneFolderKeepTheirOwnParts()
        ' Beside the sources, then through a temporary folder.
        For Each lTemporary In {"", CVFolder("splitonefoldertemp")}
            UseTemporaryFolder(lTemporary)
            Dim lFolder = CVFolder("splitonefolder")
            MakeConcertVideo(Path.Combine(lFolder, "Lanterns.mkv"))
            MakeConcertVideo(Path.Combine(lFolder, "Solvang.mkv"))
            Using lForm = CVShow(New frmBatchSplitAndJoinVideo)
                lForm.rbtnSplitMKVsIntoChapters.Checked = True
                CVCall(lForm, "ImportSplitFolderFiles", New DirectoryInfo(lFolder), True)
                CVClickAndWait(lForm, "btnConvert_Click", "Completed 2 source files")
            End Using
            Assert.Equal(6, Directory.GetFiles(lFolder, "Output-*.mkv").Length)
        Next
        UseTemporaryFolder("")
    End Sub

    <Fact>
    Public Sub JoinsEachFolderIntoOneChapteredFileWithACue()
        Dim lRoot = CVFolder("batchjoin")
        ' Aria, imported last, sorts first among the folder groups.
        For Each lConcert In {"ConcertA", "ConcertB", "Aria"}
            Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, lConcert)).FullName
            For i = 1 To If(lConcert = "Aria", 2, 3)
                Dim lPart = Path.Combine(lFolder, $"0{i} Song {i}" & If(lConcert = "ConcertB", ".mp4", ".mkv"))
                CVRun("ffmpeg", $"-v error -y -f lavfi -i testsrc=size=160x120:rate=25:duration=4 -f lavfi -i sine=duration=4:sample_rate=48000 -c:v libx264 -preset ultrafast -c:a aac -shortest ""{lPart}""")
            Next
        Next
        Using lForm = CVShow(New frmBatchSplitAndJoinVideo)
            lForm.rbtnJoinMKVfilesIntoOne.Checked = True
            CVCall(lForm, "ImportJoinFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "ConcertA")), True)
            CVCall(lForm, "ImportJoinFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "ConcertB")), True)
            CVCall(lForm, "ImportJoinFolderFiles", New DirectoryInfo(Path.Combine(lRoot, "Aria")), True)
            CVClickAndWait(lForm, "btnConvert_Click", "Completed merging and created: 3 file(s)")
        End Using
        Assert.Equal("01 Song 1|02 Song 2", MkvChapterNames(Path.Combine(lRoot, "Aria", "Aria.mkv")))
        Dim lMkv = Path.Combine(lRoot, "ConcertA", "ConcertA.mkv")
        Assert.Equal("01 Song 1|02 Song 2|03 Song 3", MkvChapterNames(lMkv))
        Assert.Equal(12, Duration(lMkv))
        Assert.Contains("INDEX 01 00:08:", File.ReadAllText(Path.Combine(lRoot, "ConcertA", "ConcertA.cue")))
        Dim lMp4 = Path.Combine(lRoot, "ConcertB", "ConcertB.mp4")
        Assert.Equal(3, CVRun("ffprobe", $"-v error -show_chapters -of csv ""{lMp4}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
    End Sub

End Class
