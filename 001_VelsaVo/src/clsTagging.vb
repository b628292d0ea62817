' Converts between audio file metadata and clsAlbumTrackTags objects using TagLib.
' GetMusicFileTags and GetCoverArtFromMediaFile read FLAC, DSF, MP4, M4A and WAV files directly,
' while MKA and MKV tags come from a JRiver XML sidecar instead. GetTagsFromRow builds a
' clsAlbumTrackTags from a DataRow, and TagMediaFile writes such an object into a file, optionally
' embedding folder.jpg or cover.jpg from the same directory. UpdateTagInMediaFile changes a single
' named tag through reflection. Most failures are caught and reported through ErrorEvent instead
' of being thrown, so callers must handle that event to learn about errors.
Imports System.Drawing.Imaging
Imports System.IO
Imports TagLib
Imports TagLib.Riff

Public Class clsTagging

  ''' <summary>
  ''' Raised with a message that starts with the failing method's name. Errors caught in this class
  ''' are only visible through this event.
  ''' </summary>
  Public Event ErrorEvent(pErrorMsg As String)

  ''' <summary>
  ''' Always returns a new clsAlbumTrackTags, even on error or for an unsupported extension, so
  ''' unset fields keep the defaults of clsAlbumTrackTags. The extension is lowercased before it is
  ''' compared.
  ''' </summary>
  Public Function GetMusicFileTags(pFullFilePathName As String) As clsAlbumTrackTags

    Dim TrackTags As New clsAlbumTrackTags

    Try
      Dim Ext As String = Path.GetExtension(pFullFilePathName).ToLower
      If Ext = ".flac" Or Ext = ".dsf" Or Ext = ".mkv" Or Ext = ".mka" Or Ext = ".mp4" Or Ext = ".m4a" Or Ext = ".wav" Then
        If Ext = ".flac" Or Ext = ".dsf" Or Ext = ".mp4" Or Ext = ".m4a" Or Ext = ".wav" Then

          Using tagFile As TagLib.File = TagLib.File.Create(pFullFilePathName)

            ' The artist falls back to the first album artist when there are no performers, and is
            ' empty if neither is present.
            If tagFile.Tag.Performers.Count > 0 Then
              TrackTags.Artist = GetString(tagFile.Tag.Performers(0))
            ElseIf tagFile.Tag.AlbumArtists.Count > 0 Then
              TrackTags.Artist = GetString(tagFile.Tag.AlbumArtists(0))
            Else
              TrackTags.Artist = ""
            End If
            TrackTags.Title = GetString(tagFile.Tag.Title)
            TrackTags.Album = GetString(tagFile.Tag.Album)
            TrackTags.Year = GetString(tagFile.Tag.Year)
            If tagFile.Tag.AlbumArtists.Count > 0 Then
              TrackTags.AlbumArtist = GetString(tagFile.Tag.AlbumArtists(0))
            End If
            ' TagLib reports a missing year as 0, so it is shown blank instead of "0".
            If tagFile.Tag.Year <= 0 Then
              TrackTags.Year = ""
            End If
            If tagFile.Tag.Comment IsNot Nothing Then
              TrackTags.Comment = GetString(tagFile.Tag.Comment)
            End If
            If tagFile.Tag.Genres IsNot Nothing AndAlso tagFile.Tag.Genres.Count > 0 Then
              TrackTags.Genre = GetString(tagFile.Tag.Genres(0))
            End If
            TrackTags.MUSICBRAINZ_ARTISTID = GetString(tagFile.Tag.MusicBrainzArtistId)
            TrackTags.MUSICBRAINZ_ALBUMARTISTID = GetString(tagFile.Tag.MusicBrainzReleaseArtistId)
            TrackTags.MUSICBRAINZ_ALBUMID = GetString(tagFile.Tag.MusicBrainzReleaseId)
            TrackTags.MUSICBRAINZ_RELEASEGROUPID = GetString(tagFile.Tag.MusicBrainzReleaseGroupId)
            TrackTags.Disc = GetString(tagFile.Tag.Disc)
            TrackTags.DiscCount = GetString(tagFile.Tag.DiscCount)
            TrackTags.Track = GetString(tagFile.Tag.Track)
            TrackTags.TrackCount = GetString(tagFile.Tag.TrackCount)
            TrackTags.Remixed = GetString(tagFile.Tag.RemixedBy)
            ' Only front covers are copied. The loop does not stop at the first match, so if
            ' several front covers exist, the last one wins. Picture errors are swallowed so the
            ' tags already read are still returned.
            Try
              If tagFile.Tag.Pictures.Count > 0 Then
                For i = 0 To tagFile.Tag.Pictures.Count - 1
                  If tagFile.Tag.Pictures(i).Type = PictureType.FrontCover Then
                    TrackTags.CoverArt = tagFile.Tag.Pictures(i).Data.Data
                  End If
                Next
              End If
            Catch ex As Exception

            End Try

            ' The disc subtitle is read in its own Try so a failure here does not discard the
            ' other tags.
            Try
              If tagFile.Tag.DiscSubtitle IsNot Nothing Then TrackTags.DiscSubTitle = GetString(tagFile.Tag.DiscSubtitle)
              TrackTags.DiscSubTitle = GetString(tagFile.Tag.DiscSubtitle)
            Catch ex As Exception

            End Try

          End Using

          ' MediaInfo is queried after the TagLib file is closed. Known object counts map to a
          ' layout label: for example, 10 gives "5.1.4 (10 objects)", while 8 gives "(8 objects)".
          ' A count of 0, meaning no such line or an error, leaves Info unset.
          Dim NoOfMediaObjects As Integer = GetMediaObjects(pFullFilePathName)
          If NoOfMediaObjects > 0 Then
            Select Case NoOfMediaObjects
              Case 4
                TrackTags.Info = "Quad (4 objects)"
              Case 6
                TrackTags.Info = "5.1 (6 objects)"
              Case 10
                TrackTags.Info = "5.1.4 (10 objects)"
              Case 12
                TrackTags.Info = "7.1.4 (12 objects)"
              Case 16
                TrackTags.Info = "9.1.6 (16 objects)"
              Case 24
                TrackTags.Info = "22.2 (24 objects)"
              Case Else
                TrackTags.Info = "(" & NoOfMediaObjects.ToString & " objects)"
            End Select
          End If

        ElseIf Ext = ".mka" Or Ext = ".mkv" Then

          ' Matroska files are not opened with TagLib. When no sidecar XML exists, every field
          ' keeps its default.
          Dim JRiverXMLFiles As New clsJRiverXMLfiles
          If JRiverXMLFiles.DoesXMLFileExistFoMediaFile(pFullFilePathName) Then
            JRiverXMLFiles.GetXMLAudioTags(pFullFilePathName, TrackTags.Track, TrackTags.AlbumArtist, TrackTags.Album, TrackTags.Artist, TrackTags.Title, TrackTags.Year, TrackTags.Genre, TrackTags.Comment)
            JRiverXMLFiles = Nothing
          Else
            JRiverXMLFiles = Nothing
          End If

        End If

      End If
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error GetMusicFileTags: " & ex.Message)
    End Try

    Return TrackTags

  End Function

  ''' <summary>
  ''' Returns the first front cover as a decoded image. It returns Nothing for other extensions, for
  ''' files without a front cover, or on error. Returning inside the Using block still disposes the
  ''' TagLib file.
  ''' </summary>
  Public Function GetCoverArtFromMediaFile(pFullFilePathName As String) As System.Drawing.Image

    Dim Ext As String = IO.Path.GetExtension(pFullFilePathName).ToLower
    Dim CoverArt As System.Drawing.Image = Nothing
    Try
      If Ext = ".flac" Or Ext = ".dsf" Or Ext = ".mp4" Or Ext = ".m4a" Or Ext = ".wav" Then
        Using tagFile As TagLib.File = TagLib.File.Create(pFullFilePathName)
          If tagFile.Tag.Pictures.Count > 0 Then
            For i = 0 To tagFile.Tag.Pictures.Count - 1
              If tagFile.Tag.Pictures(i).Type = PictureType.FrontCover Then
                CoverArt = GetImageFromTagPicture(tagFile.Tag.Pictures(i))
                Return CoverArt
              End If
            Next
          End If
        End Using
      End If
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error GetCoverArtFromMediaFile: " & ex.Message)
    End Try
    Return CoverArt

  End Function

  ''' <summary>
  ''' The decoded image is copied into a new Bitmap because an image from Image.FromStream depends
  ''' on its stream, which is disposed when the Using block ends. The copy stays usable afterwards.
  ''' It returns Nothing for a Nothing picture or undecodable data.
  ''' </summary>
  Private Function GetImageFromTagPicture(pPict As TagLib.IPicture) As System.Drawing.Image

    Dim mImg As System.Drawing.Image = Nothing
    Try
      If Not pPict Is Nothing Then
        Dim binData As Byte() = pPict.Data.Data
        Using mStream As New System.IO.MemoryStream
          mStream.Write(binData, 0, binData.Length)
          mStream.Position = 0
          Using tmpImg As System.Drawing.Image = System.Drawing.Image.FromStream(mStream)
            mImg = New System.Drawing.Bitmap(tmpImg)
          End Using
        End Using
      End If
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error GetImageFromTagPicture: " & ex.Message)
      Return Nothing
    End Try
    Return mImg
  End Function

  ''' <summary>
  ''' Only Data is set on the picture. TagMediaFile sets the type and MIME type afterwards. It
  ''' returns Nothing after raising ErrorEvent if reading the bytes fails.
  ''' </summary>
  Private Function GetTagLibPictureFromByteArray(pByteArray As Byte()) As TagLib.IPicture
    Try
      Using stream As New IO.MemoryStream(pByteArray)
        Dim tagpicture As New TagLib.Picture()
        tagpicture.Data = TagLib.ByteVector.FromStream(stream)
        Return tagpicture
      End Using
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error GetTagLibPictureFromByteArray: " & ex.Message)
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' pTag must be the name of a TagLib Tag property, because the numeric and default cases look it
  ''' up by reflection. An unknown name makes GetProperty return Nothing, and the resulting
  ''' exception is reported through ErrorEvent. Disc subtitle updates are skipped for .wav and .w64
  ''' files.
  ''' </summary>
  Public Sub UpdateTagInMediaFile(pMediaFileFullName As String, pTag As String, pValue As Object)

    If pTag = "DiscSubTitle" Then
      If pMediaFileFullName.ToLower.EndsWith(".wav") Or pMediaFileFullName.ToLower.EndsWith(".w64") Then
        Exit Sub
      End If
    End If

    Try
      Using tagFile As TagLib.File = TagLib.File.Create(pMediaFileFullName)
        Dim taglibTag As Tag = tagFile.Tag
        Select Case pTag
          Case "Year", "Track", "TrackCount", "Disc", "DiscCount"
            Dim IValue As Integer = GetInt(pValue)
            ' Numeric tags are written as unsigned integers. A value of 0 or less passes Nothing,
            ' which reflection turns into the property's default of 0, clearing the tag.
            If IValue > 0 Then
              tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, CUInt(IValue))
            Else
              tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, Nothing)
            End If
          ' List-valued tags are replaced by a one-element array, so any further existing
          ' performers, album artists or genres are dropped.
          Case "Artist"
            taglibTag.Performers = {GetString(pValue)}
          Case "AlbumArtist"
            taglibTag.AlbumArtists = {GetString(pValue)}
          Case "Genre"
            taglibTag.Genres = {GetString(pValue)}
          Case Else
            tagFile.Tag.GetType.GetProperty(pTag).SetValue(tagFile.Tag, GetString(pValue))
        End Select
        taglibTag = Nothing
        tagFile.Save()
      End Using
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error in UpdateTagInMediaFile: " & pMediaFileFullName & ": " & ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' pNoOfGroups controls cover handling: only when it is 1 are the pictures replaced from
  ''' pTags.CoverArt or removed. With pAutoTagAlbumArt, a folder.jpg or cover.jpg in the file's
  ''' directory is embedded when no cover came from pTags. Unlike the other methods, an exception
  ''' from opening the file escapes to the caller.
  ''' </summary>
  Public Sub TagMediaFile(pMediaFileFullName As String, pTags As clsAlbumTrackTags, pNoOfGroups As Integer, Optional pAutoTagAlbumArt As Boolean = False)

    Dim FileHasAlbumArtTag As Boolean = False
    Dim IsAlbumArtTagged As Boolean = False

    Dim FInfo As New System.IO.FileInfo(pMediaFileFullName)
    Dim Ext As String = FInfo.Extension.ToLower

    Dim Path As String = FInfo.Directory.FullName
    Dim IsAlbumArtAdded As Boolean = False

    Dim iTemp As Integer
    Try
      If pTags.Year.Length > 0 And pTags.Year.Length < 5 Then
        iTemp = CInt(pTags.Year)
      Else
        Dim Year As String = GetYearFromString(pTags.Year)
        If Year.Length = 4 Then
          iTemp = CInt(Year)
        End If
      End If
    Catch ex As Exception

    End Try

    If pAutoTagAlbumArt Then
      ' Detects a folder image beside the media file. If both files exist, folder.jpg is used
      ' later.
      FileHasAlbumArtTag = IO.File.Exists(IO.Path.Combine(Path, "folder.jpg")) Or IO.File.Exists(IO.Path.Combine(Path, "cover.jpg"))
    End If

    Using tagFile As TagLib.File = TagLib.File.Create(pMediaFileFullName)

      ' Text tags are written only when at least one of album, artist or title is non-empty.
      If Not (pTags.Album = "" And pTags.Artist = "" And pTags.Title = "") Then
        Try
          Dim tag As TagLib.Tag = tagFile.Tag

          tag.AlbumArtists = {pTags.AlbumArtist}
          tag.Album = pTags.Album
          tag.Performers = {pTags.Artist}

          tag.Title = pTags.Title
          tag.Comment = pTags.Comment
          tag.Genres = {pTags.Genre}
          Dim IValue As Integer = GetInt(pTags.Year)
          ' Years of 1900 or below are stored as 0, which clears the tag. For example, "1975" is
          ' stored as 1975 and "1899" becomes 0.
          If IValue > 1900 Then
            tag.Year = IValue
          Else
            tag.Year = 0
          End If
          IValue = GetInt(pTags.Track)
          ' Zero, negative or unparsable numbers become 0, which TagLib treats as unset.
          tag.Track = If(IValue > 0, CUInt(IValue), 0)
          IValue = GetInt(pTags.TrackCount)
          tag.TrackCount = If(IValue > 0, CUInt(IValue), 0)
          IValue = GetInt(pTags.Disc)
          tag.Disc = If(IValue > 0, CUInt(IValue), 0)
          IValue = GetInt(pTags.DiscCount)
          tag.DiscCount = If(IValue > 0, CUInt(IValue), 0)
          ' The disc subtitle is not written to WAV or W64 files, matching the check in
          ' UpdateTagInMediaFile.
          If Ext <> ".wav" And Ext <> ".w64" Then
            tag.SetDiscSubtitle(pTags.DiscSubTitle)
          End If
          tag.RemixedBy = pTags.Remixed
          tag.MusicBrainzArtistId = pTags.MUSICBRAINZ_ARTISTID
          tag.MusicBrainzReleaseArtistId = pTags.MUSICBRAINZ_ALBUMARTISTID
          tag.MusicBrainzReleaseId = pTags.MUSICBRAINZ_ALBUMID
          tag.MusicBrainzReleaseGroupId = pTags.MUSICBRAINZ_RELEASEGROUPID

          ' When pTags has no cover bytes, existing pictures are removed. The MIME type is always
          ' set to image/jpeg, whatever the data holds.
          If pNoOfGroups = 1 Then
            If GetByteArray(pTags.CoverArt) IsNot Nothing Then
              Dim aPic As TagLib.Picture = GetTagLibPictureFromByteArray(pTags.CoverArt)
              tag.Pictures = {New TagLib.Picture(aPic)}
              tag.Pictures(0).Type = PictureType.FrontCover
              tag.Pictures(0).MimeType = "image/jpeg"
              IsAlbumArtAdded = True
            Else
              tag.Pictures = Nothing
            End If
          End If

          tag = Nothing

          ' Saving is deferred only when a folder image will be embedded below. That block's
          ' single Save then writes both the text tags and the picture.
          If (pAutoTagAlbumArt = False) Or FileHasAlbumArtTag = False Or IsAlbumArtAdded = True Then
            tagFile.Save()
          End If
        Catch ex As Exception
          RaiseEvent ErrorEvent("Error: Saving Tags to file failed" & vbCrLf & "File: " & pMediaFileFullName & vbCrLf & ex.Message)
        End Try
      End If

      ' This block runs even when the text tags were skipped because album, artist and title were
      ' empty.
      If pAutoTagAlbumArt And FileHasAlbumArtTag And IsAlbumArtAdded = False Then
        Try
          IsAlbumArtTagged = False
          If IO.File.Exists(IO.Path.Combine(Path, "folder.jpg")) Then
            tagFile.Tag.Pictures = {New TagLib.Picture(IO.Path.Combine(Path, "folder.jpg"))}
          Else
            tagFile.Tag.Pictures = {New TagLib.Picture(IO.Path.Combine(Path, "cover.jpg"))}
          End If
          tagFile.Tag.Pictures(0).Type = PictureType.FrontCover
          tagFile.Tag.Pictures(0).MimeType = "image/jpeg"
          tagFile.Save()
        Catch ex1 As Exception
          Try
            If tagFile IsNot Nothing Then tagFile.Dispose()
            RaiseEvent ErrorEvent("Error: Tagging Album Art failed" & vbCrLf & "File: " & pMediaFileFullName & vbCrLf & ex1.Message)
          Catch ex2 As Exception

          End Try
        End Try

      End If


    End Using

  End Sub

  ''' <summary>
  ''' Parses MediaInfo's text report for the first line containing "Number of objects" and reads the
  ''' value after the first colon with Val. For example, "Number of objects : 10" gives 10. It
  ''' returns 0 when the line is absent or on error.
  ''' </summary>
  Private Function GetMediaObjects(pMusicFile As String) As Integer

    Dim NoOfObjects As Integer = 0
    Dim Information As String = ""

    Try
      Using MI As New MediaInfo(pMusicFile)
        Information = MI.Inform
      End Using

      Dim Lines As String() = Information.Split(vbLf)
      For Each Line In Lines
        If Line.Contains("Number of objects") Then
          NoOfObjects = CInt(Val(Line.Split(":")(1).Trim))
          Return NoOfObjects
        End If
      Next
    Catch ex As Exception
      RaiseEvent ErrorEvent("Error in GetMediaObjects: " & pMusicFile & vbCrLf & ex.Message)
    End Try

    Return NoOfObjects

  End Function

  ''' <summary>
  ''' The row must contain every column read below. A missing column throws, raises ErrorEvent and
  ''' makes the method return Nothing instead of a partly filled object.
  ''' </summary>
  Public Function GetTagsFromRow(pRow As DataRow, i As Integer, pNoOfGroups As Integer) As clsAlbumTrackTags

    Dim pTags As New clsAlbumTrackTags
    Try

      With pTags

        .Artist = GetString(pRow("Artist"))
        .Title = GetString(pRow("Title"))
        .Album = GetString(pRow("Album"))
        .AlbumArtist = GetString(pRow("AlbumArtist"))
        .Year = GetString(pRow("Year"))
        .Genre = GetString(pRow("Genre"))
        .Comment = GetString(pRow("Comment"))
        .Remixed = GetString(pRow("Remixed"))

        ' A track of 0, empty or not numeric, is replaced by i.
        If GetInt(pRow("Track")) = 0 Then
          .Track = i
        Else
          .Track = GetString(pRow("Track"))
        End If

        ' A track count of 0 is stored as blank, so TagMediaFile later writes 0 (unset).
        If GetInt(pRow("TrackCount")) = 0 Then
          .TrackCount = ""
        Else
          .TrackCount = GetString(pRow("TrackCount"))
        End If

        .Disc = GetString(pRow("Disc"))
        .DiscCount = GetString(pRow("DiscCount"))
        .DiscSubTitle = GetString(pRow("DiscSubTitle"))
        .MUSICBRAINZ_ARTISTID = GetString(pRow("MUSICBRAINZ_ArtistID"))
        .MUSICBRAINZ_ALBUMARTISTID = GetString(pRow("MUSICBRAINZ_AlbumArtistID"))
        .MUSICBRAINZ_ALBUMID = GetString(pRow("MUSICBRAINZ_AlbumID"))
        .MUSICBRAINZ_RELEASEGROUPID = GetString(pRow("MUSICBRAINZ_ReleaseGroupID"))

        ' The Cover column's bytes are embedded by TagMediaFile only when pNoOfGroups is 1.
        .CoverArt = GetByteArray(pRow("Cover"))
        Return pTags

      End With

    Catch ex As Exception
      RaiseEvent ErrorEvent("Error in TagMediaFileFromRow: " & ex.Message)
    End Try

    Return Nothing

  End Function

End Class
