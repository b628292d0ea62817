' Reads and writes audio file tags through TagLib#, moving the values between media files,
' clsAlbumTrackTags objects, grid rows and System.Drawing images. GetMusicFileTags fills a
' clsAlbumTrackTags from a file: TagLib# handles most formats, while .mkv and .mka go to an XML
' reader or the MKV tagging class, and MediaInfo supplies an object count for the Info text.
' GetTagsFromRow turns a grid DataRow into a clsAlbumTrackTags that TagMediaFile writes back,
' optionally embedding folder.jpg or cover.jpg as cover art. UpdateTagInMediaFile writes one named
' field and CopyTags clones tags from one file to another. Most errors are shown in an
' XtraMessageBox rather than thrown, so callers see Nothing or partly filled results.
Imports System.Data.Common
Imports System.IO
Imports DevExpress.DataAccess.Native.Web
Imports DevExpress.XtraEditors
Imports DevExpress.XtraExport
Imports DevExpress.XtraGrid.Views.Grid
Imports VelsaVo
Imports NAudio
Imports TagLib
Imports MMHDatabase

Module modTagging

    ''' <summary>
    ''' Returns an empty clsAlbumTrackTags for any extension outside the listed set. If an exception
    ''' escapes, the message is shown and whatever fields were filled before the failure are still
    ''' returned.
    ''' </summary>
    Public Function GetMusicFileTags(pFullFilePathName As String) As clsAlbumTrackTags
        Dim fileTags As New clsAlbumTrackTags
        Try
            Select Case Path.GetExtension(pFullFilePathName).ToLower
                Case ".flac", ".dsf", ".mkv", ".mka", ".mp4", ".m4a", ".wav", ".mp3"
                    ' Every extension in the outer Case except .mkv and .mka takes this TagLib#
                    ' branch; the two Matroska extensions fall through to the ElseIf below.
                    If Path.GetExtension(pFullFilePathName).ToLower = ".flac" Or Path.GetExtension(pFullFilePathName).ToLower = ".dsf" Or Path.GetExtension(pFullFilePathName).ToLower = ".mp4" Or Path.GetExtension(pFullFilePathName).ToLower = ".m4a" Or Path.GetExtension(pFullFilePathName).ToLower = ".wav" Or Path.GetExtension(pFullFilePathName).ToLower = ".mp3" Then
                        Dim mediaObjectCount As Integer
                        ' The Using block closes the TagLib# file before GetMediaObjects opens the
                        ' same file again through MediaInfo.
                        Using lTagFile As TagLib.File = TagLib.File.Create(pFullFilePathName)
                            'Taglib# Performers = music artists
                            If lTagFile.Tag.Performers.Count > 0 Then
                                ' Artist uses the first performer when there is one, otherwise the
                                ' first album artist, otherwise an empty string. Any further names
                                ' in either list are not read.
                                fileTags.Artist = GetString(lTagFile.Tag.Performers(0))
                            Else
                                If lTagFile.Tag.AlbumArtists.Count > 0 Then
                                    fileTags.Artist = GetString(lTagFile.Tag.AlbumArtists(0))
                                Else
                                    fileTags.Artist = ""
                                End If
                            End If
                            fileTags.Title = GetString(lTagFile.Tag.Title)
                            fileTags.Album = GetString(lTagFile.Tag.Album)
                            fileTags.Year = GetString(lTagFile.Tag.Year)
                            If lTagFile.Tag.AlbumArtists.Count > 0 Then fileTags.AlbumArtist = GetString(lTagFile.Tag.AlbumArtists(0))
                            If lTagFile.Tag.Year <= 0 Then
                                fileTags.Year = GetString(lTagFile.Tag.Year)
                            End If
                            If Not lTagFile.Tag.Comment Is Nothing Then fileTags.Comment = GetString(lTagFile.Tag.Comment)
                            If Not lTagFile.Tag.Genres Is Nothing AndAlso lTagFile.Tag.Genres.Count > 0 Then fileTags.Genre = GetString(lTagFile.Tag.Genres(0))
                            fileTags.MUSICBRAINZ_ARTISTID = GetString(lTagFile.Tag.MusicBrainzArtistId)
                            fileTags.MUSICBRAINZ_ALBUMARTISTID = GetString(lTagFile.Tag.MusicBrainzReleaseArtistId)
                            fileTags.MUSICBRAINZ_ALBUMID = GetString(lTagFile.Tag.MusicBrainzReleaseId)
                            fileTags.MUSICBRAINZ_RELEASEGROUPID = GetString(lTagFile.Tag.MusicBrainzReleaseGroupId)
                            fileTags.Disc = GetString(lTagFile.Tag.Disc)
                            fileTags.DiscCount = GetString(lTagFile.Tag.DiscCount)
                            fileTags.Track = GetString(lTagFile.Tag.Track)
                            fileTags.TrackCount = GetString(lTagFile.Tag.TrackCount)
                            fileTags.Remixed = GetString(lTagFile.Tag.RemixedBy)
                            ' When several FrontCover pictures exist, the loop keeps the last one,
                            ' as raw bytes. The inner Try means a picture failure loses only the
                            ' cover art, not the fields read above.
                            Try
                                If lTagFile.Tag.Pictures.Count > 0 Then
                                    For i = 0 To lTagFile.Tag.Pictures.Count - 1
                                        If lTagFile.Tag.Pictures(i).Type = PictureType.FrontCover Then
                                            fileTags.CoverArt = lTagFile.Tag.Pictures(i).Data.Data
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                            End Try
                            ' DiscSubtitle is read in its own Try, so a failure here leaves the
                            ' rest of the tags intact.
                            Try
                                If lTagFile.Tag.DiscSubtitle IsNot Nothing Then
                                    fileTags.DiscSubTitle = GetString(lTagFile.Tag.DiscSubtitle)
                                End If
                                fileTags.DiscSubTitle = GetString(lTagFile.Tag.DiscSubtitle)
                            Catch ex As Exception
                            End Try
                        End Using

                        ' This maps the object count to a layout label. For example, 12 gives
                        ' "7.1.4 (12 objects)" and 8 gives "(8 objects)". A count of 0, which
                        ' GetMediaObjects returns when it finds no object line or when it fails,
                        ' leaves Info untouched.
                        mediaObjectCount = GetMediaObjects(pFullFilePathName)
                        If mediaObjectCount > 0 Then
                            Select Case mediaObjectCount
                                Case 4
                                    fileTags.Info = "Quad (4 objects)"
                                Case 6
                                    fileTags.Info = "5.1 (6 objects)"
                                Case 10
                                    fileTags.Info = "5.1.4 (10 objects)"
                                Case 12
                                    fileTags.Info = "7.1.4 (12 objects)"
                                Case 16
                                    fileTags.Info = "9.1.6 (16 objects)"
                                Case 24 ' 22.2 surround sound
                                    fileTags.Info = "22.2 (24 objects)"
                                Case Else
                                    fileTags.Info = "(" & mediaObjectCount.ToString & " objects)"
                            End Select
                        End If
                        Return fileTags
                    ElseIf Path.GetExtension(pFullFilePathName).ToLower = ".mka" Or Path.GetExtension(pFullFilePathName).ToLower = ".mkv" Then    'Matroska Tags
                        ' Matroska files use an XML file for the media file when the class reports
                        ' one exists, and otherwise the MKV tagging class. Only track, album
                        ' artist, album, artist, title, year, genre and comment are handed to
                        ' either reader. Disc, MusicBrainz and cover art fields keep their
                        ' defaults.
                        Dim JRXML As New clsJRiverXMLfiles
                        If JRXML.DoesXMLFileExistFoMediaFile(pFullFilePathName) Then
                            JRXML.GetXMLAudioTags(pFullFilePathName, fileTags.Track, fileTags.AlbumArtist, fileTags.Album, fileTags.Artist, fileTags.Title, fileTags.Year, fileTags.Genre, fileTags.Comment)
                            JRXML = Nothing
                        Else
                            JRXML = Nothing
                            Dim MKVTags As New clsMKVtagging
                            MKVTags.GetMKVAudioTags(pFullFilePathName, fileTags.Track, fileTags.AlbumArtist, fileTags.Album, fileTags.Artist, fileTags.Title, fileTags.Year, fileTags.Genre, fileTags.Comment)
                        End If
                        Return fileTags
                    End If
            End Select
        Catch ex As Exception
            XtraMessageBox.Show("Error GetMusicFileTags: " & ex.Message)
        End Try
        Return fileTags
    End Function

    ''' <summary>
    ''' Returns the first FrontCover picture as a new image. Other extensions, including .mp3 and
    ''' .mkv, return Nothing without opening the file. Any exception also returns Nothing, and no
    ''' message is shown.
    ''' </summary>
    Public Function GetCoverArtFromMediaFile(pFullFilePathName As String) As System.Drawing.Image
        Dim lAlbumArt As System.Drawing.Image = Nothing
        Try
            Select Case Path.GetExtension(pFullFilePathName).ToLower
                Case ".flac", ".dsf", ".mp4", ".m4a", ".wav"
                    Using lTagFile As TagLib.File = TagLib.File.Create(pFullFilePathName)
                        If lTagFile.Tag.Pictures.Count > 0 Then
                            For i = 0 To lTagFile.Tag.Pictures.Count - 1
                                If lTagFile.Tag.Pictures(i).Type = PictureType.FrontCover Then
                                    lAlbumArt = GetImageFromTagPicture(lTagFile.Tag.Pictures(i))
                                    Return lAlbumArt
                                End If
                            Next
                        End If
                    End Using
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
        Return lAlbumArt
    End Function

    ''' <summary>
    ''' The picture bytes are decoded from a MemoryStream and copied into a new Bitmap. GDI+ images
    ''' built with FromStream need their stream kept open, so the copy is what lets both Using
    ''' blocks dispose the stream and the decoded image safely.
    ''' </summary>
    Private Function GetImageFromTagPicture(pPict As TagLib.IPicture) As System.Drawing.Image
        Dim lAlbumArt As System.Drawing.Image = Nothing
        Try
            If Not pPict Is Nothing Then
                Dim lByteArray As Byte() = pPict.Data.Data
                Using strm As MemoryStream = New MemoryStream()
                    strm.Write(lByteArray, 0, Convert.ToInt32(lByteArray.Length))
                    strm.Position = 0
                    Using lImage As System.Drawing.Image = System.Drawing.Image.FromStream(strm)
                        lAlbumArt = New System.Drawing.Bitmap(lImage)
                    End Using
                End Using
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error GetImageFromTagPicture: : " & ex.Message)
            Return Nothing
        End Try
        Return lAlbumArt
    End Function

    ''' <summary>
    ''' Returns Nothing for a null array. Bytes that cannot be decoded also return Nothing, after a
    ''' message is shown.
    ''' </summary>
    Public Function GetImageFromByteArray(pByteArray As Byte()) As System.Drawing.Image
        If pByteArray Is Nothing Then Return Nothing
        Try
            Using strm As MemoryStream = New MemoryStream(pByteArray)
                Dim lImage As System.Drawing.Image = System.Drawing.Image.FromStream(strm)
                GetImageFromByteArray = CType(lImage.Clone(), System.Drawing.Image)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error GetImageFromByteArray: : " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The image is always re-encoded as JPEG, whatever its source format. A null image ends in the
    ''' Catch and returns Nothing.
    ''' </summary>
    Public Function GetByteArrayFromImage(pImage As System.Drawing.Image) As Byte()
        Try
            Using strm As MemoryStream = New MemoryStream()
                pImage.Save(strm, Imaging.ImageFormat.Jpeg)
                Return strm.ToArray
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error GetByteArrayFromImage: : " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the helpers above, this has no error handling, so any conversion exception reaches
    ''' the caller.
    ''' </summary>
    Public Function imgToByteConverter(inImg As System.Drawing.Image) As Byte()
        Dim imgCon As New System.Drawing.ImageConverter
        Return CType(imgCon.ConvertTo(inImg, GetType(Byte())), Byte())
    End Function

    ''' <summary>
    ''' Only the picture data is set here. Type and MimeType are left to the caller, and
    ''' TagMediaFile sets them straight after this call.
    ''' </summary>
    Private Function GetTagLibPictureFromByteArray(pByteArray As Byte()) As TagLib.IPicture
        Try
            Using strm As MemoryStream = New MemoryStream(pByteArray)
                Return New TagLib.Picture With {
                    .Data = ByteVector.FromStream(strm)
                }
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error GetTagLibPictureFromByteArray: : " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' pTag must match a property name on the TagLib# Tag type. When GetProperty finds no such
    ''' property, the resulting exception is caught and shown, and the file is not saved. A
    ''' DiscSubTitle update on a .wav or .w64 file is skipped completely.
    ''' </summary>
    Public Sub UpdateTagInMediaFile(pMediaFileFullName As String, pTag As String, pValue As Object)
        If Not (pTag = "DiscSubTitle" AndAlso (pMediaFileFullName.ToLower.EndsWith(".wav") Or pMediaFileFullName.ToLower.EndsWith(".w64"))) Then
            Try
                Using tagFile As TagLib.File = TagLib.File.Create(pMediaFileFullName)
                    With tagFile.Tag
                        Select Case pTag
                            ' Numeric fields are converted to UInt32. For example, "7" is written
                            ' as 7, while "0", a blank or text that GetInt reads as 0 passes
                            ' Nothing to clear the field.
                            Case "Track", "TrackCount", "Disc", "DiscCount", "Year"
                                Dim lIntVal As Integer = GetInt(pValue)
                                If lIntVal > 0 Then
                                    tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, CType(lIntVal, UInt32))
                                Else
                                    tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, Nothing)
                                End If
                            ' Assigning a one-element array replaces the whole list, so any extra
                            ' performers, album artists or genres are dropped.
                            Case "Artist"
                                .Performers = {GetString(pValue)}
                            Case "AlbumArtist"
                                .AlbumArtists = {GetString(pValue)}
                            Case "Genre"
                                .Genres = {GetString(pValue)}
                            Case Else
                                tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, GetString(pValue))
                        End Select
                    End With
                    ' The file is written once, after the single field has been changed.
                    tagFile.Save()
                End Using
            Catch ex As Exception
                XtraMessageBox.Show("Error in UpdateTagInMediaFile: " & pMediaFileFullName & ": " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' .truehd files are skipped. All fields are written only when at least one of album, artist or
    ''' title is non-empty. The folder-art step after that block can still run when none of them is
    ''' set.
    ''' </summary>
    Public Sub TagMediaFile(pMediaFileFullName As String, pTags As clsAlbumTrackTags, Optional pAutoTagAlbumArt As Boolean = False)
        Dim lAlbumArtExists As Boolean = False
        Dim lformatedMediaFileInfo As New FileInfo(pMediaFileFullName)
        Dim lExtension As String = lformatedMediaFileInfo.Extension.ToLower
        Dim lFormatedFolder As String = lformatedMediaFileInfo.Directory.FullName
        Dim lTagHasCoverArt As Boolean = False

        If lExtension = ".truehd" Then
            Exit Sub
        End If

        Try
            If pTags.Year.Length > 0 And pTags.Year.Length < 5 Then
                Dim lYear As Integer = CType(pTags.Year, Integer)
            Else
                Dim lYear As String = GetYearFromString(pTags.Year)
                If lYear.Length = 4 Then
                    Dim lYear2 As Integer = CType(lYear, Integer)
                End If
            End If
        Catch ex As Exception
        End Try

        ' lAlbumArtExists is only computed when auto album art is requested. Otherwise it stays
        ' False and the folder-art step below cannot run.
        If pAutoTagAlbumArt Then
            lAlbumArtExists = System.IO.File.Exists(Path.Combine(lFormatedFolder, "folder.jpg")) Or System.IO.File.Exists(Path.Combine(lFormatedFolder, "cover.jpg"))
        End If

        Using tagFile As TagLib.File = TagLib.File.Create(pMediaFileFullName)
            ' If album, artist and title are all empty, nothing is written here, so the existing
            ' tags in the file stay as they are.
            If pTags.Album <> "" Or pTags.Artist <> "" Or pTags.Title <> "" Then

                'TAG CREATION
                Try
                    With tagFile.Tag
                        .AlbumArtists = {pTags.AlbumArtist}
                        .Album = pTags.Album
                        .Performers = {pTags.Artist}
                        .Title = pTags.Title
                        .Comment = pTags.Comment
                        .Genres = {pTags.Genre}
                        Dim lIntVal As Integer = GetInt(pTags.Year)
                        ' Only years above 1900 are kept. For example, "1975" gives 1975, while
                        ' "1899" or "" gives Nothing, which becomes UInt32 0, an empty year. The
                        ' numeric fields below use the same pattern with a threshold of 0.
                        .Year = If(lIntVal > 1900, CType(lIntVal, UInt32), Nothing)
                        lIntVal = GetInt(pTags.Track)
                        .Track = If(lIntVal > 0, CType(lIntVal, UInt32), Nothing)
                        lIntVal = GetInt(pTags.TrackCount)
                        .TrackCount = If(lIntVal > 0, CType(lIntVal, UInt32), Nothing)
                        lIntVal = GetInt(pTags.Disc)
                        .Disc = If(lIntVal > 0, CType(lIntVal, UInt32), Nothing)
                        lIntVal = GetInt(pTags.DiscCount)
                        .DiscCount = If(lIntVal > 0, CType(lIntVal, UInt32), Nothing)
                        ' The disc subtitle is never written for .wav or .w64 files, the same rule
                        ' UpdateTagInMediaFile and CopyTags follow.
                        If lExtension <> ".wav" And lExtension <> ".w64" Then
                            .SetDiscSubtitle(pTags.DiscSubTitle)
                        End If
                        .RemixedBy = pTags.Remixed
                        .MusicBrainzArtistId = pTags.MUSICBRAINZ_ARTISTID
                        .MusicBrainzReleaseArtistId = pTags.MUSICBRAINZ_ALBUMARTISTID
                        .MusicBrainzReleaseId = pTags.MUSICBRAINZ_ALBUMID
                        .MusicBrainzReleaseGroupId = pTags.MUSICBRAINZ_RELEASEGROUPID
                        ' Supplied cover bytes replace every embedded picture with one picture,
                        ' typed FrontCover and labelled image/jpeg. Without cover bytes, all
                        ' embedded pictures are cleared, so existing art is removed unless the
                        ' folder step below adds some back.
                        If GetByteArray(pTags.CoverArt) IsNot Nothing Then
                            ' The cast expects GetTagLibPictureFromByteArray to return a
                            ' TagLib.Picture, and the New Picture(...) call wraps a copy of it in
                            ' the array.
                            Dim lPicture = DirectCast(GetTagLibPictureFromByteArray(pTags.CoverArt), TagLib.Picture)
                            .Pictures = {New TagLib.Picture(lPicture)}
                            .Pictures(0).Type = TagLib.PictureType.FrontCover
                            .Pictures(0).MimeType = "image/jpeg"
                            lTagHasCoverArt = True
                        Else
                            .Pictures = Nothing
                        End If
                    End With
                    tagFile.Save()
                Catch ex As Exception
                    XtraMessageBox.Show("Error: Saving Tags to file failed" & vbNewLine & "File: " & pMediaFileFullName & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            ' Folder art is embedded only when no cover bytes were supplied, auto art was
            ' requested, a folder.jpg or cover.jpg was found earlier, and no cover was embedded in
            ' this call. folder.jpg wins when both exist. This step saves the file a second time.
            If GetByteArray(pTags.CoverArt) Is Nothing Then
                If pAutoTagAlbumArt And lAlbumArtExists = True And lTagHasCoverArt = False Then
                    'get coverart from album folder
                    Try
                        If System.IO.File.Exists(Path.Combine(lFormatedFolder, "folder.jpg")) Then
                            tagFile.Tag.Pictures = {New TagLib.Picture(Path.Combine(lFormatedFolder, "folder.jpg"))}
                        ElseIf System.IO.File.Exists(Path.Combine(lFormatedFolder, "cover.jpg")) Then
                            tagFile.Tag.Pictures = {New TagLib.Picture(Path.Combine(lFormatedFolder, "cover.jpg"))}
                        End If
                        tagFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                        tagFile.Tag.Pictures(0).MimeType = "image/jpeg"
                        tagFile.Save()
                    Catch ex As Exception
                        XtraMessageBox.Show("Error: Tagging Album Art failed" & vbNewLine & "File: " & pMediaFileFullName & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds the track number, the trimmed separator, the title and the Type text into NewName.
    ''' For example, with a separator of " - ", track 3 and title "Song" with type ".flac" give "03
    ''' - Song.flac". With disc 2 the result is "2.03 - Song.flac".
    ''' </summary>
    Public Sub UpdateTrackNewName(pRow As DataRow, Optional pPrefixWithArtist As Boolean = False, Optional pTrack As String = "")
        Dim lTrack As Integer = GetInt(pRow("Track"))
        Dim lDisc As Integer = GetInt(pRow("Disc"))
        Dim lTitle As String = GetString(pRow("Title")).Trim
        Dim lArtist As String = GetString(pRow("Artist")).Trim
        Dim lType As String = GetString(pRow("Type")).Trim
        ' A zero or missing row track falls back to pTrack. If both are 0, the name starts with
        ' "00".
        If lTrack = 0 Then lTrack = GetInt(pTrack)
        ' With no title, the current NewName is reused after every occurrence of the Type text and
        ' any leading numbers are removed. This keeps repeated calls from stacking track prefixes.
        If lTitle = "" Then lTitle = RemoveLeadingNumbers(GetString(pRow("NewName")).Trim.Replace(lType, ""))
        If pPrefixWithArtist = True AndAlso lArtist <> "" Then lTitle = lArtist & " - " & lTitle
        Try
            ' Matroska files with more than one chapter keep their existing name. The Try lets
            ' tables without these columns carry on to the rename.
            If GetInt(pRow("MatroskaFileID")) > 0 And GetInt(pRow("NoOfChapters")) > 1 Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        If lDisc = 0 Then
            pRow("NewName") = String.Format("{0} {1}", lTrack.ToString.PadLeft(2, "0"c) & gFilenameTrackSeparator.TrimEnd, lTitle & lType)
        Else
            pRow("NewName") = String.Format("{0}.{1} {2}", lDisc.ToString, lTrack.ToString.PadLeft(2, "0"c) & gFilenameTrackSeparator.TrimEnd, lTitle & lType)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rules as the DataRow overload. It writes through SetRowCellValue so the
    ''' grid sees the change, and it returns when the handle has no data row.
    ''' </summary>
    Public Sub UpdateTrackNewName(pGV As GridView, pRowHandle As Integer, Optional pPrefixWithArtist As Boolean = False, Optional pTrack As String = "")
        Dim lRow As DataRow = pGV.GetDataRow(pRowHandle)
        If lRow Is Nothing Then Exit Sub
        Dim lTrack As Integer = GetInt(lRow("Track"))
        Dim lDisc As Integer = GetInt(lRow("Disc"))
        Dim lTitle As String = GetString(lRow("Title")).Trim
        Dim lArtist As String = GetString(lRow("Artist")).Trim
        Dim lType As String = GetString(lRow("Type")).Trim
        If lTrack = 0 Then lTrack = GetInt(pTrack)
        If lTitle = "" Then lTitle = RemoveLeadingNumbers(GetString(lRow("NewName")).Trim.Replace(lType, ""))
        If pPrefixWithArtist = True AndAlso lArtist <> "" Then lTitle = lArtist & " - " & lTitle
        Try
            If GetInt(lRow("MatroskaFileID")) > 0 And GetInt(lRow("NoOfChapters")) > 1 Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        If lDisc = 0 Then
            pGV.SetRowCellValue(pRowHandle, "NewName", String.Format("{0} {1}", lTrack.ToString.PadLeft(2, "0"c) & gFilenameTrackSeparator.TrimEnd, lTitle & lType))
        Else
            pGV.SetRowCellValue(pRowHandle, "NewName", String.Format("{0}.{1} {2}", lDisc.ToString, lTrack.ToString.PadLeft(2, "0"c) & gFilenameTrackSeparator.TrimEnd, lTitle & lType))
        End If
    End Sub

    ''' <summary>
    ''' Takes the original file name without leading numbers or the Type text and splits it on " -
    ''' ". Only the first two parts are used, in the order set by pArtistNameFirst. A name without
    ''' the separator becomes the title alone, and the artist is left unchanged.
    ''' </summary>
    Public Sub UpdateArtistAndTitleFromFileName(pGV As GridView, pRowHandle As Integer, pArtistNameFirst As Boolean)
        Dim lRow As DataRow = pGV.GetDataRow(pRowHandle)

        Dim lSeparator As String = " - "

        Dim lNewVal As String = RemoveLeadingNumbers(GetString(lRow("Original")).Trim).Trim
        lNewVal = lNewVal.Replace(GetString(lRow("Type")), "")
        If lNewVal.Contains(lSeparator) Then
            Dim lParts() As String = lNewVal.Split(lSeparator)
            If lParts.Count > 1 Then
                If pArtistNameFirst Then
                    lRow("Artist") = lParts(0).Trim
                    lRow("Title") = lParts(1).Trim
                Else
                    lRow("Title") = lParts(0).Trim
                    lRow("Artist") = lParts(1).Trim
                End If

            End If
        Else
            lRow("Title") = lNewVal
        End If

    End Sub


    ''' <summary>
    ''' Formats a number with an optional total. For example, (3, 12) gives "3/12", (3, 0) gives
    ''' "3", (0, 12) gives "/12" and (0, 0) gives an empty string.
    ''' </summary>
    Public Function GetVirtualTrackNoOrDiscNo(pNo As Integer, pOf As Integer) As String
        If pNo > 0 Then
            Return pNo & If(pOf > 0, "/" & pOf, "")
        ElseIf pOf > 0 Then
            Return If(pOf > 0, "/" & pOf, "")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Scans the MediaInfo text report for the first line containing "Number of objects" and reads
    ''' the text after its first colon. For example, "Number of objects : 12" gives 12. It returns 0
    ''' when no such line exists or when MediaInfo fails, in which case a message is shown.
    ''' </summary>
    Private Function GetMediaObjects(pMusicFile As String) As Integer
        Try
            Using mi = New MediaInfo(pMusicFile)
                Dim lInfo As String = mi.Inform()
                Dim lRows() As String = lInfo.Split(vbNewLine)
                For Each lRow As String In lRows
                    If lRow.Contains("Number of objects") Then
                        Dim lCount As String = lRow.Split(":")(1).Trim
                        Return GetInt(lCount)
                    End If
                Next
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetMediaObjects: " & pMusicFile & vbNewLine & ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Copies the grid row's columns into a new clsAlbumTrackTags for TagMediaFile. A missing
    ''' column or a bad value shows a message and returns Nothing rather than a partly filled
    ''' object.
    ''' </summary>
    Public Function GetTagsFromRow(pRow As DataRow, i As Integer, pToUpppercase As Boolean) As clsAlbumTrackTags
        Dim lTags As New clsAlbumTrackTags
        Try

            With lTags
                pToUpppercase = False
                If pToUpppercase Then
                    .Artist = GetString(pRow("Artist")).ToProper
                    .Title = GetString(pRow("Title")).ToProper
                    .Album = GetString(pRow("Album")).ToProper
                    .AlbumArtist = GetString(pRow("AlbumArtist")).ToProper
                    .Genre = GetString(pRow("Genre")).ToProper
                    .Comment = GetString(pRow("Comment")).ToProper
                    .Remixed = GetString(pRow("Remixed")).ToProper
                    .DiscSubTitle = GetString(pRow("DiscSubTitle")).ToProper
                Else
                    .Artist = GetString(pRow("Artist"))
                    .Title = GetString(pRow("Title"))
                    .Album = GetString(pRow("Album"))
                    .AlbumArtist = GetString(pRow("AlbumArtist"))
                    .Genre = GetString(pRow("Genre"))
                    .Comment = GetString(pRow("Comment"))
                    .Remixed = GetString(pRow("Remixed"))
                    .DiscSubTitle = GetString(pRow("DiscSubTitle"))

                End If

                .Year = GetString(pRow("Year"))
                ' A track or track count that GetInt reads as 0 becomes an empty string, so
                ' TagMediaFile clears that field. Disc, disc count and year are copied as text and
                ' checked later, when they are written.
                .Track = If(GetInt(pRow("Track")) = 0, "", GetString(pRow("Track")))
                .TrackCount = If(GetInt(pRow("TrackCount")) = 0, "", GetString(pRow("TrackCount")))
                .Disc = GetString(pRow("Disc"))
                .DiscCount = GetString(pRow("DiscCount"))
                .MUSICBRAINZ_ARTISTID = GetString(pRow("MUSICBRAINZ_ArtistID"))
                .MUSICBRAINZ_ALBUMARTISTID = GetString(pRow("MUSICBRAINZ_AlbumArtistID"))
                .MUSICBRAINZ_ALBUMID = GetString(pRow("MUSICBRAINZ_AlbumID"))
                .MUSICBRAINZ_RELEASEGROUPID = GetString(pRow("MUSICBRAINZ_ReleaseGroupID"))
                ' The Cover column supplies raw image bytes, which TagMediaFile embeds as front
                ' cover when they are not Nothing.
                .CoverArt = GetByteArray(pRow("Cover"))

            End With
            Return lTags
        Catch ex As Exception
            XtraMessageBox.Show("Error in TagMediaFileFromRow: " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies tags from the source file into the destination file. Matroska sources, and sources
    ''' TagLib# cannot open, make the method return silently without touching the destination.
    ''' </summary>
    Public Sub CopyTags(pSourceFile As String, pDestinationFile As String, Optional pRemoveReplayGain As Boolean = False)
        Dim lSourceTags As TagLib.Tag
        Dim lExtension As String
        Try
            Dim lFileInfo As New FileInfo(pSourceFile)
            lExtension = lFileInfo.Extension.ToLower
            If lExtension = ".mkv" Or lExtension = ".mka" Then
                Exit Sub
            End If
            Using lSourceTagFile As TagLib.File = TagLib.File.Create(pSourceFile)
                lSourceTags = lSourceTagFile.Tag
            End Using
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Using lDestinationTagFile As TagLib.File = TagLib.File.Create(pDestinationFile)
                Try
                    With lDestinationTagFile.Tag
                        Dim lInt As Integer
                        ' Performer, album artist and genre lists are assigned from the source tag
                        ' as they are, without being converted to text first.
                        .Performers = lSourceTags.Performers
                        .AlbumArtists = lSourceTags.AlbumArtists
                        .Album = GetString(lSourceTags.Album)
                        .Title = GetString(lSourceTags.Title)
                        .Comment = GetString(lSourceTags.Comment)
                        .Genres = lSourceTags.Genres
                        .RemixedBy = GetString(lSourceTags.RemixedBy)
                        .MusicBrainzArtistId = GetString(lSourceTags.MusicBrainzArtistId)
                        .MusicBrainzReleaseGroupId = GetString(lSourceTags.MusicBrainzReleaseGroupId)
                        .MusicBrainzReleaseId = GetString(lSourceTags.MusicBrainzReleaseId)
                        ' Numeric fields are copied only when positive. A zero or unreadable
                        ' source value clears the destination field.
                        lInt = GetInt(lSourceTags.Year)
                        .Year = If(lInt > 0, CType(lInt, UInt32), Nothing)
                        lInt = GetInt(lSourceTags.Track)
                        .Track = If(lInt > 0, CType(lInt, UInt32), Nothing)
                        lInt = GetInt(lSourceTags.TrackCount)
                        .TrackCount = If(lInt > 0, CType(lInt, UInt32), Nothing)
                        lInt = GetInt(lSourceTags.Disc)
                        .Disc = If(lInt > 0, CType(lInt, UInt32), Nothing)
                        lInt = GetInt(lSourceTags.DiscCount)
                        .DiscCount = If(lInt > 0, CType(lInt, UInt32), Nothing)
                        ' The wav and w64 rule is checked on the destination file's extension.
                        If Path.GetExtension(pDestinationFile).ToLower <> ".wav" And Path.GetExtension(pDestinationFile).ToLower <> ".w64" Then
                            .SetDiscSubtitle(GetString(lSourceTags.DiscSubtitle))
                        End If
                    End With
                Catch ex As Exception
                Finally
                    ' Saving in Finally writes the fields set before any failed assignment, and
                    ' the Catch hides that failure.
                    lDestinationTagFile.Save()
                End Try
                ' Setting the four ReplayGain values to NaN removes them from the destination tag.
                ' This happens only on request, and it is saved separately.
                If pRemoveReplayGain Then
                    Try
                        With lDestinationTagFile.Tag
                            .ReplayGainAlbumGain = Double.NaN
                            .ReplayGainAlbumPeak = Double.NaN
                            .ReplayGainTrackGain = Double.NaN
                            .ReplayGainTrackPeak = Double.NaN
                        End With
                    Catch ex As Exception
                    Finally
                        lDestinationTagFile.Save()
                    End Try
                End If
                ' Pictures are copied last, and only when the source picture list is not Nothing.
                ' Each Save in this method rewrites the destination file, so a call can write it
                ' up to three times.
                Try
                    If Not lSourceTags.Pictures Is Nothing Then
                        lDestinationTagFile.Tag.Pictures = lSourceTags.Pictures
                    End If
                Catch ex As Exception
                Finally
                    lDestinationTagFile.Save()
                End Try
            End Using

        Catch ex As Exception
            ' Failures opening or saving the destination are shown with its path. Errors inside
            ' the inner Try blocks never reach this handler.
            XtraMessageBox.Show("Error in CopyTags: " & pDestinationFile & ": " & ex.Message)
        End Try
    End Sub

End Module
