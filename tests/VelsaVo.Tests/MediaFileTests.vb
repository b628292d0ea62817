Imports VelsaVo.modUtils

''' <summary>
''' VelsaVo reading real media files that the tests make with Debian's ffmpeg and mkvmerge.
''' </summary>
Public Class MediaFileTests
    Implements IDisposable

    Private ReadOnly _Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "velsavo-" & Guid.NewGuid().ToString("N"))).FullName

    Private Sub Run(pTool As String, pArguments As String)
        Using p = Process.Start(New ProcessStartInfo(pTool, pArguments) With {.UseShellExecute = False, .WorkingDirectory = _Folder, .RedirectStandardOutput = True, .RedirectStandardError = True})
            p.StandardError.ReadToEndAsync()
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, pTool & " " & pArguments & " failed")
        End Using
    End Sub

    ''' <summary>Six seconds of a 440 Hz tone as 16-bit FLAC.</summary>
    Private Function MakeFlac(pName As String) As String
        Run("ffmpeg", "-v error -f lavfi -i sine=frequency=440:duration=6 -ac 2 -sample_fmt s16 """ & pName & """")
        Return Path.Combine(_Folder, pName)
    End Function

    <Fact>
    Public Sub MatroskaFileReadsChaptersAndTags()
        MakeFlac("audio.flac")
        File.WriteAllText(Path.Combine(_Folder, "chapters.txt"), "CHAPTER01=00:00:00.000" & vbLf & "CHAPTER01NAME=Intro" & vbLf & "CHAPTER02=00:00:03.000" & vbLf & "CHAPTER02NAME=Song" & vbLf)
        File.WriteAllText(Path.Combine(_Folder, "tags.xml"), "<Tags><Tag><Targets><TargetTypeValue>50</TargetTypeValue></Targets>" &
                          "<Simple><Name>ARTIST</Name><String>Band</String></Simple><Simple><Name>ALBUM</Name><String>Live</String></Simple>" &
                          "<Simple><Name>DATE_RECORDED</Name><String>1999</String></Simple></Tag></Tags>")
        Run("mkvmerge", "-q -o ""Band's \""Live\"" $1.mka"" --chapters chapters.txt --global-tags tags.xml audio.flac")

        Dim mkv As New MatroskaFile(New FileInfo(Path.Combine(_Folder, "Band's ""Live"" $1.mka")))
        Assert.True(mkv.GetMetadata())

        Assert.Equal("Band", mkv.Tags("ARTIST"))
        Assert.Equal("Live", mkv.Tags("ALBUM"))
        ' YEAR is filled from DATE_RECORDED when the file has none.
        Assert.Equal("1999", mkv.Tags("YEAR"))
        Assert.Equal({"Intro", "Song"}, mkv.Chapters.Select(Function(c) c.ChapterTags("Title")))
        Assert.Equal(3D, mkv.Chapters(1).StartTimeDec)
        Assert.InRange(mkv.Chapters(0).DurationDec, 2.99D, 3D)
        Assert.Equal(6000D, Math.Round(mkv.Duration))
    End Sub

    <Fact>
    Public Sub MediaInfoReadsAFlacFile()
        Dim flac = MakeFlac("Übung ♪.flac")

        Assert.Equal("00:06.000", GetMediaFileDurationInMMSS(flac))
        Assert.Equal("16", GetMediaAudioBitDepthOfStream(flac, 0))
        Using mi As New MediaInfo(flac)
            Assert.Equal("44100", mi.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name))
            Assert.Contains("Übung ♪.flac", mi.Inform())
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_Folder, True)
    End Sub
End Class
