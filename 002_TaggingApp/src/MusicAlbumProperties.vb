' Groups one album's tag values with its list of tracks. Text fields start empty and numbers at
' zero, while DateInfo keeps Date's default until assigned.
Option Explicit On
Option Infer Off
Option Strict On

Imports VelsaVo.clsMediaDB

Public Class MusicAlbumProperties
    Public Property Artist As String = ""
    Public Property Album As String = ""
    Public Property Year As String = ""
    Public Property Comment As String = ""
    Public Property Genre As String = ""
    Public Property DR As String = ""
    Public Property Video As String = ""
    Public Property Audio As String = ""
    Public Property Duration As Single = 0
    Public Property DateInfo As Date
    ''' <summary>
    ''' Nothing here keeps Tracks equal to TrackList.Count.
    ''' </summary>
    Public Property Tracks As Integer = 0
    Public Property TrackList As New List(Of MusicTrackProperties)
    Public Property TracksAsText As String = ""
End Class
