Imports VelsaVo

''' <summary>
''' Rename Audio Folders (frmMusicFolderRename): "Artist - Album" folders split into
''' Artist\Album, Artist\Album folders joined into "Artist - Album"; and the folder-name rule
''' they rest on.
''' </summary>
<Collection("Audio")>
Public Class AudioRenameFoldersTests

    <Fact>
    Public Sub SplitsArtistAlbumFoldersIntoArtistThenAlbum()
        Dim lRoot = NewFolder("splitfolders")
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns - Harbour Lights (2001)")).FullName, "01.flac"), "stereo", 2, 1)
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns – Second Tide")).FullName, "01.flac"), "stereo", 2, 1)
        Directory.CreateDirectory(Path.Combine(lRoot, "NoSeparatorHere"))
        Using lForm = ShowForm(New frmMusicFolderRename)
            lForm.rbtnSplitFolderToArtistAlbum.Checked = True
            Ctl(lForm, "tbSource").Text = lRoot
            CallPrivate(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
            Dim lRows = DirectCast(GetPrivate(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("Current")))
            Assert.Equal(3, lRows.Count)
            Assert.Equal(Path.Combine("Lanterns", "Harbour Lights"), lRows("Lanterns - Harbour Lights (2001)")("NewFolder"))
            Assert.Contains("Unable to Split", CStr(lRows("NoSeparatorHere")("Error")))
            ' An album whose Artist\Album folder is already there stays where it is.
            MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns - Old Pier")).FullName, "01.flac"), "stereo", 2, 1)
            Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns", "Old Pier"))

            ClickAndWait(lForm, "btnRename_Click", "Completed")
        End Using
        Assert.True(File.Exists(Path.Combine(lRoot, "Lanterns", "Harbour Lights", "01.flac")))
        Assert.True(File.Exists(Path.Combine(lRoot, "Lanterns", "Second Tide", "01.flac")))
        Assert.Contains(Messages, Function(m) m.Contains("NoSeparatorHere") AndAlso m.Contains("will be ignored"))
        Assert.True(Directory.Exists(Path.Combine(lRoot, "NoSeparatorHere")))
        Assert.True(File.Exists(Path.Combine(lRoot, "Lanterns - Old Pier", "01.flac")))
        Assert.Contains(Messages, Function(m) m.Contains("Lanterns - Old Pier") AndAlso m.Contains("already exists"))
    End Sub

    <Fact>
    Public Sub JoinsArtistAndAlbumFoldersIntoOneFolderName()
        Dim lRoot = NewFolder("joinfolders")
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns", "Harbour Lights")).FullName, "01.flac"), "stereo", 2, 1)
        MakeAudio(Path.Combine(Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns", "Second Tide")).FullName, "01.flac"), "stereo", 2, 1)
        Directory.CreateDirectory(Path.Combine(lRoot, "Lanterns", "Scans"))
        Using lForm = ShowForm(New frmMusicFolderRename)
            ' The rows of a scan in the other mode are not renamed: the user is asked to scan again.
            lForm.rbtnSplitFolderToArtistAlbum.Checked = True
            Ctl(lForm, "tbSource").Text = lRoot
            CallPrivate(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
            lForm.rbtnRenameAlbumFolderWithArtist.Checked = True
            ClickAndWait(lForm, "btnRename_Click", "Scan the Source Directory")
            CallPrivate(lForm, "btnScan_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, lForm.GridView1.DataRowCount)
            ClickAndWait(lForm, "btnRename_Click", "Completed")
        End Using
        Assert.True(File.Exists(Path.Combine(lRoot, "Lanterns - Harbour Lights", "01.flac")))
        Assert.True(File.Exists(Path.Combine(lRoot, "Lanterns - Second Tide", "01.flac")))
        Assert.True(Directory.Exists(Path.Combine(lRoot, "Lanterns", "Scans")))
    End Sub

    <Fact>
    Public Sub FolderNamesSplitAtAHyphenBeforeOtherDashesAndDropTheYear()
        For Each lItem In {("Lanterns - Harbour Lights (2001)", "Lanterns", "Harbour Lights"),
                           ("Lanterns — Live - At Home - 2", "Lanterns — Live", "At Home - 2"),
                           ("Lanterns – Second Tide", "Lanterns", "Second Tide"),
                           ("NoSeparatorHere", "", "")}
            Dim lArtist = "", lAlbum = ""
            GetArtistAndTitleFromFileFolderName(lItem.Item1, lArtist, lAlbum)
            Assert.Equal(lItem.Item2, lArtist)
            Assert.Equal(lItem.Item3, lAlbum)
        Next
    End Sub

End Class
