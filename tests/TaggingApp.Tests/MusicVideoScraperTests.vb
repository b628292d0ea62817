Imports DevExpress.XtraBars.Ribbon

''' <summary>
''' Scrape a Concert Folder (frmMusicVideoScraper2) against the local TMDb stand-in: search and
''' load overview, rating, director and cast; pick and save artwork; save Concert.nfo and
''' the per-video NFO; and the check of the mandatory tags.
''' </summary>
<Collection("ConcertVideo")>
Public Class MusicVideoScraperTests

    Private Const Lanterns As String = "The Paper Lanterns - Live at Harbour Hall (2015)"

    Private Shared Function Items(pGallery As GalleryControl) As GalleryItemCollection
        Return pGallery.Gallery.Groups(0).Items
    End Function

    ''' <summary>The scraper on a concert folder, searched and loaded.</summary>
    Private Shared Function ScrapeFolder(pName As String) As frmMusicVideoScraper2
        CVStartService()
        Dim lFolder = CVFolder(Lanterns)
        MakeConcertVideo(Path.Combine(lFolder, pName & ".mkv"))
        Dim lForm = CVShow(New frmMusicVideoScraper2 With {.CurrentFolderToProcess = New DirectoryInfo(lFolder)})
        CVPumpUntil(Function() lForm.txtArtist.Text <> "")
        CVCall(lForm, "btnScrape_Click", Nothing, EventArgs.Empty)
        CVPumpUntil(Function() Items(lForm.GalleryControl1).Count >= 2 AndAlso Items(lForm.GalleryControl3).Count >= 1 AndAlso Items(lForm.GalleryControl2).Count >= 2)
        Return lForm
    End Function

    Private Shared Sub Pick(pForm As frmMusicVideoScraper2, pGallery As GalleryControl)
        CVCall(pForm, "GalleryControlClient1_MouseDoubleClick", pGallery, New GalleryItemClickEventArgs(pGallery.Gallery, Items(pGallery)(0)))
    End Sub

    <Fact>
    Public Sub ScrapesPicksArtAndSavesTheNfos()
        Using lForm = ScrapeFolder("scrape")
            Dim lFolder = lForm.CurrentFolderToProcess.FullName
            Pick(lForm, lForm.GalleryControl1)
            Pick(lForm, lForm.GalleryControl3)
            lForm.txtUserGenre.Text = "Rock"
            CVCall(lForm, "btnSaveAll_Click", Nothing, EventArgs.Empty)
            Dim lNfo = File.ReadAllText(Path.Combine(lFolder, "concert.nfo"))
            For Each lTag In {"<artist>The Paper Lanterns</artist>", "<tmdbid>90001</tmdbid>", "<rating>7.4</rating>", "<director>Hal Brennan</director>",
                              "<plot>The Leeds band plays its first album in full at Harbour Hall, with an encore of new songs.</plot>", "<name>Tom Ferrow</name>"}
                Assert.Contains(lTag, lNfo)
            Next
            Assert.Contains("<genre>Rock</genre>", File.ReadAllText(Path.Combine(lFolder, "scrape.nfo")))
            For Each lImage In {"folder.jpg", "fanart.jpg", Path.Combine(".actors", "Ada_Kettle.jpg"), Path.Combine(".actors", "Tom_Ferrow.jpg")}
                Assert.True(New FileInfo(Path.Combine(lFolder, lImage)).Length > 0, lImage)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TagRowsShowTheNamesAndValuesOfTheNodesChildren()
        Dim lDoc As New Xml.XmlDocument
        lDoc.LoadXml("<musicvideo><artist>The Paper Lanterns</artist><year>2015</year></musicvideo>")
        Using lTags As New uctrlXMLTags
            lTags.AddTagControl(lDoc.DocumentElement)
            Dim lRows = lTags.Controls.OfType(Of uctrlXMLtag).Where(Function(r) r.Name.StartsWith("mFile")).ToList
            Assert.Equal({"artist", "year"}, lRows.Select(Function(r) r.TagName).ToArray)
            Assert.Equal({"The Paper Lanterns", "2015"}, lRows.Select(Function(r) r.TagValue).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub SavingWithoutAnArtistIsRefused()
        Using lForm = ScrapeFolder("scrapeart")
            lForm.txtUserArtist.Text = ""
            Dim lCount = CVMessages.Count
            CVCall(lForm, "btnSaveAll_Click", Nothing, EventArgs.Empty)
            Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("'Artist' and 'Concert Name' must contain data"))
            Assert.False(File.Exists(Path.Combine(lForm.CurrentFolderToProcess.FullName, "concert.nfo")))
        End Using
    End Sub

End Class
