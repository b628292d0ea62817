' Looks up movie records on TMDb through the TMDbLib client and keeps the results for the caller.
' The constructor loads the client configuration and builds an image base address. GetConcertInfo
' searches by text and passes up to three hits to GetConcertInfoByTMDBID, which fetches full
' details into Release and ReleaseList; any exception becomes False.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Net.Mime.MediaTypeNames
Imports System.Text
Imports System.Threading.Tasks
Imports System.Windows.Forms.DataFormats
Imports Newtonsoft.Json
Imports TMDbLib.Client
Imports TMDbLib.Objects.General
Imports TMDbLib.Objects.Movies
Imports TMDbLib.Objects.Search


Public Class clsVideoScraper

    Private _client As TMDbClient

    Private _ReleaseList As New List(Of Movie)

    Private _Release As Movie = Nothing

    Private _BaseURL As String

    Public Sub New()

        _client = New TMDbClient("YOUR_TMDB_API_KEY")

        ' Runs synchronously, so constructing this object can block on a network call.
        FetchConfig(_client)

        _BaseURL = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Windows.Forms.Application.ProductName).Read("WebServiceURL", "http://127.0.0.1:8765/").TrimEnd("/"c) & "/t/p/original"

    End Sub


    Public ReadOnly Property Client As TMDbClient

        Get

            Return _client
        End Get
    End Property

    Public ReadOnly Property Release As Movie

        Get

            Return _Release
        End Get
    End Property

    Public ReadOnly Property ReleaseList As List(Of Movie)

        Get

            Return _ReleaseList
        End Get
    End Property

    Public ReadOnly Property BaseURL As String

        Get

            Return _BaseURL
        End Get
    End Property

    Private Shared Sub FetchConfig(client As TMDbClient)

        Try

            Dim tempDirectory As String = Path.GetTempPath()

            Dim configFileInfo = New FileInfo(Path.Combine(tempDirectory, "config.json"))

            ' Reuses config.json from the temp folder only if it was written within the last hour,
            ' otherwise fetches fresh configuration and rewrites the cache; failures are
            ' swallowed, leaving the client unchanged.
            If configFileInfo.Exists AndAlso configFileInfo.LastWriteTimeUtc >= Date.UtcNow.AddHours(-1) Then

                Dim configJson As String = File.ReadAllText(configFileInfo.FullName, Encoding.UTF8)
                client.SetConfig(JsonConvert.DeserializeObject(Of TMDbConfig)(configJson))
            Else

                client.GetConfigAsync().Wait()
                Dim configJson As String = JsonConvert.SerializeObject(client.Config)
                File.WriteAllText(configFileInfo.FullName, configJson, Encoding.UTF8)

            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Async Function GetConcertInfoByTMDBID(pTMDBID As String) As Task(Of Boolean)

        Try

            Dim lvMovie As Movie = Await _client.GetMovieAsync(pTMDBID, MovieMethods.Credits Or MovieMethods.Images)

            If lvMovie Is Nothing Then Return False

            ' Release holds the latest successful fetch, while the list collects every fetch since
            ' the last search reset it.
            _Release = lvMovie

            _ReleaseList.Add(lvMovie)

            Return True

        Catch ex As Exception

        End Try

    End Function

    Public Async Function GetConcertInfo(pQuery As String) As Task(Of Boolean)

        Dim lvFoundRelease As Boolean = False

        ' A new list replaces the old one, so each search discards earlier results; the detail
        ' requests below then run one after another.
        _ReleaseList = New List(Of Movie)

        Try

            Dim lvYearSearch As SearchContainer(Of SearchMovie) = Await _client.SearchMovieAsync(pQuery)

            For Each SearchItem In lvYearSearch.Results.Take(3)

                If Await GetConcertInfoByTMDBID(CStr(SearchItem.Id)) Then

                    lvFoundRelease = True
                End If

            Next

            Return lvFoundRelease

        Catch ex As Exception

        End Try

        Return False

    End Function

End Class
