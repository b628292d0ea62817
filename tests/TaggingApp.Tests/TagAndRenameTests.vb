''' <summary>
''' Tag &amp; Rename (frmRenameMusicVideos opened with NoSpltMKVOption True, as the launcher does):
''' files loaded into the grid and their tags edited with Find &amp; Replace, grid tags written
''' to a FLAC, an MP3 and a chaptered MKV, files renamed from their tags (duplicate names refused),
''' a CUE sheet saved; and the track-to-file-name rule they rest on.
''' </summary>
<Collection("ConcertVideo")>
Public Class TagAndRenameTests

    ''' <summary>Two tagged FLACs of one album in a folder of their own.</summary>
    Private Shared Function MakeAlbum(pName As String) As String()
        Dim lFolder = CVFolder(pName)
        Return Enumerable.Range(1, 2).Select(Function(i)
                                                 Dim lFile = Path.Combine(lFolder, $"0{i} - Song {i}.flac")
                                                 CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=frequency={300 + i * 100}:duration=2 -ac 2 -sample_fmt s16 " &
                                                       $"-metadata ARTIST=Lanterns -metadata ALBUM=""Harbour Lights"" -metadata TITLE=""Song {i}"" -metadata TRACKNUMBER={i} -metadata DATE=2019 ""{lFile}""")
                                                 Return lFile
                                             End Function).ToArray
    End Function

    Private Shared Function Open(pFiles As String()) As frmRenameMusicVideos
        Dim lForm = CVShow(New frmRenameMusicVideos With {.NoSpltMKVOption = True})
        For Each lFile In pFiles
            CVCall(lForm, "LoadFileIntoGrid", New FileInfo(lFile))
        Next
        lForm.GridView1.SelectAll()
        Return lForm
    End Function

    Private Shared Function Rows(pForm As frmRenameMusicVideos) As List(Of DataRow)
        Return DirectCast(CVGet(pForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).ToList
    End Function

    Private Shared Function FlacTags(pFile As String) As String
        Return CVRun("metaflac", $"--export-tags-to=- ""{pFile}""").Replace(vbLf, ";")
    End Function

    <Fact>
    Public Sub LoadsFilesIntoTheGridAndReplacesTextInTheirTags()
        Using lForm = Open(MakeAlbum("tags"))
            Assert.Equal({"Song 1", "Song 2"}, Rows(lForm).Select(Function(r) CStr(r("Title"))))
            Assert.Equal("Harbour Lights", CStr(Rows(lForm)(1)("Album")))
            Using lFind As New frmGridFindAndReplace(lForm.GridView1)
                lFind.Show()
                Application.DoEvents()
                lFind.cboFindText.Text = "Song"
                lFind.cboReplaceWith.Text = "Tune"
                CVCall(lFind, "btnReplaceAll_Click", Nothing, EventArgs.Empty)
            End Using
            Assert.Equal({"Tune 1", "Tune 2"}, Rows(lForm).Select(Function(r) CStr(r("Title"))))
        End Using
    End Sub

    <Fact>
    Public Sub LoadsAMatroskaAudioFileWithAnUpperCaseExtension()
        Dim lFile = Path.Combine(CVFolder("tagsmka"), "03 - Harbour Song.MKA")
        CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=duration=2 -c:a flac -metadata TITLE=""Harbour Song"" -f matroska ""{lFile}""")
        Using lForm = Open({lFile})
            Assert.Single(Rows(lForm))
        End Using
        Assert.True(File.Exists(lFile))
    End Sub

    <Fact>
    Public Sub AFolderImportLeavesOutAFileWithoutExtension()
        Dim lFiles = MakeAlbum("tagsfolder")
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(lFiles(0)), "README"), "notes")
        Using lForm = CVShow(New frmRenameMusicVideos With {.NoSpltMKVOption = True})
            CVAwait(lForm, "ImportFolderFiles", New DirectoryInfo(Path.GetDirectoryName(lFiles(0))))
            Assert.Equal({"Song 1", "Song 2"}, Rows(lForm).Select(Function(r) CStr(r("Title"))))
        End Using
    End Sub

    <Fact>
    Public Sub PastedChapterTextTitlesEachRowFromItsChapterName()
        Using lForm = Open(MakeAlbum("tagspaste"))
            Clipboard.SetText("CHAPTER01=00:00:00.000" & vbLf & "CHAPTER01NAME=Intro" & vbLf & "CHAPTER02=00:03:10.000" & vbLf & "CHAPTER02NAME=Encore")
            ' the text editor that opens first is left with Copy
            AudioMedia.Dialogs("frmRichTextConvertAndEdit") = Sub(f) CVCall(f, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
            Try
                CVCall(lForm, "btnPaste_Click", Nothing, EventArgs.Empty)
            Finally
                AudioMedia.Dialogs.TryRemove("frmRichTextConvertAndEdit", Nothing)
            End Try
            Assert.Equal({"Intro", "Encore"}, Rows(lForm).Select(Function(r) CStr(r("Title"))))
        End Using
    End Sub

    <Fact>
    Public Sub TheTagEditorTakesTextForTheDiscSubtitleAndNumbersForTheDisc()
        Using lForm = Open(MakeAlbum("tagssub"))
            lForm.UcntrlTagEditor1.LoadTagFromGrid("All")
            Assert.True(lForm.UcntrlTagEditor1.ddtbDisc.NumericOnly)
            Assert.False(lForm.UcntrlTagEditor1.ddtbDiscSubTitle.NumericOnly)
            lForm.UcntrlTagEditor1.ddtbDiscSubTitle.Value = "Acoustic Set"
            Assert.Equal("Acoustic Set", lForm.UcntrlTagEditor1.ddtbDiscSubTitle.Value)
        End Using
    End Sub

    <Fact>
    Public Sub WritesTheGridTagsToTheFile()
        Dim lFiles = MakeAlbum("writetags")
        ' and an MP3 of the second song with the same tags: only its title is changed
        Dim lMp3 = Path.ChangeExtension(lFiles(1), ".mp3")
        CVRun("ffmpeg", $"-v error -y -i ""{lFiles(1)}"" ""{lMp3}""")
        Using lForm = Open(lFiles.Append(lMp3).ToArray)
            Dim lRow = Rows(lForm)(0)
            lRow("AlbumArtist") = "Lanterns"
            lRow("Genre") = "Folk Rock"
            lRow("Title") = "Harbour Song"
            CVCall(lForm, "TagMediaFileFromRow", lRow, 1)
            Rows(lForm)(2)("Title") = "Harbour Tune"
            CVCall(lForm, "TagMediaFileFromRow", Rows(lForm)(2), 3)
        End Using
        Dim lTags = FlacTags(lFiles(0))
        Assert.Contains("TITLE=Harbour Song;", lTags)
        Assert.Contains("ALBUMARTIST=Lanterns;", lTags)
        Assert.Contains("GENRE=Folk Rock;", lTags)
        Assert.Contains("TITLE=Song 2;", FlacTags(lFiles(1)))
        Assert.Equal({"Harbour Lights", "Harbour Tune", "Lanterns"}, CVRun("ffprobe", $"-v error -show_entries format_tags=artist,album,title -of default=nw=1:nk=1 ""{lMp3}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub WritesChapterTitlesAndAlbumTagsIntoAMatroskaFile()
        Dim lFile = MakeConcertVideo(Path.Combine(CVFolder("writetagsmkv"), "Harbour Hall.mkv"))
        Using lForm = Open({lFile})
            Dim lRows = Rows(lForm)
            Assert.Equal(3, lRows.Count)
            For i = 0 To 2
                lRows(i)("Title") = "Part " & (i + 1)
                lRows(i)("Album") = "Live at Harbour Hall"
            Next
            CVCall(lForm, "UpdateMatrokaFilefromGridData", CInt(lRows(0)("MatroskaFileID")))
        End Using
        Assert.Equal("Part 1|Part 2|Part 3", MkvChapterNames(lFile))
        Assert.Contains("<String>Live at Harbour Hall</String>", CVRun("mkvextract", $"""{lFile}"" tags -"))
    End Sub

    <Fact>
    Public Sub RenamesTheFilesFromTheirTags()
        Dim lFiles = MakeAlbum("rename")
        Using lForm = Open(lFiles)
            Dim lRow = Rows(lForm)(1)
            lRow("Title") = "Harbour Song"
            UpdateTrackNewName(lRow, False, "")
            CVCall(lForm, "RenameFilesByGroupHandle", -1)
        End Using
        Dim lFolder = Path.GetDirectoryName(lFiles(0))
        ' the untouched first row keeps its name; the edited one is named track + separator + title
        Assert.Equal({"01 - Song 1.flac", "02" & gFilenameTrackSeparator.TrimEnd & " Harbour Song.flac"},
                     Directory.GetFiles(lFolder, "*.flac").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
    End Sub

    <Fact>
    Public Sub RefusesTwoFilesWithTheSameNewName()
        Dim lFiles = MakeAlbum("renamedup")
        Dim lCount = CVMessages.Count
        Using lForm = Open(lFiles)
            For Each lRow In Rows(lForm)
                lRow("NewName") = "Same.flac"
            Next
            CVCall(lForm, "RenameFilesByGroupHandle", -1)
        End Using
        Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("Duplicate file Names"))
        Assert.True(lFiles.All(Function(f) File.Exists(f)))
    End Sub

    <Fact>
    Public Sub SwappedNewNamesKeepEveryFile()
        Dim lFiles = MakeAlbum("renameswap")
        Dim lSongs = lFiles.Select(Function(f) File.ReadAllBytes(f)).ToList
        Dim lCount = CVMessages.Count
        Using lForm = Open(lFiles)
            ' Each file is to take the other's name.
            Dim lNames = lFiles.Select(Function(f) Path.GetFileName(f)).ToList
            For Each lRow In Rows(lForm)
                lRow("NewName") = lNames(1 - lNames.IndexOf(CStr(lRow("Original"))))
            Next
            CVCall(lForm, "RenameFilesByGroupHandle", -1)
        End Using
        Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("already exists"))
        For i = 0 To 1
            Assert.True(File.Exists(lFiles(i)) AndAlso lSongs(i).SequenceEqual(File.ReadAllBytes(lFiles(i))), "lost or replaced: " & lFiles(i))
        Next
    End Sub

    <Fact>
    Public Sub SavesACueSheetForTheAlbum()
        Dim lFiles = MakeAlbum("cuesheet")
        Using lForm = Open(lFiles)
            CVCall(lForm, "SaveCueFileForGroupHandle", -1)
        End Using
        Dim lCue = File.ReadAllText(Directory.GetFiles(Path.GetDirectoryName(lFiles(0)), "*.cue").Single)
        Assert.Contains("TITLE ""Harbour Lights""", lCue)
        Assert.Contains("FILE ""02 - Song 2.flac"" WAVE" & Environment.NewLine & "  TRACK 02 AUDIO" & Environment.NewLine & "    TITLE ""Song 2""", lCue)
    End Sub

    <Fact>
    Public Sub NewFileNameIsTrackSeparatorTitleWithDiscAndArtistWhenAsked()
        Dim lTable As New DataTable
        For Each lColumn In {"Track", "Disc", "Title", "Artist", "Type", "NewName", "MatroskaFileID", "NoOfChapters"}
            lTable.Columns.Add(lColumn)
        Next
        Dim lRow = lTable.Rows.Add("3", "0", "Song", "Lanterns", ".flac", "", "0", "0")
        Dim lSeparator = gFilenameTrackSeparator
        Try
            ' the separators the preferences offer (". ", " - ", " ") each give one space before the title
            gFilenameTrackSeparator = ". "
            UpdateTrackNewName(lRow, False, "")
            Assert.Equal("03. Song.flac", CStr(lRow("NewName")))
            gFilenameTrackSeparator = " - "
            lRow("Disc") = "2"
            UpdateTrackNewName(lRow, True, "")
            Assert.Equal("2.03 - Lanterns - Song.flac", CStr(lRow("NewName")))
        Finally
            gFilenameTrackSeparator = lSeparator
        End Try
        ' a chaptered Matroska file keeps its name
        lRow("MatroskaFileID") = "1" : lRow("NoOfChapters") = "3" : lRow("NewName") = "Concert.mkv"
        UpdateTrackNewName(lRow, False, "")
        Assert.Equal("Concert.mkv", CStr(lRow("NewName")))
    End Sub
End Class
