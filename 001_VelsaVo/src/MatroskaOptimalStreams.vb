''' <summary>
''' Builds, but does not run, a command line that remuxes one media file into a Matroska file
''' keeping a chosen set of tracks. ProcessInputFileStreams first has GetMediaStreamInfo read the
''' file with MediaInfo into the stream lists and _VideoStream. It then lets GetBestAudioStream and
''' GetBestSubtitleStream append their picks to _BestStreams, and makes two passes over those picks
''' to write the track-selection options and then the per-track options. Nothing resets these
''' fields, so a second call on one instance starts with the picks from the first.
''' </summary>
Public Class MatroskaOptimalStreams
    Private _ListOfAudioStreams As List(Of AudioStream)
    Private _ListOfSubtitleStreams As List(Of SubtitleStream)
    Private _VideoStream As VideoStream = Nothing
    ''' <summary>
    ''' Declared without a type, so it is an Object and calls on it bind late; it holds the picked
    ''' tracks in the order the pickers add them.
    ''' </summary>
    Private _BestStreams = New List(Of MatroskStream)
    ''' <summary>
    ''' Set by the first pass over _BestStreams when any subtitle was picked; it decides between
    ''' --no-subtitles and --subtitle-tracks.
    ''' </summary>
    Private _BestSubTitlesFound As Boolean = False

    ''' <summary>
    ''' pOutputFile is used as a folder: the output name is joined to it.
    ''' </summary>
    Public Function ProcessInputFileStreams(ByVal pInputFile As System.IO.FileInfo, ByVal pOutputFile As String) As String
        Dim strInputFile As String = pInputFile.FullName
        ' Example: input "Some.Show.S01.avi" drops ".avi" and turns the other dots into spaces,
        ' giving "Some Show S01.mkv" in the output folder.
        Dim strOutputFile As String = System.IO.Path.Combine(pOutputFile, pInputFile.Name.Replace(pInputFile.Extension, "").Replace(".", " ") & ".mkv")

        GetMediaStreamInfo(strInputFile)
        ' This needs both lists to be assigned. GetMediaStreamInfo passes on any exception, so
        ' both lists are set when it returns.
        If _ListOfAudioStreams.Count > 0 Then
            GetBestAudioStream()
        End If

        If _ListOfSubtitleStreams.Count > 0 Then
            GetBestSubtitleStream()
        End If


        ' The command starts with the quoted executable path and the quoted output path given to
        ' -o.
        Dim strCommand As String = """C:\Program Files\Music Media Helper 8\mkvmerge.exe"" -o """ & strOutputFile & """"
        Dim strSubtitleTracks As String = ""

        ' The first pass writes track selection. Subtitle numbers are joined with commas, so picks
        ' 2 and 4 give "2,4". If no audio was picked, no --audio-tracks option is written.
        For Each objStream As MatroskStream In _BestStreams
            Select Case objStream.StreamType
                Case "Audio"
                    strCommand &= " --audio-tracks " & objStream.StreamNo
                Case "Subtitle"
                    strSubtitleTracks &= If(strSubtitleTracks = "", "", ",") & objStream.StreamNo
                    _BestSubTitlesFound = True
            End Select
        Next
        If _BestSubTitlesFound = False Then
            strCommand &= " --no-subtitles"
        Else
            strCommand &= " --subtitle-tracks " & strSubtitleTracks
        End If
        If _VideoStream IsNot Nothing Then
            ' For video track 0 with language "en" this writes "0:en" inside quotes.
            strCommand &= " --language " & QuoteArgument(_VideoStream.StreamNo & ":" & _VideoStream.Language)
            ' Nothing follows the colon, so the video track is given an empty name.
            strCommand &= " --track-name " & _VideoStream.StreamNo & ":"
            ' DisplayDimensions holds width and height joined by "x", as in 1920x1080.
            strCommand &= " --display-dimensions " & _VideoStream.StreamNo & ":" & _VideoStream.DisplayDimensions
        Else
            strCommand &= " --no-video"
        End If

        ' The second pass writes per-track options. They must come before the input file on the
        ' last line, because the tool applies options to the file that follows them.
        For Each objStream As MatroskStream In _BestStreams
            Select Case objStream.StreamType
                Case "Audio"
                    strCommand &= " --language " & QuoteArgument(objStream.StreamNo & ":" & objStream.Language)
                    strCommand &= " --track-name " & QuoteArgument(objStream.StreamNo & ":" & objStream.Title)
                    ' Both pickers set ForcedStream to 1, so every picked track gets the forced
                    ' flag.
                    If objStream.ForcedStream <> 0 Then
                        strCommand &= " --forced-display-flag " & objStream.StreamNo & ":yes"
                    End If
                Case "Subtitle"
                    ' Each picked subtitle track is read as UTF-8 text.
                    strCommand &= " --sub-charset " & objStream.StreamNo & ":UTF-8"
                    strCommand &= " --language " & QuoteArgument(objStream.StreamNo & ":" & objStream.Language)
                    strCommand &= " --track-name " & QuoteArgument(objStream.StreamNo & ":" & objStream.Title)
                    If objStream.ForcedStream <> 0 Then
                        strCommand &= " --forced-display-flag " & objStream.StreamNo & ":yes"
                    End If
            End Select
        Next

        ' The input file comes last, followed by an empty quoted title for the output.
        strCommand &= " """ & strInputFile & """  --title """""


        ProcessInputFileStreams = strCommand
    End Function
    ''' <summary>
    ''' Wraps a value in double quotes using the Windows argument rules. A run of backslashes stays
    ''' as it is unless a quote or the end of the value follows it. Example: a\"b becomes "a\\\"b"
    ''' and C:\ becomes "C:\\".
    ''' </summary>
    Private Shared Function QuoteArgument(ByVal pValue As String) As String
        If pValue Is Nothing Then pValue = ""
        Dim objResult As New System.Text.StringBuilder("""")
        Dim intBackslashes As Integer = 0
        For Each chrValue As Char In pValue
            If chrValue = "\"c Then
                intBackslashes += 1
            ElseIf chrValue = """"c Then
                ' A quote after n backslashes needs 2n+1 backslashes, so the backslashes stay
                ' literal and the quote is escaped.
                objResult.Append("\"c, intBackslashes * 2 + 1)
                intBackslashes = 0
                objResult.Append(chrValue)
            Else
                objResult.Append("\"c, intBackslashes)
                intBackslashes = 0
                objResult.Append(chrValue)
            End If
        Next
        ' Trailing backslashes are doubled so they do not escape the closing quote.
        objResult.Append("\"c, intBackslashes * 2)
        objResult.Append(""""c)
        Return objResult.ToString()
    End Function
    ''' <summary>
    ''' _VideoStream is set only when exactly one video stream is reported. The stream lists are
    ''' assigned only after each loop finishes.
    ''' </summary>
    Private Function GetMediaStreamInfo(ByVal pMusicFile As String) As Boolean

        Dim objAudioStreams As New List(Of AudioStream)
        Dim objSubtitleStreams As New List(Of SubtitleStream)
        Try
            Using DLLMediaInfo As New MediaInfo(pMusicFile)

                ' Each count comes from the StreamCount field of the first stream of that kind.
                Dim intVideoStreamCount As Integer = GetInt(DLLMediaInfo.Get_(StreamKind.Visual, 0, "StreamCount", InfoKind.Text, InfoKind.Name))
                Dim intAudioStreamCount As Integer = GetInt(DLLMediaInfo.Get_(StreamKind.Audio, 0, "StreamCount", InfoKind.Text, InfoKind.Name))
                Dim intSubtitleStreamCount As Integer = GetInt(DLLMediaInfo.Get_(StreamKind.Text, 0, "StreamCount", InfoKind.Text, InfoKind.Name))

                If intVideoStreamCount = 1 Then
                    Dim objVideoStream As New VideoStream
                    ' The MediaInfo ID is shifted down by one, so ID 1 becomes track 0, the number
                    ' written into the command.
                    objVideoStream.StreamNo = GetInt(DLLMediaInfo.Get_(StreamKind.Visual, 0, "ID", InfoKind.Text, InfoKind.Name)) - 1
                    objVideoStream.Language = GetString(DLLMediaInfo.Get_(StreamKind.Visual, 0, "Language", InfoKind.Text, InfoKind.Name))
                    objVideoStream.DisplayDimensions = DLLMediaInfo.Get_(StreamKind.Visual, 0, "Width", InfoKind.Text, InfoKind.Name) & "x" & DLLMediaInfo.Get_(StreamKind.Visual, 0, "Height", InfoKind.Text, InfoKind.Name)
                    _VideoStream = objVideoStream
                End If

                ' c is MediaInfo's zero-based index within the stream kind, which is not the same
                ' as StreamNo.
                For c = 0 To intAudioStreamCount - 1
                    Dim objAudioStream As New AudioStream
                    objAudioStream.StreamNo = GetInt(DLLMediaInfo.Get_(StreamKind.Audio, c, "ID", InfoKind.Text, InfoKind.Name)) - 1
                    objAudioStream.CodecID = GetString(DLLMediaInfo.Get_(StreamKind.Audio, c, "CodecID", InfoKind.Text, InfoKind.Name))
                    objAudioStream.Format = DLLMediaInfo.Get_(StreamKind.Audio, c, "Format_Commercial", InfoKind.Text, InfoKind.Name)
                    objAudioStream.Channels = GetInt(DLLMediaInfo.Get_(StreamKind.Audio, c, "Channels", InfoKind.Text, InfoKind.Name))
                    objAudioStream.Language = GetString(DLLMediaInfo.Get_(StreamKind.Audio, c, "Language", InfoKind.Text, InfoKind.Name))
                    objAudioStream.DefaultStream = GetInt(DLLMediaInfo.Get_(StreamKind.Audio, c, "Default", InfoKind.Text, InfoKind.Name))
                    objAudioStream.ForcedStream = GetInt(DLLMediaInfo.Get_(StreamKind.Audio, c, "Default", InfoKind.Text, InfoKind.Name))
                    ' Every stream gets Priority 100; nothing shown here reads it.
                    objAudioStream.Priority = 100
                    objAudioStreams.Add(objAudioStream)
                Next
                _ListOfAudioStreams = objAudioStreams
                For c = 0 To intSubtitleStreamCount - 1
                    Dim objSubtitleStream As New SubtitleStream
                    objSubtitleStream.StreamNo = GetInt(DLLMediaInfo.Get_(StreamKind.Text, c, "ID", InfoKind.Text, InfoKind.Name)) - 1
                    objSubtitleStream.CodecID = GetString(DLLMediaInfo.Get_(StreamKind.Text, c, "CodecID", InfoKind.Text, InfoKind.Name))
                    objSubtitleStream.Title = DLLMediaInfo.Get_(StreamKind.Text, c, "Title", InfoKind.Text, InfoKind.Name)
                    objSubtitleStream.Language = GetString(DLLMediaInfo.Get_(StreamKind.Text, c, "Language", InfoKind.Text, InfoKind.Name))
                    objSubtitleStream.DefaultStream = GetInt(DLLMediaInfo.Get_(StreamKind.Text, c, "Default", InfoKind.Text, InfoKind.Name))
                    objSubtitleStream.ForcedStream = GetInt(DLLMediaInfo.Get_(StreamKind.Text, c, "Forced", InfoKind.Text, InfoKind.Name))
                    objSubtitleStream.Priority = 100
                    objSubtitleStreams.Add(objSubtitleStream)
                Next
                _ListOfSubtitleStreams = objSubtitleStreams
            End Using


        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function GetBestAudioStream() As Boolean
        Dim objNewAudioStreams As New List(Of AudioStream)

        ' Find returns the first match in list order. The Like test is a wildcard match on the
        ' commercial format name, and the language must equal "en" exactly.
        Dim objStream = _ListOfAudioStreams.Find(Function(x) x.Format Like "*Atmos*" And x.Language = "en")
        If objStream IsNot Nothing Then
            _BestStreams.Add(New MatroskStream With {.StreamNo = objStream.StreamNo, .StreamType = "Audio", .Title = "Atmos", .Language = objStream.Language, .DefaultStream = objStream.DefaultStream, .ForcedStream = 1})
            Return True
        Else
            ' This pattern has no wildcards, so it matches only a format that is exactly "DTS".
            ' Only one audio track is ever added: Atmos first, otherwise DTS.
            objStream = _ListOfAudioStreams.Find(Function(x) x.Format Like "DTS" And x.Language = "en")
            If objStream IsNot Nothing Then
                _BestStreams.Add(New MatroskStream With {.StreamNo = objStream.StreamNo, .StreamType = "Audio", .Title = "DTS", .Language = objStream.Language, .DefaultStream = objStream.DefaultStream, .ForcedStream = 1})
            End If
            ' Returns True even when neither Atmos nor DTS English audio exists, in which case
            ' nothing is added.
            Return True
        End If
    End Function
    Private Function GetBestSubtitleStream() As Boolean
        Dim objNewSubtitleStreams As New List(Of SubtitleStream)
        ' The first pick is the first English stream whose Forced field is 1.
        Dim objStream = _ListOfSubtitleStreams.Find(Function(x) x.ForcedStream = 1 And x.Language = "en")
        If objStream IsNot Nothing Then
            _BestStreams.Add(New MatroskStream With {.StreamNo = objStream.StreamNo, .Language = objStream.Language, .StreamType = "Subtitle", .Title = objStream.Title, .DefaultStream = objStream.DefaultStream, .ForcedStream = 1})
        End If
        ' This test runs independently of the first one. If one stream passes both tests it is
        ' added twice, and its number appears twice in the subtitle track list.
        objStream = _ListOfSubtitleStreams.Find(Function(x) x.Title.ToLower Like "*forced*" And x.Language = "en")
        If objStream IsNot Nothing Then
            _BestStreams.Add(New MatroskStream With {.StreamNo = objStream.StreamNo, .Language = objStream.Language, .StreamType = "Subtitle", .Title = objStream.Title, .DefaultStream = objStream.DefaultStream, .ForcedStream = 1})
        End If
        Return True

    End Function
End Class

''' <summary>
''' One picked track as the command builder uses it; StreamType is "Audio" or "Subtitle", which
''' selects the options written for it.
''' </summary>
Public Class MatroskStream
    Public StreamNo As Integer
    Public StreamType As String
    Public Title As String
    Public Language As String
    Public DefaultStream As Integer
    Public ForcedStream As Integer
End Class

''' <summary>
''' Filled only when the file has exactly one video stream.
''' </summary>
Public Class VideoStream
    Public StreamNo As Integer
    Public Language As String
    Public DisplayDimensions As String
End Class
''' <summary>
''' One audio stream as read from MediaInfo; StreamNo is the ID minus one.
''' </summary>
Public Class AudioStream
    Public StreamNo As Integer
    Public CodecID As String
    Public Format As String
    Public Language As String
    Public Channels As Integer
    Public DefaultStream As Integer
    Public ForcedStream As Integer
    Public Priority As Integer
End Class
''' <summary>
''' One text stream as read from MediaInfo; ForcedStream comes from the Forced field.
''' </summary>
Public Class SubtitleStream
    Public StreamNo As Integer
    Public CodecID As String
    Public Title As String
    Public Language As String
    Public DefaultStream As Integer
    Public ForcedStream As Integer
    Public Priority As Integer
End Class
