Imports System.Diagnostics

''' <summary>Join or Split Audio (frmMergeSplitAudio, clsConversion.MergeAudioFilesAsync, clsCUEfile).</summary>
Public Class JoinSplitAudioTests
    Inherits AudioTestMedia

    <Fact>
    Public Async Function JoinWritesOneFileOfAllTracksInOrder() As Task
        Dim lFirst = MakeTone("01 first.flac", 2)
        Dim lSecond = MakeTone("02 it's second.flac", 3)
        Dim lJoined = Path.Combine(Folder, "Joined.flac")

        Assert.True(Await New clsConversion().MergeAudioFilesAsync(lJoined, New List(Of String) From {lFirst, lSecond}, ""))

        Assert.InRange(Seconds(lJoined), 4.95, 5.05)
        Assert.Equal("2", Probe(lJoined, "stream=channels"))
        Assert.Equal("44100", Probe(lJoined, "stream=sample_rate"))
    End Function

    <Fact>
    Public Async Function JoinOfNoFilesWritesNothing() As Task
        Dim lJoined = Path.Combine(Folder, "Joined.flac")
        Assert.False(Await New clsConversion().MergeAudioFilesAsync(lJoined, New List(Of String), ""))
        Assert.False(File.Exists(lJoined))
    End Function

    <Fact>
    Public Sub CueSheetWrittenByTheScreenReadsBackAsTracks()
        OnUiThread(Sub()
            Dim lAlbum = MakeTone("album.flac", 10)
            Dim lCue = Path.Combine(Folder, "album.cue")
            Using lForm As New frmMergeSplitAudio
                ' 4.5 s is 4 s and 37.5 frames of 1/75 s, rounded up to frame 38.
                Dim lSecondStart = CStr(CallMember(lForm, "ConvertStartTimeToCUETimeString", TimeSpan.FromMilliseconds(4500)))
                Assert.Equal("00:04:38", lSecondStart)
                CallMember(lForm, "WriteHeaderToCUEFile", lCue, "Rock", "1999", "The Band", "Live Album", ".flac", "album.flac")
                CallMember(lForm, "WriteTrackToCUEFile", lCue, "1", "Opening", "The Band", "00:00:00", ".flac")
                CallMember(lForm, "WriteTrackToCUEFile", lCue, "2", "Closing ""Song""", "Guest", lSecondStart, ".flac")
            End Using

            Dim lSheet As New clsCUEfile
            Assert.True(lSheet.ProcessCUEtoGetTracks(lCue))

            Assert.Equal("The Band", lSheet.AlbumArtist)
            Assert.Equal("Live Album", lSheet.AlbumName)
            Assert.Equal("1999", lSheet.Year)
            Assert.Equal("album.flac", lSheet.File)
            Assert.Equal({"Opening", "Closing"}, lSheet.TrackList.Select(Function(t) t.TrackName))
            Assert.Equal({"The Band", "Guest"}, lSheet.TrackList.Select(Function(t) t.Artist))
            Assert.Equal("00:04:38", lSheet.TrackList(1).StartTime)
            ' The last track runs to the end of the FILE the sheet names.
            Assert.InRange(lSheet.TrackList(0).Duration, 4.49, 4.52)
            Assert.InRange(lSheet.TrackList(1).Duration, 5.48, 5.51)
                   End Sub)
    End Sub

    <Fact>
    Public Sub FilesDroppedOnTheGridAreListedUnderTheirOwnFileNames()
        OnUiThread(Sub()
            Dim lFirst = MakeTone("01 first.flac", 2)
            Dim lSecond = MakeTone("02 second.flac", 3)
            Dim lNotes = Path.Combine(Folder, "notes.txt")
            File.WriteAllText(lNotes, "not audio")
            Using lForm As New frmMergeSplitAudio
                lForm.Show()
                Application.DoEvents()
                CallMember(lForm, "gridControl1_DragDrop", lForm.GridControl1, New DragEventArgs(New DataObject(DataFormats.FileDrop, {lFirst, lSecond, lNotes}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))

                ' Merge joins each row's Folder and FileName into the files it reads.
                Dim lRows = CType(GetMember(lForm, "mdtFileData"), DataTable)
                Assert.Equal({lFirst, lSecond}, lRows.Rows.Cast(Of DataRow).OrderBy(Function(r) CDec(r("Order"))).Select(Function(r) Path.Combine(CStr(r("Folder")), CStr(r("FileName")))))
                lForm.Close()
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub AFolderDroppedTogetherWithAFileListsBoth()
        OnUiThread(Sub()
            Directory.CreateDirectory(Path.Combine(Folder, "Disc 2"))
            Dim lInFolder = MakeTone(Path.Combine("Disc 2", "02 second.flac"), 3)
            Dim lFirst = MakeTone("01 first.flac", 2)
            Using lForm As New frmMergeSplitAudio
                lForm.Show()
                Application.DoEvents()
                CallMember(lForm, "gridControl1_DragDrop", lForm.GridControl1, New DragEventArgs(New DataObject(DataFormats.FileDrop, {Path.Combine(Folder, "Disc 2"), lFirst}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))

                Dim lRows = CType(GetMember(lForm, "mdtFileData"), DataTable)
                Assert.Equal({lInFolder, lFirst}, lRows.Rows.Cast(Of DataRow).OrderBy(Function(r) CDec(r("Order"))).Select(Function(r) Path.Combine(CStr(r("Folder")), CStr(r("FileName")))))
                lForm.Close()
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub SilencesAreFoundWhereTheDecimalSeparatorIsAComma()
        OnUiThread(Sub()
            Dim lAlbum = Path.Combine(Folder, "album.flac")
            Run("ffmpeg", "-v error -y -f lavfi -i sine=f=440:d=8 -f lavfi -i anullsrc=r=44100:cl=mono:d=2 -f lavfi -i sine=f=660:d=8 " &
                "-filter_complex ""[0][1][2]concat=n=3:v=0:a=1"" -ar 44100 -ac 2 -sample_fmt s16 """ & lAlbum & """")
            ' The user's culture, on this thread and on the threads the screen starts.
            Dim lCulture = Threading.Thread.CurrentThread.CurrentCulture
            Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
            Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
            Try
                Using lForm As New frmMergeSplitAudio
                    lForm.Show()
                    Application.DoEvents()
                    CallMember(lForm, "LoadFileAndFindSilence", lAlbum)
                    Dim lRows = CType(GetMember(lForm, "mdtFileData"), DataTable)
                    PumpUntil(Function() lRows.Rows.Count > 1, 20)

                    Dim lStarts = lRows.Rows.Cast(Of DataRow).Select(Function(r) CType(r("StartTime"), TimeSpan).TotalSeconds).ToList
                    Assert.Equal(2, lStarts.Count)
                    Assert.InRange(lStarts(1), 8.9, 9.1)
                    lForm.Close()
                End Using
            Finally
                Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
                Threading.Thread.CurrentThread.CurrentCulture = lCulture
            End Try
                   End Sub)
    End Sub

    <Fact>
    Public Sub ChaptersAddedByCountAreNumberedAfterTheTracksAndTakenOffAgain()
        OnUiThread(Sub()
            Using lForm As New frmMergeSplitAudio
                lForm.Show()
                Application.DoEvents()
                ' Two tracks of a CUE sheet, listed as Add CUE lists them.
                CallMember(lForm, "AddFileInfoToGrid", "album.flac", Folder, "Opening", "The Band", TimeSpan.Zero, "Live", "The Band", "1999", "Rock", ".flac", 0, 1D)
                CallMember(lForm, "AddFileInfoToGrid", "album.flac", Folder, "Closing", "The Band", TimeSpan.FromSeconds(4.5), "Live", "The Band", "1999", "Rock", ".flac", 0, 2D)
                Dim lShown = Function() Enumerable.Range(0, lForm.GridView1.DataRowCount).Select(Function(h) lForm.GridView1.GetDataRow(h)).ToList

                lForm.nudNoOfChapters.Value = 4
                CallMember(lForm, "btnApplyNoOfChapters_Click", Nothing, EventArgs.Empty)
                Application.DoEvents()
                ' The new chapters are numbered in the title, as detected tracks are, and are
                ' listed after the tracks; no file name is made up for them.
                Assert.Equal({"Opening", "Closing", "3", "4"}, lShown().Select(Function(r) r("Title").ToString))
                Assert.Equal({"album.flac", "album.flac", "", ""}, lShown().Select(Function(r) r("FileName").ToString))

                ' Back to two chapters: the two added rows go, the tracks stay.
                lForm.nudNoOfChapters.Value = 2
                CallMember(lForm, "btnApplyNoOfChapters_Click", Nothing, EventArgs.Empty)
                Application.DoEvents()
                Assert.Equal({"Opening", "Closing"}, lShown().Select(Function(r) r("Title").ToString))
                lForm.Close()
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub CueSheetThatCannotBeReadGivesFalse()
        Assert.False(New clsCUEfile().ProcessCUEtoGetTracks(Path.Combine(Folder, "missing.cue")))
    End Sub

    <Fact>
    Public Sub SilenceLinesGiveEndAndDurationWhateverTheirPrefix()
        OnUiThread(Sub()
            Using lForm As New frmMergeSplitAudio
                SetMember(lForm, "_ListOfSilences", New List(Of String))
                CallMember(lForm, "OnErrorReceived", Nothing, StdErrLine("[silencedetect @ 0x55f5d17d0d40] silence_end: 15.577393 | silence_duration: 3.003811"))
                CallMember(lForm, "OnErrorReceived", Nothing, StdErrLine("[silencedetect @ 0000020a8f5e4c40] silence_end: 4.996395 | silence_duration: 4.9925855"))
                CallMember(lForm, "OnErrorReceived", Nothing, StdErrLine("size=N/A time=00:00:20.00 bitrate=N/A speed= 541x"))
                CallMember(lForm, "OnErrorReceived", Nothing, StdErrLine(Nothing))

                Dim lSilences = CType(GetMember(lForm, "_ListOfSilences"), List(Of String))
                Assert.Equal({"15.577393 | 3.003811", "4.996395 | 4.9925855"}, lSilences)
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub SplitFindsTheSilencesAndCutsTheTracks()
        OnUiThread(Sub()
            ' Three 8 s tones with 2 s of silence between them: boundaries in the middle of each silence.
            Dim lAlbum = Path.Combine(Folder, "album.flac")
            Run("ffmpeg", "-v error -y -f lavfi -i sine=f=440:d=8 -f lavfi -i anullsrc=r=44100:cl=mono:d=2 -f lavfi -i sine=f=660:d=8 -f lavfi -i anullsrc=r=44100:cl=mono:d=2 -f lavfi -i sine=f=880:d=8 " &
                "-filter_complex ""[0][1][2][3][4]concat=n=5:v=0:a=1"" -ar 44100 -ac 2 -sample_fmt s16 """ & lAlbum & """")
            Using lForm As New frmMergeSplitAudio
                lForm.Show()
                Application.DoEvents()
                CallMember(lForm, "LoadFileAndFindSilence", lAlbum)
                Dim lRows = CType(GetMember(lForm, "mdtFileData"), DataTable)
                PumpUntil(Function() lRows.Rows.Count > 0)

                Dim lStarts = lRows.Rows.Cast(Of DataRow).Select(Function(r) CType(r("StartTime"), TimeSpan).TotalSeconds).ToList
                Assert.Equal(3, lStarts.Count)
                Assert.Equal(0, lStarts(0))
                Assert.InRange(lStarts(1), 8.9, 9.1)
                Assert.InRange(lStarts(2), 18.9, 19.1)

                Dim lTrack = Path.Combine(Folder, "02. Second.flac")
                Assert.True(Done(CType(CallMember(lForm, "SplitAudioIntoTracks", lAlbum, lTrack, CSng(lStarts(1)), CSng(lStarts(2) - lStarts(1))), Task(Of Boolean))))
                Assert.InRange(DecodedSeconds(lTrack), 9.8, 10.1)

                ' Removing the first track keeps the other tracks' start times in the file.
                lForm.GridView1.ClearSelection()
                lForm.GridView1.SelectRow(0)
                CallMember(lForm, "btnRemove_Click", Nothing, EventArgs.Empty)
                lStarts = lRows.Rows.Cast(Of DataRow).Select(Function(r) CType(r("StartTime"), TimeSpan).TotalSeconds).ToList
                Assert.Equal(2, lStarts.Count)
                Assert.InRange(lStarts(0), 8.9, 9.1)
                Assert.InRange(lStarts(1), 18.9, 19.1)
                lForm.Close()
            End Using
                   End Sub)
    End Sub
End Class
