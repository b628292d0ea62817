''' <summary>Channel Delay (frmChannelDelay hosting uctrlChannelDelays, sox).</summary>
Public Class ChannelDelayTests
    Inherits AudioTestMedia

    ''' <summary>ffmpeg's peak level of one channel over a stretch of the file ("-inf" for silence).</summary>
    Private Shared Function PeakOf(pFile As String, pChannel As Integer, pFrom As Double, pTo As Double) As String
        Dim lPsi As New ProcessStartInfo("ffmpeg", $"-hide_banner -i ""{pFile}"" -af ""pan=mono|c0=c{pChannel},atrim={pFrom.ToString(Globalization.CultureInfo.InvariantCulture)}:{pTo.ToString(Globalization.CultureInfo.InvariantCulture)},astats"" -f null -") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p = Process.Start(lPsi)
            Dim lLine = p.StandardError.ReadToEnd().Split({vbLf}, StringSplitOptions.None).First(Function(l) l.Contains("Peak level dB:"))
            p.WaitForExit()
            Return lLine.Substring(lLine.IndexOf("dB:") + 3).Trim
        End Using
    End Function

    <Fact>
    Public Sub DelayShiftsTheChosenChannelInPlace()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("delay me.flac", 6, 4, "-ar 48000 -sample_fmt s32 -metadata TITLE=Kept")
            GetType(frmLauncher).Assembly.GetType("TaggingApp.modGlobals").GetField("gVolumeBackupLocation").SetValue(Nothing, "")
            Using lForm As New frmChannelDelay
                lForm.Show()
                CallMember(lForm, "LoadFile", lFile)
                Assert.Equal(6, lForm.UctrlChannelDelays1.NumberOfChannels)
                Dim lWidth = lForm.UctrlChannelDelays1.Width
                lForm.UctrlChannelDelays1.UctrlChannelDelay5.Delay = 250
                Assert.True(Done(lForm.UctrlChannelDelays1.ApplyDelayToFile()))
                ' A second file opened in the same window gets the control as the first did: full width, no delays.
                CallMember(lForm, "LoadFile", MakeNoise("second.flac", 6, 1, "-ar 48000"))
                Assert.Equal(lWidth, lForm.UctrlChannelDelays1.Width)
                Assert.Equal(0D, lForm.UctrlChannelDelays1.UctrlChannelDelay5.Delay)
            End Using

            ' Channel 5 (index 4) starts with 250 ms of silence, the others do not; the file grows by the delay.
            Assert.Equal("-inf", PeakOf(lFile, 4, 0, 0.24))
            Assert.NotEqual("-inf", PeakOf(lFile, 0, 0, 0.24))
            Assert.NotEqual("-inf", PeakOf(lFile, 4, 0.26, 1))
            Assert.InRange(Seconds(lFile), 4.2, 4.3)
            Assert.Equal("6", Probe(lFile, "stream=channels"))
            Assert.Equal("Kept", Probe(lFile, "format_tags=TITLE"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub DelayWithNoChannelSetLeavesTheFile()
        OnUiThread(Sub()
            Dim lFile = MakeNoise("no delay.wav", 2, 2, "-ar 44100 -c:a pcm_s16le")
            Dim lStamp = File.GetLastWriteTimeUtc(lFile)
            Using lForm As New frmChannelDelay
                lForm.Show()
                CallMember(lForm, "LoadFile", lFile)
                Assert.False(Done(lForm.UctrlChannelDelays1.ApplyDelayToFile()))
            End Using
            Assert.Equal(lStamp, File.GetLastWriteTimeUtc(lFile))
                   End Sub)
    End Sub
End Class
