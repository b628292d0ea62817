' Scans one media folder and condenses its audio and video files into a single clsMediaFolderInfo
' record for a music, music video, movie or TV series library. The mode string passed to
' ProcessFolderFilesAsync picks the branch. That public method handles disc-structure folders
' (BDMV, AUDIO_TS, VIDEO_TS) from folder names and NFO data alone. For any other folder it calls
' ProcessFolderMediaFilesAsync, which walks the files, reads tags through TagLib or MatroskaFile
' and stream details through MediaInfo, and fills per-folder ConcurrentBag fields.
' ProcessFolderFilesAsync then joins those bags into space-separated summaries, builds the
' mode-specific record and attaches poster and fanart found by GetArtDimensions. The bags, the
' mode and the episode list live on the instance and are replaced for each folder, so calls on one
' instance must not overlap, and FileFKey and the codec flags must be written before a folder is
' processed.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Text
Imports System.Xml
Imports DevExpress.XtraEditors
Imports VelsaVo
Public Class clsMediaFileFolderProcessor
    ''' <summary>
    ''' Space-separated list of extensions that decides which files count as media.
    ''' ProcessFolderMediaFilesAsync tests it with a case-insensitive substring search, so ".MKV"
    ''' qualifies as well as ".mkv".
    ''' </summary>
    Private mFileMediaTypesToDisplay As String = ".flac .m4a .mka .mp3 .aac .ape .wav .wv .wavpack .wma .dsf .dff .dts .ogg .aiff .m2ts .mkv .mp4 .vob .avi .iso"
    ''' <summary>
    ''' Extensions handed to TagLib in GetMusicTags. .mkv and .mka are absent, so GetMusicTags sends
    ''' them to its MatroskaFile branch instead.
    ''' </summary>
    Private mFileTypesForTagLib As String = ".flac .m4a .mp3 .aac .ape .wav .wv .wavpack .dsf .dff .dts .wma .ogg .aiff .mp4"
    ''' <summary>
    ''' Pipe-delimited names of subfolders to skip. The lookup wraps the folder name in pipes, so
    ''' only whole names match, case-sensitively: "Art" is skipped, but "Artwork" or "art" is not.
    ''' </summary>
    Private mFoldersToIgnore As String = "|.actors|extrafanart|extrathumbs|information|CERTIFICATE|Pixels|Graphics|Art|"
    ''' <summary>
    ''' Per-folder aggregation bags, refilled for each folder by ProcessFolderMediaFilesAsync and
    ''' read back by ProcessFolderFilesAsync when it builds the summary. ConcurrentBag enumeration
    ''' order is not insertion order, so the joined summaries need not follow file order.
    ''' </summary>
    Private SamplingRateList As New ConcurrentBag(Of String)
    Private BitDepthList As New ConcurrentBag(Of String)
    Private MediaFileTypeList As New ConcurrentBag(Of String)
    Private CodecInfoList As New ConcurrentBag(Of String)
    Private ResolutionList As New ConcurrentBag(Of String)
    ''' <summary>
    ''' Used here only to total the bytes under disc-structure folders.
    ''' </summary>
    Private mFileCompare As New clsFileCompare

    ''' <summary>
    ''' Mode string ("Music", "Music Videos", "Movies" or "TV Series") copied from each
    ''' ProcessFolderFilesAsync call. GetMediaInfo and ProcessFolderMediaFilesAsync branch on it, so
    ''' it must be set before they run.
    ''' </summary>
    Private mMEDIATYPE_MODE As String = ""
    ''' <summary>
    ''' Copied on each call. When True, every music file after the first also has its tag tracks
    ''' appended to the album's track list.
    ''' </summary>
    Private _AddFolderMediaFiles As Boolean = False
    Private mDoNotProcessSubFolders As Boolean = False
    Private _MediaFolderInfo As clsMediaFolderInfo = Nothing
    Private _MediaFolderFileList As New ConcurrentBag(Of clsMediaFileInfo)
    Private _MusicTrackList As New ConcurrentBag(Of MusicTrackProperties)
    ''' <summary>
    ''' Replaced wholesale at the end of ProcessFolderMediaFilesAsync in TV mode and then copied
    ''' into the series record by ProcessFolderFilesAsync, so the record gets the episodes of the
    ''' folder just scanned.
    ''' </summary>
    Private _TVEpisodesList As New ConcurrentBag(Of EpisodeProperties) 'Tv Episodes for a TV Series
    ''' <summary>
    ''' Polled before a folder starts and before and after each file. Nothing in this class resets
    ''' it, so it stays in effect until the caller writes False.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    ''' <summary>
    ''' When False, no MediaInfo probing is done, which leaves the codec, resolution, sampling rate
    ''' and bit depth summaries empty.
    ''' </summary>
    Private mGetCodecInfo As Boolean = False
    ''' <summary>
    ''' When True, only the first media file of each folder is probed. In Movies mode only the first
    ''' file is probed regardless of this flag.
    ''' </summary>
    Private _GetCodecForFirstMediaFileOnly As Boolean = False
    ''' <summary>
    ''' Stamped as AlbumKey on album records and as AlbumFKey on file records, so it must be written
    ''' before the folder it belongs to is processed.
    ''' </summary>
    Private mFileFKey As Integer = 0
    Public WriteOnly Property CancelProcessing() As Boolean
        Set(ByVal value As Boolean)
            mCancelProcessing = value
        End Set
    End Property
    Public WriteOnly Property GetCodecInfo() As Boolean
        Set(ByVal value As Boolean)
            mGetCodecInfo = value
        End Set
    End Property
    Public WriteOnly Property GetCodecForFirstMediaFileOnly() As Boolean
        Set(ByVal value As Boolean)
            _GetCodecForFirstMediaFileOnly = value
        End Set
    End Property
    Public WriteOnly Property FileFKey() As Integer
        Set(ByVal value As Integer)
            mFileFKey = value
        End Set
    End Property
    ''' <summary>
    ''' Finds poster and fanart images and their pixel sizes. With a prefix (a season folder name),
    ''' it looks in pDirectory for "&lt;prefix without spaces&gt;-poster.jpg" and "-fanart.jpg",
    ''' falls back to plain poster.jpg and fanart.jpg, and stores full paths. Without a prefix, it
    ''' scans every .jpg and stores bare file names, and a later matching file overwrites an earlier
    ''' one; .png files are tried only when no poster was found. On error it shows a message and
    ''' returns whatever was filled so far.
    ''' </summary>
    Private Function GetArtDimensions(pDirectory As DirectoryInfo, Optional ByVal pImageFilePrefix As String = "") As ImageileInfo
        Dim mFileName As String = ""
        Dim arMediaImages As New ImageileInfo
        arMediaImages.Poster = ""
        arMediaImages.PosterSize = ""
        arMediaImages.Fanart = ""
        arMediaImages.FanartSize = ""
        Try
            If pImageFilePrefix <> "" Then
                ' Spaces are stripped from the prefix: for "Season 1" the names sought are
                ' "Season1-poster.jpg" and "Season1-fanart.jpg".
                Dim mPosterName As String = pImageFilePrefix.Replace(" ", "") + "-poster.jpg"
                Dim mFanartName As String = pImageFilePrefix.Replace(" ", "") + "-fanart.jpg"
                mFileName = System.IO.Path.Combine(pDirectory.FullName, mPosterName)
                If File.Exists(mFileName) Then
                    arMediaImages.Poster = mFileName
                    arMediaImages.PosterSize = GetImageSizes(mFileName)
                End If

                'Seasons folder files
                If arMediaImages.Poster = "" Then
                    ' The generic poster.jpg is used only when no prefix-specific poster exists.
                    mFileName = System.IO.Path.Combine(pDirectory.FullName, "poster.jpg")
                    If File.Exists(mFileName) Then
                        arMediaImages.Poster = mFileName
                        arMediaImages.PosterSize = GetImageSizes(mFileName)
                    End If
                End If

                mFileName = System.IO.Path.Combine(pDirectory.FullName, mFanartName)
                If File.Exists(mFileName) Then
                    arMediaImages.Fanart = mFileName
                    arMediaImages.FanartSize = GetImageSizes(mFileName)
                End If
                ' The fanart.jpg path is built unconditionally but taken only when the prefixed
                ' fanart was not found.
                mFileName = System.IO.Path.Combine(pDirectory.FullName, "fanart.jpg") 'Just in case the search or the season has the same name
                If arMediaImages.Fanart = "" AndAlso File.Exists(mFileName) Then
                    arMediaImages.Fanart = mFileName
                    arMediaImages.FanartSize = GetImageSizes(mFileName)
                End If
                ' Returning here keeps the prefix path from falling into the directory scan below.
                Return arMediaImages
            Else
                ' Classification is by substring of the lowercased name, tested in order: "folder"
                ' or "poster", then "fanart", then "cover". So "cover-fanart.jpg" counts as
                ' fanart, and when several posters exist the last one enumerated wins.
                For Each mfile As FileInfo In pDirectory.EnumerateFiles("*.jpg")
                    mFileName = mfile.Name.ToLower
                    If mFileName.Contains("folder") Or mFileName.Contains("poster") Then
                        arMediaImages.Poster = mfile.Name
                        arMediaImages.PosterSize = GetImageSizes(mfile.FullName)
                    ElseIf mFileName.Contains("fanart") Then
                        arMediaImages.Fanart = mfile.Name
                        arMediaImages.FanartSize = GetImageSizes(mfile.FullName)
                    ElseIf mFileName.Contains("cover") Then
                        arMediaImages.Poster = mfile.Name
                        arMediaImages.PosterSize = GetImageSizes(mfile.FullName)
                    End If
                Next
                ' PNG files are considered only for the poster and only when no JPG poster turned
                ' up. The first name containing "folder" or "cover" ends the search.
                If arMediaImages.Poster = "" Then
                    For Each mfile As FileInfo In pDirectory.EnumerateFiles("*.png")
                        mFileName = mfile.Name.ToLower
                        If mFileName.Contains("folder") Or mFileName.Contains("cover") Then
                            arMediaImages.Poster = mfile.Name
                            arMediaImages.PosterSize = GetImageSizes(mfile.FullName)
                            Exit For
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            ' The message shows the directory and the last file name examined before the failure.
            XtraMessageBox.Show("Error in GetArtDimensions:" + pDirectory.Name + "\" + mFileName + ControlChars.NewLine + ex.Message)
        End Try
        Return arMediaImages
    End Function
    ''' <summary>
    ''' Loads the image and formats its size as width "x" height: a 1000 by 1500 pixel image gives
    ''' "1000x1500". Any load failure yields an empty string.
    ''' </summary>
    Private Function GetImageSizes(pFullFilePath As String) As String
        Dim mDimensions = ""
        Try
            ' Using disposes the Image, which releases the file handle that Image.FromFile keeps
            ' open.
            Using mImage As Image = Image.FromFile(pFullFilePath)
                mDimensions = mImage.Width & "x" & mImage.Height
            End Using
        Catch ex As Exception

        End Try
        Return mDimensions
    End Function
    ''' <summary>
    ''' Reads album-level tags for one file. Extensions in the TagLib list give one track per file;
    ''' .mkv and .mka give one track per chapter through MatroskaFile; any other extension gets no
    ''' tags. Whichever path ran, a missing album and artist are then derived from the file or
    ''' folder name, and the year from bracketed text in the folder name.
    ''' </summary>
    Private Function GetMusicTags(ByVal pMediaFile As FileInfo, pDuration As Single) As MusicAlbumProperties
        Dim mMusicAlbumProperties As New MusicAlbumProperties
        Dim mExtension As String = pMediaFile.Extension.ToLower
        Try
            ' "skip" files that are not supported music formats for TagLib
            If mFileTypesForTagLib.Contains(mExtension) Then
                Try
                    Using tagFile = TagLib.File.Create(pMediaFile.FullName)
                        With mMusicAlbumProperties
                            .Album = tagFile.Tag.Album
                            ' The track number goes through GetInt, and the duration is the
                            ' caller's value, not one read from the tags.
                            .TrackList.Add(New MusicTrackProperties With {.Title = tagFile.Tag.Title, .Track = GetInt(tagFile.Tag.Track), .FileName = pMediaFile.Name, .Duration = pDuration})
                            .Year = GetString(tagFile.Tag.Year)
                            .Comment = tagFile.Tag.Comment
                            ' The album artist is preferred, with the first performer as the
                            ' fallback.
                            If tagFile.Tag.AlbumArtists.Length > 0 Then
                                .Artist = tagFile.Tag.AlbumArtists(0)
                            ElseIf tagFile.Tag.Performers.Length > 0 Then
                                .Artist = tagFile.Tag.Performers(0)
                            End If
                            ' Only one or two genres are kept, joined with "|" when there are two.
                            ' Three or more leave Genre empty.
                            If (tagFile.Tag.Genres.Length = 1) Then
                                .Genre = tagFile.Tag.Genres(0)
                            ElseIf (tagFile.Tag.Genres.Length = 2) Then
                                .Genre = tagFile.Tag.Genres(0) + "|" + tagFile.Tag.Genres(1)
                            End If
                        End With
                    End Using
                Catch ex As Exception
                    ' When TagLib fails before album or artist is set, both become "Not Tagged".
                    ' This also stops the name-based fallback below from running.
                    With mMusicAlbumProperties
                        If .Album = "" And .Artist = "" Then
                            .Artist = "Not Tagged"
                            .Album = "Not Tagged"
                        End If
                    End With
                End Try
            ElseIf mExtension = ".mkv" Or mExtension = ".mka" Then
                ' .mkv and .mka files are read through MatroskaFile: album fields come from its
                ' tag dictionary and tracks from its chapters.
                Dim mMatroskaFile As New MatroskaFile(pMediaFile)
                mMatroskaFile.GetMetadata()
                mMusicAlbumProperties.Artist = mMatroskaFile.Tags("Artist")
                mMusicAlbumProperties.Album = mMatroskaFile.Tags("Album")
                mMusicAlbumProperties.Year = mMatroskaFile.Tags("DATE_RECORDED")
                mMusicAlbumProperties.Genre = mMatroskaFile.Tags("Genre")
                mMusicAlbumProperties.Comment = mMatroskaFile.Tags("Comment")
                ' Chapters become tracks. A chapter whose TRACK tag gives 0 from GetInt takes its
                ' 1-based position, so unnumbered chapters become 1, 2, 3 and so on.
                Dim mTrackIndex As Integer = 1
                If mMatroskaFile.Chapters.Count > 0 Then
                    For Each mChapter As MatroskaChapter In mMatroskaFile.Chapters
                        Dim mTrack As Integer = GetInt(mChapter.ChapterTags("TRACK"))
                        If mTrack = 0 Then mTrack = mTrackIndex
                        mMusicAlbumProperties.TrackList.Add(New MusicTrackProperties With {.FileName = pMediaFile.Name, .Title = GetString(mChapter.ChapterTags("Title")), .Track = mTrack, .Artist = GetString(mChapter.ChapterTags("Artist")), .Duration = GetSingle(mChapter.DurationDec)})
                        mTrackIndex = mTrackIndex + 1
                    Next
                End If
                mMatroskaFile = Nothing
            End If
            Dim mYear As String = ""
            With mMusicAlbumProperties
                ' When both album and artist are missing, the file name without its extension is
                ' parsed for them. The year is taken from brackets in the folder name only when
                ' neither the tags nor the parse produced one.
                If .Album = "" And .Artist = "" Then
                    'replace artist - album in folder or title
                    Dim mMediaFileName As String = Replace(pMediaFile.Name, mExtension, "")
                    GetArtistTitleAndYearFromFileFolderName(mMediaFileName, .Album, .Artist, mYear, "")
                    If .Year = "" And mYear = "" Then
                        .Year = GetYearFromStringWithBrackets(pMediaFile.Directory.Name)
                    End If
                ' When only the album is missing, the folder name is parsed for it, and the parsed
                ' year fills Year only when the tags had none.
                ElseIf .Album = "" Then
                    'replace artist - album in folder or title
                    GetArtistTitleAndYearFromFileFolderName(pMediaFile.Directory.Name, "", .Album, mYear, "")
                    If .Year = "" Then
                        .Year = mYear
                    End If
                End If
            End With
        Catch ex As Exception
            ' The OK/Cancel result is not acted on; processing continues with the name-based
            ' fallback below.
            XtraMessageBox.Show("Error getting Tags for file: " + ControlChars.NewLine + pMediaFile.FullName + ControlChars.NewLine + ex.Message, "Error", MessageBoxButtons.OKCancel)
            With mMusicAlbumProperties
                If .Album = "" And .Artist = "" Then
                    ' Here the parsed year goes straight into Year, and the bracketed folder year
                    ' is tried if Year is still empty.
                    GetArtistTitleAndYearFromFileFolderName(Replace(pMediaFile.Name, mExtension, ""), .Album, .Artist, .Year, "")
                    If .Year = "" Then
                        .Year = GetYearFromStringWithBrackets(pMediaFile.Directory.Name)
                    End If
                End If
            End With
        End Try
        Return mMusicAlbumProperties
    End Function
    ''' <summary>
    ''' Probes one file with MediaInfo and returns one MediaCodecInfo per audio stream. Each Info
    ''' label joins codec, channel layout and bit-depth/rate text with spaces. In video modes the
    ''' first entry also carries the video summary from GetMediaVideoInfo. An .iso file is not
    ''' opened and yields a single "ISO" entry. Any exception shows a message and returns Nothing,
    ''' which ProcessFolderMediaFilesAsync replaces with an empty list.
    ''' </summary>
    Private Function GetMediaInfo(ByVal pMediaFile As FileInfo) As List(Of MediaCodecInfo)
        Dim mMediaCodecInfoList As New List(Of MediaCodecInfo)
        Dim mCodec As String
        Dim mVideoDetails As String = ""
        ' ISO images are reported without probing, with empty bit depth, sampling rate and
        ' resolution.
        If pMediaFile.Extension.ToLower = ".iso" Then
            Dim mMediaCodecInfo As New MediaCodecInfo
            mMediaCodecInfo.BitDepth = ""
            mMediaCodecInfo.SamplingRate = ""
            mMediaCodecInfo.Resolution = ""
            mMediaCodecInfo.Info = "ISO"
            mMediaCodecInfoList.Add(mMediaCodecInfo)
            Return mMediaCodecInfoList
        End If
        Try
            Using mediaFile As New MediaInfo(pMediaFile.FullName)
                ' Video details are read only in the three video modes; in Music mode Resolution
                ' stays empty.
                If mMEDIATYPE_MODE = "Movies" Or mMEDIATYPE_MODE = "TV Series" Or mMEDIATYPE_MODE = "Music Videos" Then
                    mVideoDetails = GetMediaVideoInfo(pMediaFile, mediaFile)
                End If
                ' The loop bound is the audio StreamCount read from stream 0. When that count is 0
                ' the body never runs and the list is empty.
                For i As Integer = 0 To GetInt(mediaFile.Get_(StreamKind.Audio, 0, "StreamCount", InfoKind.Text, InfoKind.Name)) - 1

                    Dim mIs3D As Integer = 0
                    ' The numeric rate feeds the combined bit-depth/rate label, while SamplingRate
                    ' below stores the text form from ConvertTokHz.
                    Dim mSampleRate As Integer = GetInt(mediaFile.Get_(StreamKind.Audio, i, "SamplingRate", InfoKind.Text, InfoKind.Name))
                    Dim mChannels As String = mediaFile.Get_(StreamKind.Audio, i, "Channel(s)", InfoKind.Text, InfoKind.Name)

                    Dim mBitrate As Integer = GetInt(mediaFile.Get_(StreamKind.Audio, i, "BitRate", InfoKind.Text, InfoKind.Name))
                    Dim mMediaCodecInfo As New MediaCodecInfo
                    mMediaCodecInfo.BitDepth = mediaFile.Get_(StreamKind.Audio, i, "BitDepth", InfoKind.Text, InfoKind.Name)
                    mMediaCodecInfo.Bitrate = ConvertBitrateString(mBitrate)
                    mMediaCodecInfo.SamplingRate = ConvertTokHz(mediaFile.Get_(StreamKind.Audio, i, "SamplingRate", InfoKind.Text, InfoKind.Name))
                    'Only record the video details for the first audio track
                    mMediaCodecInfo.Resolution = mVideoDetails
                    ' The video summary is kept on the first audio entry only, so it is not
                    ' repeated for every stream.
                    If i > 0 Then
                        mMediaCodecInfo.Resolution = ""
                    End If
                    Dim mCombinedBitDepthAndSamplingRate As String = GetCombinedBitDepthAndSampleRate(mMediaCodecInfo.BitDepth, mSampleRate)
                    Dim mCodecCommercialName As String = mediaFile.Get_(StreamKind.Audio, i, "Format_Commercial", InfoKind.Text, InfoKind.Name)
                    ' Known commercial names are shortened to compact labels, and any other name
                    ' is kept as reported. Names containing "3D" trigger an object count through
                    ' GetMediaObjects.
                    Select Case mCodecCommercialName
                        Case "DTS-HD Master Audio"
                            mCodec = "DTS-HDMA"
                        Case "DTS-HD MA + DTS:X"
                            mCodec = "DTS:X"
                        Case "Dolby TrueHD with Dolby Atmos"
                            mCodec = "Atmos (TrueHD)"
                        Case "Dolby TrueHD"
                            mCodec = "TrueHD"
                        Case "Dolby Digital Plus with Dolby Atmos"
                            mCodec = "Atmos (DDP JOC)"
                        Case "Dolby Digital Plus"
                            mCodec = "DDP"
                        Case Else
                            mCodec = mCodecCommercialName
                            If mCodec.Contains("3D") Then
                                mIs3D = GetMediaObjects(pMediaFile.FullName)
                            End If
                    End Select
                    ' For object-based 3D audio the channel text reads like "8ch (12 objects) "
                    ' followed by the bitrate text, and the bit-depth/rate part is kept. Otherwise
                    ' GetChannelsInfo names the layout and may blank the bit-depth/rate text.
                    If mIs3D > 0 Then
                        mCodec = mCodec.Replace("3D Audio", "3D")
                        mMediaCodecInfo.Bitrate = ConvertBitrateString(mBitrate)
                        mChannels = mChannels + "ch (" + GetString(mIs3D) + " objects) " + mMediaCodecInfo.Bitrate
                    Else
                        mChannels = GetChannelsInfo(mChannels, mCodec, mCombinedBitDepthAndSamplingRate)
                    End If
                    ' Trim removes the stray spaces left when the channel or bit-depth/rate part
                    ' is empty. For example, a 2-channel stream named "FLAC" gives "FLAC Stereo"
                    ' followed by the combined text.
                    mMediaCodecInfo.Info = $"{mCodec} {mChannels} {mCombinedBitDepthAndSamplingRate}".Trim

                    mMediaCodecInfoList.Add(mMediaCodecInfo)
                Next
            End Using

            Return mMediaCodecInfoList
        Catch ex As Exception
            XtraMessageBox.Show("Error getting Audio Codec data for file: " + ControlChars.NewLine + pMediaFile.FullName + ControlChars.NewLine + ex.Message, "Error", MessageBoxButtons.OKCancel)
        End Try

        ' This line is reached only after an exception.
        Return Nothing

    End Function
    ''' <summary>
    ''' Turns a channel count into a layout name: 1 gives Mono, 2 Stereo, 4 Quad, 6 "5.1", 8 "7.1",
    ''' 0 nothing, and any other count "&lt;n&gt;ch" (5 gives "5ch"). In the 6, 8 and default cases,
    ''' a codec label matching the substring test returns an empty layout. Through the ByRef
    ''' parameter it also clears the caller's bit-depth/rate text, leaving the codec name alone in
    ''' the final label.
    ''' </summary>
    Private Function GetChannelsInfo(pInChannels As String, pCodec As String, ByRef pCombindBitAndSampleRates As String) As String
        Select Case GetInt(pInChannels)
            Case 2
                Return "Stereo"
            Case 4
                Return "Quad"
            Case 6
                If pCodec.Contains("Atmos") Then
                    pCombindBitAndSampleRates = ""
                    Return ""
                Else
                    Return "5.1"
                End If
            Case 8
                If pCodec.Contains("Atmos") Then
                    pCombindBitAndSampleRates = ""
                    Return ""
                Else
                    Return "7.1"
                End If
            Case 0
                Return ""
            Case 1
                Return "Mono"
            Case Else
                If pCodec.Contains("Atmos") Then
                    pCombindBitAndSampleRates = ""
                    Return ""
                Else
                    Return pInChannels + "ch"
                End If
        End Select

    End Function
    ''' <summary>
    ''' Builds a one-line summary of the first video stream from several parts: "WxH", i or p, the
    ''' format, an HDR label for HEVC only, and a bracketed bitrate with spaces removed. For
    ''' example, 1920 by 1080 progressive "AVC" with bitrate text "12.5 Mb/s" gives "1920x1080p AVC
    ''' (12.5Mb/s)".
    ''' </summary>
    Private Function GetMediaVideoInfo(ByVal pMediaFile As FileInfo, ByVal pMI As MediaInfo) As String
        Dim mVideoInfo As New StringBuilder
        Dim mFormat As String = pMI.Get_(StreamKind.Visual, 0, "Format", InfoKind.Text, InfoKind.Name)
        mVideoInfo.Append(pMI.Get_(StreamKind.Visual, 0, "Width", InfoKind.Text, InfoKind.Name) + "x" + pMI.Get_(StreamKind.Visual, 0, "Height", InfoKind.Text, InfoKind.Name))
        Dim mScanType As String = GetString(pMI.Get_(StreamKind.Visual, 0, "ScanType", InfoKind.Text, InfoKind.Name)).Trim

        ' MBAFF counts as interlaced, and an empty or unknown scan type is shown as progressive.
        If mScanType = "Interlaced" Or mScanType = "MBAFF" Then
            mVideoInfo.Append("i")
        ElseIf mScanType = "Progressive" Then
            mVideoInfo.Append("p")
        Else
            mVideoInfo.Append("p")
        End If
        mVideoInfo.Append(" " + mFormat)

        ' Bitrate sources are tried in order: BitRate/String, BitRate_Nominal/String, the raw
        ' Bitrate field, then BitRate_Maximum/String. The first non-empty one wins.
        Dim mBitRate As String = GetString(pMI.Get_(StreamKind.Visual, 0, "BitRate/String", InfoKind.Text, InfoKind.Name)).Trim
        If mBitRate = "" Then
            mBitRate = GetString(pMI.Get_(StreamKind.Visual, 0, "BitRate_Nominal/String", InfoKind.Text, InfoKind.Name)).Trim
        End If
        If mBitRate = "" Then
            mBitRate = GetString(pMI.Get_(StreamKind.Visual, 0, "Bitrate", InfoKind.Text, InfoKind.Name)).Trim
            If mBitRate = "" Then
                mBitRate = GetString(pMI.Get_(StreamKind.Visual, 0, "BitRate_Maximum/String", InfoKind.Text, InfoKind.Name)).Trim
            End If
        End If
        If mBitRate <> "" Then
            mBitRate = "(" + mBitRate.Replace(" ", "") + ")"
        End If
        Dim mHDRFormat As String
        ' HDR labels are derived only when the format contains HEVC; any other format gets none.
        If mFormat.Contains("HEVC") Then
            Dim mHDR As String = GetString(pMI.Get_(StreamKind.Visual, 0, "HDR_Format", InfoKind.Text, InfoKind.Name))
            Dim mHDRString As String = GetString(pMI.Get_(StreamKind.Visual, 0, "HDR_Format/String", InfoKind.Text, InfoKind.Name))
            ' The first branch asks clsDoviInformation for extra detail, then appends a base-layer
            ' label. The tests check "HDR10 compatible" before "HDR10+" before "HDR10" because the
            ' shorter text is contained in the longer ones; testing "HDR10" first would swallow
            ' the HDR10+ case.
            If mHDR.Contains("Dolby Vision") Then
                Dim DV As New clsDoviInformation
                mHDRFormat = "DoVi " + DV.GetGetDoviInformation(pMediaFile.FullName)
                If mHDR.Contains("HDR10 compatible") Then
                    mHDRFormat = mHDRFormat + " HDR10"
                ElseIf mHDRString.Contains("HDR10+") Then
                    mHDRFormat = mHDRFormat + " HDR10+"
                ElseIf mHDRString.Contains("HDR10") Then
                    mHDRFormat = mHDRFormat + " HDR10"
                End If
            ElseIf (mHDRString).Contains("HDR10 compatible") Then
                mHDRFormat = "HDR10"
            ElseIf (mHDRString).Contains("HDR10+") Then
                mHDRFormat = "HDR10+"
            ElseIf (mHDRString).Contains("HDR10") Then
                mHDRFormat = "HDR10"
            ElseIf (mHDRString).Contains("HLG") Then
                mHDRFormat = "HLG"
            Else
                ' An unrecognised HDR description is used as reported, possibly empty.
                mHDRFormat = mHDRString
            End If
        Else
            mHDRFormat = ""
        End If
        If mHDRFormat <> "" Then
            mVideoInfo.Append(" " + mHDRFormat.Trim)
        End If
        If mBitRate <> "" Then
            mVideoInfo.Append(" " + mBitRate)
        End If
        Return mVideoInfo.ToString

    End Function
    ''' <summary>
    ''' Opens the file again and scans MediaInfo's full text report for the first line containing
    ''' "Number of objects", returning the number after that line's first colon. With no such line,
    ''' or on error, it returns 0, which GetMediaInfo treats as not object-based.
    ''' </summary>
    Private Function GetMediaObjects(pMusicFile As String) As Integer
        Try
            Using media As New MediaInfo(pMusicFile)
                Dim lines As String() = media.Inform.Split(vbCrLf, StringSplitOptions.None)
                For Each line As String In lines
                    If line.Contains("Number of objects") Then
                        Dim mInfo = line.Split(":")
                        Return GetInt(mInfo(1).Trim)
                    End If
                Next
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaObjects: " + pMusicFile + ControlChars.NewLine + ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Joins the distinct entries with single spaces: "flac", "flac", "mp3" gives "flac mp3". An
    ''' empty list gives "".
    ''' </summary>
    Private Function MakeSpaceDelimitedString(ByVal pList As List(Of String)) As String
        If pList.Count = 0 Then
            Return ""
        End If
        Dim mResult = ""
        For Each home As String In pList.Distinct().ToList()
            mResult = String.Format("{0} {1}", mResult, home)
        Next
        Return mResult.Trim
    End Function

    ''' <summary>
    ''' Builds the album-level folder record from album properties, with AlbumKey taken from the
    ''' FileFKey field and the byte size converted through ConvertFromBytesToGB. Any exception
    ''' returns Nothing.
    ''' </summary>
    Private Function AddAlbumFolderInfo(ByVal pAlbumProperties As MusicAlbumProperties, ByVal pCodec As String, ByVal pMedia As String, ByVal pFolder As String, ByVal pSourceFolder As String, ByVal pMediaSize As Long, ByVal pDate As Date) As clsMediaFolderInfo
        Dim mMusicAlbumProperties As New MusicAlbumProperties
        Try
            Dim mFolderInfo As New clsMediaFolderInfo With {
                    .AlbumKey = mFileFKey,
                    .Artist = pAlbumProperties.Artist,
                    .Album = pAlbumProperties.Album,
                    .Year = pAlbumProperties.Year,
                    .Comment = pAlbumProperties.Comment,
                .Genre = pAlbumProperties.Genre,
                .Audio = pAlbumProperties.Audio,
                .Tracks = pAlbumProperties.TrackList.Count,
                .Duration = pAlbumProperties.Duration,
                .DR = pAlbumProperties.DR,
                .Media = pMedia,
                .Folder = pFolder,
                .Source = pSourceFolder,
                .MediaSize = ConvertFromBytesToGB(pMediaSize),
                .DateInfo = pDate
            }
            Return mFolderInfo
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the music video record. Unlike the album record, it carries Video and has no AlbumKey
    ''' or DR.
    ''' </summary>
    Private Function AddMusicVideoFolderInfo(ByVal pAlbumProperties As MusicAlbumProperties, ByVal pResolution As String, ByVal pCodec As String, ByVal pMedia As String, ByVal pFolder As String, ByVal pParentFolder As String, ByVal pMediaSize As Long, ByVal pDate As Date) As clsMediaFolderInfo
        Try
            Dim mFolderInfo As New clsMediaFolderInfo With {
                   .Artist = pAlbumProperties.Artist,
                   .Album = pAlbumProperties.Album,
                   .Year = pAlbumProperties.Year,
                   .Duration = pAlbumProperties.Duration,
                   .Genre = pAlbumProperties.Genre,
                   .Video = pAlbumProperties.Video,
                   .Audio = pAlbumProperties.Audio,
                   .Tracks = pAlbumProperties.TrackList.Count,
                   .Media = pMedia,
                   .Folder = pFolder,
                   .Source = pParentFolder,
                   .MediaSize = ConvertFromBytesToGB(pMediaSize),
                   .DateInfo = pDate
            }
            Return mFolderInfo
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The movie record keeps the whole MovieProperties object and takes its video and audio
    ''' summaries directly from the arguments.
    ''' </summary>
    Private Function AddMovieFolderInfo(ByVal pMovieProperties As MovieProperties, pVideo As String, pCodec As String, ByVal pMedia As String, ByVal pFolder As String, ByVal pParentFolder As String, ByVal pMediaSize As Long, ByVal pDate As Date) As clsMediaFolderInfo
        Try
            Dim mFolderInfo As New clsMediaFolderInfo With {
                    .Movie = pMovieProperties,
                   .Video = pVideo,
                   .Audio = pCodec,
                   .Media = pMedia,
                   .Folder = pFolder,
                   .Source = pParentFolder,
                   .MediaSize = ConvertFromBytesToGB(pMediaSize),
                   .DateInfo = pDate
            }
            Return mFolderInfo
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The TV record copies Runtime into Duration and takes Genre from the series properties.
    ''' </summary>
    Private Function AddTVSeriesFolderInfo(ByVal pTVSeriesProperties As TVSeriesProperties, pVideo As String, pCodec As String, ByVal pMedia As String, ByVal pFolder As String, ByVal pParentFolder As String, ByVal pMediaSize As Long, ByVal pDate As Date) As clsMediaFolderInfo
        Try
            Dim mFolderInfo As New clsMediaFolderInfo With {
                    .TVSeries = pTVSeriesProperties,
                    .Duration = pTVSeriesProperties.Runtime,
                    .Genre = pTVSeriesProperties.Genre,
                   .Video = pVideo,
                   .Audio = pCodec,
                   .Media = pMedia,
                   .Folder = pFolder,
                   .Source = pParentFolder,
                   .MediaSize = ConvertFromBytesToGB(pMediaSize),
                   .DateInfo = pDate
            }
            Return mFolderInfo
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a per-file record, tied to the current album through FileFKey.
    ''' </summary>
    Private Function GetMediaFileInfo(ByVal pFileName As String, pTitle As String, pArtist As String, pAlbum As String, pCodec As String, ByVal pBitRate As String, ByVal pDate As Date) As clsMediaFileInfo
        Try
            Return New clsMediaFileInfo With {
                   .AlbumFKey = mFileFKey,
                   .FileName = pFileName,
                   .Title = pTitle,
                .Artist = pArtist,
                .Album = pAlbum,
                .Audio = pCodec,
                .BitRate = pBitRate,
                   .DateInfo = pDate
            }
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Divides by 1024³ (1,073,741,824) and rounds to three decimals: 1,610,612,736 bytes gives
    ''' 1.5, and 0 gives 0.
    ''' </summary>
    Private Function ConvertFromBytesToGB(ByVal pValue As Long) As Single
        Return Math.Round(pValue / (1024 * 1024 * 1024), 3)
    End Function
    ''' <summary>
    ''' Reads the year from "&lt;folder name&gt;.nfo" inside the folder, from the year element under
    ''' a movie root. A missing file, root or element, or bad XML, gives "".
    ''' </summary>
    Private Function GetMovieYearFromNFO(pDirectory As DirectoryInfo) As String
        Dim mFilePath As String = pDirectory.Name + ".nfo"
        Try
            If File.Exists($"{pDirectory.FullName}\{mFilePath}") Then
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load($"{pDirectory.FullName}\{mFilePath}")
                Return xmlDoc.SelectSingleNode("/movie")("year").InnerText().Trim
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Does the same lookup for music videos, using the fixed file name concert.nfo and the root
    ''' musicvideo.
    ''' </summary>
    Private Function GetMusicVideoYearFromNFO(pDirectory As DirectoryInfo) As String
        Try
            If File.Exists(System.IO.Path.Combine(pDirectory.FullName, "concert.nfo")) Then
                Dim xmlDoc As New XmlDocument()
                xmlDoc.Load(System.IO.Path.Combine(pDirectory.FullName, "concert.nfo"))
                Return xmlDoc.SelectSingleNode("/musicvideo")("year").InnerText().Trim
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Public entry point that returns one folder record for pDirectory. It returns Nothing when
    ''' processing is cancelled, the folder is on the ignore list, or no media files are found.
    ''' pSourceFolderName is stored as the record's Source, and when it equals the folder's own
    ''' path, only top-level files count toward the size. Disc-structure folders return early;
    ''' everything else goes through ProcessFolderMediaFilesAsync and the aggregation below.
    ''' </summary>
    Public Async Function ProcessFolderFilesAsync(pDirectory As DirectoryInfo, pMediaTypeMode As String, pSourceFolderName As String, Optional ByVal pAddFolderMediaFiles As Boolean = False) As Task(Of clsMediaFolderInfo)
        Dim mMediaFolderSize As Long = 0
        Dim mTitle As String = ""
        Dim mArtist As String = ""
        Dim mYear As String = ""
        Dim mMediaDuration As Single = 0
        Dim mNoOfMediaFiles As Integer
        Dim mMediaFolderInfo As clsMediaFolderInfo = Nothing

        ' Disc-structure records keep this default Date in DateInfo because no files are examined
        ' for them.
        Dim mMediaLatestDate As Date = Nothing
        mMEDIATYPE_MODE = pMediaTypeMode
        _AddFolderMediaFiles = pAddFolderMediaFiles

        If mCancelProcessing Then Return Nothing

        ' Wrapping the name in pipes makes this a whole-name match against the ignore list.
        If mFoldersToIgnore.Contains("|" + pDirectory.Name + "|") Then
            Return Nothing
        End If
        Dim mDirectory As String = pDirectory.Name.ToUpper
        ' A BDMV folder is treated as one disc, with its size the recursive total of the folder.
        ' Title, artist and year come from the parent folder name or, for movies and series, from
        ' NFO data through clsKodiMediaNFOFileProcessor. A mode with no branch here leaves the
        ' record Nothing.
        If mDirectory = "BDMV" Then
            mMediaFolderSize = mFileCompare.GetDirectorySize(pDirectory.FullName, True)
            mDoNotProcessSubFolders = True
            If mMEDIATYPE_MODE = "Music" Then
                ' The album is always the parent folder name. The parsed artist is added only when
                ' the parse found an artist or a title.
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Parent.Name, mArtist, mTitle, mYear, "")
                Dim mProperties As MusicAlbumProperties
                If mArtist = "" And mTitle = "" Then
                    mProperties = New MusicAlbumProperties With {.Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                Else
                    mProperties = New MusicAlbumProperties With {.Artist = mArtist, .Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                End If
            ElseIf mMEDIATYPE_MODE = "Music Videos" Then
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Parent.Name, mArtist, mTitle, mYear, "")
                Dim mProperties As MusicAlbumProperties
                If mArtist = "" And mTitle = "" Then
                    mProperties = New MusicAlbumProperties With {.Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddMusicVideoFolderInfo(mProperties, "", "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                Else
                    mProperties = New MusicAlbumProperties With {.Artist = mArtist, .Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddMusicVideoFolderInfo(mProperties, "", "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                End If
            ElseIf mMEDIATYPE_MODE = "Movies" Then
                mYear = GetYearFromStringWithBrackets(pDirectory.Parent.Name)
                Dim mMovieProperties As MovieProperties
                Dim mProperties As MovieProperties
                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                ' NFO movie properties win. Otherwise the title is the parent folder name and the
                ' year comes from brackets in it.
                mMovieProperties = mFolderProcessor.GetMoviePropertiesInFolder(pDirectory.Parent)
                If mMovieProperties IsNot Nothing Then
                    mProperties = mMovieProperties
                Else
                    mProperties = New MovieProperties With {.Title = pDirectory.Parent.Name, .Year = mYear}
                End If
                mMediaFolderInfo = AddMovieFolderInfo(mProperties, "", "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            ElseIf mMEDIATYPE_MODE = "TV Series" Then
                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                Dim mProperties As TVSeriesProperties
                Dim mTVSeriesProperties As TVSeriesProperties = mFolderProcessor.GetTVSeriesPropertiesFromFile(System.IO.Path.Combine(pDirectory.Parent.FullName, "TVShow.nfo"))

                If mTVSeriesProperties IsNot Nothing Then
                    mProperties = mTVSeriesProperties
                    ' NFO series data is kept, but its title is replaced by the parent folder
                    ' name.
                    mProperties.Title = pDirectory.Parent.Name
                Else
                    mProperties = New TVSeriesProperties With {.Title = pDirectory.Parent.Name, .Year = mYear}
                End If
                mMediaFolderInfo = AddTVSeriesFolderInfo(mProperties, "", "", "BDMV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            End If
            ' A 5 ms await yields to the caller's context before the size is reapplied and the
            ' record returned.
            Await Task.Delay(5)
            If mMediaFolderInfo IsNot Nothing Then
                mMediaFolderInfo.MediaSize = ConvertFromBytesToGB(mMediaFolderSize)
            End If
            Return mMediaFolderInfo
        End If
        ' AUDIO_TS is treated as a disc only in Music mode, and its size covers the whole parent
        ' folder. In other modes, execution continues to the VIDEO_TS test and then to ordinary
        ' file processing.
        If mDirectory = "AUDIO_TS" Then
            mDoNotProcessSubFolders = True
            mMediaFolderSize = mFileCompare.GetDirectorySize(pDirectory.Parent.FullName, True)
            If mMediaFolderInfo IsNot Nothing Then
                mMediaFolderInfo.MediaSize = ConvertFromBytesToGB(mMediaFolderSize)
            End If
            If mMEDIATYPE_MODE = "Music" Then
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Parent.Name, mArtist, mTitle, mYear, "")
                Dim mProperties As MusicAlbumProperties
                If mArtist = "" And mTitle = "" Then
                    mProperties = New MusicAlbumProperties With {.Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "DVDA", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                Else
                    mProperties = New MusicAlbumProperties With {.Artist = mArtist, .Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "DVDA", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                End If
                Await Task.Delay(5)
                Return mMediaFolderInfo
            End If
        End If
        ' VIDEO_TS mirrors the BDMV handling with media labelled "DVDV", except that a series
        ' without NFO data starts with zero episodes.
        If mDirectory = "VIDEO_TS" Then
            mDoNotProcessSubFolders = True
            mMediaFolderSize = mFileCompare.GetDirectorySize(pDirectory.FullName, True)
            If mMediaFolderInfo IsNot Nothing Then
                mMediaFolderInfo.MediaSize = ConvertFromBytesToGB(mMediaFolderSize)
            End If
            If mMEDIATYPE_MODE = "Music" Then
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Parent.Name, mArtist, mTitle, mYear, "")
                Dim mProperties As MusicAlbumProperties
                If mArtist = "" And mTitle = "" Then
                    mProperties = New MusicAlbumProperties With {.Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                Else
                    mProperties = New MusicAlbumProperties With {.Artist = mArtist, .Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddAlbumFolderInfo(mProperties, "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                End If
            ElseIf mMEDIATYPE_MODE = "Music Videos" Then
                GetArtistTitleAndYearFromFileFolderName(pDirectory.Parent.Name, mArtist, mTitle, mYear, "")
                Dim mProperties As MusicAlbumProperties
                If mArtist = "" And mTitle = "" Then
                    mProperties = New MusicAlbumProperties With {.Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddMusicVideoFolderInfo(mProperties, "", "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                Else
                    mProperties = New MusicAlbumProperties With {.Artist = mArtist, .Album = pDirectory.Parent.Name, .Year = mYear}
                    mMediaFolderInfo = AddMusicVideoFolderInfo(mProperties, "", "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
                End If
            ElseIf mMEDIATYPE_MODE = "Movies" Then
                mYear = GetYearFromStringWithBrackets(pDirectory.Parent.Name)
                Dim mMovieProperties As MovieProperties
                Dim mProperties As MovieProperties
                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                mMovieProperties = mFolderProcessor.GetMoviePropertiesInFolder(pDirectory.Parent)
                If mMovieProperties IsNot Nothing Then
                    mProperties = mMovieProperties
                Else
                    mProperties = New MovieProperties With {.Title = pDirectory.Parent.Name, .Year = mYear}
                End If
                mMediaFolderInfo = AddMovieFolderInfo(mProperties, "", "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            ElseIf mMEDIATYPE_MODE = "TV Series" Then
                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                Dim mProperties As TVSeriesProperties
                Dim mTVSeriesProperties As TVSeriesProperties = mFolderProcessor.GetTVSeriesPropertiesFromFile(System.IO.Path.Combine(pDirectory.Parent.FullName, "TVShow.nfo"))

                If mTVSeriesProperties IsNot Nothing Then
                    mProperties = mTVSeriesProperties
                    mProperties.Title = pDirectory.Parent.Name
                Else
                    mProperties = New TVSeriesProperties With {.Title = pDirectory.Parent.Name, .Episodes = 0}
                End If
                mMediaFolderInfo = AddTVSeriesFolderInfo(mProperties, "", "", "DVDV", pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            End If
            Await Task.Delay(5)
            Return mMediaFolderInfo
        Else
            ' A folder scanned as the source root counts only its own files; any other folder
            ' counts every file beneath it.
            If pSourceFolderName = pDirectory.FullName Then
                mMediaFolderSize = pDirectory.EnumerateFiles("*.*", SearchOption.TopDirectoryOnly).Sum(Function(fi) fi.Length)
            Else
                mMediaFolderSize = pDirectory.EnumerateFiles("*.*", SearchOption.AllDirectories).Sum(Function(fi) fi.Length)
            End If
        End If
        Try
            ' If this throws, the message is shown, mNoOfMediaFiles stays 0 and the method returns
            ' Nothing below.
            mMediaFolderInfo = Await ProcessFolderMediaFilesAsync(pDirectory)
            mMediaDuration = mMediaFolderInfo.Duration
            mNoOfMediaFiles = mMediaFolderInfo.NoOfMediaFiles
        Catch ex As Exception
            XtraMessageBox.Show("Error in ProcessFolderMediaFilesAsync:" + pDirectory.Name + ControlChars.NewLine + ex.Message)
        End Try

        Dim mMediaFileTypes As String = ""
        Dim mCodecInfo As String = ""
        Dim mBitRate As String = ""
        If mNoOfMediaFiles > 0 Then

            mMediaFolderInfo.MediaSize = ConvertFromBytesToGB(mMediaFolderSize)
            Try
                Dim mSampleRates = MakeSpaceDelimitedString(SamplingRateList.ToList)
                Dim mBitDepthList = MakeSpaceDelimitedString(BitDepthList.ToList)
                ' Media types and codec labels become space-separated lists of distinct entries,
                ' such as "flac mp3".
                mMediaFileTypes = MakeSpaceDelimitedString(MediaFileTypeList.ToList)
                mCodecInfo = MakeSpaceDelimitedString(CodecInfoList.ToList)
                'Resolution
                If Not ResolutionList.IsEmpty Then
                    For Each mResolutionItem As String In ResolutionList.ToList
                        If mResolutionItem <> "" Then
                            mBitRate = mResolutionItem
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                XtraMessageBox.Show("Error processing MakeSpaceDelimitedStrings:" + pDirectory.Name + ControlChars.NewLine + ex.Message)
            End Try

            Dim mParentDirectoryName As String = pDirectory.Parent.Name
            If mMEDIATYPE_MODE = "Music" Or mMEDIATYPE_MODE = "Music Videos" Then
                ' When the media types join to exactly "ISO" and codec labels exist, the codec
                ' text moves into Media ahead of "ISO" and the audio summary is cleared.
                If mMediaFileTypes = "ISO" And mCodecInfo <> "" Then
                    mMediaFileTypes = mCodecInfo + " " + "ISO"
                    mCodecInfo = ""
                End If
                ' Year fallbacks run in order: brackets in the folder name, then concert.nfo for
                ' music videos.
                If mMediaFolderInfo.AlbumProperties.Year = "" Then
                    mMediaFolderInfo.AlbumProperties.Year = GetYearFromStringWithBrackets(pDirectory.Name)
                End If
                If mMEDIATYPE_MODE = "Music Videos" AndAlso mMediaFolderInfo.AlbumProperties.Year = "" Then
                    mMediaFolderInfo.AlbumProperties.Year = GetMusicVideoYearFromNFO(pDirectory)
                End If
                ' A folder marked as quad by "(Quad", "[Quad" or a "\Quad" path segment relabels
                ' its channel counts: "FLAC 5ch …" becomes "FLAC Quad …", and for six channels the
                ' "5.1" label becomes "Quad".
                If mCodecInfo.Contains("5ch") And (pDirectory.Name.Contains("(Quad") Or pDirectory.Name.Contains("[Quad") Or pDirectory.FullName.Contains("\Quad")) Then
                    mCodecInfo = mCodecInfo.Replace("5ch", "Quad")
                ElseIf mCodecInfo.Contains("6ch") And (pDirectory.Name.Contains("(Quad") Or pDirectory.Name.Contains("[Quad") Or pDirectory.FullName.Contains("\Quad")) Then
                    mCodecInfo = mCodecInfo.Replace("5.1", "Quad")
                End If
                With mMediaFolderInfo
                    .AlbumProperties.Audio = mCodecInfo
                    ' mBitRate holds the chosen video summary, not a bitrate.
                    .AlbumProperties.Video = mBitRate
                    .Media = mMediaFileTypes
                    .Folder = pDirectory.FullName
                    .Source = pSourceFolderName
                End With
            ElseIf mMEDIATYPE_MODE = "Movies" Then
                ' The year comes from brackets in the folder name, else from the movie NFO. It is
                ' used only when GetMoviePropertiesInFolder returns Nothing.
                mYear = GetYearFromStringWithBrackets(pDirectory.Name)
                If mYear = "" Then
                    mYear = GetMovieYearFromNFO(pDirectory)
                End If
                Dim mMovieProperties As MovieProperties
                Dim mProperties As MovieProperties
                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                mMovieProperties = mFolderProcessor.GetMoviePropertiesInFolder(pDirectory)
                If mMovieProperties IsNot Nothing Then
                    mProperties = mMovieProperties
                Else
                    ' Without NFO data, the runtime is the summed media duration passed through
                    ' GetInt.
                    mProperties = New MovieProperties With {.Title = pDirectory.Name, .Year = mYear, .Runtime = GetInt(mMediaDuration)}
                End If
                mMediaFolderInfo = AddMovieFolderInfo(mProperties, mBitRate, mCodecInfo, mMediaFileTypes, pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            ElseIf mMEDIATYPE_MODE = "TV Series" Then

                Dim mFolderProcessor As New clsKodiMediaNFOFileProcessor
                Dim mProperties As TVSeriesProperties
                Dim mTVSeriesProperties As TVSeriesProperties
                ' A name containing "Season" or starting with "Series" is titled "<parent>
                ' <folder>", for example "Show Season 2", and reads TVShow.nfo from the parent.
                ' Other folders use their own name and their own NFO.
                If pDirectory.Name.Contains("Season") Or pDirectory.Name.StartsWith("Series") Then
                    mTitle = $"{pDirectory.Parent.Name} {pDirectory.Name}"
                    mTVSeriesProperties = mFolderProcessor.GetTVSeriesPropertiesFromFile(System.IO.Path.Combine(pDirectory.Parent.FullName, "TVShow.nfo"))
                Else
                    mTitle = pDirectory.Name
                    mTVSeriesProperties = mFolderProcessor.GetTVSeriesPropertiesFromFile(System.IO.Path.Combine(pDirectory.FullName, "TVShow.nfo"))
                End If

                If mTVSeriesProperties IsNot Nothing Then
                    mProperties = mTVSeriesProperties
                    mProperties.Title = mTitle
                    ' Episode count and runtime come from the scanned files and override NFO
                    ' values.
                    mProperties.Episodes = mNoOfMediaFiles
                    mProperties.Runtime = mMediaDuration
                Else
                    mProperties = New TVSeriesProperties With {.Title = mTitle, .Episodes = mNoOfMediaFiles, .Runtime = mMediaDuration}
                End If
                ' This is the episode list that ProcessFolderMediaFilesAsync filled for this
                ' folder.
                mProperties.EpisodesList = _TVEpisodesList.ToList
                mMediaFolderInfo = AddTVSeriesFolderInfo(mProperties, mBitRate, mCodecInfo, mMediaFileTypes, pDirectory.FullName, pSourceFolderName, mMediaFolderSize, mMediaLatestDate)
            End If
            Dim mImagesInfo As ImageileInfo
            ' Season folders take art from the parent with their own name as prefix: "Season 2"
            ' looks for "Season2-poster.jpg" in the series folder. This test uses the upper-cased
            ' name, unlike the case-sensitive title test above.
            If mDirectory.StartsWith("SEASON") Or mDirectory.StartsWith("SERIES") Then
                mImagesInfo = GetArtDimensions(pDirectory.Parent, pDirectory.Name)
            Else
                mImagesInfo = GetArtDimensions(pDirectory)
            End If
            mMediaFolderInfo.Poster = mImagesInfo.Poster
            mMediaFolderInfo.FanartSize = mImagesInfo.FanartSize
            mMediaFolderInfo.Fanart = mImagesInfo.Fanart
            mMediaFolderInfo.PosterSize = mImagesInfo.PosterSize
            mImagesInfo = Nothing
            Await Task.Delay(5)

            Return mMediaFolderInfo
        Else
            ' A folder with no media files, or whose scan failed, gives Nothing, so callers get no
            ' record for it.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Walks the media files directly inside one folder, in natural name order, and fills the
    ''' instance bags, the album or episode data and the counts. When codec reading is on, the first
    ''' file is always probed with GetMediaInfo, and its first audio entry supplies the video
    ''' summary. Later files are probed only when probing is not limited to the first file and the
    ''' mode is not Movies. Returns a record holding NoOfMediaFiles, Duration, LatestDate and, in
    ''' music modes, AlbumProperties.
    ''' </summary>
    Private Async Function ProcessFolderMediaFilesAsync(pDirectory As DirectoryInfo) As Task(Of clsMediaFolderInfo)
        Dim mMediaFolderInfo As New clsMediaFolderInfo
        Dim mFileCount As Integer = 0
        Dim mAlbumProperties As MusicAlbumProperties = Nothing
        Dim mAlbumDR As String = ""
        Dim mMediaDuration As Single = 0
        Dim mNoOfMediaFiles As Integer = 0
        Dim mMediaLatestDate As Date = Nothing
        Dim mTVEpisodesList As List(Of EpisodeProperties) = Nothing
        ' Resetting the shared bags here is what makes their contents per-folder. It also means
        ' two overlapping calls on one instance would mix or lose data.
        _MediaFolderFileList = New ConcurrentBag(Of clsMediaFileInfo)
        SamplingRateList = New ConcurrentBag(Of String)
        BitDepthList = New ConcurrentBag(Of String)
        MediaFileTypeList = New ConcurrentBag(Of String)
        CodecInfoList = New ConcurrentBag(Of String)
        ResolutionList = New ConcurrentBag(Of String)


        If mMEDIATYPE_MODE = "Music" Then
            mAlbumProperties = New MusicAlbumProperties
            ' DR text is read once per folder, in Music mode only.
            mAlbumDR = modUtils.ImportDRfromFileOld(pDirectory)
        ElseIf mMEDIATYPE_MODE = "Music Videos" Then
            mAlbumProperties = New MusicAlbumProperties
        ElseIf mMEDIATYPE_MODE = "TV Series" Then
            mTVEpisodesList = New List(Of EpisodeProperties)
        End If

        mNoOfMediaFiles = 0
        Dim mFileDate As Date = Nothing
        Dim mFileCreatedDate As Date = Nothing
        Dim mVideoInfo As String = ""
        Dim mBitDepthAndSampleRate As String = ""

        Dim tasks As New List(Of System.Threading.Tasks.Task)
        Dim mSampleLockObj As New Object()
        Dim mBitrateLockObj As New Object()

        Dim mMediaFileCount As Integer = 0

        Dim mMediaFiles As New List(Of FileInfo)
        ' Files are filtered by extension before any probing, and their durations are summed here.
        ' Duration therefore covers every media file even if processing is cancelled later.
        For Each mMediaFile As FileInfo In pDirectory.EnumerateFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
            ' The empty-extension check matters because an empty string is contained in any string
            ' and would otherwise pass.
            If mMediaFile.Extension <> "" AndAlso mFileMediaTypesToDisplay.Contains(mMediaFile.Extension, System.StringComparison.CurrentCultureIgnoreCase) Then
                mMediaFiles.Add(mMediaFile)
                mMediaDuration = mMediaDuration + GetMediaFileDurationInSeconds(mMediaFile.FullName)
            End If
        Next
        mNoOfMediaFiles = mMediaFiles.Count
        If mNoOfMediaFiles > 0 Then
            mMediaLatestDate = mMediaFiles.OrderByDescending(Function(f) f.CreationTime).First.CreationTime
            ' Passing the newest creation time through a yyyy-MM-dd string and back into a Date
            ' keeps only the calendar day.
            mMediaLatestDate = mMediaLatestDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
        End If
        mMediaFolderInfo.DateInfo = mMediaLatestDate
        Dim mMediaItem As Integer = 0
        For Each mMediaFile As FileInfo In mMediaFiles
            ' Cancellation is checked before and after each file, so a file already in progress
            ' finishes.
            If mCancelProcessing Then Exit For
            mFileCount = mFileCount + 1
            Try
                Dim mGetCodecForThisItem As Boolean = False
                ' Only the first file in the sorted list is the lead file, used for guaranteed
                ' codec probing and for the album tags.
                If mFileCount = 1 Then
                    mGetCodecForThisItem = True
                End If
                Dim mFileName As String = mMediaFile.Name
                Dim mExtension As String = mMediaFile.Extension.ToLower
                ' Extensions are stored lowercased without the dot, so ".FLAC" becomes "flac".
                MediaFileTypeList.Add(mExtension.Replace(".", ""))
                Dim mTags As New MediaTags
                Dim mBitRate As String = ""
                Dim mSamplingRates As String = ""
                Dim mBitSampleRates As String = ""
                Dim mFileDuration As Single = 0
                Dim mFileCreatedDateTime As Date = mMediaFile.CreationTime
                mFileCreatedDate = mFileCreatedDateTime.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
                ' Each file's own duration is read again here for per-track and per-episode
                ' values.
                mFileDuration = GetMediaFileDurationInSeconds(mMediaFile.FullName)
                mMediaItem = mMediaItem + 1


                Dim MediaFileCodecs As New List(Of String)
                If mGetCodecInfo Then
                    If mGetCodecForThisItem Then
                        ' A Nothing result after an error becomes an empty list, so the loop below
                        ' simply adds nothing.
                        Dim mediaCodecInfoList As List(Of MediaCodecInfo) = If(GetMediaInfo(mMediaFile), New List(Of MediaCodecInfo))
                        Dim mLeadingBitRate As Integer = 1
                        For Each mMediaCodecInfo As MediaCodecInfo In mediaCodecInfoList
                            MediaFileCodecs.Add(mMediaCodecInfo.Info) 'Bit-rate is encorporated in each audio codec info item
                            CodecInfoList.Add(mMediaCodecInfo.Info)
                            SamplingRateList.Add(mMediaCodecInfo.SamplingRate)
                            BitDepthList.Add(mMediaCodecInfo.BitDepth)
                            If mMediaCodecInfo.Resolution <> "" Then
                                ResolutionList.Add(mMediaCodecInfo.Resolution)
                            End If
                            ' Only the first audio entry of the lead file sets the video summary
                            ' and the bit-depth/rate text.
                            If mLeadingBitRate = 1 Then
                                mBitRate = mMediaCodecInfo.Resolution
                                mSamplingRates = mMediaCodecInfo.BitDepth + mMediaCodecInfo.SamplingRate
                                mBitSampleRates = mMediaCodecInfo.Bitrate
                                SyncLock mSampleLockObj
                                    mVideoInfo = mBitRate
                                    mBitDepthAndSampleRate = mSamplingRates
                                End SyncLock
                            End If
                            mLeadingBitRate = mLeadingBitRate + 1
                        Next
                    ElseIf (Not _GetCodecForFirstMediaFileOnly And mMEDIATYPE_MODE <> "Movies") Then
                        Dim mediaCodecInfoList As List(Of MediaCodecInfo) = If(GetMediaInfo(mMediaFile), New List(Of MediaCodecInfo))
                        For Each mMediaCodecInfo As MediaCodecInfo In mediaCodecInfoList
                            MediaFileCodecs.Add(mMediaCodecInfo.Info) 'Bit-rate is encorporated in each audio codec info item
                            CodecInfoList.Add(mMediaCodecInfo.Info)

                            SamplingRateList.Add(mMediaCodecInfo.SamplingRate)
                            BitDepthList.Add(mMediaCodecInfo.BitDepth)
                        Next
                    End If
                End If

                Try
                    Select Case mMEDIATYPE_MODE
                        Case "Music", "Music Videos"
                            ' The lead non-ISO file defines the album: its tags replace
                            ' mAlbumProperties. Tracks becomes the chapter count when that file
                            ' has more than one track, else the number of media files. For
                            ' example, 12 FLAC files give 12, and a single MKV with 20 chapters
                            ' gives 20.
                            If mGetCodecForThisItem And mExtension <> ".iso" Then
                                mAlbumProperties = GetMusicTags(mMediaFile, mFileDuration)
                                With mAlbumProperties
                                    .Tracks = .TrackList.Count
                                    .DR = mAlbumDR
                                    .Duration = mMediaDuration
                                    .DateInfo = mMediaLatestDate

                                    If .TrackList.Count > 1 Then
                                        .Tracks = .TrackList.Count
                                    Else
                                        .Tracks = mNoOfMediaFiles
                                    End If
                                End With
                            ElseIf _AddFolderMediaFiles And mExtension <> ".iso" Then
                                Dim MusicTags As MusicAlbumProperties = GetMusicTags(mMediaFile, mFileDuration)
                                If MusicTags.TrackList.Count > 0 Then
                                    For Each musicTrackItem As MusicTrackProperties In MusicTags.TrackList
                                        mAlbumProperties.TrackList.Add(musicTrackItem)
                                    Next
                                End If
                            End If
                            ' ISO files add an "ISO" label to the codec list.
                            If mExtension = ".iso" Then
                                GetArtistTitleAndYearFromFileFolderName(pDirectory.Name, mTags.Artist, mTags.Album, mTags.Year, "")
                                If mTags.Album = "" And mTags.Artist = "" Then
                                    mTags.Album = pDirectory.Name
                                End If
                                Me.CodecInfoList.Add("ISO")
                            End If
                        Case "TV Series"
                            ' Each file becomes one episode, with NFO-derived data where
                            ' clsKodiMediaNFOFileProcessor finds it. Audio is this file's own
                            ' codec labels, and Video is the lead file's summary, since mBitRate
                            ' is empty for later files.
                            Dim mTVEpisode As EpisodeProperties = New clsKodiMediaNFOFileProcessor().GetEpisodePropertiesFromMediaFile(mMediaFile)
                            With mTVEpisode
                                .Audio = GetString(MakeSpaceDelimitedString(MediaFileCodecs))
                                .Video = mBitRate
                                .DateInfo = mFileCreatedDate
                                ' Runtime and title fall back to the probed duration and to the
                                ' file name without its extension.
                                If .Runtime = 0 Then : .Runtime = GetInt(mFileDuration) : End If
                                If .Title = "" Then : .Title = mMediaFile.Name.Replace(mMediaFile.Extension, "") : End If
                            End With
                            mTVEpisodesList.Add(mTVEpisode)
                        Case Else : mTags.Album = pDirectory.Name : mTags.LatestDate = mFileCreatedDate
                    End Select

                Catch ex As Exception
                    ' On a tag or episode error, the message is shown and the loop moves on to the
                    ' next file.
                    XtraMessageBox.Show("Error in ProcessFolderMediaFiles TO DO set dummy info for folder: " + pDirectory.Name + ")" + ControlChars.NewLine + ex.Message)
                    mTags.Album = pDirectory.Name
                    mTags.Title = RemoveLeadingNumbers(Replace(mMediaFile.Name, mExtension, ""))
                End Try
            Catch ex As Exception
                XtraMessageBox.Show("Error in ProcessFolderMediaFiles:" + pDirectory.Name + ControlChars.NewLine + ex.Message)
            End Try

            If mCancelProcessing Then
                Exit For
            End If
            If mMediaFileCount <> 0 Then : Continue For : End If
            ' The 50 ms await after each file yields to the caller's context between files.
            Await Task.Delay(50)
        Next mMediaFile
        Select Case mMEDIATYPE_MODE
            Case "Music", "Music Videos"
                Dim mSeparator As String = "  "
                ' Tracks are joined as "<number>.<title>" with two spaces between them, for
                ' example "1.Intro  2.Song".
                mAlbumProperties.TracksAsText = String.Join(mSeparator, mAlbumProperties.TrackList.Select(Function(s) s.Track.ToString + "." + s.Title))
                mMediaFolderInfo.AlbumProperties = mAlbumProperties
            Case "TV Series"
                ' The episode list replaces the shared field only in TV mode, and
                ' ProcessFolderFilesAsync reads it right after this method returns.
                _TVEpisodesList = New ConcurrentBag(Of EpisodeProperties)(mTVEpisodesList)
        End Select
        With mMediaFolderInfo
            ' NoOfMediaFiles counts the files the loop reached, which is fewer than the filtered
            ' total after a cancellation, while Duration sums all filtered files.
            .NoOfMediaFiles = mMediaItem
            .LatestDate = mMediaLatestDate
            .Duration = mMediaDuration
        End With
        Return mMediaFolderInfo
    End Function

    ''' <summary>
    ''' Produces "depth/rate": bit depth "24" gives "24/" followed by the ConvertTokHz text for the
    ''' rate. A lossy stream with a blank bit depth gives the rate text alone.
    ''' </summary>
    Private Function GetCombinedBitDepthAndSampleRate(pBitDepth As String, pSampleRate As String) As String
        'Bitdepth is nothing for lossy. In this case we only return sample rate
        If pBitDepth.Trim = "" Then Return ConvertTokHz(pSampleRate)
        Return String.Format("{0}/{1}", pBitDepth, ConvertTokHz(pSampleRate))
    End Function

    ''' <summary>
    ''' Value type returned by GetArtDimensions. Each field is "" when nothing was found; paths are
    ''' full in the prefix case and bare file names in the scan case, and sizes read "WxH".
    ''' </summary>
    Private Structure ImageileInfo
        Public Poster As String
        Public PosterSize As String
        Public Fanart As String
        Public FanartSize As String
    End Structure
End Class
