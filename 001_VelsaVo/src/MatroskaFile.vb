' Reads the tags, the audio and video stream details and the chapters of a Matroska file, and
' writes them back. The constructor takes the duration from MediaInfo and draws random edition and
' file IDs. GetMetadata then runs ffprobe twice: it parses the stderr summary into _Tags and
' _Streams, and the stdout chapter listing into _Chapters. TagLib, the file and folder names and a
' sibling .nfo file fill fields that stay empty. SaveChaptersAndTags and SaveChaptersAndTagsForMKA
' turn _Tags and _Chapters into temporary chapter and tag XML files beside the source, then run
' mkvpropedit to clear the target's chapters and tags and replace them. GetMetadata must run
' before a save, or the XML carries no parsed data.
Imports System.IO

Public Class MatroskaFile
    ''' <summary>
    ''' Raised with a short context prefix and the exception message wherever a step catches a
    ''' failure. Most methods carry on, or return an empty string or False, after raising it.
    ''' </summary>
    Public Event ErrorEvent(ByVal pErrorMsg As String)

    ''' <summary>
    ''' _FileName and _FileInfo always refer to the source file. The temp XML names and the .nfo
    ''' path are derived from _FileInfo even when saving into another file.
    ''' </summary>
    Private ReadOnly _FileName As String = ""
    Private ReadOnly _FileInfo As FileInfo
    Private ReadOnly _EditionUID As String
    ''' <summary>
    ''' _ffprobeInfo holds ffprobe's stderr summary (metadata and Stream lines), and
    ''' _ffprobeChapterInfo holds its stdout chapter listing. Both stay empty if the process fails,
    ''' and GetMetadata then skips tag, stream and chapter parsing.
    ''' </summary>
    Private _ffprobeInfo As String = ""
    Private _ffprobeChapterInfo As String = ""
    ''' <summary>
    ''' New creates _Tags with a case-insensitive comparer, so "artist", "Artist" and "ARTIST" all
    ''' address one entry.
    ''' </summary>
    Private _Tags As Dictionary(Of String, String)
    Private _Chapters As List(Of MatroskaChapter)
    Private _Streams As List(Of MediaStreamInfo)
    Private _MatroskaFileID As Integer
    Private _Duration As Decimal = 0
    Private _EmbeddedArt As Byte()
    ''' <summary>
    ''' GetMatroskaFileTags guarantees these keys exist in _Tags, with "" when unknown, so later
    ''' code can index them without a missing-key failure.
    ''' </summary>
    Private ReadOnly EssentialAlbumTags As String() = {"TITLE", "ARTIST", "ALBUMARTIST", "ALBUM", "YEAR", "GENRE", "MOOD", "COMMENT", "TRACK", "TOTAL_PARTS", "MUSICBRAINZ_ARTISTID", "MUSICBRAINZ_ALBUMARTISTID", "MUSICBRAINZ_ALBUMID", "MUSICBRAINZ_RELEASEGROUPID", "MUSICBRAINZ_ALBUMARTIST", "DATE_RECORDED", "DISCSUBTITLE", "REMIXED_BY", "DISC", "DISCCOUNT"}
    ''' <summary>
    ''' These keys are added to each parsed chapter's ChapterTags, and to the single chapter that is
    ''' synthesized when none exist.
    ''' </summary>
    Private ReadOnly EssentialChapterTags As String() = {"TRACK", "PART_NUMBER", "TITLE", "ARTIST", "COMMENT", "GENRE", "MUSICBRAINZ_ARTISTID", "MUSICBRAINZ_TRACKID"}
    ''' <summary>
    ''' TagIsValid matches these prefixes case-sensitively. Keys starting with one are neither kept
    ''' from ffprobe output nor written into the tag XML.
    ''' </summary>
    Private ReadOnly MatroskaTagsToIgnore As String() = {"encoder", "creation_time", "Duration", "Stream", "ENCODER", "NUMBER_OF", "_STATISTICS", "DURATION", "BPS"}

    Public ReadOnly Property Tags As Dictionary(Of String, String)
        Get
            Return _Tags
        End Get
    End Property
    Public ReadOnly Property Chapters As List(Of MatroskaChapter)
        Get
            Return _Chapters
        End Get
    End Property

    Public ReadOnly Property Streams As List(Of MediaStreamInfo)
        Get
            Return _Streams
        End Get
    End Property

    Public ReadOnly Property MatroskaFileID As Integer
        Get
            Return _MatroskaFileID
        End Get
    End Property

    ''' <summary>
    ''' Set from MediaInfo in New. The scaling in GetMetadata treats it as milliseconds.
    ''' </summary>
    Public Property Duration As Decimal
        Get
            Return _Duration
        End Get
        Set(value As Decimal)
            _Duration = value
        End Set
    End Property

    Public ReadOnly Property MatroskaFileInfo As FileInfo
        Get
            Return _FileInfo
        End Get
    End Property

    Public Property EmbeddedArt As Byte()
        Get
            Return _EmbeddedArt
        End Get
        Set(value As Byte())
            _EmbeddedArt = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the audio stream's Duration, falling back to the General stream when the audio value
    ''' converts to 0, and creates empty tag and chapter collections. _Streams stays Nothing until
    ''' GetStreams runs inside GetMetadata.
    ''' </summary>
    Public Sub New(ByVal FileInfo As FileInfo)
        _Tags = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        _Chapters = New List(Of MatroskaChapter)
        _FileInfo = FileInfo
        _FileName = FileInfo.FullName
        Using m As New MediaInfo(_FileName)
            _Duration = GetDecimal(m.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))
            If _Duration = 0 Then
                _Duration = GetDecimal(m.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))
            End If
        End Using
        Dim rand As New Random
        ' Concatenates a 4-digit and a 15-digit random number into a 19-digit string. For example,
        ' 1234 and 123456789012345 give "1234123456789012345". The same value links the edition in
        ' the chapter XML to the edition-targeted tags in the tag XML.
        _EditionUID = rand.Next(1000, 9999) & rand.NextInt64(100000000000000, 999999999999999) & ""
        ' Upper bounds of Random.Next are exclusive, so the ID falls in 100000 to 999998.
        _MatroskaFileID = rand.Next(100000, 999999)
    End Sub

    ''' <summary>
    ''' Always returns True; problems surface only through ErrorEvent. Order matters here.
    ''' GetMatroskaFileTags must run before the ALBUMARTIST, ARTIST and TITLE checks because it adds
    ''' those keys, and the chapter list must be filled before the .nfo step looks at chapter 0.
    ''' </summary>
    Public Function GetMetadata() As Boolean
        Try
            _ffprobeInfo = RunFFprobeAndGetTagInfo(_FileName)
            _ffprobeChapterInfo = RunFFprobeAndGetChapterInfo(_FileName)

        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetMetadata " & ex.Message)
        End Try

        ' Parsing runs only when ffprobe produced summary text. Otherwise _Tags gets only the
        ' empty essential keys added with the synthesized chapter below.
        If _ffprobeInfo.Trim.Length > 0 Then
            GetMatroskaFileTags()
            GetStreams()
            GetChapters()

            ' The file and folder names are used only when all three identity tags are still empty
            ' after the ffprobe and TagLib passes.
            If _Tags("ALBUMARTIST") = "" And
               _Tags("ARTIST") = "" And
               _Tags("TITLE") = "" Then
                GetAlbumTagsFromFolderAndFilenaming()
            End If
        End If

        ' With no chapter listing, one chapter spanning the whole file is synthesized. With
        ' _Duration 245000 this gives End 245000000000, on the nanosecond scale GetChapters uses,
        ' and EndTimeDec 245 seconds.
        If _Chapters.Count = 0 Then
            Dim chap As New MatroskaChapter(True)

            chap.Start = 0
            chap.StartTimeDec = 0
            chap.End = CType(_Duration * 1000000, Long)
            chap.EndTimeDec = _Duration * 0.001

            ' The essential album keys are ensured here as well, because GetMatroskaFileTags does
            ' not run when the ffprobe output was empty.
            EnsureKnownTagsExist(EssentialAlbumTags, _Tags)
            EnsureKnownTagsExist(EssentialChapterTags, chap.ChapterTags)
            _Chapters.Add(chap)
        End If

        Try
            ' A lone untitled chapter triggers the .nfo lookup. Any exception in this block,
            ' including a missing key, is ignored.
            If _Chapters.Count = 1 AndAlso _Chapters(0).ChapterTags("Title") = "" Then
                Dim ParentFolder As DirectoryInfo = _FileInfo.Directory
                ' The .nfo sits beside the media file with the same base name; for example
                ' "Song.mka" becomes "Song.nfo".
                Dim NFOFilename As String = _FileInfo.FullName.Replace(_FileInfo.Extension, ".nfo")

                If System.IO.File.Exists(NFOFilename) Then
                    ' The current values are passed as defaults. Because _Tags ignores case,
                    ' "artist" reads the ARTIST entry and "year" reads YEAR.
                    _Tags("ALBUMARTIST") = GetValueFromNFOFile(NFOFilename, "artist", _Tags("artist"))
                    _Tags("ARTIST") = GetValueFromNFOFile(NFOFilename, "artist", _Tags("artist"))
                    _Tags("ALBUM") = GetValueFromNFOFile(NFOFilename, "album", _Tags("album"))
                    _Tags("DATE_RECORDED") = GetValueFromNFOFile(NFOFilename, "year", _Tags("year"))

                    ' The single chapter's track, title and artist default to empty rather than to
                    ' the album-level values.
                    _Chapters(0).ChapterTags("TRACK") = GetValueFromNFOFile(NFOFilename, "track", "")
                    _Chapters(0).ChapterTags("TITLE") = GetValueFromNFOFile(NFOFilename, "title", "")
                    _Chapters(0).ChapterTags("Artist") = GetValueFromNFOFile(NFOFilename, "artist", "")
                End If
            End If
        Catch ex As Exception
        End Try


        Return True
    End Function


    ''' <summary>
    ''' Runs the name parser on the file name first and then on the parent folder name, passing the
    ''' same ByRef variables both times. Album is reset before the folder pass, so only the folder
    ''' name can supply it. Artist and title are then written unconditionally, while YEAR and ALBUM
    ''' are filled only when still empty.
    ''' </summary>
    Private Sub GetAlbumTagsFromFolderAndFilenaming()
        Dim Artist As String = ""
        Dim Title As String = ""
        Dim Year As String = ""
        Dim FileName As String = Path.GetFileNameWithoutExtension(_FileInfo.Name)
        Dim Album As String = ""

        GetArtistTitleAndYearFromFileFolderName(FileName, Artist, Title, Year, Album)

        Dim FolderName As String = _FileInfo.Directory.Name
        Album = ""

        GetArtistTitleAndYearFromFileFolderName(FolderName, Artist, Title, Year, Album)

        _Tags("ALBUMARTIST") = Artist
        _Tags("ARTIST") = Artist
        _Tags("TITLE") = Title
        If _Tags("YEAR") = "" Then _Tags("YEAR") = Year
        If _Tags("ALBUM") = "" Then _Tags("ALBUM") = Album
    End Sub

    ''' <summary>
    ''' Fills album-level tags from TagLib, but only when TagLib reports a non-empty album;
    ''' otherwise nothing changes. Any exception, such as an unreadable file, is swallowed. Title
    ''' and track are assigned without the emptiness checks used for the other fields.
    ''' </summary>
    Private Sub GetMatroskaTagsFromTagLib(ByVal pFullFilePathName As String)
        Try
            Using f As TagLib.File = TagLib.File.Create(pFullFilePathName)
                If GetString(f.Tag.Album) = "" Then
                    Exit Sub
                Else
                    _Tags("ALBUM") = GetString(f.Tag.Album)
                End If

                If f.Tag.AlbumArtists.Count > 0 Then
                    _Tags("ALBUMARTIST") = GetString(f.Tag.AlbumArtists(0))
                End If

                If f.Tag.Year > 0 Then
                    _Tags("YEAR") = GetString(f.Tag.Year)
                End If

                If Not f.Tag.Comment Is Nothing Then
                    _Tags("Comment") = GetString(f.Tag.Comment)
                End If

                If Not f.Tag.Genres Is Nothing Then
                    If f.Tag.Genres.Count > 0 Then
                        _Tags("GENRE") = GetString(f.Tag.Genres(0))
                    End If
                End If

                _Tags("TITLE") = f.Tag.Title
                _Tags("TRACK") = f.Tag.Track
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Parses ffprobe's human-readable summary. Each "key: value" line before the "Chapters:"
    ''' heading becomes a tag, and TryAdd keeps the first value seen for a key, so an earlier line
    ''' wins over a later one with the same name. A second pass fills gaps from TagLib and from the
    ''' title. Returns True regardless of errors.
    ''' </summary>
    Private Function GetMatroskaFileTags() As Boolean
        Try
            If _ffprobeInfo <> "" Then
                Using r As New StringReader(_ffprobeInfo)
                    While r.Peek <> -1
                        ' Lines are trimmed first, so indented metadata lines still match the
                        ' tests below.
                        Dim str = r.ReadLine.Trim
                        If str.StartsWith("Chapters:") Then
                            Exit While
                        End If

                        If str.Contains(": ", StringComparison.OrdinalIgnoreCase)
                            Dim parts = str.Split(": ")

                            If parts.Length > 1
                                Dim Tag = parts(0).Trim
                                ' The value is everything after the key text and its two-character
                                ' separator, so a value that itself contains ": " is kept whole.
                                Dim Value = str.Substring(parts(0).Length + 2).Trim

                                ' Remove the colon and trim spaces

                                If Tag.ToUpper = "TRACK"
                                    ' A value such as "3/12" is split into TRACK "3" and
                                    ' TOTAL_PARTS "12". A value with more than one slash is kept
                                    ' whole as TRACK.
                                    If Value.Contains("/")
                                        Dim elements As String() = Value.Split("/")
                                        If elements.Length = 2 Then
                                            _Tags.TryAdd("TRACK", elements(0).Trim())
                                            _Tags.TryAdd("TOTAL_PARTS", elements(1).Trim())
                                        Else
                                            _Tags.TryAdd("TRACK", Value.Trim())
                                        End If
                                    Else
                                        _Tags.TryAdd("TRACK", Value)
                                    End If
                                ElseIf TagIsValid(Tag) And Tag.StartsWith("lib") = False
                                    _Tags.TryAdd(Tag, Value)
                                End If
                            End If
                        End If
                    End While
                End Using
            End If
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetMatroskaFileTags " & ex.Message)
        End Try

        Try
            ' From here on every essential album key exists, so the indexer reads below cannot
            ' miss.
            EnsureKnownTagsExist(EssentialAlbumTags, _Tags)

            ' TagLib is consulted only when ffprobe supplied no album.
            If _Tags("ALBUM") = "" Then
                GetMatroskaTagsFromTagLib(_FileName)
            End If

            ' DATE_RECORDED may itself be "", in which case YEAR stays empty.
            If _Tags("YEAR") = "" Then
                _Tags("YEAR") = _Tags("DATE_RECORDED")
            End If

            ' When neither album nor artist is known but the title holds " - ", the first piece of
            ' the split title becomes ARTIST and the second becomes both ALBUM and TITLE.
            If _Tags("ALBUM") = "" And _Tags("ARTIST") = "" And _Tags("TITLE").Contains(" - ") Then
                Dim elements = _Tags("TITLE").Split(" - ")

                _Tags("ARTIST") = elements(0).Trim
                _Tags("ALBUM") = elements(1).Trim
                _Tags("TITLE") = elements(1).Trim
            End If

            ' As a last resort the album name repeats the title.
            If _Tags("ALBUM") = "" Then
                _Tags("ALBUM") = _Tags("TITLE")
            End If

            EnsureONLYKnownTagsExist(EssentialAlbumTags, _Tags)
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetMatroskaFileTags " & ex.Message)
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Adds each listed key with an empty value unless it is already present, leaving existing
    ''' values untouched. The passed dictionary is changed in place.
    ''' </summary>
    Private Sub EnsureKnownTagsExist(ByVal KnownTags As String(), ByRef TagDictionary As Dictionary(Of String, String))
        For Each tag In KnownTags
            TagDictionary.TryAdd(tag, "")
        Next
    End Sub
    Private Sub EnsureONLYKnownTagsExist(ByVal KnownTags As String(), ByRef TagDictionary As Dictionary(Of String, String))
        For Each tag In KnownTags
            If TagDictionary.ContainsKey(tag) = False Then
                TagDictionary.Remove(tag)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Parses ffprobe's -show_chapters output, where each chapter is a block opened by an "id="
    ''' line and closed by "[/CHAPTER]". Lines inside a block set time_base, start and end. Lines
    ''' prefixed "TAG:" add a chapter tag with an upper-cased key, and TryAdd keeps the first value
    ''' of a repeated key. The list is then tidied: essential keys are added, a very short chapter
    ''' is dropped from a pair, or missing track numbers are assigned by position.
    ''' </summary>
    Private Function GetChapters() As Boolean
        Dim ChapterObject As MatroskaChapter = Nothing
        Dim oneLine As String
        ' Splitting on line feeds leaves any carriage returns on the lines; the Trim below removes
        ' them.
        Dim lines As String() = _ffprobeChapterInfo.Split(vbLf)
        Dim InChapter As Boolean = False

        For LoopCounter As Integer = 0 To lines.Length - 1
            oneLine = lines(LoopCounter).Trim
            ' Closing a block adds the chapter. InChapter is cleared so the closing line itself is
            ' not parsed as a field.
            If oneLine.StartsWith("[/CHAPTER]") Then
                If Not ChapterObject Is Nothing Then
                    InChapter = False
                    _Chapters.Add(ChapterObject)
                End If
            ElseIf oneLine.StartsWith("id=") Then
                InChapter = True
                ChapterObject = New MatroskaChapter(False)
            End If

            If InChapter Then
                If oneLine.StartsWith("TAG:") Then
                    Dim TagAndValue As (Tag As String, Value As String) =
                        GetTagAndValue(oneLine.Replace("TAG:", "").Trim)

                    ' The "TAG:" prefix is removed and the key upper-cased, so "TAG:title=Intro"
                    ' adds TITLE = "Intro". A value containing "=" splits into more than two
                    ' parts, and GetTagAndValue then returns an empty pair.
                    ChapterObject.ChapterTags.TryAdd(TagAndValue.Tag.ToUpper, TagAndValue.Value)
                Else
                    Dim TagAndValue As (Tag As String, Value As String) =
                        GetTagAndValue(oneLine)

                    Try
                        Select Case TagAndValue.Tag
                            Case "time_base"
                                ChapterObject.time_base = TagAndValue.Value
                            Case "start"
                                ChapterObject.Start = GetLong(TagAndValue.Value)
                                ' The fixed 1e-9 factor converts nanosecond ticks to seconds
                                ' regardless of time_base. For example, start 5000000000 gives
                                ' StartTimeDec 5.
                                ChapterObject.StartTimeDec = GetDecimal(ChapterObject.Start * 0.000000001)
                            Case "end"
                                ChapterObject.End = GetLong(TagAndValue.Value)
                                ChapterObject.EndTimeDec = GetDecimal(ChapterObject.End * 0.000000001)
                        End Select
                    Catch
                    End Try
                End If
            End If
        Next

        ' Applied to every parsed chapter, so later code can index TITLE, TRACK and the other
        ' essential keys.
        For Each chap As MatroskaChapter In _Chapters
            EnsureKnownTagsExist(EssentialChapterTags, chap.ChapterTags)
        Next

        ' With exactly two chapters, the first one whose DurationDec is under 2 is removed,
        ' checking chapter 0 first. At most one chapter is dropped.
        If _Chapters.Count = 2 Then
            'remove sillaaaaaay chapters.
            If _Chapters(0).DurationDec < 2 Then
                _Chapters.Remove(_Chapters(0))
            ElseIf _Chapters(1).DurationDec < 2 Then
                _Chapters.Remove(_Chapters(1))
            End If
        ElseIf _Chapters.Count > 2 Then
            ' With three or more chapters, any chapter whose Track converts to 0 gets its 1-based
            ' position; for example, the third chapter gets 3. tno advances for every chapter,
            ' whether or not it already had a number.
            Dim tno As Integer = 1
            For Each chap As MatroskaChapter In _Chapters
                If GetInt(chap.ChapterTags("Track")) = 0 Then
                    chap.ChapterTags("Track") = tno
                End If

                tno += 1
            Next
        End If

    End Function

    ''' <summary>
    ''' Rebuilds _Streams from scratch on each call, passing every trimmed line that starts with
    ''' "Stream" to GetStreamInfo.
    ''' </summary>
    Private Function GetStreams() As Boolean
        _Streams = New List(Of MediaStreamInfo)
        Try
            If _ffprobeInfo <> "" Then
                Using r As New StringReader(_ffprobeInfo)
                    While r.Peek <> -1
                        Dim str = r.ReadLine.Trim
                        If str.StartsWith("Stream") Then
                            GetStreamInfo(str)
                        End If
                    End While
                End Using
            End If
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetStreams " & ex.Message)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Classifies one ffprobe Stream line; only audio and video streams are added. Video streams
    ''' record only order, ID and codec. Audio streams also get sample rate, channels and bit depth.
    ''' An audio stream is added even if parsing fails part way, with the fields set before the
    ''' failure.
    ''' </summary>
    Private Sub GetStreamInfo(ByVal pStreamText As String)
        Dim m As New MediaStreamInfo()

        Try
            Dim elements As String() = SplitStringByCommaButIgnoreCommaInBrackets(pStreamText, True)
            Dim Codec = elements(0)

            If Codec.Contains("Audio")
                m.Audio = True
            ElseIf Codec.Contains("Video")
                m.Video = True
                m.StreamOrder = _Streams.Count
                ' Uses the same colon split as the audio path below: index 1 holds the stream
                ' number and index 3 the codec text with the rest of the line.
                Dim v = pStreamText.Split(":")
                m.ID = GetInt(GetLeadingDigits(v(1)))
                m.Codec = v(3)
                _Streams.Add(m)
                Exit Sub
            Else
                Exit Sub
            End If

            ' For "Stream #0:1(eng): Audio: flac, 96000 Hz, stereo, s32 (24 bit)", the colon split
            ' gives index 1 = "1(eng)", whose leading digits give ID 1. Index 3 is " flac, 96000
            ' Hz, stereo, s32 (24 bit)", which GetCodecString returns unchanged after trimming.
            Dim LanguageInfo As String() = pStreamText.Split(":")
            m.ID = GetInt(GetLeadingDigits(LanguageInfo(1)))
            ' StreamOrder is the count before this stream is added, so streams are numbered 0, 1,
            ' 2 in the order their lines appear.
            m.StreamOrder = _Streams.Count
            ' The comma-split pieces are read by position: 1 is the sample rate, such as "96000
            ' Hz"; 2 is the channel layout; 3 is the sample format, such as "s32 (24 bit)".
            m.SampleRate = GetInt(GetLeadingDigits(elements(1)))
            m.Codec = GetCodecString(LanguageInfo(3).Trim)
            m.NoOfChannels = GetNumberOfChannels(elements(2))
            m.Channels = GetGetChannels(elements(2))
            m.BitDepth = GetGetDitDepth(elements(3))
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error in GetStreamInfo " & ex.Message)
        End Try

        _Streams.Add(m)
    End Sub

    ''' <summary>
    ''' Maps codec text to a display label with case-sensitive substring tests taken in order. The
    ''' combined Atmos and "DTS-HD MA" tests come before the plain "dts" and "truehd" tests, so the
    ''' more specific label wins. Unmatched text is returned unchanged. The parameter is untyped, so
    ''' Contains is resolved at run time.
    ''' </summary>
    Private Function GetCodecString(ByVal pCodec) As String
        If pCodec.contains("Dolby TrueHD + Dolby Atmos")
            Return "Atmos (TrueHD)"
        ElseIf pCodec.contains("Dolby Digital Plus + Dolby Atmos")
            Return "Atmos (DDP) (lossy)"
        ElseIf pCodec.contains("DTS-HD MA")
            Return "DTS-HDMA)"
        ElseIf pCodec.contains("dts")
            Return "DTS (lossy)"
        ElseIf pCodec.contains("truehd")
            Return "Dolby TrueHD"
        ElseIf pCodec.contains("ac3")
            Return "Dolby Digital (lossy)"
        ElseIf pCodec.contains("pcm_")
            Return "PCM"
        Else
            Return pCodec
        End If
    End Function

    ''' <summary>
    ''' Returns the channel count for a layout string. "7.1" is tested before "5.1", and unknown
    ''' layouts give 0.
    ''' </summary>
    Private Function GetNumberOfChannels(ByVal pChannelInfo) As Integer
        If pChannelInfo.contains("7.1")
            Return 8
        ElseIf pChannelInfo.contains("5.1")
            Return 6
        ElseIf pChannelInfo.contains("4.0")
            Return 4
        ElseIf pChannelInfo.contains("2 channels") OrElse pChannelInfo.contains("stereo")
            Return 2
        ElseIf pChannelInfo.contains("1 channel") OrElse pChannelInfo.contains("mono")
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Uses the same tests as GetNumberOfChannels but returns a label. Unknown layouts return the
    ''' input text rather than a default.
    ''' </summary>
    Private Function GetGetChannels(ByVal pChannelInfo) As String
        If pChannelInfo.contains("7.1")
            Return "7.1"
        ElseIf pChannelInfo.contains("5.1")
            Return "5.1"
        ElseIf pChannelInfo.contains("4.0")
            Return "Quad"
        ElseIf pChannelInfo.contains("2 channels") OrElse pChannelInfo.contains("stereo")
            Return "Stereo"
        ElseIf pChannelInfo.contains("1 channel") OrElse pChannelInfo.contains("mono")
            Return "Mono"
        Else
            Return pChannelInfo
        End If
    End Function

    ''' <summary>
    ''' "24 bit" is tested first, so "s32 (24 bit)" yields 24 rather than 32. Anything unmatched,
    ''' such as "fltp", yields 0.
    ''' </summary>
    Private Function GetGetDitDepth(ByVal pBitsInfo) As Integer
        If pBitsInfo.contains("24 bit")
            Return 24
        ElseIf pBitsInfo.contains("s16")
            Return 16
        ElseIf pBitsInfo.contains("s32")
            Return 32
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Splits on "=" and accepts only exactly two parts: "start=0" gives ("start", "0"), while
    ''' "a=b=c" or a line with no "=" gives ("", "").
    ''' </summary>
    Private Function GetTagAndValue(ByVal sIn As String) As (Tag As String, Value As String)
        Dim TagValue() As String = sIn.Split("=")
        If TagValue.Length = 2 Then
            Return (TagValue(0).Trim(), TagValue(1).Trim())
        Else
            Return ("", "")
        End If
    End Function

    ''' <summary>
    ''' Runs ffprobe from the application folder with -show_chapters and returns its stdout, which
    ''' holds the [CHAPTER] blocks. Stderr is drained asynchronously while stdout is read to the
    ''' end, so neither pipe can fill and stall the process. Returns "" after raising ErrorEvent if
    ''' the program cannot run.
    ''' </summary>
    Private Function RunFFprobeAndGetChapterInfo(ByVal pMatroskaFileName As String) As String
        Dim output As String = ""

        Try
            Dim pct As New ProcessStartInfo With {
                    .FileName = """" & Path.Combine(AppContext.BaseDirectory, "ffprobe.exe") & """",
                    .CreateNoWindow = True,
                    .UseShellExecute = False,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True,
                    .StandardErrorEncoding = System.Text.Encoding.UTF8,
                    .StandardOutputEncoding = System.Text.Encoding.UTF8
                }
            pct.ArgumentList.Add("-hide_banner")
            pct.ArgumentList.Add("-show_chapters")
            pct.ArgumentList.Add("-i")
            pct.ArgumentList.Add(pMatroskaFileName)
            Using pctr As New Process
                pctr.StartInfo = pct.ForMono()
                pctr.Start()
                pctr.BeginErrorReadLine()
                output = pctr.StandardOutput.ReadToEnd()
                pctr.WaitForExit()
            End Using
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: ffprobe.exe " & ex.Message)
        End Try

        Return output
    End Function

    ''' <summary>
    ''' Same invocation, but the result is stderr, where ffprobe prints its input summary with the
    ''' metadata and Stream lines; stdout is drained in the background instead. Returns "" on
    ''' failure.
    ''' </summary>
    Private Function RunFFprobeAndGetTagInfo(ByVal pMatroskaFileName As String) As String
        Dim output As String = ""

        Try
            Dim pct As New ProcessStartInfo With {
                    .FileName = """" & Path.Combine(AppContext.BaseDirectory, "ffprobe.exe") & """",
                    .CreateNoWindow = True,
                    .UseShellExecute = False,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True,
                    .StandardErrorEncoding = System.Text.Encoding.UTF8,
                    .StandardOutputEncoding = System.Text.Encoding.UTF8
                }
            pct.ArgumentList.Add("-hide_banner")
            pct.ArgumentList.Add("-show_chapters")
            pct.ArgumentList.Add("-i")
            pct.ArgumentList.Add(pMatroskaFileName)

            Using pctr As New Process
                pctr.StartInfo = pct.ForMono()
                pctr.Start()
                pctr.BeginOutputReadLine()
                output = pctr.StandardError.ReadToEnd()
                pctr.WaitForExit()
            End Using
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: ffprobe.exe " & ex.Message)
        End Try

        Return output
    End Function

    ''' <summary>
    ''' Sets a named property by reflection. A missing property or a failed set is ignored.
    ''' </summary>
    Private Shared Sub SetPropertyValue(ByVal type As Type, ByVal propertyName As String, ByVal instanceObject As Object, ByVal value As Object)
        Try
            type.GetProperty(propertyName).SetValue(instanceObject, value)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes all tags from the source file by giving mkvpropedit "all:" with no tag file. Returns
    ''' False when the run fails.
    ''' </summary>
    Public Function ClearTags() As Boolean
        Try
            RunMKVpropedit(_FileName, "--tags", "all:")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes this instance's chapters and tags into another file, using temp XML files named after
    ''' the source rather than the target. The target is cleared first and then given the new data.
    ''' If the second step fails, the target is left without chapters or tags and the temp files
    ''' stay on disk.
    ''' </summary>
    Public Function SaveChaptersAndTagsForMKA(ByVal pMKAFileName As String) As Boolean
        Dim tmpXMLChapterFileName As String = CreateTempMKVChapterFile()
        Dim tmpXMLTagFileName As String = CreateTempMKVAudioTagsFile()

        If tmpXMLChapterFileName <> "" And
           tmpXMLTagFileName <> "" Then

            Try
                ' An empty chapter file name, and "all:" with no file, remove the existing
                ' chapters and tags before the new ones are applied.
                RunMKVpropedit(pMKAFileName, "--chapters", "")
                RunMKVpropedit(pMKAFileName, "--tags", "all:")
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
                Return False
            End Try

            Try
                RunMKVpropedit(pMKAFileName, "--chapters", tmpXMLChapterFileName)
                ' Prefixing the tag file with "all:" makes its tags replace every tag in the file.
                RunMKVpropedit(pMKAFileName, "--tags", "all:" & tmpXMLTagFileName)
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
                Return False
            End Try
            Try
                ' Clean-up failures are only reported; the save still returns True.
                If File.Exists(tmpXMLChapterFileName) Then
                    File.Delete(tmpXMLChapterFileName)
                End If
                If File.Exists(tmpXMLTagFileName) Then
                    File.Delete(tmpXMLTagFileName)
                End If
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
            End Try
            Return True
        Else
            RaiseEvent ErrorEvent("Error in Creaing temp Chapter sAnd Tag xml files")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same clear-then-apply sequence as SaveChaptersAndTagsForMKA, applied to the source file
    ''' itself.
    ''' </summary>
    Public Function SaveChaptersAndTags() As Boolean
        Dim tmpXMLChapterFileName As String = CreateTempMKVChapterFile()
        Dim tmpXMLTagFileName As String = CreateTempMKVAudioTagsFile()

        If tmpXMLChapterFileName <> "" And
           tmpXMLTagFileName <> "" Then

            Try
                RunMKVpropedit(_FileName, "--chapters", "")
                RunMKVpropedit(_FileName, "--tags", "all:")
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
                Return False
            End Try

            Try
                RunMKVpropedit(_FileName, "--chapters", tmpXMLChapterFileName)
                RunMKVpropedit(_FileName, "--tags", "all:" & tmpXMLTagFileName)
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
                Return False
            End Try
            Try
                If File.Exists(tmpXMLChapterFileName) Then
                    File.Delete(tmpXMLChapterFileName)
                End If
                If File.Exists(tmpXMLTagFileName) Then
                    File.Delete(tmpXMLTagFileName)
                End If
            Catch ex As Exception
                RaiseEvent ErrorEvent("Error in RunMKVPropertyEdit: " & ex.Message)
            End Try
            Return True
        Else
            RaiseEvent ErrorEvent("Error in Creaing temp Chapter sAnd Tag xml files")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds chapter XML with one default, visible edition keyed by _EditionUID and one enabled
    ''' ChapterAtom per chapter, in the same order as _Chapters. The file is written next to the
    ''' source, e.g. "Album-Chapters.xml" for "Album.mka". Returns the path, or "" if the old file
    ''' cannot be removed or writing fails, which makes both save methods stop.
    ''' </summary>
    Private Function CreateTempMKVChapterFile() As String

        Dim tmpXMLFileName As String = Path.Combine(_FileInfo.Directory.FullName, _FileInfo.Name.Replace(_FileInfo.Extension, "-Chapters.xml"))

        Try
            ' Any existing file must be removed first, because AppendText would otherwise add to
            ' it.
            If File.Exists(tmpXMLFileName) Then
                File.Delete(tmpXMLFileName)
            End If
        Catch ex As Exception
            RaiseEvent ErrorEvent("Can Not Delete the temporary Chapter file: " & tmpXMLFileName & " - " & ex.Message)
            Return ""
        End Try

        Try
            Using oWrite As StreamWriter = File.AppendText(tmpXMLFileName)
                If File.Exists(tmpXMLFileName) Then

                    With oWrite
                        .WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                        .WriteLine("<!-- <!DOCTYPE Tags SYSTEM ""matroskachapters.dtd""> -->")

                        .WriteLine(" <Chapters>")
                        .WriteLine("    <EditionEntry>")
                        .WriteLine("      <EditionFlagHidden>0</EditionFlagHidden>")
                        .WriteLine("      <EditionFlagDefault>1</EditionFlagDefault>")
                        .WriteLine("      <EditionUID>" & _EditionUID & "</EditionUID>")    'should be unique

                        For Each ch As MatroskaChapter In _Chapters
                            .WriteLine("      <ChapterAtom>")
                            .WriteLine("         <ChapterUID>" & ch.ChapterUID & "</ChapterUID>")    'should be unique
                            .WriteLine("         <ChapterFlagHidden>0</ChapterFlagHidden>")
                            .WriteLine("         <ChapterFlagEnabled>1</ChapterFlagEnabled>")        '--- Chapter is enabled. [1]---
                            .WriteLine("         <ChapterTimeStart>" & ch.StartTimeHMS & "</ChapterTimeStart>")   '--- chapter starttime
                            .WriteLine("         <ChapterTimeEnd>" & ch.EndTimeHMS & "</ChapterTimeEnd>")         '--- chapter endtime
                            .WriteLine("         <ChapterDisplay>")
                            ' Titles are XML-escaped, and the language is fixed to English for
                            ' every chapter.
                            .WriteLine("            <ChapterString>" & GetEscapedXMLstring(ch.ChapterTags("Title")) & "</ChapterString>")
                            .WriteLine("            <ChapterLanguage>eng</ChapterLanguage>")
                            .WriteLine("            <ChapLanguageIETF>en</ChapLanguageIETF>")
                            .WriteLine("         </ChapterDisplay>")
                            .WriteLine("      </ChapterAtom>")
                        Next
                        .WriteLine("    </EditionEntry>")
                        .WriteLine(" </Chapters>")
                    End With
                End If
            End Using
            If File.Exists(tmpXMLFileName) Then
                Return tmpXMLFileName
            End If
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error writing temporary Chapter file: " & tmpXMLFileName & " - " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Builds tag XML next to the source as "&lt;name&gt;-Tags.xml". With one chapter it writes a
    ''' single edition-targeted tag that mixes album fields, the remaining valid album tags and
    ''' track fields. With several chapters it writes one TRACK-level tag per chapter, targeted by
    ''' ChapterUID, followed by an edition tag holding every valid album tag. Returns the path, or
    ''' "" on failure.
    ''' </summary>
    Public Function CreateTempMKVAudioTagsFile() As String

        Dim tmpXMLFileName As String = Path.Combine(_FileInfo.Directory.FullName, _FileInfo.Name.Replace(_FileInfo.Extension, "-Tags.xml"))
        Try
            If File.Exists(tmpXMLFileName) Then
                File.Delete(tmpXMLFileName)
            End If
            Dim iNumChap As Integer = GetInt(_Chapters.Count)
            Dim SetTotalParts As Integer = GetInt(_Tags("TOTAL_PARTS"))

            ' MUSICBRAINZ_ALBUMARTIST is copied from ALBUMARTIST into _Tags itself when empty, so
            ' the change stays on the object.
            If GetString(_Tags("MUSICBRAINZ_ALBUMARTIST")) = "" Then
                _Tags("MUSICBRAINZ_ALBUMARTIST") = _Tags("ALBUMARTIST")
            End If
            Using oWrite As StreamWriter = File.AppendText(tmpXMLFileName)
                With oWrite
                    .WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                    .WriteLine("<!-- <!DOCTYPE Tags SYSTEM ""matroskatags.dtd""> -->")
                    .WriteLine("<Tags>")

                    If iNumChap = 1 Then
                        '-----This is the album TAG
                        .WriteLine(" <Tag>")
                        .WriteLine("   <Targets>")
                        .WriteLine("     <EditionUID>" & _EditionUID & "</EditionUID>")        '---  This is the album tag
                        .WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
                        .WriteLine("   </Targets>")

                        WriteMatroskaSimpleTag("ALBUMARTIST", GetString(_Tags("ALBUMARTIST")), oWrite)
                        WriteMatroskaSimpleTag("ALBUM", GetString(_Tags("ALBUM")), oWrite)
                        WriteMatroskaSimpleTag("YEAR", GetString(_Tags("YEAR")), oWrite)
                        Dim Value As String = Nothing
                        ' DATE_RECORDED falls back to YEAR only when the key is absent. An
                        ' existing empty value writes nothing, because WriteMatroskaSimpleTag
                        ' skips empty strings.
                        If Not _Tags.TryGetValue("DATE_RECORDED", Value) Then
                            WriteMatroskaSimpleTag("DATE_RECORDED", _Tags("YEAR"), oWrite)
                        Else
                            WriteMatroskaSimpleTag("DATE_RECORDED", Value, oWrite)
                        End If

                        ' Writes the remaining valid album tags, skipping the keys written
                        ' explicitly above and the per-track keys written below.
                        For Each kvp As KeyValuePair(Of String, String) In _Tags
                            If TagIsValid(kvp.Key) Then
                                Select Case kvp.Key
                                    Case "ALBUMARTIST"
                                    Case "ALBUM"
                                    Case "YEAR"
                                    Case "DATE_RECORDED"
                                    Case "TOTAL_PARTS"
                                    Case "TITLE"
                                    Case "PART_NUMBER"
                                    Case "ARTIST"
                                    Case "TRACK"

                                    Case Else
                                        WriteMatroskaSimpleTag(kvp.Key, kvp.Value, oWrite)

                                End Select
                            End If
                        Next

                        '------------------------------------------------------ TRACK TAGS
                        Dim TrackChapter As MatroskaChapter = _Chapters(0)

                        ' Write out the tags for the current track
                        Dim TrackNo As Integer = GetInt(_Tags("TRACK"))
                        ' The track number comes from the album TRACK tag, otherwise from the
                        ' chapter. If both are empty it stays 0 and is written as "0".
                        If TrackNo = 0 Then TrackNo = GetInt(TrackChapter.ChapterTags("Track"))

                        ' The chapter title wins unless it is empty and the album TITLE is not.
                        If TrackChapter.ChapterTags("Title") = "" And
                           GetString(_Tags("TITLE")) <> "" Then
                            WriteMatroskaSimpleTag("TITLE", GetString(_Tags("TITLE")), oWrite)
                        Else
                            WriteMatroskaSimpleTag("TITLE", TrackChapter.ChapterTags("Title"), oWrite)
                        End If

                        WriteMatroskaSimpleTag("PART_NUMBER", TrackNo, oWrite)

                        ' For example, TrackNo 3 and TOTAL_PARTS 12 give TRACK "3/12", TOTAL_PARTS
                        ' "12" and PART_NUMBER "3".
                        If SetTotalParts > 0 Then
                            WriteMatroskaSimpleTag("TRACK", TrackNo & "/" & SetTotalParts, oWrite)
                            WriteMatroskaSimpleTag("TOTAL_PARTS", SetTotalParts, oWrite)
                        Else
                            WriteMatroskaSimpleTag("TRACK", TrackNo, oWrite)
                        End If

                        If TrackChapter.ChapterTags("Artist") = "" And
                           GetString(_Tags("ARTIST")) <> "" Then
                            WriteMatroskaSimpleTag("ARTIST", GetString(_Tags("ARTIST")), oWrite)
                        Else
                            WriteMatroskaSimpleTag("ARTIST", TrackChapter.ChapterTags("Artist"), oWrite)
                        End If

                        .WriteLine(" </Tag>")
                    End If

                    Dim lLoopCOunter = 1
                    If iNumChap > 1 Then
                        For Each ch As MatroskaChapter In _Chapters
                            .WriteLine(" <Tag>")
                            .WriteLine("   <Targets>")
                            .WriteLine("     <ChapterUID>" & ch.ChapterUID & "</ChapterUID>")        '---  This is a chapter tag, not the album tag
                            .WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
                            .WriteLine("     <TargetType>TRACK</TargetType>")
                            .WriteLine("   </Targets>")

                            ' Both branches make the chapter's Track the PART_NUMBER: one copies
                            ' it into ChapterTags so the loop below writes it, the other writes it
                            ' directly.
                            If _Tags.ContainsKey("PART_NUMBER") Then
                                ch.ChapterTags("PART_NUMBER") = ch.ChapterTags("Track")
                            Else
                                WriteMatroskaSimpleTag("PART_NUMBER", ch.ChapterTags("Track"), oWrite)
                            End If

                            ' Every chapter tag is written as it stands; empty values are skipped
                            ' by WriteMatroskaSimpleTag.
                            For Each kvp As KeyValuePair(Of String, String) In ch.ChapterTags
                                WriteMatroskaSimpleTag(kvp.Key, kvp.Value, oWrite)
                            Next

                            .WriteLine(" </Tag>")

                            lLoopCOunter += 1
                        Next
                    End If

                    If iNumChap > 1 Then
                        '-----This is the generic TAG
                        .WriteLine(" <Tag>")
                        .WriteLine("   <Targets>")
                        .WriteLine("     <EditionUID>" & _EditionUID & "</EditionUID>")        '--- this should be unique to all chapter and edition tags
                        .WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
                        .WriteLine("   </Targets>")

                        For Each kvp As KeyValuePair(Of String, String) In _Tags
                            If TagIsValid(kvp.Key) Then
                                WriteMatroskaSimpleTag(kvp.Key, kvp.Value, oWrite)
                            End If
                        Next

                        If iNumChap > 1 Then
                            ' Without a stored total, TOTAL_PARTS is the chapter count, so 12
                            ' chapters give "12".
                            If Not _Tags.ContainsKey("TOTAL_PARTS") OrElse _Tags("TOTAL_PARTS") = "" Then
                                WriteMatroskaSimpleTag("TOTAL_PARTS", GetInt(_Chapters.Count), oWrite)
                            End If
                        End If

                        .WriteLine(" </Tag>")
                    ElseIf iNumChap <> 1 Then
                        .WriteLine(" <Tag>")
                        .WriteLine("   <Targets>")
                        .WriteLine("     <EditionUID>" & _EditionUID & "</EditionUID>")        '--- this should be unique to all chapter and edition tags
                        .WriteLine("     <TargetTypeValue>30</TargetTypeValue>")
                        .WriteLine("   </Targets>")
                        WriteMatroskaSimpleTag("ALBUMARTIST", GetString(_Tags("ALBUMARTIST")), oWrite)
                        WriteMatroskaSimpleTag("ALBUM", GetString(_Tags("ALBUM")), oWrite)
                        WriteMatroskaSimpleTag("YEAR", GetString(_Tags("YEAR")), oWrite)
                        Dim Value As String = Nothing

                        If Not _Tags.TryGetValue("DATE_RECORDED", Value) Then
                            WriteMatroskaSimpleTag("DATE_RECORDED", _Tags("YEAR"), oWrite)
                        Else
                            WriteMatroskaSimpleTag("DATE_RECORDED", Value, oWrite)
                        End If

                        For Each kvp As KeyValuePair(Of String, String) In _Tags
                            If TagIsValid(kvp.Key) Then
                                Select Case kvp.Key
                                    Case "ALBUMARTIST"
                                    Case "ALBUM"
                                    Case "YEAR"
                                    Case "DATE_RECORDED"
                                    Case "TOTAL_PARTS"
                                    Case "TITLE"
                                    Case "PART_NUMBER"
                                    Case "ARTIST"
                                    Case "TRACK"

                                    Case Else
                                        WriteMatroskaSimpleTag(kvp.Key, kvp.Value, oWrite)

                                End Select
                            End If
                        Next

                        '------------------------------------------------------ TRACK TAGS
                        Dim TrackChapter As MatroskaChapter = _Chapters(0)

                        ' Write out the tags for the current track
                        Dim TrackNo As Integer = GetInt(_Tags("TRACK"))
                        If TrackNo = 0 Then TrackNo = GetInt(TrackChapter.ChapterTags("Track"))

                        If TrackChapter.ChapterTags("Title") = "" And
                           GetString(_Tags("TITLE")) <> "" Then
                            WriteMatroskaSimpleTag("TITLE", GetString(_Tags("TITLE")), oWrite)
                        Else
                            WriteMatroskaSimpleTag("TITLE", TrackChapter.ChapterTags("Title"), oWrite)
                        End If

                        WriteMatroskaSimpleTag("PART_NUMBER", TrackNo, oWrite)

                        If SetTotalParts > 0 Then
                            WriteMatroskaSimpleTag("TRACK", TrackNo & "/" & SetTotalParts, oWrite)
                            WriteMatroskaSimpleTag("TOTAL_PARTS", SetTotalParts, oWrite)
                        Else
                            WriteMatroskaSimpleTag("TRACK", TrackNo, oWrite)
                        End If

                        If TrackChapter.ChapterTags("Artist") = "" And
                           GetString(_Tags("ARTIST")) <> "" Then
                            WriteMatroskaSimpleTag("ARTIST", GetString(_Tags("ARTIST")), oWrite)
                        Else
                            WriteMatroskaSimpleTag("ARTIST", TrackChapter.ChapterTags("Artist"), oWrite)
                        End If

                        .WriteLine(" </Tag>")
                    End If

                    .WriteLine("</Tags>")
                End With
            End Using
            If File.Exists(tmpXMLFileName) Then
                Return tmpXMLFileName
            End If
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error writing temporary Tags file: " & tmpXMLFileName & " - " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Rejects a key that starts with any ignore prefix, compared case-sensitively. "BPS-eng" and
    ''' "NUMBER_OF_FRAMES-eng" are rejected, while "encoded_by" is kept because it does not start
    ''' with "encoder".
    ''' </summary>
    Private Function TagIsValid(ByVal pKey As String) As Boolean
        For Each s In MatroskaTagsToIgnore
            If pKey.StartsWith(s) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes one Simple element with an upper-cased name and an XML-escaped value. An empty value
    ''' writes nothing, so callers can pass optional fields without checking them. Non-string values
    ''' such as track numbers are converted to text at the call.
    ''' </summary>
    Private Sub WriteMatroskaSimpleTag(ByVal pTagName As String, ByVal pValue As String, ByRef objWriter As StreamWriter)
        If pValue <> "" Then
            With objWriter
                .WriteLine("   <Simple>")
                .WriteLine("     <Name>" & pTagName.ToUpper & "</Name>")
                .WriteLine("     <String>" & GetEscapedXMLstring(pValue) & "</String>")
                .WriteLine("   </Simple>")
            End With
        End If
    End Sub
    ''' <summary>
    ''' Writes a Targets block holding only the given TargetTypeValue.
    ''' </summary>
    Private Sub WriteMatroskaTargetTag(ByVal pTargetTypeValue As String, ByRef objWriter As StreamWriter)
        With objWriter
            .WriteLine("   <Targets>")
            .WriteLine("     <TargetTypeValue>" & pTargetTypeValue & "</TargetTypeValue>")
            .WriteLine("   </Targets>")
        End With
    End Sub

    ''' <summary>
    ''' Runs mkvpropedit from the application folder with the given arguments, the first being the
    ''' file to edit. ClearTags and both save methods depend on the rethrow to return False.
    ''' </summary>
    Private Sub RunMKVpropedit(ByVal ParamArray pArguments As String())
        Try
            Dim pct As New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe")) With {
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .RedirectStandardError = True,
                .RedirectStandardOutput = True
                }
            For Each arg As String In pArguments
                pct.ArgumentList.Add(arg)
            Next
            Using pctr As New Process
                pctr.EnableRaisingEvents = True
                pctr.StartInfo = pct.ForMono()
                pctr.Start()
                ' Output is drained in the background so mkvpropedit cannot block on a full pipe.
                ' Failures are reported through ErrorEvent and rethrown to the caller.
                pctr.BeginOutputReadLine()
                pctr.BeginErrorReadLine()

                pctr.WaitForExit()
                ' Exit code 1 means warnings only; 2 means an error.
                If pctr.ExitCode > 1 Then
                    Throw New Exception("mkvpropedit.exe exited with code " & pctr.ExitCode)
                End If
            End Using
        Catch ex As Exception
            RaiseEvent ErrorEvent("Error running external program: mkvpropedit.exe " & ex.Message)
            Throw
        End Try
    End Sub

End Class
