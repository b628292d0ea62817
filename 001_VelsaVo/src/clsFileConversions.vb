' Converts or extracts one audio stream of a media file into a chosen format by building a command
' line for ffmpeg, mkvextract or MP4Box and running it through a MatroskaHelper, then reads tags
' and duration into a new DataRow handed to the caller. UIDataTable must be set before any
' conversion, because the result row is created from it. ProcessFileConversion chooses the tool
' and arguments from the output mode, source extension, codec and bit depth, deletes any old
' output, runs the tool, renames .mp4 to .m4a in M4A mode, and then calls AddFileAndTagsToGrid.
' Failures are reported through ErrorEvent rather than thrown.
Imports VelsaVo.modUtils
Imports System.IO
Imports System.IO.Path


Public Class clsFileConversions
    ''' <summary>
    ''' Single runner used for every external tool call that ProcessFileConversion makes.
    ''' </summary>
    Private WithEvents oMatroskaHelper As MatroskaHelper = New MatroskaHelper()
    Public Event ErrorEvent(pErrorMsg As String)
    Public Event ProgressChanged(pProgress As Integer)
    Public Event IncrementProgress()

    ''' <summary>
    ''' Raised once per finished conversion with a row made by NewRow but not added to the table
    ''' here, so the handler decides what to do with it.
    ''' </summary>
    Public Event AddNewRow(pRow As DataRow)

    ''' <summary>
    ''' If this is still Nothing when a conversion finishes, NewRow throws, and the outer Catch in
    ''' ProcessFileConversion reports that through ErrorEvent.
    ''' </summary>
    Dim _UIDataTable As DataTable = Nothing
    Dim _CancelProcess As Boolean = False
    ''' <summary>
    ''' SelectedStream is an index among audio streams only, as used in ffmpeg's "-map 0:a:N". In
    ''' M4A/MP4 mode StreamType must not be Nothing, because ToUpper is called on it.
    ''' </summary>
    Public Structure FileToProcess
        Public FullFileName As String
        Public SelectedStream As Integer
        Public NoOfChapters As Integer
        Public BitDepth As String
        Public StreamType As String
    End Structure

    Public WriteOnly Property UIDataTable() As DataTable
        Set(ByVal value As DataTable)
            _UIDataTable = value
        End Set
    End Property

    Public WriteOnly Property CancelProcess() As Boolean
        Set(ByVal value As Boolean)
            _CancelProcess = value
        End Set
    End Property

    ''' <summary>
    ''' pTagInputFileName picks the tag source: "MKV" gives an empty tag object, any other non-empty
    ''' value is a path to read tags from (the source file), and empty reads tags from pFileName
    ''' itself.
    ''' </summary>
    Private Sub AddFileAndTagsToGrid(pFileName As String, Optional pTagInputFileName As String = "")
        Dim oTagging As New clsTagging
        Dim oTrackTags As clsAlbumTrackTags


        Dim oFileinfo As New IO.FileInfo(pFileName)
        Dim vFileName As String = oFileinfo.Name
        If pTagInputFileName = "MKV" Then
            oTrackTags = New clsAlbumTrackTags
        ElseIf pTagInputFileName <> "" Then
            oTrackTags = oTagging.GetMusicFileTags(pTagInputFileName)
        Else
            oTrackTags = oTagging.GetMusicFileTags(oFileinfo.FullName)
        End If

        ' Duration always comes from the converted file, even when the tags come from the source.
        Dim vDuration As String = GetMediaFileDurationInMMSS(pFileName)

        Dim oRow As DataRow = _UIDataTable.NewRow
        With oTrackTags
            ' Both name columns start with the output's file name.
            oRow.Item("Original") = vFileName
            oRow.Item("NewName") = vFileName
            oRow.Item("Type") = oFileinfo.Extension
            oRow.Item("Folder") = oFileinfo.Directory.FullName
            oRow.Item("Artist") = .Artist
            oRow.Item("Title") = .Title
            oRow.Item("Album") = .Album
            oRow.Item("AlbumArtist") = .AlbumArtist
            oRow.Item("Year") = .Year
            oRow.Item("Genre") = .Genre
            oRow.Item("Comment") = .Comment
            oRow.Item("Duration") = vDuration
            oRow.Item("Track") = .Track
            oRow.Item("TrackCount") = .TrackCount
            oRow.Item("Disc") = .Disc
            oRow.Item("DiscCount") = .DiscCount
            oRow.Item("DiscSubTitle") = .DiscSubTitle
            oRow.Item("Remixed") = .Remixed
            oRow.Item("MUSICBRAINZ_ArtistID") = .MUSICBRAINZ_ARTISTID
            oRow.Item("MUSICBRAINZ_AlbumArtistID") = .MUSICBRAINZ_ALBUMARTISTID
            oRow.Item("MUSICBRAINZ_AlbumID") = .MUSICBRAINZ_ALBUMID
            oRow.Item("MUSICBRAINZ_ReleaseGroupID") = .MUSICBRAINZ_RELEASEGROUPID
        End With
        RaiseEvent AddNewRow(oRow)
    End Sub


    ''' <summary>
    ''' The container's own number of audio stream pStreamNo (counted among the audio streams):
    ''' "StreamOrder" is mkvextract's track ID, "ID" is MP4Box's track ID.
    ''' </summary>
    Private Function GetAudioStreamTrackID(pFileName As String, pStreamNo As Integer, pField As String) As Integer
        ' Using disposes the MediaInfo handle, and GetInt turns the text value into the integer
        ' track ID placed in the tool's arguments.
        Using MI As New MediaInfo(pFileName)
            Return GetInt(MI.Get_(StreamKind.Audio, pStreamNo, pField, InfoKind.Text, InfoKind.Name))
        End Using
    End Function

    ''' <summary>
    ''' Returns True on every path, including errors, so the result does not signal success. Callers
    ''' learn of failures only through ErrorEvent.
    ''' </summary>
    Public Async Function ProcessFileConversion(
                                                pFile As FileToProcess,
                                                pOutputMode As String,
                                                pFLACCompressionLevel As Integer,
                                                pUse16BitForDDPlus As Boolean) _
                                        As Task(Of Boolean)
        Dim vOutputFileName As String = ""
        Try
            Dim vFullFileName As String = pFile.FullFileName
            Dim oSourceFileInfo As New FileInfo(vFullFileName)
            Dim vExt As String = oSourceFileInfo.Extension.ToLower
            Dim vFolder As String = oSourceFileInfo.Directory.FullName

            Dim vMediaOptions As String = ""
            Dim vSelectedTrack As Integer = pFile.SelectedStream
            Dim vUsingTracksOption As Boolean = False
            Dim vIsUsingMP4Box As Boolean = False

            ' An output mode not listed here leaves both the options and the output name empty.
            Select Case pOutputMode
                Case "FLAC"
                    ' ChangeExtension swaps only the extension, e.g. "song.mkv" becomes
                    ' "song.flac" in the same folder.
                    vOutputFileName = ChangeExtension(vFullFileName, ".flac")
                    ' Level 5 omits -compression_level and relies on the encoder default. "[BITS]"
                    ' is a placeholder filled in once the bit depth is known.
                    If pFLACCompressionLevel = 5 Then
                        ' Only Matroska sources get "-map", so other sources leave stream choice
                        ' to ffmpeg's default.
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -bitexact -acodec flac [BITS] ""{vOutputFileName}"""
                        Else
                            vMediaOptions = $"-i ""{vFullFileName}"" -bitexact -acodec flac [BITS] ""{vOutputFileName}"""
                        End If
                    Else
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -bitexact -acodec flac -compression_level {pFLACCompressionLevel} [BITS] ""{vOutputFileName}"""
                        Else
                            vMediaOptions = $"-i ""{vFullFileName}"" -bitexact -acodec flac -compression_level {pFLACCompressionLevel} [BITS] ""{vOutputFileName}"""
                        End If
                    End If
                    Dim vFirstStreamBitDepth As String = ""

                    ' The stream probed matches the stream encoded: the selected one for Matroska,
                    ' the first audio stream otherwise.
                    If vExt = ".mkv" Or vExt = ".mka" Then
                        vFirstStreamBitDepth = GetMediaAudioBitDepthOfStream(vFullFileName, pFile.SelectedStream)
                    Else
                        vFirstStreamBitDepth = GetMediaAudioBitDepthOfStream(vFullFileName, 0)
                    End If

                    ' When MediaInfo reports no bit depth for an .m4a holding E-AC-3 JOC and the
                    ' caller opted in, 16-bit output is forced.
                    If vFirstStreamBitDepth = "" And vExt = ".m4a" Then
                        Dim vAudioCodec As String = ""
                        Dim vAudioFormat As String = GetMediaAudioCodec(vFullFileName, 0, vAudioCodec)

                        If vAudioFormat.Contains("E-AC-3 JOC") And pUse16BitForDDPlus Then
                            vFirstStreamBitDepth = "16"
                        End If
                    End If

                    ' Only "16" adds "-sample_fmt s16". Any other value, e.g. "24" or "", just
                    ' removes the placeholder, so ffmpeg keeps its default sample format.
                    If vFirstStreamBitDepth = "16" Then
                        vMediaOptions = vMediaOptions.Replace("[BITS]", "-sample_fmt s16")
                    Else
                        vMediaOptions = vMediaOptions.Replace("[BITS]", "")
                    End If
                ' M4A and MP4 both write .mp4 first; M4A output is renamed further down. The
                ' stream is copied, and "-map_chapters -1" drops chapters.
                Case "M4A", "MP4"
                    vOutputFileName = ChangeExtension(vFullFileName, ".mp4")
                    vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy -strict -2 -map_chapters -1 ""{vOutputFileName}"""
                    ' PCM streams are encoded to FLAC instead of being copied.
                    If pFile.StreamType.ToUpper.Contains("PCM") Then
                        vMediaOptions = vMediaOptions.Replace("-c:a copy", "-acodec flac")
                    End If
                Case "WAV"
                    vOutputFileName = ChangeExtension(vFullFileName, ".wav")
                    Dim vFirstStreamBitDepth As String = ""

                    If vExt = ".mkv" Or vExt = ".mka" Then
                        vFirstStreamBitDepth = GetMediaAudioBitDepthOfStream(vFullFileName, pFile.SelectedStream)
                    Else
                        vFirstStreamBitDepth = GetMediaAudioBitDepthOfStream(vFullFileName, 0)
                    End If

                    If vFirstStreamBitDepth = "" And vExt = ".m4a" Then
                        Dim vAudioCodec As String = ""
                        Dim vAudioFormat As String = GetMediaAudioCodec(vFullFileName, 0, vAudioCodec)

                        If vAudioFormat.Contains("E-AC-3 JOC") And pUse16BitForDDPlus Then
                            vFirstStreamBitDepth = "16"
                        End If
                    End If

                    ' WAV output is 16-bit only for a "16" depth; every other value, including 32
                    ' or unknown, goes to 24-bit PCM.
                    If vFirstStreamBitDepth = "16" Then
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -bitexact -acodec pcm_s16le ""{vOutputFileName}"""
                        Else
                            vMediaOptions = $"-i ""{vFullFileName}"" -bitexact -acodec pcm_s16le ""{vOutputFileName}"""
                        End If
                    Else
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -bitexact -acodec pcm_s24le ""{vOutputFileName}"""
                        Else
                            vMediaOptions = $"-i ""{vFullFileName}"" -bitexact -acodec pcm_s24le ""{vOutputFileName}"""
                        End If
                    End If
                Case "MKA"
                    vOutputFileName = ChangeExtension(vFullFileName, ".mka")
                    vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""
                ' For a .mkv source this yields the source's own name, e.g. "song.mkv" to
                ' "song.mkv", which the same-name check below rejects.
                Case "MKV"
                    vOutputFileName = ChangeExtension(vFullFileName, ".mkv")
                    vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""

                ' "MLP no split" takes exactly the same path as "MLP" here.
                Case "MLP", "MLP no split"
                    vOutputFileName = ChangeExtension(vFullFileName, ".mlp")
                    Dim vAudioCodec As String = ""
                    ' vAudioCodec is compared after this call, so the call is relied on to fill it
                    ' with the stream's codec ID.
                    Dim vAudioFormat As String = GetMediaAudioCodec(vFullFileName, pFile.SelectedStream, vAudioCodec)
                    If vAudioCodec = "A_TRUEHD" Then
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vUsingTracksOption = True
                            ' This is mkvextract syntax: source file, then "tracks ID:output". The
                            ' ID counts all the file's tracks (MediaInfo's StreamOrder), while
                            ' SelectedStream counts audio streams only.
                            vMediaOptions = $"""{vFullFileName}"" tracks ""{GetAudioStreamTrackID(vFullFileName, pFile.SelectedStream, "StreamOrder")}:{vOutputFileName}"""
                        Else
                            ' TrueHD outside Matroska is copied by ffmpeg rather than extracted
                            ' with mkvextract.
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""

                        End If
                    ElseIf vAudioCodec = "mlpa" And (vExt = ".m4a" Or vExt = ".mp4") Then
                        vIsUsingMP4Box = True
                        ' MP4Box takes the track's own ID (MediaInfo's ID), while SelectedStream
                        ' counts audio streams only. The output is given as a bare file name
                        ' next to the folder passed to the runner, not as a full path.
                        vMediaOptions = $"-raw {GetAudioStreamTrackID(vFullFileName, pFile.SelectedStream, "ID")}:output=""{ChangeExtension(oSourceFileInfo.Name, ".mlp")}"" ""{vFullFileName}"""
                    Else
                        ' Any other codec is encoded by ffmpeg into MLP, with "-strict -2" to
                        ' allow it.
                        vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -strict -2 ""{vOutputFileName}"""
                    End If
                ' Native mode keeps the codec and picks the extension from the codec ID: TrueHD to
                ' .truehd, mlpa to .mlp, DTS to .dts, E-AC-3 to .eac3, AC-3 to .ac3.
                Case "Native"
                    Dim vAudioCodec As String = ""
                    Dim vAudioFormat As String = GetMediaAudioCodec(vFullFileName, pFile.SelectedStream, vAudioCodec)
                    If vAudioCodec = "A_TRUEHD" Then
                        vOutputFileName = ChangeExtension(vFullFileName, ".truehd")
                        If vExt = ".mkv" Or vExt = ".mka" Then
                            vUsingTracksOption = True
                            vMediaOptions = $"""{vFullFileName}"" tracks ""{GetAudioStreamTrackID(vFullFileName, pFile.SelectedStream, "StreamOrder")}:{vOutputFileName}"""
                        Else
                            vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""
                        End If
                    ElseIf vAudioCodec = "mlpa" Then
                        If vExt = ".m4a" Or vExt = ".mp4" Then
                            vOutputFileName = ChangeExtension(vFullFileName, ".mlp")
                            vIsUsingMP4Box = True
                            vMediaOptions = $"-raw {GetAudioStreamTrackID(vFullFileName, pFile.SelectedStream, "ID")}:output=""{ChangeExtension(oSourceFileInfo.Name, ".mlp")}"" ""{vFullFileName}"""

                        End If
                    ElseIf vAudioCodec = "A_DTS" Then
                        vOutputFileName = ChangeExtension(vFullFileName, ".dts")
                        vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""
                    ElseIf vAudioCodec = "ec-3" Then
                        vOutputFileName = ChangeExtension(vFullFileName, ".eac3")
                        vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""
                    ElseIf vAudioCodec = "A_AC3" Then
                        vOutputFileName = ChangeExtension(vFullFileName, ".ac3")
                        vMediaOptions = $"-i ""{vFullFileName}"" -map 0:a:{vSelectedTrack} -c:a copy ""{vOutputFileName}"""
                    End If
                    ' Left empty for any other codec, and for mlpa outside .m4a/.mp4, e.g. an mlpa
                    ' stream in a .mkv source.
                    If vMediaOptions = "" Then
                        RaiseEvent ErrorEvent("Unsupported audio stream for native extraction: " & vFullFileName)
                        Return True
                    End If
            End Select

            ' Compared ignoring case, so "track.WAV" in WAV mode becomes "track.wav" and is still
            ' caught before the delete below removes the source.
            If String.Equals(vOutputFileName, vFullFileName, StringComparison.OrdinalIgnoreCase) Then
                RaiseEvent ErrorEvent("Output file would replace the source file: " & vFullFileName)
                Return True
            End If
            ' A failed delete is reported but processing goes on, and the tool still runs against
            ' the existing file.
            Try
                If File.Exists(vOutputFileName) Then
                    File.Delete(vOutputFileName)
                End If
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error deleting existing file: " & vOutputFileName & vbCrLf & ex.Message)
            End Try

            ' MP4Box is checked first. It gets the source folder, so its bare output name lands
            ' beside the source. ffmpeg is the default, and mkvextract only runs for the "tracks"
            ' syntax.
            If vIsUsingMP4Box Then
                Await oMatroskaHelper.RunMP4boxWithTickerProgrssAsync(vFolder, vMediaOptions)
            ElseIf Not vUsingTracksOption Then
                Await oMatroskaHelper.RunExeWithTickerProgrssAsync("ffmpeg.exe", vMediaOptions)
            Else
                Await oMatroskaHelper.RunExeAndWaitAsync("mkvextract.exe", vMediaOptions)
            End If

            ' The old .m4a is deleted first because File.Move throws if the destination exists.
            ' Example: "song.mkv" gives "song.mp4", then "song.m4a".
            If Not vIsUsingMP4Box And pOutputMode = "M4A" Then
                Try
                    If File.Exists(vOutputFileName.Replace(".mp4", ".m4a")) Then
                        File.Delete(vOutputFileName.Replace(".mp4", ".m4a"))
                    End If
                    File.Move(vOutputFileName, vOutputFileName.Replace(".mp4", ".m4a"))
                    vOutputFileName = vOutputFileName.Replace(".mp4", ".m4a")
                Catch ex As Exception
                    RaiseEvent ErrorEvent("Error deleting existing file: " & vOutputFileName & vbCrLf & ex.Message)
                End Try
            End If

            ' Tags come from the source for .mkv in M4A mode and for any .m4a source; MKV mode
            ' gets empty tags and is tested before the .m4a case. All other cases read tags from
            ' the output.
            If vExt = ".mkv" And pOutputMode = "M4A" Then
                AddFileAndTagsToGrid(vOutputFileName, vFullFileName)
            ElseIf pOutputMode = "MKV" Then
                Dim oInfo As New IO.FileInfo(vOutputFileName)
                AddFileAndTagsToGrid(vOutputFileName, "MKV")
            ElseIf vExt = ".m4a" Then
                AddFileAndTagsToGrid(vOutputFileName, vFullFileName)
            Else
                AddFileAndTagsToGrid(vOutputFileName)
            End If
        Catch ex As Exception
            ' Catches anything thrown above, including failures inside the awaited tool runs and
            ' the grid row build, and reports only the message.
            RaiseEvent ErrorEvent("Error: " & ex.Message)
        End Try
        Return True
    End Function

End Class
