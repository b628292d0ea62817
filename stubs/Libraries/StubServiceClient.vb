' Stand-in helper (not a vendor library): the one HTTP/JSON channel that the web client stand-ins
' (Hqub.MusicBrainz, TMDbLib, FanartTv) use to reach the local stand-in service stubs/StubService.
' Its address is a setting: environment variable MMH_STUB_SERVICE_URL, default http://127.0.0.1:8765/.
Imports System.Net
Imports System.Net.Http
Imports Newtonsoft.Json

Namespace StubLibraries

    Friend Module StubServiceClient

        Public Const DefaultBaseUrl As String = "http://127.0.0.1:8765/"

        Private ReadOnly _Http As New HttpClient()

        ''' <summary>The service address, always ending in "/".</summary>
        Public ReadOnly Property BaseUrl As String
            Get
                Dim lUrl As String = Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
                If String.IsNullOrWhiteSpace(lUrl) Then lUrl = DefaultBaseUrl
                lUrl = lUrl.Trim
                If Not lUrl.EndsWith("/") Then lUrl &= "/"
                Return lUrl
            End Get
        End Property

        ''' <summary>Builds "path?name=value&amp;…" with escaped values; Nothing values are left out.</summary>
        Public Function Query(pPath As String, ParamArray pNameValues() As Object) As String
            Dim lParts As New List(Of String)
            For i As Integer = 0 To pNameValues.Length - 2 Step 2
                If pNameValues(i + 1) IsNot Nothing Then
                    lParts.Add(pNameValues(i).ToString & "=" & Uri.EscapeDataString(pNameValues(i + 1).ToString))
                End If
            Next
            If lParts.Count = 0 Then Return pPath
            Return pPath & "?" & String.Join("&", lParts)
        End Function

        ''' <summary>GETs a service path and reads the JSON answer as T; a 404 gives Nothing.</summary>
        Public Async Function GetJsonAsync(Of T)(pPathAndQuery As String, Optional pCancellationToken As CancellationToken = Nothing) As Task(Of T)
            Using lResponse As HttpResponseMessage = Await _Http.GetAsync(BaseUrl & pPathAndQuery.TrimStart("/"c), pCancellationToken).ConfigureAwait(False)
                If lResponse.StatusCode = HttpStatusCode.NotFound Then Return Nothing
                lResponse.EnsureSuccessStatusCode()
                Dim lJson As String = Await lResponse.Content.ReadAsStringAsync().ConfigureAwait(False)
                Return JsonConvert.DeserializeObject(Of T)(lJson)
            End Using
        End Function

    End Module

End Namespace
