' Dialog for reviewing and saving the tags of one music-video concert folder. Setting
' CurrentFolderToProcess fills the artist, album, year, genre and TMDB id fields from the folder
' name, and any existing NFO values take priority. The tag list box is bound to
' _MusicVideoDataList; right-click menus and double-clicks open a non-modal frmNFOTagEditor
' through the ShowTagEditor event, and tags it creates are appended back to that list. Every save
' path first requires a non-blank artist and album. SaveNFOs then flattens the fields and list
' items into clsNFOtag entries for clsMusicVideoNFOs, and art is saved separately. In batch mode
' and in AutoSaveAfterScrape the form closes after saving without asking.
Imports System.IO


Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraPrinting.Export.Pdf
Imports VelsaVo.clsUtility
Imports VelsaVo.clsMediaFiles
Imports VelsaVo.clsTMDBInfo
Imports VelsaVo.clsMiscFunctions
Imports VelsaVo.clsXBMC
Imports VelsaVo.clsWebFunctions
Imports VelsaVo.clsMusicNFOs

Imports TagLib
Imports TagLib.Mpeg
Imports System.Text.RegularExpressions
Imports DevExpress.XtraSplashScreen


Imports System.Collections.Generic
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports MMHDatabase.TaggingApp
Imports VelsaVo
Imports System.ComponentModel
Imports Microsoft.EntityFrameworkCore

Partial Public Class frmMusicVideoScraper2
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents _TagEditor As frmNFOTagEditor

    Private WithEvents objNFOs As clsMusicVideoNFOs
    Private WithEvents objJRiverXML As clsJRiverXMLfiles

    #Region " Declarations"


    Private mStopProcessing As Boolean = False

    Private mScrapingInBatchMode As Boolean = False
    ''' <summary>
    ''' Only switching it on changes the UI: setting True reveals the cancel-batch button, while
    ''' setting False leaves the button as it was. While True, both save buttons close the form
    ''' without the confirmation prompt.
    ''' </summary>
    Property ScrapingInBatchMode As Boolean
        Get
            Return mScrapingInBatchMode
        End Get
        Set(value As Boolean)
            mScrapingInBatchMode = value
            If value = True Then
                btnCancelBatchProcessing.Visible = True
            End If
        End Set
    End Property

    Private _AutoScrapeOnlyNew As Boolean = True
    WriteOnly Property AutoScrapingMode As Boolean
        Set(value As Boolean)
            mAutoScraping = value
        End Set
    End Property

    WriteOnly Property AutoScrapeOnlyNew As Boolean
        Set(value As Boolean)
            _AutoScrapeOnlyNew = value
        End Set
    End Property

    Private mCreateNFOsOnSave As Boolean = False
    WriteOnly Property AutoSaveMode As Boolean
        Set(value As Boolean)
            mAutoSaveMode = value
        End Set
    End Property

    Private mStopProcessingBatch As Boolean = False
    Property StopProcessingBatch As Boolean
        Get
            Return mStopProcessingBatch
        End Get
        Set(value As Boolean)
            mStopProcessingBatch = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the combined caption in the form "Artist: Concert" using the last concert title set.
    ''' For example, ArtistName = "Queen" before any ConcertName gives "Queen: ", and a later
    ''' ConcertName = "Live" completes it to "Queen: Live". Setting both in either order ends with
    ''' the same text.
    ''' </summary>
    WriteOnly Property ArtistName As String
        Set(value As String)
            mArtistName = value
            txtArtist.Text = value
            txtConcertName.Text = (mArtistName & ": " & mConcertTitle)
        End Set
    End Property

    ''' <summary>
    ''' Counterpart of ArtistName: stores the title, shows it in txtAlbum and rebuilds the combined
    ''' caption with the current mArtistName.
    ''' </summary>
    WriteOnly Property ConcertName As String
        Set(value As String)
            mConcertTitle = value
            txtAlbum.Text = value
            txtConcertName.Text = (mArtistName & ": " & value)
        End Set
    End Property

    Property CurrentFolderToProcess As DirectoryInfo
        Get
            Return mCurrentFolderToProcess
        End Get
        Set(value As DirectoryInfo)
            ' Marks the form as loading; nothing in this setter resets the flag.
            _IsLoading = True

            mCurrentFolderToProcess = value

            Dim strConcertID As String = ""
            Dim strArtistName As String = ""
            Dim strAlbumName As String = ""
            Dim strYear As String = ""
            Dim strGenre As String = ""

            ' The folder path is appended to the existing caption, so assigning the property twice
            ' shows two bracketed paths.
            Me.Text = Me.Text & " (" & mCurrentFolderToProcess.FullName & ")"

            Dim strDirectoryFilename As String = mCurrentFolderToProcess.Name

            'Try to get the artist name and Title from the directory name 
            'Assume syntax:   'Artist Name: Title [Year].??? 

            Dim strThisAlbumSecondaryType As String = ""

            ' Values parsed from the folder name are only fallbacks. Each is passed as the last
            ' argument of a GetValueFromNFO call below, and that call's result replaces it. The
            ' TMDB id gets an empty fallback.
            GetArtistTitleAndYearFromFileFolderName(strDirectoryFilename, strArtistName, strAlbumName, strYear, strThisAlbumSecondaryType)

            Dim lNFOs As New clsMusicVideoNFOs
            strConcertID = lNFOs.GetValueFromNFO(mCurrentFolderToProcess, "TMDBID", "")
            strArtistName = lNFOs.GetValueFromNFO(mCurrentFolderToProcess, "artist", strArtistName)
            strAlbumName = lNFOs.GetValueFromNFO(mCurrentFolderToProcess, "album", strAlbumName)
            strYear = lNFOs.GetValueFromNFO(mCurrentFolderToProcess, "year", strYear)
            strGenre = lNFOs.GetValueFromNFO(mCurrentFolderToProcess, "genre", strGenre)


            ' An album stored as "Artist: Album" keeps only the part after the first colon. For
            ' example, "Queen: Live at Wembley" becomes " Live at Wembley" before trimming. With
            ' two colons, as in "A: B: C", only " B" survives.
            Dim astrTitleYear As String() = strAlbumName.Split(":")
            If astrTitleYear.Length > 1 Then
                strAlbumName = astrTitleYear(1).Trim
            End If


            ' SaveNFOs writes a tmdbid tag from this value only when it is non-blank.
            mTMDBID = strConcertID
            txtArtist.Text = strArtistName.Trim
            txtAlbum.Text = strAlbumName.Trim

            ' The txtUser boxes hold the values that CheckMandatoryTagsOk validates and SaveNFOs
            ' writes; txtArtist and txtAlbum start with the same text.
            txtUserArtist.Text = strArtistName.Trim
            txtUserAlbum.Text = strAlbumName.Trim
            txtUserYear.Text = strYear.Trim
            txtUserGenre.Text = strGenre.Trim

            ' The combined caption is replaced only when the artist or the album is non-blank.
            ' With both empty, the concatenation is exactly ": " and the previous text stays.
            If (strArtistName.Trim & ": " & strAlbumName.Trim) <> ": " Then
                txtConcertName.Text = strArtistName.Trim & ": " & strAlbumName.Trim
            End If

            ' mArtistName keeps the untrimmed artist. mConcertName copies whatever caption ended
            ' up in txtConcertName, which is the earlier caption when both parts were blank.
            Me.mArtistName = strArtistName
            Me.mConcertName = txtConcertName.Text
            mYear = strYear


        End Set
    End Property

#End Region 'Declarations

#Region "Form Events"

    Private Sub frmMusicVideoScraper2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub



    ''' <summary>
    ''' Unattended save: if artist and album pass the check, it writes the NFO and then the art, and
    ''' closes the form whatever the two results are. If the check fails, the warning box appears
    ''' and the form stays open.
    ''' </summary>
    Private Sub AutoSaveAfterScrape()


        If CheckMandatoryTagsOk() Then

            Dim NFOSaved As Boolean = False
            Dim ArtSaved As Boolean = False



            ' Runs 11 iterations of three DoEvents calls, 33 in all, so queued window messages are
            ' handled before the saves read the controls.
            For i As Integer = 0 To 10 Step 1
                Application.DoEvents()
                Application.DoEvents()
                Application.DoEvents()
            Next

            NFOSaved = SaveNFOs()
            ArtSaved = SaveArtImagesToFile()

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Tells the DevExpress form to be displayed only after its initialization has finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' Walks the folder's files sorted by name and returns the path of the first .nfo that sits
    ''' beside a supported media file with the same base name. It returns "" when no such pair
    ''' exists. For example, with "b.mkv" and "a.mp4" present, "a.nfo" is checked before "b.nfo".
    ''' </summary>
    Private Function GetFirstMediaFilesFFOFile(pDirectory As DirectoryInfo) As String


        Dim Files As IEnumerable(Of FileInfo) = pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)

        For Each Filei As FileInfo In Files

            Application.DoEvents()

            Dim ext As String = Filei.Extension

            ' FileInfo.Extension includes the leading dot and is lowered first, so ".MP4" is
            ' looked up as ".mp4".
            If mSupportedMusicVideoFileTypes.Contains(ext.ToLower) Then
                Dim strNewFFOFilename As String = Path.ChangeExtension(Filei.FullName, ".nfo")

                If System.IO.File.Exists(strNewFFOFilename) Then
                    Return strNewFFOFilename
                End If

            End If

        Next Filei

        Return ""

    End Function



    ''' <summary>
    ''' InitializeComponent must run first because every following statement configures
    ''' designer-created controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        _IsLoading = True
        ' Restores stored form settings through a configuration manager keyed by the application's
        ' product name.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        ConfigManager.ReadFormSettings(Me, False)


        _VideoSCraper = New clsVideoScraper
        _BaseURL = _VideoSCraper.BaseURL

        'galleryControl1

        GalleryControl1.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        ' Covers and performers use 130x200 tiles and fanart a wide 360x200 tile; each gallery
        ' gets a single captioned group.
        GalleryControl1.Gallery.ImageSize = New Size(130, 200)
        GalleryControl1.Gallery.ShowItemText = True

        Dim Group As New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Group.Caption = "Covers"
        GalleryControl1.Gallery.Groups.Add(Group)

        GalleryControl3.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        GalleryControl3.Gallery.ImageSize = New Size(360, 200)
        GalleryControl3.Gallery.ShowItemText = True

        Dim Group1 As New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Group1.Caption = "Fanart"
        GalleryControl3.Gallery.Groups.Add(Group1)

        GalleryControl4.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        GalleryControl4.Gallery.ImageSize = New Size(130, 200)
        GalleryControl4.Gallery.ShowItemText = True

        Dim Group3 As New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Group3.Caption = "Performers"
        GalleryControl4.Gallery.Groups.Add(Group3)


        'galleryControl2
        GalleryControl2.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        GalleryControl2.Gallery.ImageSize = New Size(140, 200)
        ' The selected-art gallery fixes every tile at 140x200 with auto-sizing off, so images of
        ' different sizes line up.
        GalleryControl2.Gallery.FixedImageSize = True
        GalleryControl2.Gallery.ItemAutoSizeMode = DevExpress.XtraBars.Ribbon.Gallery.GalleryItemAutoSizeMode.None
        GalleryControl2.Gallery.ShowItemText = True
        Dim Group2 As New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Group2.Caption = "Selected Art"
        GalleryControl2.Gallery.Groups.Add(Group2)

        'Configure tags listcontrol


        lbxTags.MultiColumn = False
        lbxTags.AllowHtmlDraw = True
        lbxTags.ItemAutoHeight = True
        ' SaveNFOs iterates this DataSource, so the items bound here are exactly the extra tags
        ' that get written.
        lbxTags.DataSource = _MusicVideoDataList

        lbxTags.DisplayMember = "TagName"
        ' The designer's first template must already have at least three rows and a TagValue
        ' element, or these lines throw. Rows 0 to 2 grow with their content, and TagValue wraps
        ' to at most 20 lines.
        lbxTags.Templates(0).Rows(0).AutoHeight = True
        lbxTags.Templates(0).Rows(1).AutoHeight = True
        lbxTags.Templates(0).Rows(2).AutoHeight = True

        lbxTags.Appearance.TextOptions.WordWrap = True
        lbxTags.Templates(0).Elements("TagValue").MaxLineCount = 20


    End Sub

    ''' <summary>
    ''' Wired to MouseUp despite its name. A right click first selects the item under the pointer,
    ''' then stores that item in the Tag of the Edit and Delete menu items, which their click
    ''' handlers read back. If the lookup fails, the empty Catch suppresses both the error and the
    ''' menu.
    ''' </summary>
    Private Sub listBoxControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles lbxTags.MouseUp

        If e.Button = MouseButtons.Right Then
            Try

                lbxTags.SelectedIndex = lbxTags.IndexFromPoint(New Point(e.X, e.Y))

                Dim lbiItem1 As clsListBoxTMDBdata = _MusicVideoDataList.ElementAt(lbxTags.SelectedIndex)

                PopUpMenuEdit.Tag = lbiItem1
                PopUpMenuDelete.Tag = lbiItem1
                PopupMenu1.ShowPopup(Control.MousePosition)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor for the clicked item through the ShowTagEditor event, which
    ''' ShowNFOTagEditor in this class handles. A failed lookup is swallowed silently.
    ''' </summary>
    Private Sub lbxTags_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbxTags.MouseDoubleClick
        Try
            lbxTags.SelectedIndex = lbxTags.IndexFromPoint(New Point(e.X, e.Y))

            Dim pListBoxTMDBdata As clsListBoxTMDBdata = _MusicVideoDataList.ElementAt(lbxTags.SelectedIndex)
            RaiseEvent ShowTagEditor(pListBoxTMDBdata)

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Each call creates a separate non-modal editor, so several can be open at once. Its
    ''' TagCreated is routed to _TagEditor_TagCreated, which appends the new item to the bound list.
    ''' The editor's left edge is placed at the form's horizontal middle: with Left 100 and Width
    ''' 800 it lands at 500, 60 pixels below the form's top.
    ''' </summary>
    Private Sub ShowNFOTagEditor(pListBoxTMDBdata As clsListBoxTMDBdata) Handles Me.ShowTagEditor

        Dim ntEditor As New frmNFOTagEditor(pListBoxTMDBdata)

        AddHandler ntEditor.TagSaved, AddressOf TagEditorTagSaved
        AddHandler ntEditor.TagCreated, AddressOf _TagEditor_TagCreated
        ntEditor.Location = New Size(Me.Left + (Me.Width * 0.5), Me.Top + 60)
        ntEditor.Show()

    End Sub
    Private Sub PopUpMenuEdit_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PopUpMenuEdit.ItemClick
        ' The item comes from the menu item's Tag, set by the right-click handler.
        Dim pListBoxTMDBdata As clsListBoxTMDBdata = e.Item.Tag

        Try

            RaiseEvent ShowTagEditor(pListBoxTMDBdata)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Guarded by Contains, so a Tag whose item has already left the list is ignored.
    ''' </summary>
    Private Sub PopUpMenuDelete_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PopUpMenuDelete.ItemClick
        Dim pListBoxTMDBdata As clsListBoxTMDBdata = e.Item.Tag
        Try

            If _MusicVideoDataList.Contains(pListBoxTMDBdata) Then
                _MusicVideoDataList.Remove(pListBoxTMDBdata)
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Starts a new, empty item whose placeholder TagName is handed to the editor. The finished tag
    ''' returns through TagCreated and is appended.
    ''' </summary>
    Private Sub PopUpMenuAddSimpleTag_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PopUpMenuAddSimpleTag.ItemClick
        Dim pListBoxTMDBdata As New clsListBoxTMDBdata
        pListBoxTMDBdata.TagName = "-creating simple tag-"
        RaiseEvent ShowTagEditor(pListBoxTMDBdata)

    End Sub

    ''' <summary>
    ''' Same pattern as the simple tag, with a performer placeholder name.
    ''' </summary>
    Private Sub PopUpMenuAddArtist_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PopUpMenuAddPerformer.ItemClick
        Dim pListBoxTMDBdata As New clsListBoxTMDBdata
        pListBoxTMDBdata.TagName = "-creating performer tag-"
        RaiseEvent ShowTagEditor(pListBoxTMDBdata)

    End Sub

    ''' <summary>
    ''' Same pattern again; the genre placeholder also sets TagValue to an empty string before the
    ''' editor opens.
    ''' </summary>
    Private Sub PopUpMenuAddGenre_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PopUpMenuAddGenre.ItemClick
        Dim pListBoxTMDBdata As New clsListBoxTMDBdata
        pListBoxTMDBdata.TagName = "-creating genre"
        pListBoxTMDBdata.TagValue = ""
        RaiseEvent ShowTagEditor(pListBoxTMDBdata)

    End Sub

    Private Sub TagEditorTagSaved(pNFOTagSaved As clsListBoxTMDBdata)
    End Sub

    ''' <summary>
    ''' Receives TagCreated from the WithEvents _TagEditor field and, through AddHandler, from
    ''' editors opened by ShowNFOTagEditor. Each created tag is appended at the end of the list.
    ''' </summary>
    Private Sub _TagEditor_TagCreated(NFOTagSaved As clsListBoxTMDBdata) Handles _TagEditor.TagCreated

        _MusicVideoDataList.Add(NFOTagSaved)
    End Sub


    ''' <summary>
    ''' Saves the NFO, then the art; the art save runs even when the NFO save failed. Batch mode
    ''' closes without asking. Otherwise the prompt reports what was saved and, on Yes, closes with
    ''' DialogResult OK when the NFO was written or Cancel when it was not.
    ''' </summary>
    Private Sub btnSaveAll_Click(sender As Object, e As EventArgs) Handles btnSaveAll.Click

        If CheckMandatoryTagsOk() Then

            Dim NFOSaved As Boolean = False
            Dim ArtSaved As Boolean = False

            NFOSaved = SaveNFOs()
            ArtSaved = SaveArtImagesToFile()


            If mScrapingInBatchMode Then
                Me.Close()
            Else
                If NFOSaved Then
                    If ArtSaved Then
                        If XtraMessageBox.Show("Concert NFO file and selected images saved." & vbCrLf & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Me.Close()
                            Me.DialogResult = DialogResult.OK
                        End If
                    Else
                        If XtraMessageBox.Show("Concert NFO file saved." & vbCrLf & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Me.Close()
                            Me.DialogResult = DialogResult.OK

                        End If
                    End If

                Else
                    If XtraMessageBox.Show("Concert NFO files Not saved." & vbCrLf & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Me.Close()
                        Me.DialogResult = DialogResult.Cancel

                    End If
                End If
            End If
        End If
    End Sub
  
    ''' <summary>
    ''' NFO-only variant of Save All: no art is written and no DialogResult is set on closing.
    ''' </summary>
    Private Sub btnSaveNFOs_Click(sender As Object, e As EventArgs) Handles btnSaveNFOs.Click


        Dim NFOSaved As Boolean = False
        If CheckMandatoryTagsOk() Then


            NFOSaved = SaveNFOs()

            If mScrapingInBatchMode Then
                Me.Close()
            Else
                If NFOSaved Then
                    If XtraMessageBox.Show("Concert NFO files saved." & vbCrLf & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Me.Close()
                    End If


                Else
                    If XtraMessageBox.Show("NFOs not saved." & vbCrLf & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Me.Close()
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A single blank field, after trimming, shows the warning and returns False, which stops every
    ''' save path in this form.
    ''' </summary>
    Private Function CheckMandatoryTagsOk() As Boolean

        If Not txtUserArtist.Text.Trim = "" And Not txtUserAlbum.Text.Trim = "" Then
            Return True

        Else
            XtraMessageBox.Show("Mandatory Concert Tags: 'Artist' and 'Concert Name' must contain data", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a flat, ordered clsNFOtag list and writes it with CreateConcertNfoFileNew, then runs
    ''' ProcessMusicDirectoryNew on the same folder with batch mode off. The returned value comes
    ''' from the file creation alone. Any exception, including one from an unset folder, shows a
    ''' message and returns False.
    ''' </summary>
    Private Function SaveNFOs() As Boolean

        Dim NFOSaved As Boolean = False

        Try

            Dim mlstNFOTags As New List(Of clsNFOtag)


#Region "Build NFOTags list"

            ' The four core fields always come first, taken from the user text boxes whether blank
            ' or not.
            mlstNFOTags.Add(New clsNFOtag With {
                                            .TagName = "artist",
                                                                .TagValue = txtUserArtist.Text.Trim})

            mlstNFOTags.Add(New clsNFOtag With {
                                                .TagName = "album",
                                                                    .TagValue = txtUserAlbum.Text.Trim})

            mlstNFOTags.Add(New clsNFOtag With {
                                                .TagName = "year",
                                                                    .TagValue = txtUserYear.Text.Trim})

            mlstNFOTags.Add(New clsNFOtag With {
                                                .TagName = "genre",
                                                                    .TagValue = txtUserGenre.Text.Trim})

            If mTMDBID.Trim <> "" Then
                mlstNFOTags.Add(New clsNFOtag With {
                            .TagName = "tmdbid",
                                                    .TagValue = mTMDBID})
            End If

            ' Iterates the bound DataSource, so the order in the list box is the order of the
            ' extra tags in the file.
            For Each cListBoxTMDBdata As clsListBoxTMDBdata In lbxTags.DataSource

                Dim TagName As String = cListBoxTMDBdata.TagName

                Select Case TagName.ToLower
                    ' A performer becomes a group. An actor entry with CloseTag False opens it,
                    ' then come name and role (from TagValue2) and an optional thumb, and a second
                    ' actor entry whose value is CLOSE_TAG marks its end. Example: performer
                    ' "Brian" with role "Guitar" yields actor, name=Brian, role=Guitar, [thumb],
                    ' actor=CLOSE_TAG.
                    Case "performer"

                        mlstNFOTags.Add(New clsNFOtag With {
                                        .TagName = "actor",
                                        .TagValue = "",
                                        .CloseTag = False})

                        mlstNFOTags.Add(New clsNFOtag With {
                                        .TagName = "name",
                                                            .TagValue = cListBoxTMDBdata.TagValue})

                        mlstNFOTags.Add(New clsNFOtag With {
                                        .TagName = "role",
                                                            .TagValue = cListBoxTMDBdata.TagValue2})



                        ' An empty result means no thumb entry is written for that performer.
                        Dim strArtistImageFile As String = GetImageURLForPerformer(cListBoxTMDBdata.TagValue)

                        If strArtistImageFile <> "" Then
                            mlstNFOTags.Add(New clsNFOtag With {
                                          .TagName = "thumb",
                                                            .TagValue = strArtistImageFile})

                        End If

                        mlstNFOTags.Add(New clsNFOtag With {
                                        .TagName = "actor",
                                                            .TagValue = "CLOSE_TAG",
                                                            .CloseTag = False})

                    Case "title", "tmdbid", "year"
                        'skip these as we have already saved it.  

                    Case Else

                        ' A non-empty TagAttribute replaces the tag name in the output while the
                        ' value stays the same. For example, TagName "studio" with attribute
                        ' "label" is written under "label".
                        If GetString(cListBoxTMDBdata.TagAttribute) = "" Then
                            mlstNFOTags.Add(New clsNFOtag With {
                                                .TagName = TagName,
                                                                    .TagValue = cListBoxTMDBdata.TagValue})
                        Else
                            mlstNFOTags.Add(New clsNFOtag With {
                                            .TagName = cListBoxTMDBdata.TagAttribute,
                                                                .TagValue = cListBoxTMDBdata.TagValue})
                        End If
                End Select
            Next
#End Region 'Build NFOTags list

            'Create new Musicvideo.NFO file in existing Music Video folder
            objNFOs = New clsMusicVideoNFOs

            ' Receives the folder path and the finished list; its Boolean result is what this
            ' method returns.
            NFOSaved = objNFOs.CreateConcertNfoFileNew(mCurrentFolderToProcess.FullName, mlstNFOTags)

            objNFOs.InBatchMode = False
            objNFOs.ProcessMusicDirectoryNew(mCurrentFolderToProcess, False)

            ' objNFOs is a WithEvents field, so setting it to Nothing detaches this form from its
            ' events until the next save.
            objNFOs = Nothing

            Return NFOSaved


        Catch ex As Exception
            XtraMessageBox.Show("Error in Saving Concert.nfo: " & ex.Message)
            Return False
        End Try

    End Function

#End Region 'Form Events


End Class
