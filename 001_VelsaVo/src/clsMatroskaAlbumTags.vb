''' <summary>
''' Plain data holders for album-level and per-track tags named after Matroska tag fields. Every
''' string property starts as "" rather than Nothing, and each album object carries its own list of
''' track entries.
''' </summary>
Public Class clsMatroskaAlbumTags
    Public Property Title As String = ""
    Public Property Artist As String = ""
    Public Property DATE_RECORDED As String = ""
    Public Property Genre As String = ""
    Public Property Comment As String = ""
    Public Property Remixed As String = ""
    Public Property Duration As String = ""
    Public Property MUSICBRAINZ_ARTISTID As String = ""
    Public Property MUSICBRAINZ_ALBUMARTISTID As String = ""
    Public Property MUSICBRAINZ_ALBUMID As String = ""
    Public Property MUSICBRAINZ_RELEASEGROUPID As String = ""
    Public Property Disc As String = ""
    Public Property DiscCount As String = ""
    Public Property DiscSubTitle As String = ""
    ''' <summary>
    ''' Exposes the backing TrackList, which starts as an empty list, so tracks can be added without
    ''' first assigning a list. Setting it replaces the list reference rather than copying the
    ''' items.
    ''' </summary>
    Public Property Tracks As List(Of MatroskaAlbumTrackTags)
        Get
            Return TrackList
        End Get
        Set(value As List(Of MatroskaAlbumTrackTags))
            TrackList = value
        End Set
    End Property
    Private TrackList = New List(Of MatroskaAlbumTrackTags)
End Class
Public Class MatroskaAlbumTrackTags
    ''' <summary>
    ''' Defaults to 0 until assigned, unlike the string properties, which default to "".
    ''' </summary>
    Public Property TrackNo As Int32
    Public Property Title As String = ""
    Public Property Artist As String = ""
    Public Property MUSICBRAINZ_ARTISTID As String = ""
    Public Property MUSICBRAINZ_TRACKID As String = ""
    Public Property Comment As String = ""

End Class
