''' <summary>
''' Play List Editor (frmPlayList2): an M3U saved with the path form the playlist preferences
''' choose, a track double-clicked in the Media File Manager. Media File Manager (frmFileManager):
''' a music source scanned into the database, a changed album folder rewritten in place and a renamed one
''' stored under its new name, a TV series scanned with its episodes,
''' a music video folder scanned with its files, the report printed for a grid filter,
''' a selected folder copied to the destination, a changed file copied again by the file-by-file copy and the
''' program's own CSV export imported as a selection; and the rules they rest on.
''' </summary>
<Collection("ConcertVideo")>
Public Class PlayListAndFileManagerTests

''' <summary>Saves settings as the preference screens do (a store read afresh, as each screen reads it).</summary>
    Private Shared Sub SetPrefs(ParamArray pKeysAndValues() As Object)
        ' the program's own store: its screens name it by the product of the TaggingApp assembly
        Dim lProduct = DirectCast(Attribute.GetCustomAttribute(GetType(frmPlayList2).Assembly, GetType(Reflection.AssemblyProductAttribute)), Reflection.AssemblyProductAttribute).Product
        Dim lStore = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(lProduct)
        For i = 0 To pKeysAndValues.Length - 1 Step 2
            lStore.Write(CStr(pKeysAndValues(i)), pKeysAndValues(i + 1))
        Next
        lStore.Persist()
    End Sub

    Private Shared Function MakeTrack(pFolder As String, pName As String, pTitle As String) As String
        Dim lFile = Path.Combine(Directory.CreateDirectory(pFolder).FullName, pName)
        CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=frequency=500:duration=3 -ac 2 -sample_fmt s16 -metadata ARTIST=Lanterns -metadata ALBUM=""Harbour Lights"" -metadata TITLE=""{pTitle}"" ""{lFile}""")
        Return lFile
    End Function

    ''' <summary>The M3U the editor writes for two tracks of Music/Album, saved in Lists/.</summary>
    Private Shared Function SavedPlaylist(pAbsoluteOrRelative As String, pForwardSlashes As Boolean) As String()
        Dim lRoot = CVFolder("pl")
        SetPrefs("PLPrefsAbsoluteOrRelative", pAbsoluteOrRelative, "PLPrefsUseForwardSlashes", pForwardSlashes)
        Using lForm = CVShow(New frmPlayList2)
            lForm.AddNewSongToPlayList(MakeTrack(Path.Combine(lRoot, "Music", "Album"), "01 Song 1.flac", "Song 1"))
            lForm.AddNewSongToPlayList(MakeTrack(Path.Combine(lRoot, "Music", "Album"), "02 Song 2.flac", "Song 2"))
            lForm.AddNewSongToPlayList(Path.Combine(lRoot, "missing.flac"))
            Dim lList = Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lists")).FullName, "Mix.m3u")
            CVCall(lForm, "SavePlaylist", lList, CVCall(lForm, "GetTracks"))
            Return File.ReadAllLines(lList).Select(Function(l) l.Replace(lRoot, "<root>")).ToArray
        End Using
    End Function

    <Fact>
    Public Sub SavesAnExtendedM3uWithPathsRelativeToThePlaylist()
        Assert.Equal({"#EXTM3U", "#EXTINF:3,Lanterns - Song 1", "..\Music\Album\01 Song 1.flac", "#EXTINF:3,Lanterns - Song 2", "..\Music\Album\02 Song 2.flac"},
                     SavedPlaylist("Relative", False))
    End Sub

    <Fact>
    Public Sub M3uPathsAreAbsoluteOrUseForwardSlashesAsThePreferencesSay()
        Assert.Equal("<root>/Music/Album/01 Song 1.flac", SavedPlaylist("Absolute", False)(2))
        Assert.Equal("../Music/Album/02 Song 2.flac", SavedPlaylist("Relative", True)(4))
    End Sub

    <Fact>
    Public Sub ATrackDoubleClickedInTheMediaFileManagerIsAddedToTheOpenPlaylist()
        Dim lFolder = CVFolder("playlist")
        Dim lTrack = MakeTrack(lFolder, "05 Harbour Song.flac", "Harbour Song")
        SetPrefs("SMusicFolders", lFolder, "SMediaMode", "Music")
        Using lLauncher = New frmLauncher, lManager = CVShow(New frmFileManager), lPlaylist = CVShow(New frmPlayList2)
            CVSet(lLauncher, "_frmManager", lManager)
            CVSet(lLauncher, "_frmPlayList", lPlaylist)
            ' Music chosen as the source type, an album row of a scan with its track, expanded as Show All Tracklists does
            CVCall(lManager, "cboSetSourceType_SelectedIndexChanged", Nothing, EventArgs.Empty)
            DirectCast(CVGet(lManager, "_mdtFolders"), DataTable).Rows.Add(7).Item("Folder") = lFolder
            DirectCast(CVGet(lManager, "_mdtFiles"), DataTable).Rows.Add(7, Path.GetFileName(lTrack))
            lManager.GridView1.SetMasterRowExpanded(0, True)
            Application.DoEvents()
            ' a double click on the track's current cell, each click going to the control under the pointer as X delivers it
            Dim lGrid = lManager.GridControl1.Controls.OfType(Of DataGridView).Last
            Dim lCell = lGrid.GetCellDisplayRectangle(lGrid.CurrentCell.ColumnIndex, 0, False)
            Dim lPoint As New Drawing.Point(lCell.X + 5, lCell.Y + lCell.Height \ 2)
            Cursor.Position = lGrid.PointToScreen(lPoint)
            For Each lClicks In {1, 2}
                Dim lTarget As Control = If(lGrid.GetChildAtPoint(lPoint), lGrid)
                Dim lArgs As New MouseEventArgs(MouseButtons.Left, lClicks, lPoint.X, lPoint.Y, 0)
                CVCall(lTarget, "OnMouseDown", lArgs)
                CVCall(lTarget, If(lClicks = 1, "OnMouseClick", "OnMouseDoubleClick"), lArgs)
                CVCall(lTarget, "OnMouseUp", lArgs)
            Next
            Dim lRows = DirectCast(CVGet(lPlaylist, "mdtTracks"), DataTable).Rows
            Assert.Equal(1, lRows.Count)
            Assert.Equal("Harbour Song", CStr(lRows(0)("Title")))
            Assert.Equal(lTrack, CStr(lRows(0)("FileName")))
        End Using
    End Sub

    <Fact>
    Public Sub ScansAMusicSourceIntoTheDatabaseAndRewritesAChangedFolder()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("scanconfig"))
        Try
            Dim lRoot = CVFolder("scan")
            Dim lAlbum = Path.Combine(lRoot, "Lanterns", "Harbour Lights (2019)")
            MakeTrack(lAlbum, "01 Song 1.flac", "Song 1")
            MakeTrack(lAlbum, "02 Song 2.flac", "Song 2")
            SetPrefs("SMusicFolders", lRoot, "SMediaMode", "Music")
            Using lForm = CVShow(New frmFileManager)
                lForm.chkAddFolderFiles.Checked = True
                Assert.Equal("Music", lForm.cboSetSourceType.Text)
                CVCall(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() Not lForm.btnCancel.Enabled AndAlso lForm.lblProgressInfo.Text = "")
                Dim lId As Integer
                Using lDb As New MMHDatabase.MediaContext
                    Dim lRow = lDb.Albums.Single
                    Assert.Equal({"Lanterns", "Harbour Lights", "2"}, {lRow.Artist, lRow.AlbumName, CStr(lRow.Tracks)})
                    Assert.Equal(lAlbum, lRow.Folder)
                    Assert.Equal(2, lDb.AlbumTracks.Count(Function(t) t.AlbumId = lRow.AlbumId))
                    lId = lRow.AlbumId
                End Using

                ' a third track changes the folder's hash: Refresh rewrites the same album record
                MakeTrack(lAlbum, "03 Song 3.flac", "Song 3")
                CVCall(lForm, "btnRefresh_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() lForm.lblProgressInfo.Text = "Refresh complete")
                Using lDb As New MMHDatabase.MediaContext
                    Dim lRow = lDb.Albums.Single
                    Assert.Equal(lId, lRow.AlbumId)
                    Assert.True(3 = lRow.Tracks, "tracks " & lRow.Tracks & "; messages: " & String.Join(" / ", CVMessages))
                    Assert.Equal({"Song 1", "Song 2", "Song 3"}, lDb.AlbumTracks.Where(Function(t) t.AlbumId = lId).Select(Function(t) t.Title).ToList.OrderBy(Function(t) t))
                End Using

                ' the only album folder renamed: Refresh drops the old record and stores the album under its new folder
                Dim lRenamed = Path.Combine(lRoot, "Lanterns", "Harbour Lights (Remastered)")
                Directory.Move(lAlbum, lRenamed)
                CVAwait(lForm, "RefreshMediFolders")
                Using lDb As New MMHDatabase.MediaContext
                    Assert.True({lRenamed}.SequenceEqual(lDb.Albums.Select(Function(a) a.Folder).ToList), "albums: " & String.Join(" / ", lDb.Albums.Select(Function(a) a.Folder).ToList) & "; messages: " & String.Join(" / ", CVMessages))
                    Assert.Equal(3, lDb.AlbumTracks.Count)
                End Using
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    <Fact>
    Public Sub ScansATVSeriesWithItsEpisodes()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("scantvconfig"))
        Try
            Dim lRoot = CVFolder("scantv")
            Dim lSeries = Directory.CreateDirectory(Path.Combine(lRoot, "Harbour Watch")).FullName
            For Each lName In {"Harbour Watch S01E01 - Pilot.mkv", "Harbour Watch S01E02 - Storm.mkv"}
                CVRun("ffmpeg", $"-v error -y -f lavfi -i testsrc=size=64x48:rate=10:duration=2 -f lavfi -i sine=duration=2 -c:v mpeg4 -c:a mp2 ""{Path.Combine(lSeries, lName)}""")
            Next
            SetPrefs("STVSeriesFolders", lRoot, "SMediaMode", "TV Series")
            Using lForm = CVShow(New frmFileManager)
                lForm.chkAddFolderFiles.Checked = True
                Assert.Equal("TV Series", lForm.cboSetSourceType.Text)
                CVCall(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() Not lForm.btnCancel.Enabled AndAlso lForm.lblProgressInfo.Text = "")
            End Using
            Using lDb As New MMHDatabase.MediaContext
                Dim lSeriesRow = lDb.TVSeriesList.Single
                Assert.Equal("Harbour Watch", lSeriesRow.TVSeriesName)
                ' season, episode and title come from the file names
                Assert.Equal({"01 1 Pilot", "01 2 Storm"}, lDb.Episodes.Where(Function(ep) ep.TVSeriesId = lSeriesRow.TVSeriesId).ToList.Select(Function(ep) $"{ep.Season} {ep.EpisodeNo} {ep.Title}").OrderBy(Function(t) t))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    <Fact>
    Public Sub CopiesASelectedFolderToTheDestination()
        Dim lRoot = CVFolder("filecopy")
        Dim lAlbum = Path.Combine(lRoot, "Lanterns", "Harbour Lights (2019)")
        MakeTrack(lAlbum, "01 Song 1.flac", "Song 1")
        File.WriteAllText(Path.Combine(lAlbum, "notes.txt"), "liner notes")
        Dim lDest = CVFolder("filecopydest")
        Using lForm = CVShow(New frmFileManager)
            Done(DirectCast(CVCall(lForm, "CopyFolders", lAlbum, lDest, "*.*", lRoot), Task(Of Integer)))
        End Using
        Dim lCopied = Path.Combine(lDest, "Lanterns", "Harbour Lights (2019)")
        Assert.True(File.Exists(Path.Combine(lCopied, "01 Song 1.flac")), String.Join(", ", Directory.GetFiles(lDest, "*", SearchOption.AllDirectories)))
        Assert.Equal("liner notes", File.ReadAllText(Path.Combine(lCopied, "notes.txt")))
    End Sub

    <Fact>
    Public Sub AFileCopyRecopiesAFileChangedSinceTheLastCopy()
        ' the file-by-file copy used for FAT drives: the source edited an hour after the copy was made
        Dim lSource = CVFolder("filecopysrc"), lDest = CVFolder("filecopyfat")
        File.WriteAllText(Path.Combine(lSource, "notes.txt"), "new notes")
        File.WriteAllText(Path.Combine(lDest, "notes.txt"), "old notes")
        File.SetLastWriteTime(Path.Combine(lDest, "notes.txt"), Date.Now.AddHours(-1))
        Using lForm = CVShow(New frmFileManager)
            Done(lForm.CopyDirectory(lSource, lDest))
        End Using
        Assert.Equal("new notes", File.ReadAllText(Path.Combine(lDest, "notes.txt")))
    End Sub

    <Fact>
    Public Sub ItsOwnCsvExportIsAcceptedAndItsFolderRowIsMarked()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("filecopycsvconfig"))
        Try
            ' the folders sort otherwise than the grid's artists, so row handles are not table rows
            Dim lRoot = CVFolder("filecopycsv"), lCsvFolder = CVFolder("filecopycsvout")
            Dim lAlbum = Path.Combine(lRoot, "A", "Harbour Lights (2019)")
            MakeTrack(lAlbum, "01 Song 1.flac", "Song 1")
            CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=duration=3 -metadata ARTIST=Aardvark -metadata ALBUM=Tide ""{Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Z", "Tide (2020)")).FullName, "01 Tide.flac")}""")
            SetPrefs("SMusicFolders", lRoot, "SMediaMode", "Music", "CSVExportFolder", lCsvFolder)
            Using lForm = CVShow(New frmFileManager)
                lForm.chkAddFolderFiles.Checked = False
                CVCall(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() Not lForm.btnCancel.Enabled AndAlso lForm.lblProgressInfo.Text = "")
                CVCall(lForm, "btnExportCSV_Click", Nothing, EventArgs.Empty)
                Assert.True(CBool(CVCall(lForm, "CheckIfValidCSVImportFile", Path.Combine(lCsvFolder, "MusicAlbums.csv"))))
                ' as the import does for each folder of the CSV
                Assert.True(CBool(CVCall(lForm, "FindFolderNameInGrid", lAlbum)), String.Join(" / ", CVMessages))
                Assert.Equal(lAlbum, DirectCast(CVGet(lForm, "_mdtFolders"), DataTable).Rows.Cast(Of DataRow).Single(Function(r) r("Copied").ToString = "Found")("Folder"))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    <Fact>
    Public Sub ScansAMusicVideoFolderWithEachFileItsOwnRuntime()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("scanmvconfig"))
        Try
            Dim lRoot = CVFolder("scanmv")
            Dim lConcert = Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns - Harbour Hall (2019)")).FullName
            For Each lFile In {"01 Opening.mkv|2", "02 Encore.mkv|4"}
                CVRun("ffmpeg", $"-v error -y -f lavfi -i testsrc=size=64x48:rate=10:duration={lFile.Split("|"c)(1)} -f lavfi -i sine=duration={lFile.Split("|"c)(1)} -c:v mpeg4 -c:a mp2 ""{Path.Combine(lConcert, lFile.Split("|"c)(0))}""")
            Next
            SetPrefs("SMusicVideoFolders", lRoot, "SMediaMode", "Music Videos")
            Using lForm = CVShow(New frmFileManager)
                lForm.chkAddFolderFiles.Checked = True
                Assert.Equal("Music Videos", lForm.cboSetSourceType.Text)
                CVCall(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() Not lForm.btnCancel.Enabled AndAlso lForm.lblProgressInfo.Text = "")
            End Using
            Using lDb As New MMHDatabase.MediaContext
                Dim lRuntimes = lDb.MusicVideoFiles.ToList.OrderBy(Function(f) f.FileName).Select(Function(f) CInt(f.Runtime)).ToList
                Assert.True({2, 4}.SequenceEqual(lRuntimes), "runtimes " & String.Join(", ", lRuntimes) & "; messages: " & String.Join(" / ", CVMessages))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    ''' <summary>The text of the report preview that Print opens for the grid's filter (Nothing if none opened).</summary>
    Private Shared Function PrintedReport(pForm As frmFileManager, pFilter As String) As String
        pForm.GridView1.ActiveFilterString = pFilter
        CVCall(pForm, "btnPrint_Click", Nothing, EventArgs.Empty)
        Dim lPreview = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Text.EndsWith("Print Preview"))
        If lPreview Is Nothing Then Return Nothing
        Dim lText = lPreview.Controls.OfType(Of TextBox).Single.Text
        lPreview.Close()
        Return lText
    End Function

    <Fact>
    Public Sub PrintsTheMusicAlbumsOfAGridFilterOnAnAlbumNamedAlbum()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("printconfig"))
        Try
            Dim lRoot = CVFolder("print")
            For Each lAlbum In {"Harbour Album", "Tide"}
                Dim lFolder = Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns", lAlbum)).FullName
                CVRun("ffmpeg", $"-v error -y -f lavfi -i sine=duration=2 -metadata ARTIST=Lanterns -metadata ALBUM=""{lAlbum}"" -metadata TITLE=Song ""{Path.Combine(lFolder, "01 Song.flac")}""")
            Next
            SetPrefs("SMusicFolders", lRoot, "SMediaMode", "Music")
            Using lForm = CVShow(New frmFileManager)
                lForm.chkAddFolderFiles.Checked = False
                CVCall(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
                CVPumpUntil(Function() Not lForm.btnCancel.Enabled AndAlso lForm.lblProgressInfo.Text = "")
                Dim lReport = PrintedReport(lForm, "[Album] = 'Harbour Album'")
                Assert.True(lReport IsNot Nothing AndAlso lReport.Contains("Harbour Album") AndAlso Not lReport.Contains("Tide"), "report: " & lReport & "; messages: " & String.Join(" / ", CVMessages))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    <Fact>
    Public Sub PrintWithAFilterTheMoviesTableCannotTakeShowsAnError()
        Dim lConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", CVFolder("printmoviesconfig"))
        Try
            SetPrefs("SMovieFolders", CVFolder("printmovies"), "SMediaMode", "Movies")
            Using lForm = CVShow(New frmFileManager)
                Assert.Equal("Movies", lForm.cboSetSourceType.Text)
                Dim lCount = CVMessages.Count
                ' a Begins With filter on the grid's Movie column (MovieName in the table)
                Assert.Null(PrintedReport(lForm, "StartsWith([Movie], 'Harbour')"))
                Assert.Contains(CVMessages.Skip(lCount), Function(m) m.Contains("Error creating Movies Report"))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        End Try
    End Sub

    Private Shared Function Done(Of T)(pTask As Task(Of T)) As T
        CVPumpUntil(Function() pTask.IsCompleted)
        Return pTask.Result
    End Function
End Class
