' Stand-in for the Hqub.MusicBrainz client library (not served by any registry here): MusicBrainzClient
' with the artist, release-group and release calls that clsMusicBrainz.vb makes, answered over HTTP by the
' local stand-in service (stubs/StubService, paths /ws/2/...), plus the entity classes it reads.
Imports StubLibraries

Namespace Hqub.MusicBrainz

    Public Class MusicBrainzClient
        Public ReadOnly Property Artists As New ArtistService
        Public ReadOnly Property ReleaseGroups As New ReleaseGroupService
        Public ReadOnly Property Releases As New ReleaseService
    End Class

    ''' <summary>One page of a search or browse answer; enumerates its items.</summary>
    <Newtonsoft.Json.JsonObject>
    Public Class QueryResult(Of T)
        Implements IEnumerable(Of T)
        Public Property Count As Integer
        Public Property Offset As Integer
        Public Property Items As New List(Of T)

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ArtistService
        Public Function GetAsync(id As String, ParamArray inc() As String) As Task(Of Entities.Artist)
            Return GetJsonAsync(Of Entities.Artist)(Query("ws/2/artist/" & Uri.EscapeDataString(id), "inc", String.Join("+", inc)))
        End Function
        Public Function SearchAsync(query As String, Optional limit As Integer = 25, Optional offset As Integer = 0) As Task(Of QueryResult(Of Entities.Artist))
            Return GetJsonAsync(Of QueryResult(Of Entities.Artist))(StubServiceClient.Query("ws/2/artist", "query", query, "limit", limit, "offset", offset))
        End Function
    End Class

    Public Class ReleaseGroupService
        Public Function SearchAsync(query As String, Optional limit As Integer = 25, Optional offset As Integer = 0) As Task(Of QueryResult(Of Entities.ReleaseGroup))
            Return GetJsonAsync(Of QueryResult(Of Entities.ReleaseGroup))(StubServiceClient.Query("ws/2/release-group", "query", query, "limit", limit, "offset", offset))
        End Function
    End Class

    Public Class ReleaseService
        Public Function GetAsync(id As String, ParamArray inc() As String) As Task(Of Entities.Release)
            Return GetJsonAsync(Of Entities.Release)(Query("ws/2/release/" & Uri.EscapeDataString(id), "inc", String.Join("+", inc)))
        End Function
        ''' <summary>Releases linked to an entity, e.g. BrowseAsync("release-group", id, 100, 0, "media").</summary>
        Public Function BrowseAsync(entity As String, id As String, limit As Integer, offset As Integer, ParamArray inc() As String) As Task(Of QueryResult(Of Entities.Release))
            Return GetJsonAsync(Of QueryResult(Of Entities.Release))(Query("ws/2/release", entity, id, "limit", limit, "offset", offset, "inc", String.Join("+", inc)))
        End Function
    End Class

End Namespace

Namespace Hqub.MusicBrainz.Entities

    Public Class Artist
        Public Property Id As String
        Public Property Name As String
        Public Property Country As String
        Public Property Disambiguation As String
    End Class

    Public Class NameCredit
        Public Property Name As String
        Public Property Artist As Artist
    End Class

    Public Class Genre
        Public Property Name As String
    End Class

    Public Class ReleaseGroup
        Public Property Id As String
        Public Property Title As String
        Public Property FirstReleaseDate As String
        Public Property Credits As New List(Of NameCredit)
        Public Property Genres As New List(Of Genre)
    End Class

    Public Class Release
        Public Property Id As String
        Public Property Title As String
        Public Property [Date] As String
        Public Property Credits As New List(Of NameCredit)
        Public Property Media As New List(Of Medium)
        Public Property ReleaseGroup As ReleaseGroup
    End Class

    Public Class Medium
        Public Property Format As String
        Public Property Tracks As New List(Of Track)
    End Class

    Public Class Track
        Public Property Position As Integer
        ''' <summary>Length in milliseconds.</summary>
        Public Property Length As Integer?
        Public Property Recording As Recording
    End Class

    Public Class Recording
        Public Property Title As String
        Public Property Credits As New List(Of NameCredit)
    End Class

End Namespace
