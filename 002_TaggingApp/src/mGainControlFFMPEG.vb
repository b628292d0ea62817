Imports System.Globalization
Imports System.IO

''' <summary>
''' Per-channel gain with ffmpeg for the channel volume screen.
''' </summary>
Public Module mGainControlFFMPEG

    ''' <summary>
    ''' Applies the gains in pGainTargets ("1p1.50 2p-3.00 …": channel number from 1, "p", gain in
    ''' dB) to pFileName into pOutputFileName (pFileName itself for in place), keeping its channel
    ''' layout, rate, bit depth and tags. Channels not listed keep their level; when every gain is 0
    ''' the source is only copied to pOutputFileName (left as it is in place). Errors are added to pErrors and give False.
    ''' </summary>
    Public Function IntelligentGain(pGainTargets As String, pFileName As String, pFFmpegPath As String, pErrors As List(Of String), pOutputFileName As String) As Boolean
        Dim lGains As New Dictionary(Of Integer, Double)
        For Each lTarget In pGainTargets.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim lParts = lTarget.Split("p"c)
            Dim lChannel As Integer
            Dim lGain As Double
            If lParts.Length = 2 AndAlso Integer.TryParse(lParts(0), lChannel) AndAlso
               Double.TryParse(lParts(1), NumberStyles.Float, CultureInfo.InvariantCulture, lGain) Then
                lGains(lChannel) = lGain
            Else
                pErrors.Add("Invalid gain target: " & lTarget)
                Return False
            End If
        Next
        If lGains.Values.All(Function(g) g = 0) Then
            ' Nothing to change: an output elsewhere is the source's copy (the limiter then works on it).
            Try
                If pOutputFileName <> pFileName Then File.Copy(pFileName, pOutputFileName, True)
            Catch ex As Exception
                pErrors.Add(ex.Message)
                Return False
            End Try
            Return True
        End If
        If Not File.Exists(pFileName) Then
            pErrors.Add("File not found: " & pFileName)
            Return False
        End If

        Dim lProbe As String = RunTool(Path.Combine(Path.GetDirectoryName(pFFmpegPath), "ffprobe.exe"),
                                       "-v error -select_streams a:0 -show_entries stream=channels,channel_layout,bits_per_raw_sample,bits_per_sample -of default=noprint_wrappers=1 """ & pFileName & """", Nothing)
        Dim lChannels As Integer = 0
        Dim lLayout As String = ""
        Dim lBits As Integer = 0
        For Each lLine In lProbe.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim kv = lLine.Split({"="c}, 2)
            If kv.Length <> 2 Then Continue For
            Select Case kv(0)
                Case "channels" : Integer.TryParse(kv(1), lChannels)
                Case "channel_layout" : If kv(1) <> "unknown" Then lLayout = kv(1)
                Case "bits_per_raw_sample", "bits_per_sample"
                    Dim b As Integer
                    If Integer.TryParse(kv(1), b) AndAlso b > lBits Then lBits = b
            End Select
        Next
        If lChannels = 0 Then
            pErrors.Add("No audio stream found: " & pFileName)
            Return False
        End If

        ' Gain in dB to a linear factor: 20*log10(f) = dB.
        Dim lPan As New List(Of String)
        For i As Integer = 0 To lChannels - 1
            Dim lGain As Double = 0
            lGains.TryGetValue(i + 1, lGain)
            lPan.Add("c" & i & "=" & Math.Pow(10, lGain / 20).ToString("0.000000", CultureInfo.InvariantCulture) & "*c" & i)
        Next
        Dim lFilter As String = "pan=" & If(lLayout <> "", lLayout, lChannels & "c") & "|" & String.Join("|", lPan)

        Dim lExt As String = Path.GetExtension(pFileName).ToLower
        Dim lCodec As String
        If lExt = ".wav" OrElse lExt = ".w64" Then
            lCodec = If(lBits > 16, If(lBits > 24, "-c:a pcm_s32le", "-c:a pcm_s24le"), "-c:a pcm_s16le")
        Else
            lCodec = If(lBits > 16, "-c:a flac -sample_fmt s32 -bits_per_raw_sample 24", "-c:a flac -sample_fmt s16") &
                     If(lExt = ".flac", " -map 0:v? -c:v copy", "")
        End If
        Dim lTemp As String = Path.Combine(Path.GetDirectoryName(pFileName), Path.GetFileNameWithoutExtension(pFileName) & "-gain" & lExt)
        Dim lErrorText As New System.Text.StringBuilder
        Dim lExitCode As Integer = -1
        RunTool(pFFmpegPath, "-hide_banner -y -i """ & pFileName & """ -map 0:a:0 -map_metadata 0 -af """ & lFilter & """ " & lCodec & " """ & lTemp & """", lErrorText, lExitCode)

        If lExitCode <> 0 OrElse Not File.Exists(lTemp) OrElse New FileInfo(lTemp).Length = 0 Then
            pErrors.Add("ffmpeg failed on " & pFileName & ": " & lErrorText.ToString.Trim)
            Return False
        End If
        Try
            File.Delete(pOutputFileName)
            File.Move(lTemp, pOutputFileName)
        Catch ex As Exception
            pErrors.Add(ex.Message)
            Return False
        End Try
        Return True
    End Function

    Private Function RunTool(pExe As String, pArguments As String, pErrorText As System.Text.StringBuilder, Optional ByRef pExitCode As Integer = 0) As String
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.FileName = pExe
                lProcess.StartInfo.Arguments = pArguments
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                AddHandler lProcess.ErrorDataReceived, Sub(s, e)
                                                           If e.Data IsNot Nothing AndAlso pErrorText IsNot Nothing AndAlso e.Data.Contains("rror") Then
                                                               SyncLock pErrorText
                                                                   pErrorText.AppendLine(e.Data)
                                                               End SyncLock
                                                           End If
                                                       End Sub
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                Dim lOutput As String = lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
                pExitCode = lProcess.ExitCode
                Return lOutput
            End Using
        Catch ex As Exception
            If pErrorText IsNot Nothing Then pErrorText.AppendLine(pExe & ": " & ex.Message)
            Return ""
        End Try
    End Function
End Module
