''' <summary>
''' Update Penteo Files (frmCopyPenteoTags): tags copied from the stereo sources to the Penteo
''' outputs, outputs renamed, cover embedded; a silent centre added to quad outputs; the
''' stereo inputs deleted afterwards; and the folder rule that holds back a folder whose counts differ.
''' </summary>
<Collection("Audio")>
Public Class AudioPenteoTests

    Private Shared Function MakeAlbum(pName As String, pStereo As Integer, pQuad As Integer) As String
        Dim lFolder = NewFolder(pName)
        For i = 1 To pStereo
            MakeAudio(Path.Combine(lFolder, $"0{i} source.flac"), "stereo", 2, 2,
                      $"-metadata title=""Song {i}"" -metadata artist=Lanterns -metadata album_artist=Lanterns -metadata album=""Harbour Lights"" -metadata date=2001 -metadata track={i}")
        Next
        For i = 1 To pQuad
            MakeAudio(Path.Combine(lFolder, $"Penteo 0{i}.flac"), "quad", 4, 2)
        Next
        Run("convert", $"-size 60x60 xc:navy ""{Path.Combine(lFolder, "folder.jpg")}""")
        Return lFolder
    End Function

    <Fact>
    Public Sub TagsRenamesAddsSilentCentreThenDeletesStereoInputs()
        Dim lAlbum = MakeAlbum("Lanterns - Harbour Lights", 2, 2)
        Dim lUneven = MakeAlbum("Lanterns - Uneven", 2, 1)
        Using lForm = ShowForm(New frmCopyPenteoTags(False))
            CallPrivate(lForm, "ProcessFolderFiles", New DirectoryInfo(lAlbum))
            CallPrivate(lForm, "ProcessFolderFiles", New DirectoryInfo(lUneven))
            Dim lRows = DirectCast(GetPrivate(lForm, "mdtFolders"), DataTable).Rows
            Assert.Equal("", lRows(0)("Errors"))
            Assert.Equal("60x60", lRows(0)("Cover"))
            Assert.Equal("Number of stereo input files not same as Penteo output files", lRows(1)("Errors"))

            ClickAndWait(lForm, "btnConvert_Click", "Completed 1 folders")
            Assert.Contains(Messages, Function(m) m.Contains("Some folders have file rule errors"))

            Dim lOut = Path.Combine(lAlbum, "02. Song 2.flac")
            Assert.Equal("Song 2", FlacTag(lOut, "TITLE"))
            Assert.Equal("Harbour Lights", FlacTag(lOut, "ALBUM"))
            Assert.Equal("Lanterns", FlacTag(lOut, "ARTIST"))
            Assert.Contains("type: 3 (Cover (front))", Run("metaflac", $"--list --block-type=PICTURE ""{lOut}"""))
            ' The quad output now carries a silent centre.
            Assert.Equal("48000 5 5.0 2", Probe(lOut))
            Assert.Equal("-inf", ChannelPeaks(lOut)(2))
            Assert.True(File.Exists(Path.Combine(lUneven, "Penteo 01.flac")))

            ' With the delete box ticked the same button deletes the stereo inputs.
            lForm.chkDeleteStereoInputFiles.Checked = True
            ClickAndWait(lForm, "btnConvert_Click", "Completed 1 folders")
            Assert.Equal("Stereo Input files Deleted", lRows(0)("Errors"))
        End Using
        Assert.Equal({"01. Song 1.flac", "02. Song 2.flac"}, Directory.GetFiles(lAlbum, "*.flac").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray)
        Assert.Equal(3, Directory.GetFiles(lUneven, "*.flac").Length)
    End Sub

    <Fact>
    Public Sub TagsAFolderOfOnlyPenteoOutputsFromTheGrid()
        Dim lAlbum = MakeAlbum("Lanterns - Outputs Only", 0, 2)
        Using lForm = ShowForm(New frmCopyPenteoTags(False))
            CallPrivate(lForm, "ProcessFolderFiles", New DirectoryInfo(lAlbum))
            Dim lRows = DirectCast(GetPrivate(lForm, "mdtFolders"), DataTable).Rows
            Assert.Equal("No stereo Input files exist.", lRows(0)("Errors"))
            lRows(0)("Album") = "Harbour Lights"
            ClickAndWait(lForm, "btnConvert_Click", "Completed 1 folders")
        End Using
        For Each lOut In Directory.GetFiles(lAlbum, "*.flac")
            Assert.Equal("Harbour Lights", FlacTag(lOut, "ALBUM"))
            Assert.Contains("type: 3 (Cover (front))", Run("metaflac", $"--list --block-type=PICTURE ""{lOut}"""))
        Next
    End Sub

End Class

''' <summary>Cover art: the album-art screen finds fanart.tv covers through MusicBrainz and saves the picked one as folder.jpg.</summary>
<Collection("Audio")>
Public Class AudioAlbumArtTests

    <Fact>
    Public Sub FindsCoverArtOnTheWebAndSavesItAsFolderJpg()
        StartStubService()
        Dim lFolder = NewFolder("The Paper Lanterns - Lamplight")
        Dim lSaved As String = ""
        Try
            Using lArt = New frmShowAlbumArt("")
                lArt.Artist = "The Paper Lanterns"
                lArt.Album = "Lamplight"
                lArt.AlbumFolder = lFolder
                AddHandler lArt.CoverArtSaved, Sub(s) lSaved = s
                ShowForm(lArt)
                ' Xvfb has no window manager to activate the window, which ends its loading state.
                CallPrivate(lArt, "OnActivated", EventArgs.Empty)
                CallPrivate(lArt, "btnScrape_Click", Nothing, EventArgs.Empty)
                Dim lCovers = lArt.GalleryControl1.Gallery.Groups(0)
                PumpUntil(Function() lCovers.Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem).Any(Function(i) CStr(i.Tag) = "Download"), 60)
                Dim lWebCover = lCovers.Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem).First(Function(i) CStr(i.Tag) = "Download")
                CallPrivate(lArt, "GalleryControlClient1_MouseDoubleClick", lArt.GalleryControl1, New DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs(lArt.GalleryControl1.Gallery, lWebCover))
            End Using
        Finally
            StopStubService()
        End Try
        Assert.True(File.Exists(Path.Combine(lFolder, "folder.jpg")), String.Join(" / ", Messages))
        Using lImage = Drawing.Image.FromFile(Path.Combine(lFolder, "folder.jpg"))
            Assert.Equal(lImage.Height & "x" & lImage.Width, lSaved)
        End Using
    End Sub

    <Fact>
    Public Sub AnArtistPickedFromTheArtistListIsFoundByTheNextSearch()
        StartStubService()
        Try
            Using lArt = New frmShowAlbumArt("")
                ' The artist box as it reads after picking the artist from its list: name | country, disambiguation.
                lArt.Artist = New ArtistMBInfo("The Paper Lanterns", "GB", "indie pop band from Leeds", "8859c37e-026c-4416-be07-3d5c87ea353d").ToString
                lArt.Album = "Lamplight"
                ShowForm(lArt)
                CallPrivate(lArt, "OnActivated", EventArgs.Empty)
                CallPrivate(lArt, "btnScrape_Click", Nothing, EventArgs.Empty)
                PumpUntil(Function() lArt.lbxReleases.Items.OfType(Of clsListBoxRelease).Any(Function(r) r.ReleaseGroupID = "d6095421-2889-44df-89b8-25e02a00ae5b"), 30)
            End Using
        Finally
            StopStubService()
        End Try
    End Sub

    <Fact>
    Public Sub SavesACoverFoundInAnotherFolderAsFolderJpg()
        Dim lOther = NewFolder("Lanterns Covers")
        Dim lFolder = NewFolder("Lamplight")
        ' The screen joins a folder and its cover with "\"; without MONO_IOMAP that path is this one file name.
        Run("convert", $"-size 70x60 xc:navy ""{lOther}\folder.jpg""")
        Dim lSaved As String = ""
        Using lArt = New frmShowAlbumArt("")
            AddHandler lArt.CoverArtSaved, Sub(s) lSaved = s
            ShowForm(lArt)
            lArt.AlbumFolder = lOther
            lArt.AlbumFolder = lFolder
            Dim lCover = lArt.GalleryControl1.Gallery.Groups(0).Items(0)
            Assert.Equal("folder.jpg (60x70)", lCover.Caption)
            CallPrivate(lArt, "GalleryControlClient1_MouseDoubleClick", lArt.GalleryControl1, New DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs(lArt.GalleryControl1.Gallery, lCover))
        End Using
        Assert.True(File.Exists(Path.Combine(lFolder, "folder.jpg")), String.Join(" / ", Messages))
        Assert.Equal("60x70", lSaved)
    End Sub

End Class
