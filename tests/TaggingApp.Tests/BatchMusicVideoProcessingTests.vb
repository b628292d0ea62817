''' <summary>
''' Batch Creation Tools (frmBatchMusicVideoProcessing) over a tree of two concert folders: Kodi
''' NFO files, CUE files from chapters, M3U playlists, JRiver sidecars, scraping
''' each folder; and the rules they rest on (folder names parsed into artist, title and year, play
''' times in seconds, a folder without videos).
''' </summary>
<Collection("ConcertVideo")>
Public Class BatchMusicVideoProcessingTests

    Private Const Lanterns As String = "The Paper Lanterns - Live at Harbour Hall (2015)"
    Private Const Solvang As String = "Mira Solvang - Northern Lights Tour (2019)"

    ''' <summary>Concerts\Lanterns (chaptered MKV) and Concerts\Solvang (chaptered MP4), each with a concert.nfo when pNfo.</summary>
    Private Shared Function MakeConcerts(pName As String, pNfo As Boolean) As String
        Dim lRoot = CVFolder(pName)
        For Each lConcert In {Lanterns, Solvang}
            Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, lConcert)).FullName
            MakeConcertVideo(Path.Combine(lFolder, lConcert & If(lConcert = Lanterns, ".mkv", ".mp4")))
            If pNfo Then
                Dim lArtist = lConcert.Substring(0, lConcert.IndexOf(" - "))
                Dim lAlbum = lConcert.Substring(lConcert.IndexOf(" - ") + 3, lConcert.IndexOf(" (") - lConcert.IndexOf(" - ") - 3)
                File.WriteAllText(Path.Combine(lFolder, "concert.nfo"), $"<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>{vbLf}<musicvideo>{vbLf}" &
                                  $"    <artist>{lArtist}</artist>{vbLf}    <album>{lAlbum}</album>{vbLf}    <year>{lConcert.Substring(lConcert.Length - 5, 4)}</year>{vbLf}    <genre>Rock</genre>{vbLf}</musicvideo>{vbLf}")
            End If
        Next
        Return lRoot
    End Function

    Private Shared Function RunTools(pRoot As String, pTool As String, Optional pSetUp As Action(Of frmBatchMusicVideoProcessing) = Nothing) As List(Of String)
        ' The folder-data dialog, where it opens, is saved with the genre typed in.
        Dialogs("frmMusicVideoInfo") = Sub(f)
                                           DirectCast(f, frmMusicVideoInfo).txtGenre.Text = "Rock"
                                           CVCall(f, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                                       End Sub
        Using lForm = CVShow(New frmBatchMusicVideoProcessing)
            lForm.txtStartFolder.Text = pRoot
            For Each lCheck In {lForm.chkCreateNFOs, lForm.chkCreateCUEs, lForm.chkCreateM3Us, lForm.chkCreateJRiverXML, lForm.chkScrapeFolders}
                lCheck.Checked = lCheck.Name = pTool
            Next
            lForm.chkShowDialogIfDataMissing.Checked = True
            lForm.chkCUECheckOnly.Checked = False
            lForm.chkIncludeDuration.Checked = True
            pSetUp?.Invoke(lForm)
            CVCall(lForm, "btnStart_Click", Nothing, EventArgs.Empty)
            Return lForm.ListBoxLog.Items.Cast(Of Object).Select(Function(x) x.ToString).ToList
        End Using
    End Function

    <Fact>
    Public Sub CreatesAKodiNfoForEachConcertVideo()
        Dim lRoot = MakeConcerts("kodinfo", False)
        Dim lLog = RunTools(lRoot, "chkCreateNFOs", Sub(f) f.chkShowDialogIfDataMissing.Checked = False)
        Dim lNfo = File.ReadAllText(Path.Combine(lRoot, Solvang, Solvang & ".nfo"))
        Assert.Contains("<artist>Mira Solvang</artist>", lNfo)
        Assert.Contains("<album>Northern Lights Tour</album>", lNfo)
        Assert.Contains("<year>2019</year>", lNfo)
        Assert.Contains("<genre>Rock</genre>", lNfo)
        Assert.Contains("<codec>AVC</codec>", lNfo)
        Assert.Contains("<durationinseconds>24</durationinseconds>", lNfo)
        Assert.Contains("<artist>The Paper Lanterns</artist>", File.ReadAllText(Path.Combine(lRoot, Lanterns, Lanterns & ".nfo")))
        Assert.DoesNotContain("NoTrackNumber", lNfo)
        Assert.Contains("Warning: Folder: kodinfo Does Not contain any supported video files", lLog)
    End Sub

    <Fact>
    Public Sub CreatesCueFilesFromTheChapters()
        Dim lRoot = MakeConcerts("cue", True)
        RunTools(lRoot, "chkCreateCUEs")
        For Each lConcert In {Lanterns, Solvang}
            Dim lCue = File.ReadAllText(Path.Combine(lRoot, lConcert, lConcert & ".cue"))
            Assert.Contains("TRACK 03 AUDIO", lCue)
            Assert.Contains("TITLE ""Second Song""", lCue)
            Assert.Contains("INDEX 01 00:16:00", lCue)
        Next
    End Sub

    <Fact>
    Public Sub CreatesM3uPlaylistsWithPlayTimes()
        Dim lRoot = MakeConcerts("m3u", True)
        RunTools(lRoot, "chkCreateM3Us", Sub(f) f.chkCreateCUEs.Checked = True)
        Dim lM3u = File.ReadAllLines(Path.Combine(lRoot, Solvang & ".m3u"))
        Assert.Equal({"#EXTM3U", "#EXTINF:24," & Solvang, Path.Combine(lRoot, Solvang, Solvang & ".mp4")}, lM3u)
        ' The MKV folder has a CUE now: its playlist lists the chapters, each naming the video in its folder.
        Assert.Equal(Path.Combine(lRoot, Lanterns, Lanterns & ".mkv"), File.ReadAllLines(Path.Combine(lRoot, Lanterns & ".m3u")).Last)
    End Sub

    <Fact>
    Public Sub CreatesJRiverSidecars()
        Dim lRoot = MakeConcerts("jriver", False)
        RunTools(lRoot, "chkCreateJRiverXML")
        Dim lXml = File.ReadAllText(Path.Combine(lRoot, Lanterns, Lanterns & "_mkv_JRSidecar.xml"))
        Assert.Contains("<Field Name=""Album Artist"">The Paper Lanterns</Field>", lXml)
        Assert.Contains("<Field Name=""Album"">Live at Harbour Hall</Field>", lXml)
        Assert.Contains("<Field Name=""Genre"">Rock</Field>", lXml)
    End Sub

    <Fact>
    Public Sub AnArtistWithAnAmpersandKeepsTheNfoAndSidecarValid()
        Dim lRoot = CVFolder("jriveramp")
        Dim lConcert = "Salt & Pepper - Live at Harbour Hall (2015)"
        Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, lConcert)).FullName
        MakeConcertVideo(Path.Combine(lFolder, lConcert & ".mkv"))
        RunTools(lRoot, "chkCreateJRiverXML")
        Dim lNfo As New Xml.XmlDocument
        lNfo.Load(Path.Combine(lFolder, "concert.nfo"))
        Assert.Equal("Salt & Pepper", lNfo.SelectSingleNode("/musicvideo/artist").InnerText)
        ' A second run reads the artist back from concert.nfo.
        RunTools(lRoot, "chkCreateJRiverXML")
        Dim lXml = File.ReadAllText(Path.Combine(lFolder, lConcert & "_mkv_JRSidecar.xml"))
        Assert.Contains("<Field Name=""Album Artist"">Salt &amp; Pepper</Field>", lXml)
    End Sub

    <Fact>
    Public Sub AnArtistWithAnAmpersandGivesValidKodiNfosThatReadBackTheSame()
        Dim lRoot = CVFolder("nfoamp")
        Dim lConcert = "Salt & Pepper - Live at Harbour Hall (2015)"
        Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, lConcert)).FullName
        MakeConcertVideo(Path.Combine(lFolder, lConcert & ".mkv"))
        RunTools(lRoot, "chkCreateNFOs")
        For Each lName In {"concert.nfo", lConcert & ".nfo"}
            Dim lNfo As New Xml.XmlDocument
            lNfo.Load(Path.Combine(lFolder, lName))
            Assert.Equal("Salt & Pepper", lNfo.SelectSingleNode("/musicvideo/artist").InnerText)
        Next
        ' The CUE run and the scraper read the artist back from concert.nfo this way.
        Assert.Equal("Salt & Pepper", New clsMusicVideoNFOs().GetValueFromNFO(New DirectoryInfo(lFolder), "artist", ""))
    End Sub

    <Fact>
    Public Sub TheYearAndGenreTypedForAFolderWithoutConcertNfoAreWrittenToIt()
        Dim lRoot = CVFolder("typedyear")
        Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, "Mira Solvang - Northern Lights Tour")).FullName
        MakeConcertVideo(Path.Combine(lFolder, "01.Opening.mkv"), False)
        ' "Scrape?" is answered No, then the folder-data dialog is saved with a year and genre typed in.
        Dialogs("frmMusicVideoInfo") = Sub(f)
                                           DirectCast(f, frmMusicVideoInfo).txtYear.Text = "2019"
                                           DirectCast(f, frmMusicVideoInfo).txtGenre.Text = "Pop"
                                           CVCall(f, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                                       End Sub
        AudioMedia.Answer = DialogResult.No
        Try
            Call New clsMusicVideoNFOs().ProcessMusicDirectoryNew(New DirectoryInfo(lFolder))
        Finally
            AudioMedia.Answer = DialogResult.Yes
        End Try
        Dim lNfo = File.ReadAllText(Path.Combine(lFolder, "concert.nfo"))
        Assert.Contains("<year>2019</year>", lNfo)
        Assert.Contains("<genre>Pop</genre>", lNfo)
    End Sub

    <Fact>
    Public Sub AVideoWithAnUpperCaseExtensionGetsTheDocumentedSidecarName()
        Dim lRoot = CVFolder("jriverupper")
        Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, Lanterns)).FullName
        Dim lVideo = MakeConcertVideo(Path.Combine(lFolder, "01.Opening.MKV"), False)
        RunTools(lRoot, "chkCreateJRiverXML")
        Assert.True(File.Exists(Path.Combine(lFolder, "01.Opening_mkv_JRSidecar.xml")))
        ' The tag reader finds it under the same name.
        Assert.Equal("The Paper Lanterns", GetMusicFileTags(lVideo).AlbumArtist)
    End Sub

    <Fact>
    Public Sub AFolderThatCannotBeReadIsSkippedAndTheOtherConcertsAreDone()
        ' Access is denied only to a user other than root (root reads the folder anyway).
        Dim lRoot = MakeConcerts("locked", True)
        Dim lLocked = Directory.CreateDirectory(Path.Combine(lRoot, "A Locked Folder")).FullName
        CVRun("chmod", $"000 ""{lLocked}""")
        Try
            Dim lCount = CVMessages.Count
            RunTools(lRoot, "chkCreateNFOs")
            RunTools(lRoot, "chkCreateJRiverXML")
            Assert.DoesNotContain(CVMessages.Skip(lCount), Function(m) m.Contains("denied"))
            Assert.True(File.Exists(Path.Combine(lRoot, Solvang, Solvang & ".nfo")))
            Assert.True(File.Exists(Path.Combine(lRoot, Solvang, Solvang & "_mp4_JRSidecar.xml")))
        Finally
            CVRun("chmod", $"755 ""{lLocked}""")
        End Try
    End Sub

    <Fact>
    Public Sub ScrapesEveryConcertFolderAutomatically()
        CVStartService()
        Dim lRoot = MakeConcerts("autoscrape", False)
        RunTools(lRoot, "chkScrapeFolders", Sub(f)
                                                f.chkAutoScrape.Checked = True
                                                f.chkAutoScrapeOnlyNew.Checked = True
                                                f.chkAutoSave.Checked = True
                                            End Sub)
        Assert.Contains("<tmdbid>90001</tmdbid>", File.ReadAllText(Path.Combine(lRoot, Lanterns, "concert.nfo")))
        Assert.Contains("<tmdbid>90002</tmdbid>", File.ReadAllText(Path.Combine(lRoot, Solvang, "concert.nfo")))
    End Sub

    <Fact>
    Public Sub TheGenrePickerOfTheFolderDataDialogAsksAgainWhenNoGenreIsSelected()
        Using lPicker = CVShow(New frmSelectGenre)
            lPicker.TreeList1.FocusedNode = Nothing
            Dim lCount = CVMessages.Count
            CVCall(lPicker, "btnSelect_Click", Nothing, EventArgs.Empty)
            Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("Nothing Selected"))
            Assert.True(lPicker.Visible)
            Assert.Equal("", If(lPicker.SelectedGenre, ""))
            lPicker.TreeList1.FocusedNode = CType(lPicker.TreeList1.Nodes(0).Nodes(0), DevExpress.XtraTreeList.Nodes.TreeListNode)
            CVCall(lPicker, "btnSelect_Click", Nothing, EventArgs.Empty)
            Assert.Equal(lPicker.TreeList1.Nodes(0).Nodes(0).Text, lPicker.SelectedGenre)
        End Using
    End Sub

    <Theory>
    <InlineData("The Paper Lanterns - Live at Harbour Hall (2015)", "The Paper Lanterns|Live at Harbour Hall|2015")>
    <InlineData("Mira Solvang - Northern Lights Tour", "Mira Solvang|Northern Lights Tour|")>
    Public Sub FolderNamesGiveArtistTitleAndYear(pFolder As String, pExpected As String)
        Dim lArtist = "", lTitle = "", lYear = ""
        VelsaVo.modUtils.GetArtistTitleAndYearFromFileFolderName(pFolder, lArtist, lTitle, lYear)
        Assert.Equal(pExpected, lArtist & "|" & lTitle & "|" & lYear)
    End Sub

    <Fact>
    Public Sub AChapterStartJustBeforeASecondKeepsACueFrameBelow75()
        Assert.Equal("03:12:74", New clsCUEfiles().GetCUEformatedTime("00:03:12.996"))
    End Sub

    <Fact>
    Public Sub PlayTimesInMillisecondsBecomeWholeSecondsForM3u()
        Assert.Equal("24", VelsaVo.modUtils.ConvertPlayTimeInMilliSeconds("24005"))
        Assert.Equal("4", VelsaVo.modUtils.ConvertPlayTimeInMilliSeconds("3600"))
    End Sub

End Class
