''' <summary>Channel Split &amp; Merge (frmChannelSplitMerge, clsChannleMapping, uctrlFileMergeList).</summary>
Public Class ChannelSplitMergeTests
    Inherits AudioTestMedia

    <Fact>
    Public Sub SplitWritesOneMonoWavPerChannelNamedByChannel()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("Song01.flac", 6, 2, "-ar 48000 -sample_fmt s16")
            Using lForm As New frmChannelSplitMerge
                lForm.Show()
                Assert.True(Done(CType(CallMember(lForm, "RunFFmpegSplitToMonWavs", lFile, Folder, 6, 16, "ALL"), Task(Of Boolean))))
            End Using

            For Each lName In {"L", "R", "C", "LFE", "Lsr", "Rsr"}
                Dim lWav = Path.Combine(Folder, "Song01." & lName & ".wav")
                Assert.Equal("1", Probe(lWav, "stream=channels"))
                Assert.Equal("pcm_s16le", Probe(lWav, "stream=codec_name"))
                Assert.InRange(Seconds(lWav), 1.95, 2.05)
            Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub SideChannelsSplitIntoTheSourceFolderAreRenamedAsRearsWhenAsked()
        ' The screen asks whether to rename the side files: answered Yes, as a user would.
        AudioMedia.Answer = DialogResult.Yes
        OnUiThread(Sub()
            Dim lFile = MakeTone("Live.flac", 2, "-ar 48000 -af aformat=channel_layouts=5.1(side) -sample_fmt s16")
            Using lForm As New frmChannelSplitMerge
                lForm.Show()
                SetMember(lForm, "_SplitFileErrorList", New List(Of String))
                CallMember(lForm, "LoadSplitFileIntoGrid", New FileInfo(lFile))
                lForm.chkSplitUseSourceFolder.Checked = True
                lForm.txtSplitOutputFolder.Text = ""
                ' Fronts, centre, LFE and sides, written beside the source.
                Assert.True(Done(CType(CallMember(lForm, "SplitFilesToMonoWavs", "", "|1|2|3|4|5|6|"), Task(Of Boolean))))
            End Using

            Assert.Equal({"Live.C.wav", "Live.L.wav", "Live.LFE.wav", "Live.Lsr.wav", "Live.R.wav", "Live.Rsr.wav"},
                         Directory.GetFiles(Folder, "*.wav").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
                   End Sub)
    End Sub

    <Fact>
    Public Sub MergeJoinsTheMonoFilesOfEachNameIntoOneFlac()
        OnUiThread(Sub()
            For Each lSong In {"Song01", "Song02"}
                Dim lChannel = 0
                For Each lSuffix In {"L", "R", "C", "LFE", "Ls", "Rs"}
                    lChannel += 1
                    MakeTone($"{lSong}.{lSuffix}.wav", 2, $"-ar 48000 -ac 1 -af volume={lChannel * 0.1}")
                Next
            Next
            Using lForm As New frmChannelSplitMerge
                lForm.Show()
                SetMember(lForm, "_MergeFileErrorList", New List(Of String))
                Assert.Equal(12, CallMember(lForm, "GetMergeFolderFiles", New DirectoryInfo(Folder)))
                Dim lOutputs = CType(GetMember(lForm, "mMergeOutputFiles"), uctrlFileMergeList())
                Assert.Equal({"Song01.flac", "Song02.flac"}, lOutputs.Select(Function(o) o.FileName))
                Assert.StartsWith("5.1", lForm.cboMergeChannelLayouts.Text)

                For Each lOutput In lOutputs
                    Dim lArguments = New clsChannleMapping().GetFFmpegMergeArguments(lOutput.InputFileNames, lOutput.FileName, "5.1(side)")
                    Assert.True(Done(CType(CallMember(lForm, "RunFFmpegAndCreateMergedFile", lOutput.FileName, lOutput.FolderName, lArguments), Task(Of Boolean))))
                Next
            End Using

            Dim lMerged = Path.Combine(Folder, "Song02.flac")
            Assert.Equal("6", Probe(lMerged, "stream=channels"))
            Assert.Equal("5.1(side)", Probe(lMerged, "stream=channel_layout"))
            ' Each input lands on its own channel: the one made 6 times louder than L is the last.
            Dim lPsi As New ProcessStartInfo("ffmpeg", $"-hide_banner -i ""{lMerged}"" -af astats -f null -") With {.UseShellExecute = False, .RedirectStandardError = True}
            Using p = Process.Start(lPsi)
                Dim lPeaks = p.StandardError.ReadToEnd().Split({vbLf}, StringSplitOptions.None).TakeWhile(Function(l) Not l.Contains("Overall")).
                    Where(Function(l) l.Contains("Peak level dB:")).Select(Function(l) Double.Parse(l.Substring(l.IndexOf("dB:") + 3), Globalization.CultureInfo.InvariantCulture)).ToList
                p.WaitForExit()
                Assert.InRange(lPeaks(5) - lPeaks(0), 15.4, 15.8)   ' 20·log10(6)
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub MergeListShowsTheRowOfAnOutputWithOneInputFile()
        OnUiThread(Sub()
            MakeTone("Solo.L.wav", 1, "-ar 48000 -ac 1")
            Using lForm As New frmChannelSplitMerge
                lForm.Show()
                SetMember(lForm, "_MergeFileErrorList", New List(Of String))
                Assert.Equal(1, CallMember(lForm, "GetMergeFolderFiles", New DirectoryInfo(Folder)))
                Dim lOutput = CType(GetMember(lForm, "mMergeOutputFiles"), uctrlFileMergeList()).Single()
                Dim lRow = CType(GetMember(lOutput, "mFileControls"), uctrlMergeFileInfo()).Single()
                Assert.True(lOutput.GroupControl1.Height >= lRow.Bottom, "group box height " & lOutput.GroupControl1.Height & " hides the row ending at " & lRow.Bottom)
                Assert.True(lOutput.Height >= lOutput.GroupControl1.Bottom)
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub ChannelSuffixesGiveTheOutputNameAndChannelNumber()
        OnUiThread(Sub()
            Using lForm As New frmChannelSplitMerge
                Dim lExamples = {("Song01.L.wav", "Song01.flac", 1), ("Live Set.fr.WAV", "Live Set.flac", 2), ("A.Lfe.wav", "A.flac", 4),
                              ("A.SL.wav", "A.flac", 5), ("A.Lsr.wav", "A.flac", 7), ("A.TFL.wav", "A.flac", 9)}
                For Each lExample In lExamples
                    Dim lArgs As Object() = {lExample.Item1, 0, ""}
                    Dim lOutput = lForm.GetType().GetMethod("GetOutputFileNameAndChannelInfo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(lForm, lArgs)
                    Assert.Equal(lExample.Item2, lOutput)
                    Assert.Equal(lExample.Item3, lArgs(1))
                Next

                ' A name without a channel suffix is left out and reported.
                SetMember(lForm, "_MergeFileErrorList", New List(Of String))
                Dim lGroups = CType(CallMember(lForm, "GroupInputFilesByChannelSuffix", New List(Of FileInfo) From {
                    New FileInfo("/x/B.R.wav"), New FileInfo("/x/B.L.wav"), New FileInfo("/x/B.wav")}), List(Of clsMergeOutputFile))
                Assert.Equal({1, 2}, lGroups.Single().InputFiles.Select(Function(f) f.ChannelNo))
                Assert.Contains("B.wav", CType(GetMember(lForm, "_MergeFileErrorList"), List(Of String)).Single())
            End Using
                   End Sub)
    End Sub
End Class
