''' <summary>MPEG-H Decoder (frmMPEGHDecoderQueue, utrlMPEGHDecodeProgress, the decoder stand-in).</summary>
Public Class MPEGHDecoderTests
    Inherits AudioTestMedia

    ''' <summary>A 5.1 .m4a (AAC: ffmpeg writes no MPEG-H, the decoder stand-in decodes what ffmpeg reads).</summary>
    Private Function MakeM4a(pName As String) As String
        Dim lFlac = MakeNoise(pName & ".flac", 6, 3, "-ar 48000")
        Dim lM4a = Path.Combine(Folder, pName & ".m4a")
        Run("ffmpeg", $"-v error -y -i ""{lFlac}"" -c:a aac -b:a 384k -metadata title=""{pName}"" -metadata artist=Band ""{lM4a}""")
        File.Delete(lFlac)
        Return lM4a
    End Function

    <Fact>
    Public Sub QueueDecodesEachFileToFlacInTheLayoutFolder()
        OnUiThread(Sub()
            Dim lFiles = {MakeM4a("one"), MakeM4a("two")}
            Using lQueue As New frmMPEGHDecoderQueue
                lQueue.Show()
                For Each lFile In lFiles
                    Assert.True(lQueue.LoadDecodeJobToQueue(lFile, 0, "Source Sub-folder", -31, VelsaVo.modUtils.GetDecoderTempFolder(), "5.1", True))
                Next
                lQueue.btnStart.PerformClick()
                PumpUntil(Function() lQueue.Label1.Text = "Queue Completed", 120)
                Assert.Equal("Queue Completed", lQueue.Label1.Text)
            End Using

            For Each lName In {"one", "two"}
                Dim lOut = Path.Combine(Folder, "5.1", lName & ".flac")
                Assert.Equal("6", Probe(lOut, "stream=channels"))
                Assert.Equal("48000", Probe(lOut, "stream=sample_rate"))
                Assert.InRange(Seconds(lOut), 2.9, 3.1)
                ' Tags come over from the source file.
                Assert.Equal(lName, Probe(lOut, "format_tags=TITLE"))
            Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub LayoutsOtherThanQuad51And71StayWav()
        OnUiThread(Sub()
            Dim lFile = MakeM4a("height")
            Using lJob As New utrlMPEGHDecodeProgress
                lJob.DecoderSettings(lFile, 0, "Same as Source", -24, VelsaVo.modUtils.GetDecoderTempFolder(), "5.1.4", True)
                Assert.True(Done(lJob.RunDecoding()))
            End Using
            Dim lOut = Path.Combine(Folder, "height.wav")
            Assert.Equal("10", Probe(lOut, "stream=channels"))
            Assert.False(File.Exists(Path.ChangeExtension(lOut, ".flac")))
                   End Sub)
    End Sub
End Class
