''' <summary>
''' Holds the tag values of one album track, with every text field starting as an empty string so
''' readers need no null check; identifiers, disc and track numbering, year and duration are all
''' kept as text rather than numbers.
''' </summary>
Public Class clsAlbumTrackTags
    Public Property Artist As String = ""
    Public Property Title As String = ""
    Public Property Album As String = ""
    Public Property AlbumArtist As String = ""
    Public Property Year As String = ""
    Public Property Genre As String = ""
    Public Property Comment As String = ""
    Public Property Duration As String = "" 'String must be in m:ss format. e.g. 3:12 for 3 minutes and 12 seconds
    Public Property MUSICBRAINZ_ARTISTID As String = ""
    Public Property MUSICBRAINZ_ALBUMARTISTID As String = ""
    Public Property MUSICBRAINZ_ALBUMID As String = ""
    Public Property MUSICBRAINZ_RELEASEGROUPID As String = ""
    Public Property Disc As String = ""
    Public Property DiscSubTitle As String = ""
    Public Property DiscCount As String = ""
    Public Property Track As String = ""
    Public Property TrackCount As String = ""
    Public Property Remixed As String = ""
    ''' <summary>
    ''' Unlike the text properties, this has no initializer, so it stays Nothing until cover art is
    ''' assigned.
    ''' </summary>
    Public Property CoverArt As Byte()
    Public Property Info As String = ""

End Class
