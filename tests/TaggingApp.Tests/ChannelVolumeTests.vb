Imports System.Globalization

''' <summary>Channel Volume (frmChannelVolume, uctrlChannelVolumes, clsDRMeter, clsChannelPlayer).</summary>
Public Class ChannelVolumeTests
    Inherits AudioTestMedia

    Private Shared Sub SetGlobal(pName As String, pValue As Object)
        GetType(frmLauncher).Assembly.GetType("TaggingApp.modGlobals").GetField(pName).SetValue(Nothing, pValue)
    End Sub

    ''' <summary>What ffmpeg's own meters say of a file: per-channel DR and peak dB.</summary>
    Private Shared Function Measure(pFile As String, pFilter As String, pKey As String) As List(Of Double)
        Dim lPsi As New ProcessStartInfo("ffmpeg", $"-hide_banner -i ""{pFile}"" -af {pFilter} -f null -") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p = Process.Start(lPsi)
            Dim lLines = p.StandardError.ReadToEnd().Split({vbLf}, StringSplitOptions.None)
            p.WaitForExit()
            Dim lValues = lLines.TakeWhile(Function(l) Not l.Contains("Overall")).Where(Function(l) l.Contains(pKey)).
                Select(Function(l) Double.Parse(l.Substring(l.IndexOf(pKey) + pKey.Length).Trim, CultureInfo.InvariantCulture)).ToList
            Return lValues
        End Using
    End Function

    ''' <summary>The screen's panel for one file, loaded as the Add Files button loads it.</summary>
    Private Function LoadPanel(pHost As Form, pFile As String) As uctrlChannelVolumes
        Dim lPanel As New uctrlChannelVolumes
        pHost.Controls.Add(lPanel)
        SetMember(lPanel, "FileName", pFile)
        Assert.True(Done(lPanel.LoadFileAsync()))
        PumpUntil(Function() lPanel.GetChannelControl(1).Peak <> 0, 10)
        Return lPanel
    End Function

    <Fact>
    Public Sub MeasuringAFolderWritesTheAlbumDrFile()
        OnUiThread(Sub()
            Dim lStereo = MakeNoise("01. Stereo.flac", 2, 20, "-ar 44100 -sample_fmt s16 -metadata ARTIST=Noise -metadata ALBUM=Tests")
            Dim lSurround = MakeNoise("02. Surround.flac", 6, 20, "-ar 48000 -sample_fmt s32 -metadata ARTIST=Noise -metadata ALBUM=Tests")
            SetGlobal("gSaveChannelLevelsToDRFile", True)
            Using lForm As New frmChannelVolume
                lForm.Show()
                Assert.True(Done(lForm.LoadFilesForFolderName(Folder)))
                PumpUntil(Function() False, 2)
                CallMember(lForm, "CreateDRFileForAlbum")
            End Using

            Dim lReport = File.ReadAllLines(Path.Combine(Folder, "mmh_dr.txt"))
            Assert.Contains("Analyzed: Noise / Tests", lReport)
            For Each lFile In {lStereo, lSurround}
                Dim lDR = Measure(lFile, "drmeter", "DR:")
                Dim lLine = lReport.Single(Function(l) l.EndsWith(" " & Path.GetFileNameWithoutExtension(lFile).Replace(". ", "-")))
                ' The file's DR is the rounded mean of its channels' DR.
                Assert.StartsWith("DR" & Math.Round(lDR.Average(), MidpointRounding.AwayFromZero), lLine)
            Next
            ' With the levels option each channel's peak is listed as ffmpeg measured it.
            Dim lPeaks = Measure(lSurround, "astats", "Peak level dB:")
            Dim lPeakRow = lReport.SkipWhile(Function(l) l <> "Statistics for: 02. Surround").First(Function(l) l.StartsWith("Peak Value:"))
            Assert.Equal(lPeaks.Select(Function(v) v.ToString("0.00", CultureInfo.InvariantCulture) & " dB"),
                         lPeakRow.Substring(12).Split({" dB"}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim & " dB"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub DrAndPeakLinesAreReadPerChannelUntilTheOverallBlock()
        OnUiThread(Sub()
            Dim lMeter As New clsDRMeter
            For Each lLine In {"[Parsed_drmeter_0 @ 0x55f97eeb9fc0] Channel 1: DR: 16.0684", "[Parsed_drmeter_0 @ 0x55f97eeb9fc0] Channel 2: DR: 12.4743",
                               "[Parsed_drmeter_0 @ 0x55f97eeb9fc0] Overall DR: 14.2713", "size=N/A time=00:00:30.00"}
                CallMember(lMeter, "OnErrorReceived", Nothing, StdErrLine(lLine))
            Next
            Assert.Equal({16.0684F, 12.4743F}, lMeter.ChannelDRList)

            Using lPanel As New uctrlChannelVolumes
                SetMember(lPanel, "_PeakList", New List(Of String))
                SetMember(lPanel, "_RMSList", New List(Of String))
                For Each lLine In {"[Parsed_astats_0 @ 0x5581] Channel: 1", "[Parsed_astats_0 @ 0x5581] Peak level dB: -3.521", "[Parsed_astats_0 @ 0x5581] RMS level dB: -20.250",
                                   "[Parsed_astats_0 @ 0x5581] Channel: 2", "[Parsed_astats_0 @ 0x5581] Peak level dB: -6.000", "[Parsed_astats_0 @ 0x5581] RMS level dB: -22.125",
                                   "[Parsed_astats_0 @ 0x5581] Overall", "[Parsed_astats_0 @ 0x5581] Peak level dB: -3.521", "[Parsed_astats_0 @ 0x5581] RMS level dB: -21.1"}
                    CallMember(lPanel, "OnFFmegErrorReceived", Nothing, StdErrLine(lLine))
                Next
                Assert.Equal({"-3.521", "-6.000"}, CType(GetMember(lPanel, "_PeakList"), List(Of String)))
                Assert.Equal({"-20.250", "-22.125"}, CType(GetMember(lPanel, "_RMSList"), List(Of String)))
                Assert.Equal(-3.521F, lPanel.OverallPeak)
                Assert.Equal(-21.1F, lPanel.OverallRMS)
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub SilentOverallLevelsDoNotStopTheReader()
        OnUiThread(Sub()
            ' A silent file's astats block reads "-inf"; the reader runs on ffmpeg's output thread, where a throw ends the program.
            Using lPanel As New uctrlChannelVolumes
                SetMember(lPanel, "_PeakList", New List(Of String))
                SetMember(lPanel, "_RMSList", New List(Of String))
                For Each lLine In {"[Parsed_astats_0 @ 0x5581] Channel: 1", "[Parsed_astats_0 @ 0x5581] Peak level dB: -inf", "[Parsed_astats_0 @ 0x5581] RMS level dB: -inf",
                                   "[Parsed_astats_0 @ 0x5581] Overall", "[Parsed_astats_0 @ 0x5581] Peak level dB: -inf", "[Parsed_astats_0 @ 0x5581] RMS level dB: -inf"}
                    CallMember(lPanel, "OnFFmegErrorReceived", Nothing, StdErrLine(lLine))
                Next
                Assert.Equal({"-inf"}, CType(GetMember(lPanel, "_PeakList"), List(Of String)))
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub ApplyGainLowersOnlyTheChosenChannel()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("gain.flac", 2, 5, "-ar 44100 -sample_fmt s16 -metadata TITLE=Kept")
            Dim lBefore = Measure(lFile, "astats", "Peak level dB:")
            SetGlobal("gApplyVolumeLimiter", True)
            SetGlobal("gLimiterMode", 1)
            SetGlobal("gVolumeBackupLocation", "")
            Using lHost As New Form
                lHost.Show()
                Dim lPanel = LoadPanel(lHost, lFile)
                Assert.Equal(CDec(Math.Round(lBefore(1), 2)), Math.Round(lPanel.GetChannelControl(2).Peak, 2))

                lPanel.GetChannelControl(2).Gain = -6.02D
                ' With the Remixed choice the gained (and limited) file goes to Source/Remixed and the source is kept.
                Assert.True(Done(lPanel.ApplyGainToFile("#REMIXED#")))
                Assert.Equal(lBefore, Measure(lFile, "astats", "Peak level dB:"))
                Assert.InRange(Measure(Path.Combine(Folder, "Remixed", "gain.flac"), "astats", "Peak level dB:")(1), lBefore(1) - 6.1, lBefore(1) - 5.9)
                SetGlobal("gApplyVolumeLimiter", False)
                Assert.True(Done(lPanel.ApplyGainToFile("")))
            End Using

            Dim lAfter = Measure(lFile, "astats", "Peak level dB:")
            Assert.InRange(lAfter(0), lBefore(0) - 0.05, lBefore(0) + 0.05)
            Assert.InRange(lAfter(1), lBefore(1) - 6.1, lBefore(1) - 5.9)
            Assert.Equal("Kept", Probe(lFile, "format_tags=TITLE"))
            Assert.Equal("s16", Probe(lFile, "stream=sample_fmt"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub NormaliseCountsAChannelThatPeaksAtFullScale()
        OnUiThread(Sub()
            ' A master whose right channel reaches full scale (a peak of 0.00 dB) and whose left
            ' channel peaks 6 dB lower.
            Dim lFile = Path.Combine(Folder, "fullscale.flac")
            Run("ffmpeg", "-v error -y -f lavfi -i ""aevalsrc=0.5*sin(440*2*PI*t)|sin(440*2*PI*t):s=44100:d=5"" -sample_fmt s16 """ & lFile & """")
            Using lHost As New Form
                lHost.Show()
                Dim lPanel = LoadPanel(lHost, lFile)
                Assert.Equal(0D, lPanel.GetChannelControl(2).Peak)
                Assert.True(lPanel.GetChannelControl(2).RMS < 0)

                ' Normalise to -1 dB, as the Calculate Norm Gain button does: the full-scale
                ' channel sets the gain, so both channels go down by 1 dB and none clips.
                lPanel.SetGainTargets(-1D, 1D, 1D, 1D, False)
                Assert.Equal(-1D, lPanel.GetChannelControl(1).Gain)
                Assert.Equal(-1D, lPanel.GetChannelControl(2).Gain)
            End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub TagsCopiedToAGainedFileLeaveOutItsReplayGain()
        ' The gained file carries the source's tags as ffmpeg wrote them, ReplayGain included.
        Dim lTags = "-ar 44100 -sample_fmt s16 -metadata TITLE=Kept -metadata REPLAYGAIN_TRACK_GAIN=""-7.00 dB"" -metadata REPLAYGAIN_ALBUM_GAIN=""-6.50 dB"""
        Dim lSource = MakeNoise("rg.flac", 2, 1, lTags)
        Dim lGained = MakeNoise("rg-gained.flac", 2, 1, lTags)
        CopyTags(lSource, lGained, True)
        Dim lResult = Run("ffprobe", $"-v error -show_entries format_tags -of default=nw=1 ""{lGained}""")
        Assert.Contains("TITLE=Kept", lResult)
        Assert.DoesNotContain("REPLAYGAIN", lResult.ToUpperInvariant)
    End Sub

    <Fact>
    Public Sub ApplyGainWithNoGainSetLeavesTheFile()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("nogain.wav", 2, 3, "-ar 44100 -c:a pcm_s16le")
            Dim lStamp = File.GetLastWriteTimeUtc(lFile)
            SetGlobal("gApplyVolumeLimiter", False)
            Using lHost As New Form
                lHost.Show()
                Dim lPanel = LoadPanel(lHost, lFile)
                Assert.False(Done(lPanel.ApplyGainToFile("")))
            End Using
            Assert.Equal(lStamp, File.GetLastWriteTimeUtc(lFile))
                   End Sub)
    End Sub

    <Fact>
    Public Sub PlayingAChannelStartsThePlayerAndReportsTime()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("play.flac", 6, 20, "-ar 48000")
            Dim lPlayer As New clsChannelPlayer(6)
            Dim lTimes As New List(Of String)
            AddHandler lPlayer.FileProgress, Sub(t) lTimes.Add(t)
            Done(lPlayer.PlayFilesChannel(lFile, 3))
            PumpUntil(Function() lTimes.Count > 0, 20)
            Done(lPlayer.StopPlayer())

            Assert.NotEmpty(lTimes)
            Assert.True(Double.Parse(lTimes(0), CultureInfo.InvariantCulture) >= 0)
                   End Sub)
    End Sub

End Class
