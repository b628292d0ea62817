' Collects candidate cover and disc art for one album from three sources and writes the user's
' choice into the album folder. The sources are the album folder itself, a recursive scan of
' configured root folders, and a web search that finds the artist and release on MusicBrainz and
' then downloads fanart.tv images for the release group. Every image becomes a gallery item:
' covers go in group 0 and disc art in group 1, and Tag holds either the source file path or
' "Download". Double-clicking an item saves it as folder.jpg or discart.png and raises
' CoverArtSaved or DiscArtSaved. The shared flags _IsLoading, _IsDoingWebSearch and
' mStopProcessing gate the selection handlers and stop long loops, while Application.DoEvents
' keeps the window responsive during scans and downloads.
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors

Imports System.Windows.Forms
Imports System.IO
Imports DevExpress.XtraEditors.TableLayout
Imports DevExpress.Utils
Imports System.Net.Http
Imports DevExpress.XtraLayout.Utils
Public Class frmShowAlbumArt
    ''' <summary>
    ''' The argument is the saved image's size as height then width, for example "600x500" for an
    ''' image 600 high and 500 wide, built in the double-click handler.
    ''' </summary>
    Public Event CoverArtSaved(pSize As String)
    Public Event DiscArtSaved(pSize As String)
    Dim ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Declared WithEvents so ArtistFound and ReleaseFound stay wired after GetArtist replaces the
    ''' instance on each search.
    ''' </summary>
    Dim WithEvents MusicBrainzLookup As clsMusicBrainz
    Dim CurrentRelease As clsMusicBrainzRelease
    ''' <summary>
    ''' Bound as the list box DataSource only in the constructor's release-ID path, and appended to
    ''' by ReleaseFound.
    ''' </summary>
    Dim _ReleaseList As New List(Of clsListBoxRelease)
    Dim _ArtistID As String = ""
    ''' <summary>
    ''' Stays True until the form is activated or a fanart.tv lookup finishes, so selection handlers
    ''' do nothing while code fills the controls.
    ''' </summary>
    Dim _IsLoading As Boolean = True
    Dim _IsDoingWebSearch As Boolean = False
    Dim _ReleaseID As String = ""

    ''' <summary>
    ''' The m-prefixed fields keep the trimmed display text, and the underscore fields keep
    ''' lowercased, cleaned copies used to match folder paths in ProcessDirectoryTree.
    ''' </summary>
    Dim mArtist As String
    Dim _Artist As String
    Dim mAlbum As String
    Dim _Album As String
    Dim mAlbumFolder As String
    ''' <summary>
    ''' Set by the Stop button and checked by the directory recursion, the local search loop and the
    ''' download loops.
    ''' </summary>
    Dim mStopProcessing As Boolean = False
    Dim _SearchFanartTV As Boolean = False
    ''' <summary>
    ''' File names to look for in each folder, filled from preferences by GetPreferenceSettings.
    ''' </summary>
    Dim _CoverArtFileNames = New Collection
    Dim _DiscArtFileNames = New Collection
    Dim _LocalAlbumRootFolders As New Collection
    Dim mCurrenFanartTvAlbum As FanartTv.Music.Album = Nothing
    Public Event FanartTvAlbumFound(pFanartTvAlbum As FanartTv.Music.Album)

    ''' <summary>
    ''' BeginInvoke queues the download loop on the UI message queue, so GetReleaseAlbumArt finishes
    ''' before the images start arriving.
    ''' </summary>
    Private Sub frmShowAlbumArt_FanartTvAlbumFound(pFanartTvAlbum As FanartTv.Music.Album) Handles Me.FanartTvAlbumFound
        mCurrenFanartTvAlbum = pFanartTvAlbum
        Me.BeginInvoke(New Action(Sub()
                                      GetReleaseCoverArt(mCurrenFanartTvAlbum)
                                  End Sub))
    End Sub
    Public Sub New(Optional pReleaseID As String = "")
        ' This call is required by the designer.
        InitializeComponent()
        _IsLoading = True

        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        ' Groups are added in this order because the rest of the form refers to covers as
        ' Groups(0) and disc art as Groups(1), and the save handler tells them apart by the
        ' "Covers" caption.
        GalleryControl1.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.Stretch

        GalleryControl1.Gallery.ImageSize = New Size(240, 240)
        GalleryControl1.Gallery.ShowItemText = True

        Dim gig1 As New GalleryItemGroup With {.Caption = "Covers"}
        GalleryControl1.Gallery.Groups.Add(gig1)

        Dim gig2 As New GalleryItemGroup With {.Caption = "Disc Art"}
        GalleryControl1.Gallery.Groups.Add(gig2)

        ' With a release ID, the fanart.tv lookup starts at once and the form is laid out as a
        ' gallery-only view with the search panels hidden.
        If pReleaseID <> "" Then
            _ReleaseID = pReleaseID
            GetReleaseAlbumArt(_ReleaseID)
            Application.DoEvents()
            Dim w As Integer = MarqueeProgressBarControl1.Width

            lbxReleases.AllowHtmlDraw = True
            lbxReleases.ItemAutoHeight = True
            lbxReleases.DataSource = _ReleaseList
            lbxReleases.DisplayMember = "ReleaseName"

            GroupControl1.Visible = False
            GroupControl2.Visible = False

            Me.Width = 600
            Application.DoEvents()
            GalleryControl1.Left = 12
            ' A 600-wide form gives a 576-wide gallery with a 12-pixel margin on each side.
            GalleryControl1.Width = Me.Width - 24

            MarqueeProgressBarControl1.Visible = True

            MarqueeProgressBarControl1.Left = 12
            ' Ends the progress bar 12 pixels before the close button: 576 minus the button width
            ' minus 12.
            MarqueeProgressBarControl1.Width = GalleryControl1.Width - btnClose.Width - 12

            btnClear.Left = 12
            lblTopInfo.Left = 25

            lblFanarttv.Left = btnClear.Width + 25
            hyperlinklanarttv.Left = lblFanarttv.Left + lblFanarttv.Width + 4

            lblFanarttv.Visible = True
            hyperlinklanarttv.Visible = True

            Application.DoEvents()
        End If
        ' Preferences are read last, before any caller can set AlbumFolder, because that setter
        ' scans using the file-name collections filled here.
        GetPreferenceSettings()
    End Sub

    Protected Overrides ReadOnly Property ShowMode() As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmShowAlbumArt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Each key is read in its own Try, so a failure on one leaves the other collections loaded.
    ''' Defaults are "folder.jpg|cover.jpg" for covers, "discart.png|cdart.png" for disc art, and no
    ''' search folders.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional ByVal pIgnoreLasteFolderSelected = False)
        Try
            Dim pCoverArtFiles As String = ConfigManager.Read("AlbumArtCoverFiles", "folder.jpg|cover.jpg")
            AddDelimtedPreferenceStringToCollection(pCoverArtFiles, _CoverArtFileNames)
        Catch ex As Exception
        End Try
        Try
            Dim pDiscArtFiles As String = ConfigManager.Read("AlbumArtDiscartFiles", "discart.png|cdart.png")
            AddDelimtedPreferenceStringToCollection(pDiscArtFiles, _DiscArtFileNames)
        Catch ex As Exception
        End Try
        Try
            Dim pLocalAlbumArtFolders As String = ConfigManager.Read("AlbumArtSearcFolders", "")
            AddDelimtedPreferenceStringToCollection(pLocalAlbumArtFolders, _LocalAlbumRootFolders)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the collection before filling it, so a reload after the Preferences dialog replaces
    ''' the old entries. Parts are trimmed and blank ones dropped: " folder.jpg | |cover.jpg" yields
    ''' "folder.jpg" and "cover.jpg", and an empty input leaves the collection empty.
    ''' </summary>
    Private Sub AddDelimtedPreferenceStringToCollection(ByVal pInput As String, ByRef pPrefCollection As Collection)

        pPrefCollection.Clear()
        If pInput.Length > 0 Then

            Dim parts As String() = pInput.Split("|")
            For Each pFolder As String In parts
                If pFolder.Trim <> "" Then
                    pPrefCollection.Add(pFolder.Trim)
                End If
            Next

        End If

    End Sub

    Public WriteOnly Property Artist() As String
        Set(ByVal value As String)
            mArtist = value.Trim
            _Artist = RemoveIllegalCharacters(mArtist.ToLower, False)
            ' Set again so that the combo text change on the next line cannot start a MusicBrainz
            ' reselection.
            _IsLoading = True
            cboAlbumArtist.Text = mArtist
        End Set
    End Property
    Public WriteOnly Property Album() As String
        Set(ByVal value As String)
            mAlbum = RemoveBracketedTextFromString(value.Trim)
            _Album = RemoveIllegalCharacters(mAlbum.ToLower, False)
            TextAlbum.Text = mAlbum

        End Set
    End Property
    ''' <summary>
    ''' This folder is also where the double-click handler saves its files. Setting the property
    ''' scans it at once, so only names already in the file-name collections are found.
    ''' </summary>
    Public WriteOnly Property AlbumFolder() As String
        Set(ByVal value As String)
            mAlbumFolder = GetString(value).Trim
            If Directory.Exists(mAlbumFolder) Then
                Dim di As New IO.DirectoryInfo(mAlbumFolder)
                FindAlbumArtFromInFolder(di)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Skips any folder named exactly "extrafanart". For each configured name present, the image is
    ''' copied into a new Bitmap so the file stream can close. The caption reads like "folder.jpg
    ''' (500x500)", height first. The description is the folder path with braces turned into
    ''' parentheses, and Tag is the full file path.
    ''' </summary>
    Private Sub FindAlbumArtFromInFolder(pDirectory As IO.DirectoryInfo)
        If pDirectory.Name = "extrafanart" Then
            Return
        End If
        Dim pFolderPath As String = pDirectory.FullName
        Dim pSize As String = ""
        ' One Try wraps the whole loop, so a file that fails to open or decode ends the cover
        ' search for this folder. Disc art is still searched below.
        Try
            For Each pCoverFile In _CoverArtFileNames
                If File.Exists(pFolderPath + "\" & pCoverFile) Then
                    Using st As System.IO.Stream = File.Open(pFolderPath + "\" & pCoverFile, FileMode.Open)
                        Using pImage As Image = Image.FromStream(st)
                            pSize = pCoverFile & " (" & pImage.Height.ToString & "x" & pImage.Width.ToString & ")"
                            Dim pText As String = pFolderPath.Replace("{", "(")
                            pText = pText.Replace("}", ")")
                            Dim pItem As New GalleryItem(New Bitmap(pImage), pSize, pText)
                            pItem.Tag = pFolderPath + "\" & pCoverFile
                            GalleryControl1.Gallery.Groups(0).Items.Add(pItem)
                        End Using
                    End Using

                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
        Try
            For Each pDiscFile In _DiscArtFileNames
                If File.Exists(pFolderPath + "\" & pDiscFile) Then
                    Using st As System.IO.Stream = File.Open(pFolderPath + "\" & pDiscFile, FileMode.Open)
                        Using pImage As Image = Image.FromStream(st)
                            pSize = pDiscFile & " (" & pImage.Height.ToString & "x" & pImage.Width.ToString & ")"
                            Dim pText As String = pFolderPath.Replace("{", "(")
                            pText = pText.Replace("}", ")")
                            Dim pItem As New GalleryItem(New Bitmap(pImage), pSize, pText)
                            pItem.Tag = pFolderPath + "\" & pDiscFile
                            GalleryControl1.Gallery.Groups(1).Items.Add(pItem)
                        End Using
                    End Using

                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursion checks the flag on entry, so Stop unwinds the whole tree quickly. A folder matches
    ''' when its full lowercased path contains both cleaned names. For example,
    ''' "d:\music\abba\arrival\cd1" matches artist "abba" and album "arrival", and so does its
    ''' parent "d:\music\abba\arrival", because the whole path is tested.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As IO.DirectoryInfo)
        If mStopProcessing Then
            Return
        End If
        Dim pSearchString As String = pDirectory.FullName.ToLower
        If pSearchString.Contains(_Artist) And pSearchString.Contains(_Album) Then
            FindAlbumArtFromInFolder(pDirectory)
        End If
        Try
            ' Subfolders are visited in name order. Hidden, system and $RECYCLE.BIN folders are
            ' skipped, and an access error ends the loop only for the current folder.
            For Each pSubDirectory As IO.DirectoryInfo In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If (pSubDirectory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And (pSubDirectory.Name <> "$RECYCLE.BIN") Then
                    ProcessDirectoryTree(pSubDirectory)
                End If
                Application.DoEvents()
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btlFindFromLocalFolders_Click(sender As Object, e As EventArgs) Handles btlFindFromLocalFolders.Click
        If _LocalAlbumRootFolders.Count = 0 Then
            XtraMessageBox.Show("No Search folders defined. Add Folder(s) in Preferences dialog", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' Running the text through the property setters rebuilds the cleaned match strings
            ' from whatever the user has edited.
            Me.Album = TextAlbum.Text
            Me.Artist = cboAlbumArtist.Text
            mStopProcessing = False
            btnStopSearching.Enabled = True
            MarqueeProgressBarControl1.Visible = True
            ' Configured roots that no longer exist are skipped rather than reported.
            For Each path In _LocalAlbumRootFolders
                If Directory.Exists(path.trim) Then
                    If mStopProcessing Then
                        Exit For
                    End If
                    Dim di As New IO.DirectoryInfo(path.trim)
                    ProcessDirectoryTree(di)
                End If
                Application.DoEvents()
            Next

        Catch ex As Exception

        End Try
        btnStopSearching.Enabled = False
        MarqueeProgressBarControl1.Visible = False
    End Sub


    ''' <summary>
    ''' Each reported artist is added to the dropdown, so _ArtistID ends up as the last one
    ''' reported. When more than one arrives, btnScrape stops and waits for the user to pick.
    ''' </summary>
    Private Sub MusicBrainzLookup_ArtistFound(pArtist As String, pCountry As String, pDisambiguation As String, pID As String) Handles MusicBrainzLookup.ArtistFound

        _ArtistID = pID.Trim
        Dim ArtistRec As ArtistMBInfo = New ArtistMBInfo(pArtist, pCountry, pDisambiguation, _ArtistID)
        cboAlbumArtist.Properties.Items.Add(ArtistRec)
    End Sub
    ''' <summary>
    ''' Releases go into _ReleaseList and into the release list the search fills.
    ''' </summary>
    Private Sub MusicBrainzLookup_ReleaseFound(pArtist As String, pReleaseName As String, pDate As String, pFormat As String, pID As String, pReleaseGroupID As String, pArtistID As String) Handles MusicBrainzLookup.ReleaseFound
        lbxReleases.Enabled = True
        _ArtistID = pArtistID
        Dim rel As New clsListBoxRelease With {.ReleaseName = pReleaseName, .ReleaseDate = pDate, .Type = pFormat, .ReleaseID = pID, .ReleaseGroupID = pReleaseGroupID}
        _ReleaseList.Add(rel)
        lbxReleases.Items.Add(rel)
    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Items whose Tag path lies in the album folder are ignored because they are already there.
    ''' The existing target is deleted first because FileSystem.CopyFile without overwrite throws if
    ''' the destination exists.
    ''' </summary>
    Private Sub GalleryControlClient1_MouseDoubleClick(sender As Object, e As GalleryItemClickEventArgs) Handles GalleryControl1.Gallery.ItemDoubleClick
        If CStr(e.Item.Tag).Contains(mAlbumFolder) Then
            Return
        End If

        Try
            Dim pDimensions As String = e.Item.ImageOptions.Image.Size.Height.ToString + "x" + e.Item.ImageOptions.Image.Size.Width.ToString
            If e.Item.GalleryGroup.Caption = "Covers" Then
                ' "Download" items exist only in memory, so they are saved from the gallery image.
                ' Local items are copied byte for byte from their source path.
                If e.Item.Tag = "Download" Then
                    If File.Exists(Path.Combine(mAlbumFolder, "folder.jpg")) Then
                        File.Delete(Path.Combine(mAlbumFolder, "folder.jpg"))
                    End If
                    e.Item.ImageOptions.Image.Save(Path.Combine(mAlbumFolder, "folder.jpg"))
                    RaiseEvent CoverArtSaved(pDimensions)
                Else
                    If File.Exists(Path.Combine(mAlbumFolder, "folder.jpg")) Then
                        File.Delete(Path.Combine(mAlbumFolder, "folder.jpg"))
                    End If
                    If File.Exists(e.Item.Tag) Then
                        FileIO.FileSystem.CopyFile(e.Item.Tag, Path.Combine(mAlbumFolder, "folder.jpg"))
                        RaiseEvent CoverArtSaved(pDimensions)
                    Else
                        XtraMessageBox.Show("Selected Image File does not exist")
                    End If
                End If
            Else
                If e.Item.Tag = "Download" Then
                    If File.Exists(Path.Combine(mAlbumFolder, "discart.png")) Then
                        File.Delete(Path.Combine(mAlbumFolder, "discart.png"))
                    End If
                    e.Item.ImageOptions.Image.Save(Path.Combine(mAlbumFolder, "discart.png"))
                    RaiseEvent DiscArtSaved(pDimensions)
                Else
                    If File.Exists(Path.Combine(mAlbumFolder, "discart.png")) Then
                        File.Delete(Path.Combine(mAlbumFolder, "discart.png"))
                    End If
                    If File.Exists(e.Item.Tag) Then
                        FileIO.FileSystem.CopyFile(e.Item.Tag, Path.Combine(mAlbumFolder, "discart.png"))
                        RaiseEvent DiscArtSaved(pDimensions)
                    Else
                        XtraMessageBox.Show("Selected Image File does not exist")
                    End If
                End If
            End If


        Catch ex As Exception
            XtraMessageBox.Show("Error in Saving Art to the album folder: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears _IsLoading once the form is showing, so user selections start triggering lookups.
    ''' </summary>
    Private Sub frmShowAlbumArt_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        _IsLoading = False
    End Sub

    Private Sub BarButtonPreferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonPreferences.ItemClick
        Dim dlg As New frmShowAlbumArtPreferences()
        dlg.ShowDialog(Me)
        Application.DoEvents()
        ' Settings are reloaded only when the dialog was not cancelled. Loading replaces the
        ' collections, which affects later scans but not images already in the gallery.
        If dlg.FormWasCancelled = False Then
            GetPreferenceSettings()
        End If
    End Sub

    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit1.CheckedChanged
        ' Switches thumbnails between 800 and 250 pixels square. The constructor starts them at
        ' 240.
        If CheckEdit1.Checked Then
            GalleryControl1.Gallery.FixedImageSize = True
            GalleryControl1.Gallery.ImageSize = New Size(800, 800)
            CheckEdit1.Text = "Show 800x800"
        Else
            GalleryControl1.Gallery.FixedImageSize = True
            GalleryControl1.Gallery.ImageSize = New Size(250, 250)
            CheckEdit1.Text = "Show 800x800"
        End If

    End Sub

    ''' <summary>
    ''' Clears both groups, including downloaded items, but leaves the release list alone.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        GalleryControl1.Gallery.Groups(0).Items.Clear()
        GalleryControl1.Gallery.Groups(1).Items.Clear()
    End Sub

    Private Sub btnStopSearching_Click(sender As Object, e As EventArgs) Handles btnStopSearching.Click
        mStopProcessing = True
    End Sub

    Private Async Sub btnScrape_Click(sender As Object, e As EventArgs) Handles btnScrape.Click
        Dim pScrapeArtist As String = cboAlbumArtist.Text.Trim
        Dim pScrapeAlbum As String = TextAlbum.Text.Trim
        gCancelWebSearch = False
        ' Only the text before the first "|" is used as the artist name, so "Abba | Sweden"
        ' searches for "Abba".
        If pScrapeArtist.Contains("|") Then
            Dim pArray() As String = pScrapeArtist.Split("|")
            pScrapeArtist = pArray(0).Trim
        End If
        lblFanarttv.Visible = True
        hyperlinklanarttv.Visible = True
        _ArtistID = ""
        mArtist = pScrapeArtist
        ' Lists are emptied before the empty-field check, so a rejected search still clears the
        ' previous results.
        lbxReleases.Items.Clear()
        cboAlbumArtist.Properties.Items.Clear()
        If pScrapeArtist = "" Or pScrapeAlbum = "" Then
            XtraMessageBox.Show("You must enter both Artist and Album names before you can search", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        mStopProcessing = False
        btnStopSearching.Enabled = True
        MarqueeProgressBarControl1.Visible = True
        Await GetArtist(pScrapeArtist)
        ' Several matches leave the search paused. Picking one in the dropdown resumes it through
        ' cboAlbumArtist_SelectedIndexChanged.
        If cboAlbumArtist.Properties.Items.Count > 1 Then
            MarqueeProgressBarControl1.Visible = False
            XtraMessageBox.Show("More than one Artist found." + vbNewLine + "Please Select an artist from Album Artist dropdown list To Continue", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If mStopProcessing Then
        Else
            Cursor.Current = Cursors.WaitCursor
            ' While this is True, the selection changes that ReleaseFound may cause are ignored. A
            ' single explicit call below then loads art for the selected or first release.
            _IsDoingWebSearch = True
            Await GetAlbumRelease(pScrapeArtist, pScrapeAlbum)
        End If
        Application.DoEvents()
        _IsDoingWebSearch = False
        MarqueeProgressBarControl1.Visible = False
        If lbxReleases.Items.Count > 0 Then
            lbxReleases_SelectedIndexChanged(Nothing, Nothing)
        End If

        Cursor.Current = Cursors.Default
        Application.DoEvents()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Does nothing until a search has set _ArtistID. After that, choosing an artist replaces its
    ''' ID and name and reruns the release search with the album text.
    ''' </summary>
    Private Async Sub cboAlbumArtist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAlbumArtist.SelectedIndexChanged
        If _IsLoading Then
            Exit Sub
        End If
        If _ArtistID = "" Then
            Exit Sub
        End If
        If cboAlbumArtist.Text = "" Then
            lbxReleases.Items.Clear()
            Exit Sub
        End If

        Try
            lbxReleases.Items.Clear()
            Dim pSelectedArtist As ArtistMBInfo = cboAlbumArtist.SelectedItem
            If pSelectedArtist Is Nothing Then
                Exit Sub
            End If
            _ArtistID = pSelectedArtist.ArtistID
            mArtist = pSelectedArtist.ArtistName
            _IsDoingWebSearch = True
            Cursor.Current = Cursors.WaitCursor
            Await GetAlbumRelease(mArtist, TextAlbum.Text.Trim)
            _IsDoingWebSearch = False
            MarqueeProgressBarControl1.Visible = False
            If lbxReleases.Items.Count > 0 Then
                lbxReleases_SelectedIndexChanged(Nothing, Nothing)
            End If

            Application.DoEvents()
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates a new lookup object on every search, which the WithEvents field rewires to this
    ''' form's handlers. When no artist comes back, an "Album not found" row goes into the release
    ''' list. The result is always True.
    ''' </summary>
    Private Async Function GetArtist(pArtist As String) As Task(Of Boolean)

        MusicBrainzLookup = New clsMusicBrainz
        Dim pArtists As clsMusicBrainzArtist = Await MusicBrainzLookup.ShowArtists(pArtist)
        If pArtists Is Nothing Then
            Dim pBlankListboxRelease As New clsListBoxRelease With {.ReleaseName = "Album not found: " & cboAlbumArtist.Text.Trim + " - " + TextAlbum.Text.Trim}
            lbxReleases.Items.Add(pBlankListboxRelease)
            If lbxReleases.Items.Count = 0 Then
                lbxReleases.Items.Add("Artist not found: " & cboAlbumArtist.Text.Trim + " - " + TextAlbum.Text.Trim)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Relies on MusicBrainzLookup already existing from GetArtist and on _ArtistID set by
    ''' ArtistFound or the dropdown. Any exception is swallowed and the result is always True.
    ''' </summary>
    Private Async Function GetAlbumRelease(pArtist As String, pAlbum As String) As Task(Of Boolean)
        MarqueeProgressBarControl1.Visible = True
        Try
            CurrentRelease = Await MusicBrainzLookup.ShowAlbumTracksNew2(_ArtistID, pArtist, pAlbum, "")
            Application.DoEvents()
            If CurrentRelease Is Nothing Then
                Dim pBlankListboxRelease As New clsListBoxRelease With {.ReleaseName = "Album not found: " & pArtist.Trim + " - " + pAlbum.Trim}
                lbxReleases.Items.Add(pBlankListboxRelease)
                MarqueeProgressBarControl1.Visible = False
            End If
        Catch ex As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The release group ID, not the release ID, is the fanart.tv key. Placeholder rows carry no
    ''' group ID and end here. With no selection, as when called with Nothing arguments, the first
    ''' row is used.
    ''' </summary>
    Private Async Sub lbxReleases_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxReleases.SelectedIndexChanged

        If _IsLoading Then
            Exit Sub
        End If
        If _IsDoingWebSearch Then
            Exit Sub
        End If
        If lbxReleases.Items.Count = 0 Then
            Return

        End If
        Dim pSelectedRelease As clsListBoxRelease

        If lbxReleases.SelectedItem IsNot Nothing Then
            pSelectedRelease = lbxReleases.SelectedItem
        Else
            pSelectedRelease = lbxReleases.Items(0)
        End If

        Dim pReleaseID As String = ""
        pReleaseID = GetString(pSelectedRelease.ReleaseGroupID)
        Try
            If pReleaseID = "" Then
                Exit Sub
            End If
            MarqueeProgressBarControl1.Visible = True
            Dim mFanartTvAlbum = Await GetReleaseAlbumArt(pReleaseID)

            Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The album object is built on a LongRunning task so its work runs off the UI thread. A
    ''' non-null result raises FanartTvAlbumFound, which queues GetReleaseCoverArt. A null result
    ''' hides the progress bar.
    ''' </summary>
    Private Async Function GetReleaseAlbumArt(pReleaseID As String) As Task(Of FanartTv.Music.Album)
        Dim pFanArtTvAlbum As FanartTv.Music.Album = Nothing
        Try
            Dim pTask As New Task(Sub()
                                      pFanArtTvAlbum = New FanartTv.Music.Album(pReleaseID, gFanArtTVAPIKey, gFanArtTVClientKey)
                                  End Sub, TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            pTask.Start()
            Await pTask
            ' Cleared here as well as in Activated, so the constructor's release-ID path enables
            ' the selection handlers once its lookup completes.
            _IsLoading = False
            Application.DoEvents()

            If pFanArtTvAlbum IsNot Nothing Then
                RaiseEvent FanartTvAlbumFound(pFanArtTvAlbum)
            Else
                MarqueeProgressBarControl1.Visible = False
            End If
            Application.DoEvents()


        Catch ex As Exception
        End Try
        Return pFanArtTvAlbum
    End Function

    ''' <summary>
    ''' Album covers go to group 0 and disc art to group 1, one download at a time. Each image is
    ''' copied into a new Bitmap for the gallery and the decoded original is disposed. Stop ends
    ''' each inner loop at its next check, and any exception ends the whole pass.
    ''' </summary>
    Private Async Sub GetReleaseCoverArt(pFanartTvAlbum As FanartTv.Music.Album)
        MarqueeProgressBarControl1.Visible = True
        Try
            If pFanartTvAlbum IsNot Nothing Then
                For Each album As KeyValuePair(Of String, FanartTv.Music.Albums) In pFanartTvAlbum.List.Albums
                    If album.Value.Albumcover IsNot Nothing Then
                        For Each Art As FanartTv.Types.ArtistImage In album.Value.Albumcover
                            If mStopProcessing = True Then
                                Exit For
                            End If
                            Dim pImage As Image = Await DownloadImageAsStream(Art.Url)
                            Try
                                If pImage IsNot Nothing Then
                                    Dim pSize As String = "Web (" & pImage.Height.ToString & "x" & pImage.Width.ToString & ")"
                                    Dim pItem As New GalleryItem(New Bitmap(pImage), pSize, "Fanart.Tv")
                                    ' The "Download" tag tells the save handler to write the
                                    ' in-memory image rather than copy a file.
                                    pItem.Tag = "Download"
                                    GalleryControl1.Gallery.Groups(0).Items.Add(pItem)
                                End If
                            Finally
                                If pImage IsNot Nothing Then
                                    pImage.Dispose()
                                End If
                            End Try
                            Application.DoEvents()
                        Next
                    End If
                    If album.Value.Cdart IsNot Nothing Then
                        For Each Art As FanartTv.Types.Art In album.Value.Cdart
                            If mStopProcessing = True Then
                                Exit For
                            End If
                            Dim pImage As Image = Await DownloadImageAsStream(Art.Url)
                            Try
                                If pImage IsNot Nothing Then
                                    Dim pSize As String = "Web (" & pImage.Height.ToString & "x" & pImage.Width.ToString & ")"
                                    Dim pItem As New GalleryItem(New Bitmap(pImage), pSize, "Fanart.Tv")
                                    pItem.Tag = "Download"
                                    GalleryControl1.Gallery.Groups(1).Items.Add(pItem)
                                End If
                            Finally
                                If pImage IsNot Nothing Then
                                    pImage.Dispose()
                                End If
                            End Try
                            Application.DoEvents()
                        Next
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        MarqueeProgressBarControl1.Visible = False

    End Sub

    ''' <summary>
    ''' Any failure, including a response body that is not an image, returns Nothing, which the
    ''' callers skip. The MemoryStream is left open because GDI+ needs the source stream for the
    ''' image's lifetime.
    ''' </summary>
    Private Async Function DownloadImageAsStream(uri As String) As Task(Of Image)
        Try
            Dim client = New HttpClient()
            Dim response = Await client.GetAsync(uri)
            Dim responseBytes = Await response.Content.ReadAsByteArrayAsync()
            Return Image.FromStream(New MemoryStream(responseBytes))
        Catch ex As Exception
            Return Nothing
        End Try

    End Function



End Class
