' Loads a chosen release's details when a row in lbxReleases is picked. The handler reads the TMDB
' id from the row and finds the matching Movie in _ReleaseList. It then resets the tag list and
' the galleries, loads the release metadata, and fills the poster and fanart galleries. Last, it
' adds director and cast tags and downloads each cast member's pictures. All downloads go through
' DownloadImageAsStream on one shared HttpClient, and every download loop checks mStopProcessing
' so a stop request ends loading before the next image.
Imports System.IO
Imports System.Net.Http
Imports MMHDatabase
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports TagLib.Riff
Imports System.Diagnostics.Eventing
Imports System.Text.Json
Imports DevExpress.Utils.MVVM
Imports TMDbLib.Objects.People
Imports DevExpress.XtraEditors
Imports TMDbLib.Objects.General
Imports TMDbLib.Objects.Movies
Imports Movie = TMDbLib.Objects.Movies.Movie
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports TMDbLib.Objects.Search
Imports TMDbLib.Objects.Find
Imports DevExpress.Utils.Colors
Imports TMDbLib.Objects.Credit
Imports VelsaVo
Imports System.Data.SqlTypes
Imports DevExpress.Drawing.Diagram.Native
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.Data
Imports DevExpress.XtraLayout.Customization.Templates
Partial Public Class frmMusicVideoScraper2
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' One client is reused for every image request by all instances of the form, rather than a new
    ''' client per download.
    ''' </summary>
    Private Shared ReadOnly _ImageHttpClient As New HttpClient()


    Private Async Sub lbxReleases_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxReleases.SelectedIndexChanged

        ' Nothing happens while _IsLoading is True, so changing the selection in code does not
        ' start a scrape.
        If _IsLoading = True Then Exit Sub

        Dim tmdbid As String = ""
        Dim artistname As String = ""

        ' Rows are expected as "name|id", e.g. "Some Artist | 550" gives artistname "Some Artist"
        ' and tmdbid "550". Any other number of parts leaves tmdbid empty, so no release matches
        ' and the "Could not find" message is shown.
        Dim data() As String = Split(Me.lbxReleases.SelectedItem, "|")
        If data.Length = 2 Then
            tmdbid = data(1).Trim
            artistname = data(0).Trim

        End If

        Dim mMovie As Movie = Nothing
        Me.MarqueeProgressBarControl1.Visible = True


        ' Ids are compared as text against the parsed string, and the first match wins.
        For Each release As Movie In _ReleaseList
            If release.Id.ToString() = tmdbid Then
                mMovie = release
                Exit For
            End If
        Next

        If mMovie Is Nothing Then
            Me.MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("Could not find the Release!")
            Exit Sub

        End If
        ' A new list is bound so tags from the previous release disappear. The loaders below add
        ' to this same instance, which is the one lbxTags shows.
        _MusicVideoDataList = New List(Of clsListBoxTMDBdata)
        Me.lbxTags.DataSource = _MusicVideoDataList
        Me.lbxTags.DisplayMember = "TagName"
        GalleryControl1.Gallery.Groups(0).Items.Clear()
        GalleryControl3.Gallery.Groups(0).Items.Clear()
        GalleryControl4.Gallery.Groups(0).Items.Clear()


        ' mTMDBID is set before the loaders run, so it already holds the new release's id while
        ' they work.
        mTMDBID = tmdbid
        Try
            LoadMetaDatForSelectedRelease(mMovie)
            ' Lets the form repaint the cleared controls and the progress bar before the image
            ' downloads are awaited.
            Application.DoEvents()
            ' Images load before the artist step. An exception from any step skips the steps after
            ' it and is shown as a message.
            Await LoadImagesForScrapedRelease(mMovie)
            Await LoadArtistsMetaDataAndImages(mMovie)
        Catch ex As Exception
            Me.MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("Error Loading Metadata: " & ex.Message)

        End Try
        Me.MarqueeProgressBarControl1.Visible = False
    End Sub


    ''' <summary>
    ''' Posters go to GalleryControl1 and backdrops to GalleryControl3, each item tagged with its
    ''' full URL. A failed download returns Nothing and is skipped. Any other exception ends only
    ''' that section's loop, so backdrops still load after a poster error. Returns True whether it
    ''' finishes or is stopped.
    ''' </summary>
    Private Async Function LoadImagesForScrapedRelease(ByVal pMovie As Movie) As Task(Of Boolean)

        Me.MarqueeProgressBarControl1.Visible = True

        Dim folderId As Integer = 0
        'load poster

        Try
            For Each Poster As ImageData In pMovie.Images.Posters
                If mStopProcessing = True Then Return True
                ' _BaseURL is joined with the file path of each image to form the download URL.
                Dim img As Image = Await DownloadImageAsStream(_BaseURL & Poster.FilePath)
                Try
                    If img IsNot Nothing Then
                        Dim txt As String = "Web (" & img.Width & "x" & img.Height & ")"
                        ' The gallery gets a clone because the downloaded image is disposed in the
                        ' Finally block just below.
                        Dim item As GalleryItem = New GalleryItem(DirectCast(img.Clone(), Image), "Poster", txt)
                        item.Tag = _BaseURL & Poster.FilePath
                        GalleryControl1.Gallery.Groups(0).Items.Add(item)
                    End If
                Finally
                    If img IsNot Nothing Then
                        img.Dispose()
                    End If
                End Try
                folderId += 1
            Next
        Catch ex As Exception

        End Try

        folderId = 0

        Try
            For Each Backdrop As ImageData In pMovie.Images.Backdrops
                If mStopProcessing = True Then Return True
                Dim img As Image = Await DownloadImageAsStream(_BaseURL & Backdrop.FilePath)
                Try
                    If img IsNot Nothing Then
                        Dim txt As String = "Web (" & img.Width & "x" & img.Height & ")"
                        Dim item As GalleryItem = New GalleryItem(DirectCast(img.Clone(), Image), "Fanart", txt)
                        item.Tag = _BaseURL & Backdrop.FilePath
                        GalleryControl3.Gallery.Groups(0).Items.Add(item)
                    End If
                Finally
                    If img IsNot Nothing Then
                        img.Dispose()
                    End If
                End Try
                folderId += 1

            Next
        Catch ex As Exception

        End Try

        Return True
    End Function
    ''' <summary>
    ''' Adds a "director" tag for each matching crew entry. It then builds a ScraperArtist for each
    ''' cast member, with details and profile image URLs from a per-person request. In a second pass
    ''' it adds a performer tag per artist and downloads that artist's thumbs into the galleries.
    ''' </summary>
    Private Async Function LoadArtistsMetaDataAndImages(ByVal pMovie As Movie) As Task(Of Boolean)

        Dim mArtistList As New List(Of ScraperArtist)
        Dim mArtist As ScraperArtist
        Dim mArtistInstance As ScraperArtist

        'LOAD DIRECTOR
        For Each Crew In pMovie.Credits.Crew
            ' The job is lowercased first, so "Director" and "DIRECTOR" both match.
            If Crew.Job.ToLower = "director" Then

                Dim data As New clsListBoxTMDBdata
                data.TagName = "director"
                data.TagValue = Crew.Name
                _MusicVideoDataList.Add(data)
            End If
        Next

        For Each cast As Cast In pMovie.Credits.Cast
            mArtistInstance = New ScraperArtist
            mArtist = mArtistInstance
            mArtist.Name = cast.Name
            mArtist.Role = GetString(cast.Character)
            mArtist.tmdbid = GetString(cast.Id)

            ' One request per cast member, awaited in turn and outside any Try, so a failure here
            ' ends the whole artist step and reaches the caller's Catch.
            Dim person As Person = Await _VideoSCraper.Client.GetPersonAsync(cast.Id, PersonMethods.Images, Nothing)

            If person IsNot Nothing Then
                mArtist.Biography = GetString(person.Biography)
                mArtist.Birthday = GetString(person.Birthday)
                mArtist.PlaceOfBirth = GetString(person.PlaceOfBirth)
                mArtist.Deathday = GetString(person.Deathday)


                For Each pimg As ImageData In person.Images.Profiles
                    mArtist.Thumbs.Add(_BaseURL & pimg.FilePath)
                Next
                'Handle thumbs
                Try
                    ' The cast entry's own ProfilePath is used only when the person returned no
                    ' profile images and that path is not blank.
                    If mArtist.Thumbs.Count = 0 And GetString(cast.ProfilePath).Trim <> "" Then
                        mArtist.Thumbs.Add(_BaseURL & cast.ProfilePath)
                    End If
                Catch ex As Exception

                End Try

            End If

            mArtist = Nothing
            ' mArtistInstance still points at the filled object after mArtist is cleared, so the
            ' artist is kept.
            mArtistList.Add(mArtistInstance)

        Next


        'add Artists to gui

        For Each artist In mArtistList
            Dim _ArtistName As String = artist.Name
            Dim _Role As String = artist.Role

            ''DATA FOR LISTBOX/TAGS
            Dim data As New clsListBoxTMDBdata
            data.TagName = "performer"
            data.TagValue = _ArtistName
            data.TagName2 = "role"
            data.TagValue2 = _Role
            data.TagName3 = "thumb"
            data.TagValue3 = ""
            'CHECK IF A THUMB IS ALREADY SET FOR THE ARTIST

            Dim AlreadySelectedThumbUrl As String
            Dim tmpThumbExists As Boolean = False
            ' A non-empty result means a thumb was already chosen for this name. That URL is kept
            ' instead of the artist's first thumb.
            AlreadySelectedThumbUrl = CheckIfArtistThumbIsAlreadySelected(_ArtistName)
            If AlreadySelectedThumbUrl = "" Then

                'get an artist image to use as Thumb in the artist attributes.
                If artist.Thumbs.Count > 0 Then
                    ' With no earlier choice, the first thumb URL becomes the tag's thumb value,
                    ' even if that download later fails.
                    data.TagValue3 = artist.Thumbs(0)
                    AlreadySelectedThumbUrl = artist.Thumbs(0)
                End If
            Else

                tmpThumbExists = True
                data.TagValue3 = AlreadySelectedThumbUrl

            End If

            _MusicVideoDataList.Add(data)
            Me.lbxTags.Refresh()


            For Each thumb As String In artist.Thumbs

                If mStopProcessing = True Then Return True

                Try
                    Dim img As Image = Await DownloadImageAsStream(thumb)

                    Try
                        Application.DoEvents()
                        If img IsNot Nothing Then

                            Dim txt As String = "Web (" & img.Width & "x" & img.Height & ")"
                            ' The caption is the artist name and the description is the role. The
                            ' pixel size is shown only in the hint.
                            Dim item As GalleryItem = New GalleryItem(DirectCast(img.Clone(), Image), _ArtistName, _Role)
                            item.Hint = txt
                            item.Tag = thumb
                            ' If a thumb was already chosen, every image goes to GalleryControl4.
                            ' Otherwise the first image that downloads goes to GalleryControl2 and
                            ' the rest to GalleryControl4. For example, three thumbs and no
                            ' earlier choice give one item in GalleryControl2 and two in
                            ' GalleryControl4.
                            If tmpThumbExists = True Then
                                Me.GalleryControl4.Gallery.Groups(0).Items.Add(item)
                            Else
                                Me.GalleryControl2.Gallery.Groups(0).Items.Add(item)
                                tmpThumbExists = True
                            End If

                        End If
                    Finally
                        If img IsNot Nothing Then
                            img.Dispose()
                        End If
                    End Try
                Catch ex As Exception

                End Try
                Application.DoEvents()

            Next
        Next

        Return True
    End Function
    ''' <summary>
    ''' Returns Nothing for an empty URI or for any failure. The HTTP status is not checked, so an
    ''' error body that is not an image makes FromStream throw, which also yields Nothing.
    ''' </summary>
    Private Async Function DownloadImageAsStream(ByVal uri As String) As Task(Of Image)
        If uri = "" Then Return Nothing
        Try
            Dim httpClient As HttpClient = _ImageHttpClient

            Using response As HttpResponseMessage = Await httpClient.GetAsync(uri)
                Dim imageBytes As Byte() = Await response.Content.ReadAsByteArrayAsync()

                ' The MemoryStream is left open because Image.FromStream needs its stream for as
                ' long as the image lives.
                Return Image.FromStream(New MemoryStream(imageBytes))
            End Using

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
