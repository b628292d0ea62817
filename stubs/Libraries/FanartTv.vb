' Stand-in for the FanartTv client library (not served by any registry here): Music.Album fetches the
' album art (covers, disc art) of a MusicBrainz release group, as frmShowAlbumArt.vb and
' frmMusicBrainzTagging.vb read it, from the local stand-in service (stubs/StubService, path /v3/music/albums/).
Imports StubLibraries

Namespace FanartTv.Music

    Public Class Album
        ''' <summary>Looks the release group up at once (callers run this on a worker task).</summary>
        Public Sub New(id As String, apiKey As String, clientKey As String)
            List = GetJsonAsync(Of AlbumList)(Query("v3/music/albums/" & Uri.EscapeDataString(id), "api_key", apiKey, "client_key", clientKey)).GetAwaiter().GetResult()
            If List Is Nothing Then List = New AlbumList
        End Sub

        Public ReadOnly Property List As AlbumList
    End Class

    Public Class AlbumList
        ''' <summary>Art per release-group id.</summary>
        Public Property Albums As New Dictionary(Of String, Albums)
    End Class

    Public Class Albums
        Public Property Albumcover As List(Of Types.ArtistImage)
        Public Property Cdart As List(Of Types.Art)
    End Class

End Namespace

Namespace FanartTv.Types

    Public Class ArtistImage
        Public Property Url As String
    End Class

    Public Class Art
        Public Property Url As String
    End Class

End Namespace
