' Runs ffprobe against a media file and turns its per-stream text output into
' AudioStreamProperties records for audio streams only. GetAudioMetadata drives the work:
' GetAudioStreamProperties takes the raw output from RunFFprobeAndGeAudioMetaData and walks it
' line by line between [STREAM] and [/STREAM] markers. It splits each key=value line with
' GetTagAndValue and fills the current record. Channel layout names are looked up in a table built
' in the constructor and rendered as short speaker labels. Finished records go into the
' AudioStreams list, which lives as long as the instance and is what callers receive.
Option Explicit On
Option Infer On
Imports System.IO
Imports System.Text


Public Class ffmpegMetadata

    ''' <summary>
    ''' Keyed by ffprobe's channel_layout name, which equals each entry's Name; lookups are exact
    ''' and case-sensitive.
    ''' </summary>
    Private ReadOnly ChannelMappingDict As New Dictionary(Of String, ChannelMap)
    ''' <summary>
    ''' Nothing in the class clears this list, so each GetAudioMetadata call on the same instance
    ''' adds to the streams it already holds.
    ''' </summary>
    Private ReadOnly AudioStreams As New List(Of AudioStreamProperties)


    Private Structure ChannelMap
        Friend NoOfChannels As Integer
        Friend Name As String
        Friend ChannelNames As List(Of String)

        Public Sub New(pNoOfChannels As Integer, pName As String, pChannelNames As List(Of String))
            Me.NoOfChannels = pNoOfChannels
            Me.Name = pName
            Me.ChannelNames = pChannelNames
        End Sub
    End Structure

    ''' <summary>
    ''' Dictionary.Add throws on a repeated key, so each layout name may appear only once in this
    ''' table.
    ''' </summary>
    Sub New()
        ChannelMappingDict.Add("mono", New ChannelMap(1, "mono", New List(Of String) From {"FC"}))
        ChannelMappingDict.Add("stereo", New ChannelMap(2, "stereo", New List(Of String) From {"FL", "FR"}))
        ChannelMappingDict.Add("3.0", New ChannelMap(2, "3.0", New List(Of String) From {"FL", "FR", "FC"}))
        ChannelMappingDict.Add("3.0(back)", New ChannelMap(2, "3.0(back)", New List(Of String) From {"FL", "FR", "BC"}))
        ChannelMappingDict.Add("quad", New ChannelMap(4, "quad", New List(Of String) From {"FL", "FR", "BL", "BR"}))
        ChannelMappingDict.Add("quad(side)", New ChannelMap(4, "quad(side)", New List(Of String) From {"FL", "FR", "SL", "SR"}))
        ChannelMappingDict.Add("5.0", New ChannelMap(5, "5.0", New List(Of String) From {"FL", "FR", "FC", "BL", "BR"}))
        ChannelMappingDict.Add("5.0(side)", New ChannelMap(5, "5.0(side)", New List(Of String) From {"FL", "FR", "FC", "SL", "SR"}))
        ChannelMappingDict.Add("5.1", New ChannelMap(6, "5.1", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR"}))
        ChannelMappingDict.Add("5.1(side)", New ChannelMap(6, "5.1(side)", New List(Of String) From {"FL", "FR", "FC", "LFE", "SL", "SR"}))
        ChannelMappingDict.Add("7.0", New ChannelMap(7, "7.0", New List(Of String) From {"FL", "FR", "FC", "BL", "BR", "SL", "SR"}))
        ChannelMappingDict.Add("7.1", New ChannelMap(8, "7.1", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR"}))
        ChannelMappingDict.Add("5.1.2", New ChannelMap(8, "5.1.2", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR"}))
        ChannelMappingDict.Add("5.1.4", New ChannelMap(10, "5.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("7.1.4", New ChannelMap(12, "7.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("9.1.4", New ChannelMap(14, "9.1.4", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TBL", "TBR"}))
        ChannelMappingDict.Add("9.1.6", New ChannelMap(16, "9.1.6", New List(Of String) From {"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"}))
    End Sub


    ''' <summary>
    ''' Raised only when starting or reading ffprobe fails; parsing errors are not reported through
    ''' it.
    ''' </summary>
    Public Event ErrorEvent(pErrorMsg As String)

    ''' <summary>
    ''' Returns the same list instance on every call, so a caller holding an earlier result also
    ''' sees later additions.
    ''' </summary>
    Public Function GetAudioMetadata(pFileName As String) As List(Of AudioStreamProperties)
        GetAudioStreamProperties(pFileName)
        Return AudioStreams
    End Function

    Private Function RunFFprobeAndGeAudioMetaData(pFileName As String) As String
        Dim rString$ = ""
        Try
            ' ffprobe.exe is expected in the application's base directory; both streams are
            ' decoded as UTF-8 so non-ASCII text in the output reads back correctly.
            Dim psi = New ProcessStartInfo() With {
                    .FileName = """" & Path.Combine(AppContext.BaseDirectory, "ffprobe.exe") & """",
                    .CreateNoWindow = True,
                    .UseShellExecute = False,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True,
                    .StandardErrorEncoding = Encoding.UTF8,
                    .StandardOutputEncoding = Encoding.UTF8
                }
            ' ArgumentList quotes each entry, so a file name containing spaces reaches ffprobe as
            ' a single argument.
            psi.ArgumentList.Add("-hide_banner")
            psi.ArgumentList.Add("-show_streams")
            psi.ArgumentList.Add("-i")
            psi.ArgumentList.Add(pFileName)
            Using p As New Process()
                p.StartInfo = psi.ForMono()
                p.Start()
                ' Stderr is read asynchronously and no handler is attached, so its lines are
                ' dropped, but ffprobe cannot stall on a full stderr pipe while stdout is read to
                ' the end; ReadToEnd comes before WaitForExit for the same reason.
                p.BeginErrorReadLine()
                rString = p.StandardOutput.ReadToEnd
                p.WaitForExit()
            End Using
        Catch ex As Exception
            ' After a failure the empty string is returned, which the parser treats as a file with
            ' no streams.
            RaiseEvent ErrorEvent("Error running external program: ffprobe.exe" & " " & ex.Message)
        End Try
        Return rString
    End Function


    Private Function GetAudioStreamProperties(pFileName As String)
        Dim currentStream As AudioStreamProperties = Nothing
        Dim currentLine As String
        ' Splits on line feeds (ffprobe ends lines with LF on Linux, CRLF on Windows); Trim drops a CR.
        Dim probeOut = RunFFprobeAndGeAudioMetaData(pFileName).Split(vbLf)
        ' True only while inside a [STREAM] block that has not yet been found to be non-audio.
        Dim isAudioStream As Boolean = False
        For i = 0 To probeOut.Length - 1
            currentLine = probeOut(i).Trim()
            'End of Audio Stream found
            If currentLine.StartsWith("[/STREAM]") Then
                ' A non-audio block leaves currentStream as Nothing, so nothing is added for it.
                If currentStream IsNot Nothing Then
                    isAudioStream = False
                    AudioStreams.Add(currentStream)
                End If
            ElseIf currentLine.StartsWith("[STREAM]") Then
                isAudioStream = True
                currentStream = New AudioStreamProperties()
            End If

            If isAudioStream Then
                ' The [STREAM] marker line itself has no '=', so it yields an empty tag and falls
                ' through to Case Else.
                Dim property1 = GetTagAndValue(currentLine)
                ' Any conversion error is swallowed, leaving that field at its previous value, and
                ' parsing continues with the next line.
                Try
                    Select Case property1.tag
                        Case "codec_type"
                            ' Dropping the record here discards fields already read for this
                            ' block, and later lines are skipped until the next [STREAM].
                            If property1.value <> "audio" Then
                                isAudioStream = False
                                currentStream = Nothing
                            End If
                        Case "index"
                            currentStream.Index = GetInt(property1.value)
                        Case "codec_name"
                            currentStream.Codec = property1.value
                        Case "sample_rate"
                            currentStream.SamplingRate = GetInt(property1.value)
                        Case "sample_fmt"
                            ' Both sample_fmt and bits_per_raw_sample write Bitdepth, and
                            ' whichever line comes later in the block wins.
                            currentStream.Bitdepth = GetGetDitDepth(property1.value)
                        Case "channels"
                            currentStream.Channels = GetInt(property1.value)
                        Case "channel_layout"
                            currentStream.ChannelLayoutName = property1.value
                            currentStream.ChannelLayoutChannels = GetChannelLayoutChannels(property1.value)
                        Case "bits_per_raw_sample"
                            currentStream.Bitdepth = GetInt(property1.value)
                        Case "duration"
                            currentStream.Duration = CType(GetDouble(property1.value), Decimal)
                        Case Else

                    End Select
                Catch ex As Exception
                End Try
            End If
        Next
    End Function

    Private Function GetTagAndValue(sIn As String) As (tag As String, value As String)
        ' A value that itself contains '=' gives more than two parts and the line is ignored, e.g.
        ' 'TAG:comment=a=b' returns an empty tag and value.
        Dim parts() = sIn.Split("=")
        If parts.Length <> 2 Then
            Return ("", "")
        End If
        Return (parts(0).Trim(), parts(1).Trim())
    End Function


    ''' <summary>
    ''' The format name is matched by substring, so 's16' and planar 's16p' both give 16, 's32p'
    ''' gives 32, and float formats such as 'fltp' give 0.
    ''' </summary>
    Private Function GetGetDitDepth(pBitsInfo) As Integer
        If pBitsInfo.contains("s16") Then
            Return 16
        ElseIf pBitsInfo.contains("s32") Then
            Return 32
        Else
            Return 0
        End If
    End Function

    Private Function GetChannelLayoutChannels(channel_layout As String) As String
        ' A layout not in the table, such as '6.1', returns this fixed text instead of speaker
        ' labels.
        If ChannelMappingDict.ContainsKey(channel_layout) Then
            Return TranslateChannelNamesToUserDefined(ChannelMappingDict(channel_layout).ChannelNames)
        Else
            Return "Unknown Channel map"
        End If
    End Function

    ''' <summary>
    ''' Builds a space-separated label string, e.g. the 5.1 list FL FR FC LFE BL BR becomes 'L R C
    ''' LFE Lb Rb'.
    ''' </summary>
    Private Function TranslateChannelNamesToUserDefined(pInputChannelNames As List(Of String)) As String
        Dim rChannelNames As String = ""
        Dim translatedChannelName As String = ""

        For Each chn In pInputChannelNames
            If chn.StartsWith("F") Then
                ' Removes every 'F', so FL, FR and FC become L, R and C; LFE does not start with F
                ' and is kept unchanged by the final Else.
                translatedChannelName = chn.Replace("F", "")
            ElseIf chn.StartsWith("S") Then
                If chn = "SL" Then
                    translatedChannelName = "Ls"
                ElseIf chn = "SR" Then
                    translatedChannelName = "Rs"
                End If
            ElseIf chn.StartsWith("B") Then
                If chn = "BL" Then
                    translatedChannelName = "Lb"
                ElseIf chn = "BR" Then
                    translatedChannelName = "Rb"
                Else
                    ' Back centre BC is kept unchanged.
                    translatedChannelName = chn
                End If
            ElseIf chn.StartsWith("T") Then
                ' Height channels keep a capital T and lower the rest, e.g. TFL becomes Tfl and
                ' TBR becomes Tbr.
                translatedChannelName = "T" & chn.Substring(1).ToLower()
            Else
                translatedChannelName = chn
            End If
            ' Replacing the whole name with the translation yields just translatedChannelName; the
            ' leading space before the first label is removed by Trim below.
            rChannelNames = rChannelNames & " " & chn.Replace(chn, translatedChannelName)
        Next
        Return rChannelNames.Trim()
    End Function

End Class
