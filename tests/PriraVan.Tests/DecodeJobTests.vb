''' <summary>
''' An Atmos stream decoded through the Dolby Reference Player (its gst-launch-1.0.exe stand-in
''' in the output folder, gDolbyRefPlayerFolder) the way frmAtmosDecode runs it: clsAtmosFileDecoder,
''' then clsWavConverter for the final 24-bit WAV; and the error path of a bad input file.
''' </summary>
<Collection("Forms")>
Public Class DecodeJobTests

    <Fact>
    Public Sub DecodesAnEac3StreamInAnMkvToA24BitWav()
        Dim lFolder = NewFolder("decode")
        Dim lStream = MakeAudio(Path.Combine(lFolder, "film.eac3"), 6, "eac3 -b:a 640k")
        Dim lMkv = Path.Combine(lFolder, "film.mkv")
        Run("ffmpeg", $"-v error -y -f lavfi -i testsrc=duration=6:size=160x120:rate=25 -i ""{lStream}"" -map 0 -map 1 -c:v libx264 -c:a copy ""{lMkv}""")
        File.Delete(lStream)
        ' The window lists the stream (audio stream 0, one video track before it) …
        Dim lAudio = Assert.Single(GetMediaAudioStreamInfo(lMkv))
        Assert.Contains("E-AC-3", lAudio.StreamInfo)
        Assert.Equal(1, lAudio.VideoCount)

        ' … and hands mkvextract the track number: stream number plus video tracks; config 7 = 5.1.
        Dim lDecoder As New clsAtmosFileDecoder
        Assert.True(Pump(lDecoder.DecodeFileAsync(lMkv, 0, "EAC3", lAudio.StreamNo + lAudio.VideoCount, lAudio.DialNorm, 7, 16)))
        Dim lPeak = Pump(lDecoder.GetMaxPeakVolumeAsync(lMkv))
        Assert.InRange(lPeak, -30D, 0D)

        Dim lConverter As New clsWavConverter With {.FixedChannelGain = 0}
        Dim lOutput = Pump(lConverter.CreateFinalOutputForDecodedWavs(lMkv, 0, lFolder, True, "5.1"))
        Assert.Equal("film.wav", Path.GetFileName(lOutput))
        Assert.Equal("pcm_s24le s32 6", Probe(Path.Combine(lFolder, "film.wav")))

        ' Mono WAVs of a height layout (7.1.2, config 15): one file per channel.
        Assert.True(Pump(lDecoder.DecodeFileAsync(lMkv, 0, "EAC3", lAudio.StreamNo + lAudio.VideoCount, lAudio.DialNorm, 15, 16)))
        Pump(lConverter.CreateFinalOutputForDecodedWavs(lMkv, 0, lFolder, False, "7.1.2"))
        Assert.Equal(10, Directory.GetFiles(lFolder, "film.*.wav").Length)
    End Sub

    <Fact>
    Public Sub DecodingATrueHDStreamFileKeepsTheFile()
        Dim lFolder = NewFolder("thd")
        Dim lStreams = {MakeAudio(Path.Combine(lFolder, "side a.thd"), 6, "truehd -strict -2", "-f truehd"),
                        MakeAudio(Path.Combine(lFolder, "side b.truehd"), 6, "truehd -strict -2", "-f truehd")}
        Dim lDecoder As New clsAtmosFileDecoder
        For Each lStream In lStreams
            Assert.True(Pump(lDecoder.DecodeFileAsync(lStream, 0, "TrueHD", 0, "", 7, 16)))
            Assert.InRange(Pump(lDecoder.GetMaxPeakVolumeAsync(lStream)), -30D, 0D)
            ' The stream is the user's own file: it stays where it was.
            Assert.True(File.Exists(lStream), lStream)
        Next
    End Sub

    <Fact>
    Public Sub DecodesTheTrueHDStreamOfAnMp4Video()
        ' The video track comes ahead of the TrueHD audio; the window hands over audio stream 0.
        Dim lFolder = NewFolder("mp4")
        Dim lStream = MakeAudio(Path.Combine(lFolder, "concert.thd"), 6, "truehd -strict -2", "-f truehd")
        Dim lMp4 = Path.Combine(lFolder, "concert.mp4")
        Run("ffmpeg", $"-v error -y -f lavfi -i testsrc=duration=6:size=160x120:rate=25 -i ""{lStream}"" -map 0 -map 1 -c:v libx264 -c:a copy -strict -2 ""{lMp4}""")
        Dim lDecoder As New clsAtmosFileDecoder
        Dim lErrors As New Concurrent.ConcurrentQueue(Of String)
        AddHandler lDecoder.DecodeError, Sub(e) lErrors.Enqueue(e)
        Assert.True(Pump(lDecoder.DecodeFileAsync(lMp4, 0, "TrueHD", 0, "", 7, 16)))
        Assert.Empty(lErrors)
        Assert.InRange(Pump(lDecoder.GetMaxPeakVolumeAsync(lMp4)), -30D, 0D)
    End Sub

    <Fact>
    Public Sub AutoGainAppliesTheGainTheWindowWorkedOutForTheFolder()
        ' The window hands over the finished gain (target minus the folder's loudest peak) in
        ' AutolGainTarget; the file's own peak must not be taken off again.
        Dim lFolder = NewFolder("gain")
        Dim lDecoded = MakeAudio(Path.Combine(VelsaVo.GetDecoderTempFolder(), "gain.wav"), 6)
        Dim lPeak = MaxVolume(lDecoded)
        Dim lConverter As New clsWavConverter With {.ApplyAutoGain = True, .AutolGainTarget = -6D, .FileMaxPeak = lPeak}
        Pump(lConverter.CreateFinalOutputForDecodedWavs(Path.Combine(lFolder, "gain.eac3"), 0, lFolder, True, "5.1"))
        Assert.InRange(MaxVolume(Path.Combine(lFolder, "gain.wav")), lPeak - 6.5D, lPeak - 5.5D)
    End Sub

    Private Shared Function MaxVolume(pFile As String) As Decimal
        Dim lOut = Run("ffmpeg", $"-hide_banner -i ""{pFile}"" -af volumedetect -f null -")
        Dim lAt = lOut.IndexOf("max_volume:") + "max_volume:".Length
        Return Decimal.Parse(lOut.Substring(lAt, lOut.IndexOf(" dB", lAt) - lAt).Trim, Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub ABadInputFileIsReportedAndNotDecoded()
        Dim lFolder = NewFolder("bad")
        Dim lBroken = Path.Combine(lFolder, "broken.eac3")
        File.WriteAllText(lBroken, "this is not an E-AC-3 stream")
        Dim lDecoder As New clsAtmosFileDecoder
        Dim lErrors As New Concurrent.ConcurrentQueue(Of String)
        AddHandler lDecoder.DecodeError, Sub(e) lErrors.Enqueue(e)

        Pump(lDecoder.DecodeFileAsync(lBroken, 0, "EAC3", 0, "", 7, 16))
        Assert.Contains("Atmos Decoder failed for: " & lBroken, lErrors)
        Assert.Equal(-100D, Pump(lDecoder.GetMaxPeakVolumeAsync(lBroken)))

        ' A type the decoder does not take is refused.
        Assert.False(Pump(lDecoder.DecodeFileAsync(Path.Combine(lFolder, "music.flac"), 0, "EAC3", 0, "", 7, 16)))
        Assert.Contains(lErrors, Function(e) e.StartsWith("File conversion Not supported"))
        ' The window does not list a file without an Atmos or E-AC-3 stream.
        Assert.Empty(GetMediaAudioStreamInfo(MakeAudio(Path.Combine(lFolder, "plain.wav"), 6)).Where(Function(s) s.StreamInfo.Contains("Atmos") Or s.StreamInfo.Contains("E-AC-3")))
    End Sub

End Class
