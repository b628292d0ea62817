' Fills the concert tag editor for the folder being processed, either from an existing NFO file or
' by scraping TMDB. GetInitialData first loads a local concert.nfo, or the NFO of the folder's
' first media file, along with its images. It then picks up art in the folder and, in batch
' auto-scrape mode, calls ScrapeConcertByTMDBID when a TMDB id is known, or ScrapeConcert with the
' concert name. Both scrape paths rebind an empty tag list, clear the releases list and show the
' marquee bar while _VideoSCraper runs. They then load metadata, release images and artist data
' for one release. Errors are swallowed, or shown in a message box only outside batch mode.
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports DevExpress.XtraEditors
Imports System.IO
Imports FanartTvApi
Imports MMHDatabase.MusicVideoData
Imports MMHDatabase.MMHDatabaseModels
Imports System.Xml.Serialization
Imports DevExpress.Pdf.Native.BouncyCastle.Cms
Imports DevExpress.XtraEditors.Filtering.Templates

Partial Public Class frmMusicVideoScraper2
    Inherits XtraForm

    Private Async Function GetInitialData() As Task(Of Boolean)

        ' Set True only when concert.nfo itself exists, not for the media-file fallback. It later
        ' lets _AutoScrapeOnlyNew skip such folders.
        Dim newFile As Boolean = False

        Try

            Dim noffile As String = Path.Combine(mCurrentFolderToProcess.FullName, "concert.nfo")

            If File.Exists(noffile) = True Then
                LoadNFOTags(noffile)
                _NFOFileToUpdate = noffile
                newFile = True
                Await LoadImagesFromNFO()
            Else
                ' An empty result means no NFO was found, so _NFOFileToUpdate keeps its previous
                ' value.
                Dim AFile = GetFirstMediaFilesFFOFile(mCurrentFolderToProcess)
                If AFile <> "" Then
                    LoadNFOTags(AFile)
                    _NFOFileToUpdate = AFile
                    Await LoadImagesFromNFO()

                End If

            End If

        Catch ex As Exception

        End Try

        ' Runs whether or not an NFO was loaded, and any failure is ignored.
        Try
            FindArtFromInFolder(mCurrentFolderToProcess)
        Catch
        End Try

        Try


            ' Uses non-short-circuit And, so every condition is evaluated. This scrape by id
            ' happens only when no NFO was found, and the block below may scrape the same id
            ' again.
            If (mScrapingInBatchMode And mAutoScraping And _NFOFileToUpdate = "") Then
                If mTMDBID <> "" Then
                ' here we should sraep 

                Await ScrapeConcertByTMDBID(mTMDBID)

                End If
            End If


            ' Skips a blank name or one that is just ":".
            If (mScrapingInBatchMode And mAutoScraping = True And txtConcertName.Text <> ":" And txtConcertName.Text <> "") Then

                ' Only second pass
                If _AutoScrapeOnlyNew = True Then
                    ' When only new folders are wanted, a folder that already had concert.nfo
                    ' returns here without scraping.
                    If newFile = True Then
                        MarqueeProgressBarControl1.Visible = False
                        Return True
                    End If
                End If

                ' A known TMDB id takes priority over a name search.
                If mTMDBID <> "" Then

                    Await ScrapeConcertByTMDBID(mTMDBID)
                    If mAutoSaveMode = True Then
                        AutoSaveAfterScrape()
                    End If

                Else
                    Await ScrapeConcert(txtConcertName.Text.Trim)
                    If mAutoSaveMode = True Then
                        AutoSaveAfterScrape()
                    End If
                End If

                MarqueeProgressBarControl1.Visible = False

            End If

        Catch ex As Exception

        End Try

        ' Every path returns True, so callers cannot tell from the result whether scraping failed.
        Return True
    End Function

    Public Async Function ScrapeConcertByTMDBID(ByVal pTMDBID As String) As Task(Of Boolean)
        ' New Async and awaut version

        _MusicVideoDataList = New List(Of clsListBoxTMDBdata)
        ' Binding a fresh empty list clears tags shown for a previous release.
        lbxTags.DataSource = _MusicVideoDataList
        lbxTags.DisplayMember = "TagName"

        _IsLoading = True
        lbxReleases.Items.Clear()
        _IsLoading = False
        GroupBox1.Text = "Concert Tags:"

        MarqueeProgressBarControl1.Visible = True

        Await _VideoSCraper.GetConcertInfoByTMDBID((pTMDBID))

        Try

            If _VideoSCraper.Release Is Nothing Then
                MarqueeProgressBarControl1.Visible = False
                Return False

            End If

            ' Stored only after a release was found, so a failed lookup keeps the old id.
            mTMDBID = pTMDBID
            Dim success As Boolean = True

            ' A failure in these steps hides the bar but leaves success True, so the method still
            ' returns True.
            Try

                ' Lets the form repaint between the slow loading steps.
                Application.DoEvents()
                LoadMetaDatForSelectedRelease(_VideoSCraper.Release)
                Application.DoEvents()

                Await LoadImagesForScrapedRelease(_VideoSCraper.Release)
                Application.DoEvents()

                Await LoadArtistsMetaDataAndImages(_VideoSCraper.Release)

            Catch ex As Exception
                MarqueeProgressBarControl1.Visible = False
                If mScrapingInBatchMode = False Then
                    XtraMessageBox.Show("Error Loading Metadata: " & ex.Message)
                End If
            End Try


            MarqueeProgressBarControl1.Visible = False

            Return success

        Catch ex As Exception
            MarqueeProgressBarControl1.Visible = False
        End Try

        ' Reached only when the outer Try catches an exception.
        Return False


    End Function

    Private Async Sub btnScrape_Click(sender As Object, e As EventArgs) Handles btnScrape.Click
        ' New Async and Awaut Version
        Dim success As Boolean
        ' Both fields must be non-blank. They are joined as "Artist: Album" for the search.
        If txtArtist.Text.Trim <> "" And txtAlbum.Text.Trim <> "" Then

            success = Await ScrapeConcert(txtArtist.Text.Trim & ": " & txtAlbum.Text.Trim)
        Else
            XtraMessageBox.Show("You must enter both Arstist and Concert Names")
        End If


    End Sub

    Private Async Function ScrapeConcert(pConcertName As String) As Task(Of Boolean)
        Dim success As Boolean = True
        _IsLoading = True

        _MusicVideoDataList = New List(Of clsListBoxTMDBdata)
        lbxTags.DataSource = _MusicVideoDataList
        lbxTags.DisplayMember = "TagName"

        lbxReleases.Items.Clear()
        GroupBox1.Text = "Concert Tags:"

        MarqueeProgressBarControl1.Visible = True

        Await _VideoSCraper.GetConcertInfo(pConcertName)

        Dim prd As TMDbLib.Objects.Movies.Movie
        _ReleaseList = _VideoSCraper.ReleaseList
        ' With no results it returns False before the galleries are cleared. The message is
        ' suppressed in batch mode.
        If _ReleaseList.Count = 0 Then
            MarqueeProgressBarControl1.Visible = False
            If mScrapingInBatchMode = False Then
                XtraMessageBox.Show("Could not find a match for: " & pConcertName)
            End If
            Return False

        Else

            '  default the scraped list to no-new

            GalleryControl1.Gallery.Groups(0).Items.Clear()
            GalleryControl3.Gallery.Groups(0).Items.Clear()
            GalleryControl4.Gallery.Groups(0).Items.Clear()

        End If

        Dim tmdbid As String = ""

        Try

            ' Pipes are stripped from each title so they don't mix with the separator before the
            ' id. For example, title "Live" with id 123 becomes "Live", a run of spaces, then
            ' "|123".
            For Each prd In _ReleaseList
                tmdbid = prd.Id
                lbxReleases.Items.Add(GetString(prd.Title.Replace("|", "")).Trim & "                                                                      |" & tmdbid)

            Next

            _IsLoading = False
            lbxReleases.Enabled = True

            Try

                ' Only a single match is loaded automatically. After the loop, prd and tmdbid hold
                ' that release, while several matches are left for the user to pick.
                If lbxReleases.Items.Count = 1 Then

                    mTMDBID = tmdbid
                    Application.DoEvents()
                    LoadMetaDatForSelectedRelease(prd)
                    Application.DoEvents()
                    Await LoadImagesForScrapedRelease(prd)
                    Application.DoEvents()
                    Await LoadArtistsMetaDataAndImages(prd)


                End If

            Catch ex As Exception
                MarqueeProgressBarControl1.Visible = False
                If mScrapingInBatchMode = False Then
                    XtraMessageBox.Show("Error Loading Metadata: " & ex.Message)
                End If
            End Try

        Catch ex As Exception
            MarqueeProgressBarControl1.Visible = False
            If mScrapingInBatchMode = False Then
                XtraMessageBox.Show("Error in ScrapeConcert: " & ex.Message)
            End If
        End Try


        MarqueeProgressBarControl1.Visible = False


        _IsLoading = False
        ' success is never set False, so True is returned whenever at least one release was found.
        Return success


    End Function

End Class
