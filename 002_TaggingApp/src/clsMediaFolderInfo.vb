' Gathers what is known about one media folder: its size and file count, album tags, an optional
' movie or TV series block, and artwork paths. AlbumProperties, Movie and TVSeries start as
' Nothing, so callers must check them before use. TrackList is created for each instance.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class clsMediaFolderInfo
    Public Property Media As String = ""
    Public Property Folder As String = ""
    Public Property Source As String = ""
    Public Property Audio As String = ""
    Public Property MediaSize As Single = 0
    Public Property NoOfMediaFiles As Integer
    Public Property DateInfo As Date
    Public Property Year As String = ""
    Public Property HashCodeForFolder As String = ""
    Public Property ID As Integer = 0
    ''' <summary>
    ''' LatestDate and DateInfo are separate values, and both keep Date's default until assigned.
    ''' </summary>
    Public Property LatestDate As Date
    Public Property Artist As String = ""
    Public Property Album As String = ""
    Public Property Tracks As Integer = 0
    Public Property Comment As String = ""
    Public Property Genre As String = ""
    Public Property DR As String = ""
    Public Property AlbumKey As Integer = 0
    Public Property AlbumProperties As MusicAlbumProperties
    Public Property FolderKey As Integer = 0
    ''' <summary>
    ''' These items are clsMediaFileInfo, not the MusicTrackProperties held in
    ''' MusicAlbumProperties.TrackList, so the two lists are not interchangeable.
    ''' </summary>
    Public Property TrackList As New List(Of clsMediaFileInfo) ' Contains all tracks on the album
    Public Property TracksAsText As String = ""
    Public Property Video As String = ""
    Public Property Movie As MovieProperties = Nothing
    Public Property TVSeries As TVSeriesProperties
    Public Property Duration As Single = 0
    Public Property Poster As String = ""           ' Path to movie poster (if exists)
    Public Property PosterSize As String = ""       ' File Size of Poster
    Public Property Fanart As String = ""           ' Path to movie Fanart (if exists)
    Public Property FanartSize As String = ""       ' Fiel size of Fanart
End Class
