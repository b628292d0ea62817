''' <summary>
''' Chapter Editor (frmMediaFileChapterEditor): open an MKV and show its chapters and default
''' audio stream, edit (a dragged row moves), save the chapters into the file and export them,
''' a CUE with an audio-only MKA named from the album tags (made once for a one-stream file),
''' change the default audio stream (an MP4 keeps its streams), chapter starts from the
''' track lengths of a MusicBrainz release; and the CUE time rule (75 frames a second).
''' </summary>
<Collection("ConcertVideo")>
Public Class MediaFileChapterEditorTests

    ''' <summary>The editor with a new concert MKV (or pExtension file) loaded the way Open Media File loads it.</summary>
    Private Shared Function OpenConcert(pName As String, Optional pExtension As String = ".mkv") As frmMediaFileChapterEditor
        Dim lFile = MakeConcertVideo(Path.Combine(CVFolder(pName), "Harbour Hall" & pExtension))
        Dim lForm = CVShow(New frmMediaFileChapterEditor)
        CVSet(lForm, "_FileType", pExtension)
        CVSet(lForm, "_LastFolderSelected", Path.GetDirectoryName(lFile))
        CVCall(lForm, "ProcessInputFile", lFile, "Harbour Hall")
        CVCall(lForm, "EnableDisableControls")
        Return lForm
    End Function

    Private Shared Function WorkingFile(pForm As frmMediaFileChapterEditor) As String
        Return CStr(CVGet(pForm, "mWorkingFile"))
    End Function

    <Fact>
    Public Sub ShowsTheChaptersAndTheDefaultAudioStream()
        Using lForm = OpenConcert("chapters")
            Dim lRows = DirectCast(CVGet(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow)
            Assert.Equal({"Opening Song", "Second Song", "Encore"}, lRows.Select(Function(r) CStr(r("Title"))))
            Assert.Equal({0D, 8D, 16D}, lRows.Select(Function(r) CDec(r("StartTimeDec"))))
            Assert.StartsWith("Default Audio Stream: AC-3 2Ch", lForm.lblAudioStream.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SavesEditedChaptersIntoTheFileAndExportsThem()
        Using lForm = OpenConcert("savechapters")
            lForm.GridView1.SetRowCellValue(1, "Title", "Second Song (Live)")
            CVClickAndWait(lForm, "btnSave_Click", "Chapters saved to original file")
            CVClickAndWait(lForm, "btnSaveChapterFile_Click", "Chapter file Saved")
            Assert.Equal("Opening Song|Second Song (Live)|Encore", MkvChapterNames(WorkingFile(lForm)))
            Assert.Contains("<ChapterString>Second Song (Live)</ChapterString>", File.ReadAllText(Path.Combine(Path.GetDirectoryName(WorkingFile(lForm)), "ChaptersExported.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedSaveIsReportedAsFailed()
        Using lForm = OpenConcert("savechaptersfail")
            lForm.GridView1.SetRowCellValue(1, "Title", "Second Song (Live)")
            ' After it was opened, the file was replaced by one that mkvpropedit cannot edit.
            File.WriteAllText(WorkingFile(lForm), "not a Matroska file")
            Dim lCount = CVMessages.Count
            CVClickAndWait(lForm, "btnSave_Click", "Chapters could not be saved")
            Assert.DoesNotContain(CVMessages.Skip(lCount), Function(m) m.Contains("Chapters saved"))
            Assert.False(CBool(CVAwait(lForm, "SaveChaptersAndTags")))
        End Using
    End Sub

    <Fact>
    Public Sub ADraggedChapterRowMovesToTheRowItIsDroppedOn()
        Using lForm = OpenConcert("savechaptersdrag")
            Dim lRowAt = Function(pRow As Integer) Enumerable.Range(0, lForm.GridControl1.Height).Select(Function(y) New Drawing.Point(60, y)).First(Function(p) lForm.GridView1.CalcHitInfo(p).RowHandle = pRow)
            Dim lDrop = lForm.GridControl1.PointToScreen(lRowAt(0))
            CVCall(lForm, "GridControl1_DragDrop", lForm.GridControl1, New DragEventArgs(New DataObject(lForm.GridView1.CalcHitInfo(lRowAt(2))), 0, lDrop.X, lDrop.Y, DragDropEffects.Move, DragDropEffects.Move))
            Dim lRows = DirectCast(CVGet(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow)
            Assert.Equal({"Encore|16|0", "Opening Song|0|1", "Second Song|8|2"}, lRows.Select(Function(r) $"{r("Title")}|{CDbl(r("StartTimeDec"))}|{CDbl(r("Order"))}"))
        End Using
    End Sub

    <Fact>
    Public Sub SavesACueWithAnAudioOnlyMka()
        Using lForm = OpenConcert("chaptercue")
            CVPickStream = 0
            CVClickAndWait(lForm, "btnSaveCue_Click", "Cue file Saved")
            Dim lFolder = Path.GetDirectoryName(WorkingFile(lForm))
            Dim lMka = Path.Combine(lFolder, "The Lanterns - Harbour Hall Live (Stereo).mka")
            Assert.Equal("AC-3:1", MkvTracks(lMka))
            Assert.Equal("Opening Song|Second Song|Encore", MkvChapterNames(lMka))
            Dim lCue = File.ReadAllLines(Path.Combine(lFolder, "The Lanterns - Harbour Hall Live (Stereo).cue"))
            Assert.Contains("FILE ""The Lanterns - Harbour Hall Live (Stereo).mka"" WAVE", lCue)
            Assert.Contains("    INDEX 01 00:08:00", lCue)
        End Using
    End Sub

    <Fact>
    Public Sub ACueOfAOneStreamFileIsMadeOnce()
        Using lForm = OpenConcert("chaptercueone")
            Dim lOne = Path.Combine(Path.GetDirectoryName(WorkingFile(lForm)), "Harbour Hall Stereo.mka")
            CVRun("mkvmerge", $"-o ""{lOne}"" --no-video -a 1 ""{WorkingFile(lForm)}""")
            CVSet(lForm, "_FileType", ".mka")
            CVCall(lForm, "ProcessInputFile", lOne, "Harbour Hall Stereo")
            Dim lCount = CVMessages.Count
            CVClickAndWait(lForm, "btnSaveCue_Click", "Cue file Saved")
            Dim lUntil = DateTime.Now.AddSeconds(5)
            CVPumpUntil(Function() DateTime.Now > lUntil)
            Assert.Single(CVMessages.Skip(lCount), Function(m) m.Contains("Cue file Saved"))
        End Using
    End Sub

    <Fact>
    Public Sub TheStreamTickedInTheSortedStreamListIsTheOneReturned()
        Dim lStreams As New List(Of clsAudioStream) From {New clsAudioStream With {.StreamNo = 0, .StreamInfo = "AC-3 2Ch", .Channels = "2"},
                                                          New clsAudioStream With {.StreamNo = 1, .StreamInfo = "AAC 1Ch", .Channels = "1"}}
        Using lForm As New frmSelectAudioStream("MultiSelect+SelectAudioExtractType")
            lForm.AudioStreams = lStreams
            ' sorted by the Audio Stream header, "AAC 1Ch" comes first; it alone is ticked
            lForm.GridView1.Columns("StreamInfo").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            lForm.GridView1.ClearSelection()
            lForm.GridView1.SelectRow(0)
            CVCall(lForm, "btnSelect_Click", Nothing, EventArgs.Empty)
            Assert.Equal({1}, lForm.SelectedStreams.Select(Function(s) s.StreamNo))
        End Using
    End Sub

    <Fact>
    Public Sub ChangesTheDefaultAudioStream()
        Using lForm = OpenConcert("defaultstream")
            CVPickStream = 1
            CVClickAndWait(lForm, "btnSetAudioStream_Click", "Default Audio Stream saved")
            Assert.Equal("AVC/H.264/MPEG-4p10:0 AC-3:0 AAC:1", MkvTracks(WorkingFile(lForm)))
        End Using
    End Sub

    <Fact>
    Public Sub ChangesTheDefaultAudioStreamOfAnMp4AndKeepsItsStreams()
        Using lForm = OpenConcert("t50mp4", ".mp4")
            CVPickStream = 1
            CVClickAndWait(lForm, "btnSetAudioStream_Click", "Default Audio Stream saved")
            Assert.Equal("video audio audio data", String.Join(" ", CVRun("ffprobe", $"-v error -show_entries stream=codec_type -of csv=p=0 ""{WorkingFile(lForm)}""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(","c))))
        End Using
    End Sub

    <Fact>
    Public Sub ChapterStartsFromTheTrackLengthsOfAMusicBrainzRelease()
        CVStartService()
        Using lForm = OpenConcert("mbchapters")
            CVSet(lForm, "_Artist", "The Paper Lanterns")
            CVSet(lForm, "_Album", "Live at Harbour Hall")
            AudioMedia.Dialogs("frmMusicBrainzTagging") = Sub(f)
                                                                   DirectCast(CVGet(f, "cboReleaseFormat"), Control).Text = "All"
                                                                   CVCall(f, "btnFind_Click", Nothing, EventArgs.Empty)
                                                                   CVPumpUntil(Function() CVGet(f, "CurrentRelease") IsNot Nothing AndAlso Not CBool(CVGet(f, "_IsLoading")))
                                                                   CVCall(f, "btnCopyTracks_Click", Nothing, EventArgs.Empty)
                                                               End Sub
            CVCall(lForm, "btnGetChaptersFromMBZ_Click", Nothing, EventArgs.Empty)
            Dim lRows = DirectCast(CVGet(lForm, "mdtFiles"), DataTable).Rows.Cast(Of DataRow)
            Assert.Equal({"Intro|0", "Lamplight|200", "Paper Boats|417", "Encore|651"}, lRows.Select(Function(r) $"{r("Title")}|{CDbl(r("StartTimeDec"))}"))
        End Using
    End Sub

    <Theory>
    <InlineData(0, "00:00:00")>
    <InlineData(8, "00:08:00")>
    <InlineData(10.021, "00:10:01")>
    <InlineData(61.5, "01:01:37")>
    Public Sub CueTimesAreMinutesSecondsAndFrames(pSeconds As Double, pExpected As String)
        Assert.Equal(pExpected, VelsaVo.modUtils.GetTimeFromSecsInCueFileFormatWithFrames(pSeconds))
    End Sub

End Class
