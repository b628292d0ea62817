' Stand-in for the TMDbLib client library (not served by any registry here): TMDbClient with the movie
' search, movie, person and configuration calls that clsVideoScraper.vb and frmMusicVideoScraper2 make,
' answered over HTTP by the local stand-in service (stubs/StubService, paths /3/...), plus the objects
' they read. Image file paths are served by the same service under /t/p/original/.
Imports StubLibraries

Namespace TMDbLib.Client

    Public Class TMDbClient
        Private ReadOnly _ApiKey As String

        Public Sub New(apiKey As String)
            _ApiKey = apiKey
        End Sub

        Public ReadOnly Property Config As Objects.General.TMDbConfig

        Public Sub SetConfig(config As Objects.General.TMDbConfig)
            _Config = config
        End Sub

        Public Async Function GetConfigAsync() As Task(Of Objects.General.TMDbConfig)
            _Config = Await GetJsonAsync(Of Objects.General.TMDbConfig)(Query("3/configuration", "api_key", _ApiKey)).ConfigureAwait(False)
            Return _Config
        End Function

        ''' <summary>A movie by its TMDb id, with credits and/or images when asked for.</summary>
        Public Function GetMovieAsync(id As String, Optional extraMethods As Objects.Movies.MovieMethods = Objects.Movies.MovieMethods.Undefined, Optional cancellationToken As CancellationToken = Nothing) As Task(Of Objects.Movies.Movie)
            Return GetJsonAsync(Of Objects.Movies.Movie)(Query("3/movie/" & Uri.EscapeDataString(id), "api_key", _ApiKey, "append_to_response", Append(extraMethods)), cancellationToken)
        End Function

        Public Function SearchMovieAsync(query As String, Optional page As Integer = 1, Optional cancellationToken As CancellationToken = Nothing) As Task(Of Objects.General.SearchContainer(Of Objects.Search.SearchMovie))
            Return GetJsonAsync(Of Objects.General.SearchContainer(Of Objects.Search.SearchMovie))(StubServiceClient.Query("3/search/movie", "api_key", _ApiKey, "query", query, "page", page), cancellationToken)
        End Function

        Public Function GetPersonAsync(personId As Integer, extraMethods As Objects.People.PersonMethods, Optional cancellationToken As CancellationToken = Nothing) As Task(Of Objects.People.Person)
            Return GetJsonAsync(Of Objects.People.Person)(Query("3/person/" & personId, "api_key", _ApiKey, "append_to_response", Append(extraMethods)), cancellationToken)
        End Function

        ''' <summary>Flag names in lower case, comma separated ("credits,images"); Nothing when none.</summary>
        Private Shared Function Append(pFlags As [Enum]) As String
            Dim lNames = [Enum].GetValues(pFlags.GetType).Cast(Of [Enum]).Where(Function(f) Convert.ToInt32(f) <> 0 AndAlso pFlags.HasFlag(f)).Select(Function(f) f.ToString.ToLowerInvariant).ToList
            If lNames.Count = 0 Then Return Nothing
            Return String.Join(",", lNames)
        End Function
    End Class

End Namespace

Namespace TMDbLib.Objects.General

    Public Class TMDbConfig
        Public Property Images As ConfigImageTypes
    End Class

    Public Class ConfigImageTypes
        Public Property BaseUrl As String
        Public Property SecureBaseUrl As String
    End Class

    Public Class SearchContainer(Of T)
        Public Property Results As New List(Of T)
    End Class

    Public Class ImageData
        Public Property FilePath As String
    End Class

    Public Class ImagesWithId
        Public Property Posters As New List(Of ImageData)
        Public Property Backdrops As New List(Of ImageData)
    End Class

    Public Class Crew
        Public Property Name As String
        Public Property Job As String
    End Class

End Namespace

Namespace TMDbLib.Objects.Movies

    <Flags>
    Public Enum MovieMethods
        Undefined = 0
        Credits = 1
        Images = 2
    End Enum

    Public Class Movie
        Public Property Id As Integer
        Public Property Title As String
        Public Property Overview As String
        Public Property PosterPath As String
        Public Property Runtime As Integer?
        Public Property VoteAverage As Double
        Public Property Credits As Credits
        Public Property Images As General.ImagesWithId
    End Class

    Public Class Credits
        Public Property Cast As New List(Of Cast)
        Public Property Crew As New List(Of General.Crew)
    End Class

    Public Class Cast
        Public Property Id As Integer
        Public Property Name As String
        Public Property Character As String
        Public Property ProfilePath As String
    End Class

End Namespace

Namespace TMDbLib.Objects.Search

    Public Class SearchMovie
        Public Property Id As Integer
    End Class

End Namespace

Namespace TMDbLib.Objects.People

    <Flags>
    Public Enum PersonMethods
        Undefined = 0
        Images = 1
    End Enum

    Public Class Person
        Public Property Biography As String
        Public Property Birthday As Date?
        Public Property Deathday As Date?
        Public Property PlaceOfBirth As String
        Public Property Images As ProfileImages
    End Class

    Public Class ProfileImages
        Public Property Profiles As New List(Of General.ImageData)
    End Class

End Namespace
