' Queries the MusicBrainz web service for artists, release groups and releases, and reports search
' hits to the caller mainly through the ArtistFound and ReleaseFound events rather than through
' return values. A search usually begins with ShowArtists, then ShowReleases or
' ShowAlbumTracksNew2 page through matching release groups 100 at a time, and each match is
' expanded by ProcessReleaseGroup into individual releases, de-duplicated through
' _ListOfRelaseTypes. GetAlbumInfo and GetReleaseByMusicBrainzReleaseID then load one chosen
' release's discs and tracks into a clsMusicBrainzRelease. Most requests first pass through
' DoMBSearchThrottling, which uses the shared stopwatch fields to keep calls at least one second
' apart. The earliest year seen during a search is kept in _FirstReleaseYear for the later release
' lookup, and the global gCancelWebSearch flag is checked between items to stop a running search
' early.
Imports DevExpress.XtraEditors
Imports FuzzySharp
Imports Hqub.MusicBrainz

Public Class clsMusicBrainz

    ''' <summary>
    ''' Raised by ProcessReleaseGroup once per distinct release group, year and media combination;
    ''' pDate is a four-character year or "N/A ", and pFormat is the text built by GetMediaFormat.
    ''' </summary>
    Public Event ReleaseFound(pArtist As String, pReleaseNmae As String, pDate As String, pFormat As String, pID As String, pReleaseID As String, pArtistID As String)
    ''' <summary>
    ''' Raised by ShowArtists for each artist whose name matches exactly or, when none does, matches
    ''' fuzzily.
    ''' </summary>
    Public Event ArtistFound(pArtist As String, pCountry As String, Disambiguation As String, pID As String)
    ''' <summary>
    ''' Shared timing state for DoMBSearchThrottling: _LastMBSeacrhTime is the stopwatch reading
    ''' after the previous request, and ShowArtists and ShowReleases restart _Watch and set it back
    ''' to zero.
    ''' </summary>
    Private _Watch As New Stopwatch
    Private _CurrentMBSeacrhTime As Long = 0
    Private _LastMBSeacrhTime As Long = 0
    Private Client As Hqub.MusicBrainz.MusicBrainzClient
    ''' <summary>
    ''' Earliest four-character year among the matched release groups; cleared only by ShowArtists,
    ''' so it builds up across the release searches that follow, and it is read by
    ''' GetReleaseByMusicBrainzReleaseID.
    ''' </summary>
    Private _FirstReleaseYear As String = ""
    Private mShowVinylReleases As Boolean = False
    ''' <summary>
    ''' Keys of the releases already reported. It exists only while ShowReleases or
    ''' ShowAlbumTracksNew2 is running, and ProcessReleaseGroup needs it to be non-Nothing.
    ''' </summary>
    Public _ListOfRelaseTypes As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' If creating the client fails, the error is shown and Client stays Nothing, so later requests
    ''' throw and land in their own error handlers.
    ''' </summary>
    Public Sub New()
        Try
            Client = New MusicBrainzClient
        Catch ex As Exception
            XtraMessageBox.Show("Error initialising MusicBrainzClient:  " & vbNewLine & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    WriteOnly Property ShowVinylReleases As Boolean
        Set(value As Boolean)
            mShowVinylReleases = value
        End Set
    End Property

    ''' <summary>
    ''' Example: if the previous request ended at 400 ms and this one starts at 700 ms, the gap is
    ''' 300 ms, so the thread sleeps for 700 ms before returning.
    ''' </summary>
    Private Sub DoMBSearchThrottling()
        '
        ' make sure we always wait at least 1000 ms between two calls to MusicBrainz
        ' this is a hopefully effective attempt to keep MusicBrainz from denying us access
        '
        Dim lWaitNoLessthan As Long = 1000
        Try
            _CurrentMBSeacrhTime = _Watch.ElapsedMilliseconds
            If (_CurrentMBSeacrhTime - _LastMBSeacrhTime) < lWaitNoLessthan Then
                System.Threading.Thread.Sleep(CInt(lWaitNoLessthan - (_CurrentMBSeacrhTime - _LastMBSeacrhTime)))
            End If
            ' Read again after any sleep, so that the next gap is measured from the moment this
            ' request was allowed through.
            _LastMBSeacrhTime = _Watch.ElapsedMilliseconds
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Returns either the first genre alone when gShowOnlyFirstGenre is set, or up to four genres
    ''' joined by " / ", each trimmed and converted by ToProper. An empty list gives "", and any
    ''' exception, such as a Nothing list, also gives "".
    ''' </summary>
    Public Function GetGenre(pGenres As List(Of Hqub.MusicBrainz.Entities.Genre)) As String
        Dim xGenreList As String = ""
        Dim xGenre As Hqub.MusicBrainz.Entities.Genre
        Dim xShowOnlyFirstGenre As Boolean = gShowOnlyFirstGenre
        Dim i As Integer = 0
        Try
            For Each xGenre In pGenres
                If xShowOnlyFirstGenre Then
                    Return xGenre.Name.Trim.ToProper
                Else
                    If xGenreList = "" Then
                        xGenreList = xGenreList & xGenre.Name.Trim.ToProper
                    Else
                        xGenreList = xGenreList & " / " & xGenre.Name.Trim.ToProper
                    End If
                    i = i + 1
                    ' Caps the joined list at four genres, for example "Rock / Pop / Jazz /
                    ' Blues".
                    If i = 4 Then Exit For
                End If
            Next

            Return xGenreList.Trim
        Catch
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Summarises a release's media as counted format names, with 12" Vinyl renamed to LP. For
    ''' example, media CD, CD and DVD give "2xCD DVD", in order of first appearance.
    ''' </summary>
    Public Function GetMediaFormat(pRelease As Hqub.MusicBrainz.Entities.Release) As String
        Dim xMediaList As String = ""
        Try
            Dim xTemp As New List(Of String)
            For Each xMedium In pRelease.Media
                xTemp.Add(GetString(xMedium.Format).Replace("12"" Vinyl", "LP"))
            Next
            ' A single medium is returned as it is. Zero media fall through to Case Else, where
            ' the empty distinct list yields "".
            Select Case xTemp.Count
                Case 1
                    Return xTemp.Item(0)
                Case Else
                    Dim xList = xTemp.Distinct.ToList

                    For Each xMedum In xList
                        Dim xCountOfMedum As Integer = 0
                        For Each xAMedum In xTemp
                            If xMedum = xAMedum Then
                                xCountOfMedum = xCountOfMedum + 1
                            End If
                        Next
                        If xCountOfMedum = 1 Then
                            xMediaList = xMediaList & xMedum & " "
                        Else
                            xMediaList = xMediaList & xCountOfMedum & "x" & xMedum & " "
                        End If
                    Next
                    Return xMediaList.Trim
            End Select
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Unlike the other lookups, this request does not go through DoMBSearchThrottling. Failures
    ''' are shown in a message box and return Nothing.
    ''' </summary>
    Public Async Function GetArtistInfo(pID As String) As Task(Of clsMusicBrainzArtist)
        Dim xReturn As New clsMusicBrainzArtist
        Try
            Dim xArtist As Hqub.MusicBrainz.Entities.Artist = Await Client.Artists.GetAsync(pID, "relation")
            Return xReturn
        Catch ex As Exception
            XtraMessageBox.Show("Error in ShowArtists:  " & vbNewLine & ex.Message & vbNewLine & GetString(ex.InnerException?.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    Public Async Function ShowArtists(pArtistName As String) As Task(Of clsMusicBrainzArtist)
        Dim xReturn As New clsMusicBrainzArtist
        Dim xArtists As Hqub.MusicBrainz.QueryResult(Of Hqub.MusicBrainz.Entities.Artist)
        Dim xDirectMatchOnArtistFound As Boolean = False
        ' Lowercased and trimmed so that the exact-match test below ignores case and surrounding
        ' spaces.
        Dim xSearchString = pArtistName.ToLowerInvariant.Trim
        _FirstReleaseYear = ""
        ' "Various artists" is not searched; a single ArtistFound is raised at once with a fixed
        ' artist ID.
        If xSearchString = "various artists" Then
            RaiseEvent ArtistFound(GetString(pArtistName), "", "", GetString("89ad4ac3-39f7-470e-963a-56509c546377"))
            Return xReturn
        End If
        Try
            '  Read the first 30 artists.
            _LastMBSeacrhTime = _Watch.ElapsedMilliseconds
            DoMBSearchThrottling()
            _Watch = Stopwatch.StartNew
            _LastMBSeacrhTime = 0
            xArtists = Await Client.Artists.SearchAsync(pArtistName, 30, 0)
            ' First pass: every artist whose name equals the search text, ignoring case, is
            ' reported, so several same-named artists can all be raised.
            For Each xArtist In xArtists.Items
                If xSearchString = xArtist.Name.ToLowerInvariant.Trim Then
                    RaiseEvent ArtistFound(GetString(xArtist.Name), GetString(xArtist.Country), GetString(xArtist.Disambiguation), GetString(xArtist.Id))
                    xDirectMatchOnArtistFound = True
                End If
            Next
            If xDirectMatchOnArtistFound = False Then
                ' Go for the fuzzy matching
                For Each xArtist In xArtists.Items
                    ' Only used when no exact name was found. Fuzz.Ratio scores similarity from 0
                    ' to 100, and only names scoring above 65 are reported.
                    If Fuzz.Ratio(xSearchString, xArtist.Name.ToLowerInvariant) > 65 Then
                        RaiseEvent ArtistFound(GetString(xArtist.Name), GetString(xArtist.Country), GetString(xArtist.Disambiguation), GetString(xArtist.Id))
                    End If
                Next

            End If
            ' The returned object stays empty; callers get the matches through the ArtistFound
            ' events.
            Return xReturn
        Catch ex As Exception
            XtraMessageBox.Show("Error in ShowArtists:  " & vbNewLine & ex.Message & vbNewLine & GetString(ex.InnerException?.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    Public Async Function ShowAlbumTracksNew2(pArtistID As String, pArtistName As String, pAlbumName As String, pformat As String) As Task(Of clsMusicBrainzRelease)
        ' The album name is wrapped in escaped quotes so it searches as a phrase, and ":" and "*"
        ' are escaped so the query syntax does not treat them as operators. It returns early when
        ' there is no artist ID.
        Dim xSearchString = "\""" & pAlbumName.ToLowerInvariant.Replace(":", "\:").Replace("*", "\*") & "\"""
        If pArtistID = "" Then Return Nothing

        ' A fresh key collection for each search lets ProcessReleaseGroup suppress repeats only
        ' within this search.
        _ListOfRelaseTypes = New Microsoft.VisualBasic.Collection() ' This is used to check if a similar release alreay exists.
        Dim xStart As Integer = 0
        Dim i As Integer = 0
        ' Pages through results 100 at a time. A page that processes fewer than 100 groups, or an
        ' early stop through gCancelWebSearch, ends the loop, and at most 101 pages are requested.
        While 1 = 1
            If Await GetReleaseGroups2(pArtistID, pArtistName, xSearchString, pformat, xStart) < 100 Then
                Exit While
            End If
            xStart = xStart + 100
            i = i + 1
            If i > 100 Then
                Exit While
            End If
        End While
        ' Released again so that ProcessReleaseGroup cannot use stale keys outside a search.
        ' Results arrive only through ReleaseFound.
        _ListOfRelaseTypes = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches release groups by quoted artist name and album title, or by a fixed artist ID for
    ''' "various artists", and reports the releases through ReleaseFound. It always returns Nothing.
    ''' </summary>
    Public Async Function ShowReleases(pArtistName As String, pAlbumName As String, pFormat As String) As Task(Of clsMusicBrainzRelease)
        Dim xEscapedQuote As String = "\"""
        ' The artist is wrapped in escaped quotes, adding two characters on each side.
        ' GetReleaseGroupsByArtistNameAndAlbum strips these off again when it passes the name to
        ' ReleaseFound.
        Dim xArtistName As String = xEscapedQuote & pArtistName & xEscapedQuote
        Dim xSearchString = xEscapedQuote & pAlbumName.ToLowerInvariant & xEscapedQuote
        xSearchString = xSearchString.Replace(":", "\:")
        ' Escaping the asterisk keeps it from acting as a wildcard in the query.
        xSearchString = xSearchString.Replace("*", "\*") ' needed to make the search work for *bop.

        ' Same throttle reset as in ShowArtists: it forces roughly a one-second wait, then
        ' restarts the timing from zero.
        _LastMBSeacrhTime = _Watch.ElapsedMilliseconds
        DoMBSearchThrottling()
        _ListOfRelaseTypes = New Microsoft.VisualBasic.Collection ' This is used to check if a similar release alreay exists.

        _Watch = Stopwatch.StartNew
        _LastMBSeacrhTime = 0
        Dim xStart As Integer = 0

        ' Compilations are searched by artist ID instead of by name, through the VA block below.
        If pArtistName.ToLowerInvariant = "various artists" Then
            GoTo VA
        End If
        Dim i As Integer = 0
        While 1 = 1
            If Await GetReleaseGroupsByArtistNameAndAlbum(xArtistName, xSearchString, pFormat, xStart) < 100 Then
                Exit While
            End If
            xStart = xStart + 100
            i = i + 1
            If i > 100 Then
                Exit While
            End If
        End While
        GoTo quit

VA:
        ' Fixed artist ID used for "various artists", the same one that ShowArtists reports.
        Dim xArtistID As String = GetString("89ad4ac3-39f7-470e-963a-56509c546377")
        Dim j As Integer = 0
        While 1 = 1
            If Await GetReleaseGroups2(xArtistID, pArtistName, xSearchString, pFormat, xStart) < 100 Then
                Exit While
            End If
            xStart = xStart + 100
            j = j + 1
            If j > 100 Then
                Exit While
            End If
        End While

quit:
        _ListOfRelaseTypes = Nothing
        Return Nothing
    End Function


    ''' <summary>
    ''' Runs one page of the release-group query and expands each fuzzy match through
    ''' ProcessReleaseGroup. It returns the number of groups looked at, which the caller uses to
    ''' decide whether another page follows, or 0 on error.
    ''' </summary>
    Private Async Function GetReleaseGroupsByArtistNameAndAlbum(pArtistName As String, pAlbumName As String, pFormat As String, pStart As Integer) As Task(Of Integer)
        Dim x As Integer = 0
        ' The escaping from the caller is removed again, so the fuzzy comparison sees the plain
        ' lowercased title; removing the backslash turns "\:" back into ":".
        Dim xSearchString = pAlbumName.Replace("\", "").Replace("""", "").Replace("*", "")
        Try

            DoMBSearchThrottling()
            Dim xQueryResult As Hqub.MusicBrainz.QueryResult(Of Hqub.MusicBrainz.Entities.ReleaseGroup) = Await Client.ReleaseGroups.SearchAsync("artist:" & pArtistName & " AND releasegroup:" & pAlbumName & " AND status:official", 100, pStart)

            Try
                ' FirstReleaseDate is in YYYY-MM-DD form, so sorting the strings puts the groups
                ' in date order.
                For Each xReleaseGroup In xQueryResult.OrderBy(Function(r) r.FirstReleaseDate).ToList
                    Dim xReleaseGroupID As String = ""
                    Dim xAritstID As String
                    Dim xDate As String
                    Dim xRelaseName As String = xReleaseGroup.Title.ToLowerInvariant
                    ' A title is a match if it scores above 50 or starts with the search text. For
                    ' example, a search for "abbey road" also takes "abbey road (remastered)".
                    If Fuzz.Ratio(xSearchString, xRelaseName) > 50 Or xRelaseName.StartsWith(xSearchString) Then
                        Try
                            xReleaseGroupID = xReleaseGroup.Id
                            xAritstID = xReleaseGroup.Credits.First.Artist.Id
                            xDate = xReleaseGroup.FirstReleaseDate ' has the format YYYY-MM-DD
                            ' Padding to at least four characters lets Substring succeed on an
                            ' empty or missing date, which then becomes four spaces.
                            xDate = (xDate & "    ").Substring(0, 4)
                            If xDate.Trim <> "" Then
                                ' Four-digit years compare correctly as strings, so this keeps the
                                ' earliest year seen across all pages.
                                If _FirstReleaseYear <> "" Then
                                    If xDate < _FirstReleaseYear Then _FirstReleaseYear = xDate
                                Else
                                    _FirstReleaseYear = xDate
                                End If
                            Else
                                xDate = "    "
                            End If
                            ' Strips the two-character escaped quote from each end. For example,
                            ' \"Abba\" has length 8, and Substring(2, 4) gives Abba.
                            Await ProcessReleaseGroup(xReleaseGroupID, xAritstID, pArtistName.Substring(2, pArtistName.Length - 4), pFormat)
                        Catch
                            xDate = "    "
                        End Try
                        If gCancelWebSearch Then
                            Exit For
                        End If
                    End If
                    ' Counts every group on the page, matched or not, so a full page of 100 lets
                    ' the caller request the next page.
                    x = x + 1
                    If gCancelWebSearch Then
                        Exit For
                    End If
                Next
            Catch lEx As Exception
                XtraMessageBox.Show("Error in GetReleaseGroups:  " & vbNewLine & " " & lEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 0
            End Try

        Catch ex As Exception
            XtraMessageBox.Show("Error in GetReleaseGroups:  " & vbNewLine & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Same paging contract as GetReleaseGroupsByArtistNameAndAlbum, but it queries by artist ID
    ''' (arid) and passes the caller's artist ID and name straight to ProcessReleaseGroup.
    ''' </summary>
    Private Async Function GetReleaseGroups2(pArtistID As String, pArtistName As String, pAlbumName As String, pFormat As String, pStart As Integer) As Task(Of Integer)
        Dim x As Integer = 0
        Dim xSearchString = pAlbumName.Replace("\", "").Replace("""", "").Replace("*", "")

        If pArtistID = "" Then Return 0

        Try

            DoMBSearchThrottling()
            Dim xQueryResult As Hqub.MusicBrainz.QueryResult(Of Hqub.MusicBrainz.Entities.ReleaseGroup) = Await Client.ReleaseGroups.SearchAsync("arid:" & pArtistID & " AND releasegroup:" & pAlbumName & " AND status:official", 100, pStart)

            Try
                For Each xReleaseGroup In xQueryResult.OrderBy(Function(r) r.FirstReleaseDate).ToList
                    Dim xReleaseGroupID As String = ""
                    Dim xDate As String
                    Dim xRelaseName As String = xReleaseGroup.Title.ToLowerInvariant
                    ' A stricter fuzzy threshold of 60 applies here, against 50 in the search by
                    ' artist name.
                    If Fuzz.Ratio(xSearchString, xRelaseName) > 60 Or xRelaseName.StartsWith(xSearchString) Then
                        Try
                            xReleaseGroupID = xReleaseGroup.Id
                            xDate = xReleaseGroup.FirstReleaseDate ' has the format YYYY-MM-DD
                            xDate = (xDate & "    ").Substring(0, 4)
                            If xDate.Trim <> "" Then
                                If _FirstReleaseYear <> "" Then
                                    If xDate < _FirstReleaseYear Then _FirstReleaseYear = xDate
                                Else
                                    _FirstReleaseYear = xDate
                                End If
                            Else
                                xDate = "    "
                            End If
                        Catch ex As Exception
                            xDate = "    "
                        End Try
                        If gCancelWebSearch Then
                            Exit For
                        End If

                        ' Runs even when reading the date failed. An empty group ID makes
                        ' ProcessReleaseGroup return 0 at once.
                        Await ProcessReleaseGroup(xReleaseGroupID, pArtistID, pArtistName, pFormat)

                    End If
                    x = x + 1
                    If gCancelWebSearch Then
                        Exit For
                    End If
                Next
            Catch lEx As Exception
                XtraMessageBox.Show("Error in GetReleaseGroups:  " & vbNewLine & " " & lEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 0
            End Try

        Catch ex As Exception
            XtraMessageBox.Show("Error in GetReleaseGroups:  " & vbNewLine & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Loads one release with its recordings, credits, release group and genres, and builds discs
    ''' numbered from 1 in media order. Failures show a message and return Nothing.
    ''' </summary>
    Public Async Function GetAlbumInfo(pID As String, pArtistName As String, pArtistID As String) As Task(Of clsMusicBrainzRelease)
        Dim xRelease As clsMusicBrainzRelease
        Dim xRel As Hqub.MusicBrainz.Entities.Release
        xRelease = New clsMusicBrainzRelease
        Try
            DoMBSearchThrottling()
            xRel = Await Client.Releases.GetAsync(pID, "recordings", "artist-credits", "release-groups", "genres")
            ' When the release group's first release year is set it replaces the year of this release.
            If gUseFirstReleaseYear Then
                ' Falls back to the release's own date when the release group has no first release
                ' date.
                If GetString(xRel.ReleaseGroup.FirstReleaseDate) <> "" Then
                    xRelease.Year = (xRel.ReleaseGroup.FirstReleaseDate & "    ").Substring(0, 4)
                Else
                    xRelease.Year = (xRel.Date & "    ").Substring(0, 4)
                End If
            Else
                xRelease.Year = (xRel.Date & "    ").Substring(0, 4)
            End If
            xRelease.Musicbrainz_ReleaseGroupID = GetString(xRel.ReleaseGroup.Id)
            xRelease.Musicbrainz_ReleaseID = pID
            xRelease.Musicbrainz_ArtistID = pArtistID
            Try
                xRelease.Genre = GetGenre(xRel.ReleaseGroup.Genres)
            Catch ex As Exception
                xRelease.Genre = ""
            End Try
            ' Disc numbers follow the order of the media, not any number MusicBrainz gives the
            ' medium.
            Dim x As Integer = 1
            For Each xMedia In xRel.Media
                Dim xDisc As New clsDisc
                xDisc.DiscNo = x
                xDisc.Format = GetString(xMedia.Format)
                For Each xTrack In xMedia.Tracks
                    Dim xMBTrack As New clsTrack
                    xMBTrack.Title = GetString(xTrack.Recording.Title)
                    ' The caller's artist name is the default, replaced by the first recording
                    ' credit when one exists.
                    xMBTrack.Artist = pArtistName
                    xMBTrack.TracNo = GetInt(xTrack.Position)
                    xMBTrack.Length = GetInt(xTrack.Length)
                    If xTrack.Recording.Credits.Count > 0 Then
                        xMBTrack.Artist = xTrack.Recording.Credits(0).Artist.Name
                        xMBTrack.Musicbrainz_ArtistID = xTrack.Recording.Credits(0).Artist.Id
                    End If
                    xDisc.Tracks.Add(xMBTrack)
                Next
                xRelease.Discs.Add(xDisc)
                x = x + 1
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetAlbumInfo:  " & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
        Return xRelease
    End Function

    ''' <summary>
    ''' Lists up to 100 releases of one release group, filters them by format, and raises
    ''' ReleaseFound for each new group, year and media combination. It returns 1 on success, and 0
    ''' for an empty ID or on error.
    ''' </summary>
    Public Async Function ProcessReleaseGroup(pReleaseGroupID As String, pArtistID As String, pArtist As String, pFormat As String) As Task(Of Integer)
        Dim xMediaList As String = ""
        Dim xDate As String = ""
        If pReleaseGroupID = "" Then Return 0
        DoMBSearchThrottling()
        Try
            Dim xTakeIt As Boolean
            ' Browsing with "media" includes the medium formats that GetMediaFormat needs.
            Dim xRElease As Hqub.MusicBrainz.QueryResult(Of Hqub.MusicBrainz.Entities.Release) = Await Client.Releases.BrowseAsync("release-group", pReleaseGroupID, 100, 0, "media")
            For Each xr In xRElease.OrderBy(Function(x) x.Date).ToList

                xMediaList = GetMediaFormat(xr)
                ' An empty pFormat accepts every release; otherwise the media text only has to
                ' contain it, so "CD" also matches "2xCD DVD".
                If pFormat = "" Then
                    xTakeIt = True
                Else
                    xTakeIt = xMediaList.Contains(pFormat)
                End If

                ' Releases whose whole media text is exactly "Cassette" or "Reel-to-reel" are
                ' skipped unless mShowVinylReleases is set; mixed media such as "Cassette CD"
                ' still pass.
                If xTakeIt And (mShowVinylReleases Or (Not (xMediaList = "Cassette" Or xMediaList = "Reel-to-reel"))) Then
                    Try
                        xDate = (xr.Date & "    ").Substring(0, 4)
                        If xDate.Trim = "" Then
                            xDate = "N/A "
                        End If
                    Catch ex2 As Exception
                        xDate = "N/A "
                    End Try
                    ' The key ignores the release title, so reissues with the same year and media
                    ' collapse into one reported entry. For example: "<group id>|1985|LP".
                    Dim xReleaseTitel As String = pReleaseGroupID & "|" & xDate & "|" & xMediaList
                    ' The key doubles as the Collection key. Contains throws if the collection is
                    ' Nothing, which the outer handler reports before returning 0.
                    If Not _ListOfRelaseTypes.Contains(xReleaseTitel) Then
                        Try
                            If pReleaseGroupID <> "" Then
                                _ListOfRelaseTypes.Add(xReleaseTitel, xReleaseTitel)
                                RaiseEvent ReleaseFound(pArtist, xr.Title.Replace("|", ""), xDate, xMediaList, xr.Id, pReleaseGroupID, pArtistID)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
                If gCancelWebSearch Then
                    Exit For
                End If

            Next

        Catch ex As Exception
            XtraMessageBox.Show("Error in ProcessReleaseGroup: " & vbNewLine & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Like GetAlbumInfo, but it also fills in album artist, title and format. The album artist
    ''' comes from the release group's first credit, and the artist ID from the release's first
    ''' credit.
    ''' </summary>
    Public Async Function GetReleaseByMusicBrainzReleaseID(pID As String) As Task(Of clsMusicBrainzRelease)
        Dim xRelease As clsMusicBrainzRelease
        Dim xRel As Hqub.MusicBrainz.Entities.Release
        xRelease = New clsMusicBrainzRelease
        xRelease.Musicbrainz_ReleaseID = pID
        Try
            DoMBSearchThrottling()
            xRel = Await Client.Releases.GetAsync(pID, "recordings", "artist-credits", "release-groups", "genres", "media")

            xRelease.AlbumArtist = xRel.ReleaseGroup.Credits(0).Name
            xRelease.AlbumName = xRel.Title
            ' Uses the earliest year gathered by the preceding release search rather than this
            ' group's own first release date. It falls back to the release date when no year was
            ' gathered.
            If gUseFirstReleaseYear Then
                If _FirstReleaseYear <> "" Then
                    xRelease.Year = _FirstReleaseYear
                Else
                    xRelease.Year = (xRel.Date & "    ").Substring(0, 4)
                End If
            Else
                xRelease.Year = (xRel.Date & "    ").Substring(0, 4)
            End If
            xRelease.Musicbrainz_ReleaseGroupID = GetString(xRel.ReleaseGroup.Id)
            xRelease.Musicbrainz_ReleaseID = pID
            xRelease.Musicbrainz_ArtistID = xRel.Credits(0).Artist.Id
            ' GetMediaFormat catches its own errors, so a failure here leaves FormatType set and
            ' resets only Genre.
            Try
                xRelease.FormatType = GetMediaFormat(xRel)
                xRelease.Genre = GetGenre(xRel.ReleaseGroup.Genres)
            Catch ex As Exception
                xRelease.Genre = ""
            End Try
            Dim x As Integer = 1
            For Each xMedia In xRel.Media
                Dim xDisc As New clsDisc
                xDisc.DiscNo = x
                xDisc.Format = GetString(xMedia.Format)
                For Each xTrack In xMedia.Tracks
                    Dim xMBTrack As New clsTrack
                    xMBTrack.Title = GetString(xTrack.Recording.Title)
                    xMBTrack.TracNo = GetInt(xTrack.Position)
                    xMBTrack.Length = GetInt(xTrack.Length)
                    If xTrack.Recording.Credits.Count > 0 Then
                        xMBTrack.Artist = xTrack.Recording.Credits(0).Artist.Name
                        xMBTrack.Musicbrainz_ArtistID = xTrack.Recording.Credits(0).Artist.Id
                    End If
                    xDisc.Tracks.Add(xMBTrack)
                Next
                xRelease.Discs.Add(xDisc)
                x = x + 1
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetReleaseByMusicBrainzReleaseID:  " & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
        Return xRelease

    End Function
End Class
