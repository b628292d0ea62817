' Part of the local stand-in web service (not a vendor product): the JSON answers, searched in the data
' files data/musicbrainz.json, data/tmdb.json and data/fanart.json. "{base}" in those files stands for the
' service's own address.
Imports System.Collections.Specialized
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Public Class Answers

    Private ReadOnly _MusicBrainz As JObject
    Private ReadOnly _Tmdb As JObject
    Private ReadOnly _Fanart As JObject

    Public Sub New(pDataFolder As String, pBaseUrl As String)
        _MusicBrainz = Load(pDataFolder, "musicbrainz.json", pBaseUrl)
        _Tmdb = Load(pDataFolder, "tmdb.json", pBaseUrl)
        _Fanart = Load(pDataFolder, "fanart.json", pBaseUrl)
    End Sub

    Private Shared Function Load(pFolder As String, pName As String, pBaseUrl As String) As JObject
        Dim lFile As String = Path.Combine(pFolder, pName)
        If Not File.Exists(lFile) Then Return New JObject
        Return JObject.Parse(File.ReadAllText(lFile).Replace("{base}", pBaseUrl))
    End Function

    ''' <summary>The answer for a service path, Nothing when the path is no API call or the item is unknown.</summary>
    Public Function Find(pPath As String, pQuery As NameValueCollection) As JToken
        Dim p = pPath.Split("/"c)
        Dim lPaging = Function(pItems As IEnumerable(Of JToken)) Page(pItems, ToInt(pQuery("limit"), 25), ToInt(pQuery("offset"), 0))
        Select Case True
            ' MusicBrainz
            Case p.Length = 4 AndAlso p(0) = "ws" AndAlso p(2) = "artist"
                Return ById(_MusicBrainz("artists"), p(3))
            Case p.Length = 3 AndAlso p(0) = "ws" AndAlso p(2) = "artist"
                Return lPaging(SearchArtists(pQuery("query")))
            Case p.Length = 3 AndAlso p(0) = "ws" AndAlso p(2) = "release-group"
                Return lPaging(SearchReleaseGroups(pQuery("query")))
            Case p.Length = 4 AndAlso p(0) = "ws" AndAlso p(2) = "release"
                Return FullRelease(ById(_MusicBrainz("releases"), p(3)))
            Case p.Length = 3 AndAlso p(0) = "ws" AndAlso p(2) = "release"
                Dim lGroupId As String = pQuery("release-group")
                Return lPaging(Items(_MusicBrainz("releases")).Where(Function(r) CStr(r("releaseGroupId")) = lGroupId).Select(Function(r) FullRelease(r)))
            ' TMDb
            Case pPath = "3/configuration"
                Return _Tmdb("configuration")
            Case pPath = "3/search/movie"
                Return SearchMovies(pQuery("query"), ToInt(pQuery("page"), 1))
            Case p.Length = 3 AndAlso p(0) = "3" AndAlso (p(1) = "movie" OrElse p(1) = "person")
                Dim lItem = ById(_Tmdb(If(p(1) = "movie", "movies", "people")), p(2))
                If lItem Is Nothing Then Return Nothing
                ' credits and images only when asked for (append_to_response=credits,images)
                Dim lAppend = (If(pQuery("append_to_response"), "")).Split(","c)
                For Each lPart In {"credits", "images"}
                    If Not lAppend.Contains(lPart) Then lItem.Remove(lPart)
                Next
                Return lItem
            ' fanart.tv: art of one release group
            Case p.Length = 4 AndAlso pPath.StartsWith("v3/music/albums/")
                Dim lArt = _Fanart("albums")?(p(3))
                If lArt Is Nothing Then Return Nothing
                Return New JObject(New JProperty("albums", New JObject(New JProperty(p(3), lArt.DeepClone))))
        End Select
        Return Nothing
    End Function

    ' ---------- MusicBrainz ----------

    ''' <summary>Free text or artist:"…": artists whose name shares words with the query, best first.</summary>
    Private Function SearchArtists(pQuery As String) As IEnumerable(Of JToken)
        Dim lFields = ParseQuery(pQuery)
        Dim lText As String = If(lFields.ContainsKey("artist"), lFields("artist"), If(lFields.ContainsKey(""), lFields(""), ""))
        Return Items(_MusicBrainz("artists")).Select(Function(a) New With {.Item = a, .Score = WordScore(lText, CStr(a("name")))}).
            Where(Function(x) x.Score > 0).OrderByDescending(Function(x) x.Score).Select(Function(x) x.Item)
    End Function

    ''' <summary>Fields arid:, artist:, releasegroup:, status: (joined with AND), as clsMusicBrainz sends them.</summary>
    Private Function SearchReleaseGroups(pQuery As String) As IEnumerable(Of JToken)
        Dim f = ParseQuery(pQuery)
        Dim lGroups = Items(_MusicBrainz("releaseGroups"))
        If f.ContainsKey("arid") Then
            lGroups = lGroups.Where(Function(g) Items(g("credits")).Any(Function(c) CStr(c("artist")?("id")) = f("arid")))
        End If
        If f.ContainsKey("artist") Then
            lGroups = lGroups.Where(Function(g) WordScore(f("artist"), String.Join(" ", Items(g("credits")).Select(Function(c) CStr(c("name"))))) >= 0.5)
        End If
        If f.ContainsKey("status") Then
            lGroups = lGroups.Where(Function(g) Items(_MusicBrainz("releases")).Any(Function(r) CStr(r("releaseGroupId")) = CStr(g("id")) AndAlso String.Equals(CStr(r("status")), f("status"), StringComparison.OrdinalIgnoreCase)))
        End If
        Dim lTitle As String = If(f.ContainsKey("releasegroup"), f("releasegroup"), If(f.ContainsKey(""), f(""), ""))
        If lTitle = "" Then Return lGroups
        Return lGroups.Select(Function(g) New With {.Item = g, .Score = WordScore(lTitle, CStr(g("title")))}).
            Where(Function(x) x.Score > 0).OrderByDescending(Function(x) x.Score).Select(Function(x) x.Item)
    End Function

    ''' <summary>A release with its release group joined in; tracks without their own credits take the release's.</summary>
    Private Function FullRelease(pRelease As JToken) As JToken
        If pRelease Is Nothing Then Return Nothing
        Dim lRelease = DirectCast(pRelease.DeepClone, JObject)
        lRelease("releaseGroup") = ById(_MusicBrainz("releaseGroups"), CStr(pRelease("releaseGroupId")))
        For Each lTrack In Items(lRelease("media")).SelectMany(Function(m) Items(m("tracks")))
            Dim lRecording = lTrack("recording")
            If lRecording IsNot Nothing AndAlso Not Items(lRecording("credits")).Any Then lRecording("credits") = lRelease("credits")?.DeepClone
        Next
        Return lRelease
    End Function

    ''' <summary>Splits "field:value AND field:value"; escapes (\) and quotes are dropped; a part without
    ''' a known field is free text (key "").</summary>
    Private Shared Function ParseQuery(pQuery As String) As Dictionary(Of String, String)
        Dim lFields As New Dictionary(Of String, String)
        For Each lPart In Regex.Split(If(pQuery, ""), "\s+AND\s+")
            Dim lMatch = Regex.Match(lPart, "^\s*(arid|artist|releasegroup|status):(.*)$")
            Dim lKey As String = If(lMatch.Success, lMatch.Groups(1).Value, "")
            Dim lValue As String = If(lMatch.Success, lMatch.Groups(2).Value, lPart).Replace("\", "").Replace("""", "").Trim
            If lValue <> "" Then lFields(lKey) = lValue
        Next
        Return lFields
    End Function

    ' ---------- TMDb ----------

    ''' <summary>Movies whose title holds at least half of the query's words, best first, 20 a page.</summary>
    Private Function SearchMovies(pQuery As String, pPage As Integer) As JObject
        Dim lFound = Items(_Tmdb("movies")).Select(Function(m) New With {.Item = m, .Score = WordScore(pQuery, CStr(m("title")))}).
            Where(Function(x) x.Score >= 0.5).OrderByDescending(Function(x) x.Score).
            Select(Function(x) New JObject(New JProperty("id", x.Item("id")), New JProperty("title", x.Item("title")))).ToList
        Return New JObject(New JProperty("page", pPage), New JProperty("totalResults", lFound.Count),
                           New JProperty("results", New JArray(lFound.Skip((Math.Max(pPage, 1) - 1) * 20).Take(20))))
    End Function

    ' ---------- shared ----------

    Private Shared Function Items(pArray As JToken) As IEnumerable(Of JToken)
        If pArray Is Nothing OrElse pArray.Type <> JTokenType.Array Then Return Enumerable.Empty(Of JToken)
        Return pArray.Children
    End Function

    ''' <summary>A copy of the item with that id, Nothing when there is none.</summary>
    Private Shared Function ById(pArray As JToken, pId As String) As JObject
        Return DirectCast(Items(pArray).FirstOrDefault(Function(i) CStr(i("id")) = pId)?.DeepClone, JObject)
    End Function

    Private Shared Function Page(pItems As IEnumerable(Of JToken), pLimit As Integer, pOffset As Integer) As JObject
        Dim lAll = pItems.ToList
        Return New JObject(New JProperty("count", lAll.Count), New JProperty("offset", pOffset),
                           New JProperty("items", New JArray(lAll.Skip(pOffset).Take(pLimit).Select(Function(i) i.DeepClone))))
    End Function

    Private Shared Function ToInt(pText As String, pDefault As Integer) As Integer
        Dim lValue As Integer
        Return If(Integer.TryParse(pText, lValue), lValue, pDefault)
    End Function

    Private Shared Function Words(pText As String) As List(Of String)
        Return Regex.Split(If(pText, "").ToLowerInvariant, "[^\p{L}\p{N}]+").Where(Function(w) w <> "").ToList
    End Function

    ''' <summary>Share of the query's words found among the text's words (0 to 1).</summary>
    Private Shared Function WordScore(pQuery As String, pText As String) As Double
        Dim lQuery = Words(pQuery).Distinct.ToList
        If lQuery.Count = 0 Then Return 0
        Dim lText = Words(pText)
        Return lQuery.Where(Function(w) lText.Contains(w)).Count / lQuery.Count
    End Function

End Class
