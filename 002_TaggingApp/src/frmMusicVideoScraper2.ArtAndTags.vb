' Handles the art and tag side of the scraper form. Candidate posters, fanart and performer
' pictures sit in GalleryControl1, GalleryControl3 and GalleryControl4. A double-click moves a
' copy into GalleryControl2, the selection gallery, and sends any item of the same kind already
' there back to its own gallery. Saving writes each selected image into mCurrentFolderToProcess as
' folder.jpg, fanart.jpg or a file under ".actors", so that folder must be set before any save.
' Tags from an NFO file or a TMDb movie go into _MusicVideoDataList, which is bound to lbxTags,
' and the artist and album boxes keep txtConcertName in step.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports TaggingApp.IsolatedStorage
Imports System.Drawing.Imaging

Imports System.IO.Path


Partial Public Class frmMusicVideoScraper2
    Inherits DevExpress.XtraEditors.XtraForm

#Region "File/Image Loading and Saving"

    ''' <summary>
    ''' Writes every item in the selection gallery through SaveGalleryImagerToFile, collecting one
    ''' result per item written.
    ''' </summary>
    Private Function SaveArtImagesToFile() As Boolean
        Dim lvr As Boolean = False
        Dim lvResults As New List(Of Boolean)

        Try
            ' Loop for all gallery items  
            For Each lvItem As GalleryItem In GalleryControl2.Gallery.Groups(0).Items
                ' Items loaded from disk by FindArtFromInFolder have captions "folder.jpg" or
                ' "fanart.jpg", so this test leaves images that already exist in the folder out of
                ' the save.
                If lvItem.Caption.Contains(".jpg") = False Then 'do not save files already saved
                    lvr = SaveGalleryImagerToFile(lvItem)
                    lvResults.Add(lvr)
                End If

            Next
            ' The value returned is True only if every item written succeeded. If no item needed
            ' writing, it is False.
            Return lvResults.Count > 0 AndAlso Not lvResults.Contains(False)
        Catch ex As Exception
            XtraMessageBox.Show("Error in Saving Concert Art to file: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up the Tag (the image URL) of the first item whose caption equals pName. The selection
    ''' gallery is searched first, then the performers gallery. Returns an empty string when nothing
    ''' matches or on error.
    ''' </summary>
    Private Function GetImageURLForPerformer(pName As String) As String
        Try
            ' Loop for all gallery items   
            For Each lvItem As GalleryItem In GalleryControl2.Gallery.Groups(0).Items
                If lvItem.Caption = pName Then
                    Return lvItem.Tag
                End If
            Next
            For Each lvItem As GalleryItem In GalleryControl4.Gallery.Groups(0).Items
                If lvItem.Caption = pName Then
                    Return lvItem.Tag
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetImageURLForPerformer: " & ex.Message)
            Return ""
        End Try
        Return ""
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Sets mStopProcessingBatch, closes the form and leaves Cancel as the dialog result.
    ''' </summary>
    Private Sub btnCancelBatchProcessing_Click(sender As Object, e As EventArgs) Handles btnCancelBatchProcessing.Click
        mStopProcessingBatch = True
        Me.Close()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Adds folder.jpg and fanart.jpg from pDirectory to the selection gallery when they exist. The
    ''' caption is the file name, the description gives the pixel size, and the Tag holds the full
    ''' path.
    ''' </summary>
    Private Sub FindArtFromInFolder(pDirectory As DirectoryInfo)
        Dim lvFileName As String

        Try

            lvFileName = Path.Combine(pDirectory.FullName, "folder.jpg")
            If File.Exists(lvFileName) Then
                ' The bitmap is copied and the loaded image disposed, which releases the file
                ' handle. SaveGalleryImagerToFile can then delete and overwrite the same
                ' folder.jpg.
                Using lvMS As Image = Image.FromFile(lvFileName)
                    Dim lvAlbumArtImage As New GalleryItem(New Bitmap(lvMS), "folder.jpg", "File (" & lvMS.Width & "x" & lvMS.Height & ")")
                    lvAlbumArtImage.Tag = lvFileName
                    GalleryControl2.Gallery.Groups(0).Items.Add(lvAlbumArtImage)

                End Using
            End If

        Catch ex As Exception

        End Try

        ' Has its own Try block, so a failure reading folder.jpg does not stop fanart.jpg from
        ' loading.
        Try

            lvFileName = Path.Combine(pDirectory.FullName, "fanart.jpg")
            If File.Exists(lvFileName) Then
                Using lvMS As Image = Image.FromFile(lvFileName)
                    Dim lvAlbumArtImage As New GalleryItem(New Bitmap(lvMS), "fanart.jpg", "File (" & lvMS.Width & "x" & lvMS.Height & ")")
                    lvAlbumArtImage.Tag = lvFileName
                    GalleryControl2.Gallery.Groups(0).Items.Add(lvAlbumArtImage)
                End Using
            End If

        Catch ex As Exception
            'Error sometimes thrown when checking paths if NAS drive is not available
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Appends the TMDb id, runtime, rating, plot and poster URL of the chosen movie as name/value
    ''' rows in _MusicVideoDataList, then redraws lbxTags.
    ''' </summary>
    Private Sub LoadMetaDatForSelectedRelease(pSelectedRelease As TMDbLib.Objects.Movies.Movie)

        Dim lvNewTagData As New clsListBoxTMDBdata

        lvNewTagData.TagName = "TMDBID"
        lvNewTagData.TagValue = pSelectedRelease.Id
        _MusicVideoDataList.Add(lvNewTagData)

        ' Runtime is nullable, so its row is added only when TMDb supplied a value.
        If pSelectedRelease.Runtime.HasValue Then
            lvNewTagData = New clsListBoxTMDBdata
            lvNewTagData.TagName = "runtime"
            lvNewTagData.TagValue = pSelectedRelease.Runtime.Value
            _MusicVideoDataList.Add(lvNewTagData)
        End If

        lvNewTagData = New clsListBoxTMDBdata
        lvNewTagData.TagName = "rating"
        lvNewTagData.TagValue = pSelectedRelease.VoteAverage
        _MusicVideoDataList.Add(lvNewTagData)

        lvNewTagData = New clsListBoxTMDBdata
        lvNewTagData.TagName = "plot"
        lvNewTagData.TagValue = pSelectedRelease.Overview
        _MusicVideoDataList.Add(lvNewTagData)

        lvNewTagData = New clsListBoxTMDBdata
        lvNewTagData.TagName = "poster"
        ' The poster URL is _BaseURL joined to the relative PosterPath. If PosterPath is Nothing,
        ' VB's & treats it as empty and the row holds only _BaseURL.
        lvNewTagData.TagValue = _BaseURL & pSelectedRelease.PosterPath
        _MusicVideoDataList.Add(lvNewTagData)

        lbxTags.Refresh()

    End Sub


#Region "Gallery Manipulation"

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        GalleryControl2.Gallery.Groups(0).Items.Clear()
    End Sub

    Private Sub btnRemoveSelected_Click(sender As Object, e As EventArgs)
        ' Iterates a ToList snapshot so that items can be removed from the live collection without
        ' breaking the enumeration.
        For Each lvItem As GalleryItem In GalleryControl2.Gallery.Groups(0).Items.Cast(Of GalleryItem)().ToList()
            If lvItem.Checked Then
                GalleryControl2.Gallery.Groups(0).Items.Remove(lvItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets _SelectedTab by a substring of the page caption, tested in the order Posters, Fanart,
    ''' Performers. A caption that matches none of them leaves the previous value.
    ''' </summary>
    Private Sub TabPane1_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs) Handles TabPane1.SelectedPageChanged
        If e.Page.Caption.Contains("Posters") Then
            _SelectedTab = "Posters"
        ElseIf e.Page.Caption.Contains("Fanart") Then
            _SelectedTab = "Fanart"
        ElseIf e.Page.Caption.Contains("Performers") Then
            _SelectedTab = "Performers"
        End If

    End Sub

    ''' <summary>
    ''' The group caption of the clicked item decides its kind. The item is cloned, inserted where
    ''' any selected item of the same kind stood, then removed from its source group so it cannot be
    ''' picked twice.
    ''' </summary>
    Private Sub GalleryControlClient1_MouseDoubleClick(sender As Object, e As GalleryItemClickEventArgs) Handles GalleryControl1.ItemDoubleClick, GalleryControl3.ItemDoubleClick, GalleryControl4.ItemDoubleClick

        Dim lvURl As String = e.Item.Tag

        Try
            Dim lvInsertIndex As Integer = 0

            Dim lvSizeString As String = e.Item.ImageOptions.Image.Size.Height.ToString & "x" & e.Item.ImageOptions.Image.Size.Width.ToString

            If e.Item.GalleryGroup.Caption = "Covers" Then
                Dim lvClonedItem As GalleryItem = e.Item.Clone()
                ' The clone must be inserted only after this call, because the call may remove an
                ' item from GalleryControl2 and so shift the indexes.
                lvInsertIndex = CheckIfArtTypeAndRemoveIfAlreadySelected(lvClonedItem.Caption)
                GalleryControl2.Gallery.Groups(0).Items.Insert(lvInsertIndex, lvClonedItem)
                e.Item.GalleryGroup.Items.Remove(e.Item)

            ElseIf e.Item.GalleryGroup.Caption = "Fanart" Then
                Dim lvClonedItem As GalleryItem = e.Item.Clone()
                lvInsertIndex = CheckIfArtTypeAndRemoveIfAlreadySelected(lvClonedItem.Caption)
                GalleryControl2.Gallery.Groups(0).Items.Insert(lvInsertIndex, lvClonedItem)
                e.Item.GalleryGroup.Items.Remove(e.Item)

            ElseIf e.Item.GalleryGroup.Caption = "Performers" Then
                Dim lvClonedItem As GalleryItem = e.Item.Clone()
                lvInsertIndex = CheckIfArtTypeAndRemoveIfAlreadySelected(lvClonedItem.Caption)
                GalleryControl2.Gallery.Groups(0).Items.Insert(lvInsertIndex, lvClonedItem)
                e.Item.GalleryGroup.Items.Remove(e.Item)
            End If


        Catch ex As Exception
            XtraMessageBox.Show("Error in Saving Art to the album folder: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the position in the selection gallery at which a new item named pName should go. If
    ''' an item of the same kind is already selected, a clone of it is moved back to its source
    ''' gallery and its old index is returned. Otherwise the item count is returned, which appends
    ''' the new item.
    ''' </summary>
    Private Function CheckIfArtTypeAndRemoveIfAlreadySelected(pName As String) As Integer

        Dim lvIndex As Integer = 0

        Try

            For Each lvItem As GalleryItem In GalleryControl2.Gallery.Groups(0).Items
                ' "folder.jpg" and "Poster" count as the same kind, as do "fanart.jpg" and
                ' "Fanart". Any other name is treated as a performer and matches only an identical
                ' caption.
                If pName = "folder.jpg" Or pName = "Poster" Then
                    If lvItem.Caption = "folder.jpg" Or lvItem.Caption = "Poster" Then

                        Dim lvNewItem As GalleryItem = lvItem.Clone()
                        GalleryControl2.Gallery.Groups(0).Items.Remove(lvItem)
                        GalleryControl1.Gallery.Groups(0).Items.Add(lvNewItem)
                        ' Returning straight after Remove means the For Each never continues over
                        ' the changed collection. Example: with [folder.jpg, fanart.jpg, Performer
                        ' A], a "Fanart" pick moves fanart.jpg to GalleryControl3 and returns 1.
                        Return lvIndex
                    End If

                ElseIf pName = "fanart.jpg" Or pName = "Fanart" Then
                    If lvItem.Caption = "fanart.jpg" Or lvItem.Caption = "Fanart" Then
                        Dim lvNewItem As GalleryItem = lvItem.Clone()
                        GalleryControl2.Gallery.Groups(0).Items.Remove(lvItem)
                        GalleryControl3.Gallery.Groups(0).Items.Add(lvNewItem)
                        Return lvIndex
                    End If

                ElseIf pName = lvItem.Caption Then
                    Dim lvNewItem As GalleryItem = lvItem.Clone()
                    GalleryControl2.Gallery.Groups(0).Items.Remove(lvItem)
                    GalleryControl4.Gallery.Groups(0).Items.Add(lvNewItem)
                    Return lvIndex

                End If

                lvIndex += 1
            Next
        Catch ex As Exception

        End Try
        ' Reached when nothing matched, so lvIndex equals the item count. An exception also lands
        ' here, with the index reached at the moment of failure.
        Return lvIndex
    End Function


    ''' <summary>
    ''' Returns the Tag (download URL) of the selected item captioned with the performer's name, or
    ''' an empty string if that performer has no selected thumbnail.
    ''' </summary>
    Private Function CheckIfArtistThumbIsAlreadySelected(pPerformerName As String) As String
        For Each lvItem As GalleryItem In GalleryControl2.Gallery.Groups(0).Items
            If pPerformerName = lvItem.Caption Then
                Return lvItem.Tag ' Return the URL to download the image from
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Chooses the target file from the caption. Poster kinds go to folder.jpg and fanart kinds to
    ''' fanart.jpg, both in the media folder. Anything else goes to ".actors\&lt;name&gt;.jpg". Any
    ''' existing file is deleted, then the image is saved as JPEG. Each branch reports its own error
    ''' and returns False.
    ''' </summary>
    Private Function SaveGalleryImagerToFile(pGCI As GalleryItem) As Boolean
        Dim lvMediaFolder As String

        lvMediaFolder = mCurrentFolderToProcess.FullName

        If pGCI.Caption = "folder.jpg" Or pGCI.Caption = "Poster" Then
            Try
                If File.Exists(Path.Combine(lvMediaFolder, "folder.jpg")) Then
                    File.Delete(Path.Combine(lvMediaFolder, "folder.jpg"))
                End If
                pGCI.ImageOptions.Image.Save(Path.Combine(lvMediaFolder, "folder.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                Return True

            Catch ex As Exception
                XtraMessageBox.Show("Error saving file: " & Path.Combine(lvMediaFolder, "folder.jpg") & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        ElseIf pGCI.Caption = "fanart.jpg" Or pGCI.Caption = "Fanart" Then
            Try
                If File.Exists(Path.Combine(lvMediaFolder, "fanart.jpg")) Then
                    File.Delete(Path.Combine(lvMediaFolder, "fanart.jpg"))
                End If
                pGCI.ImageOptions.Image.Save(Path.Combine(lvMediaFolder, "fanart.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                Return True

            Catch ex As Exception
                XtraMessageBox.Show("Error saving file: " & Path.Combine(lvMediaFolder, "fanart.jpg") & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Else
            ' Example: the caption "Performer A: Live?" becomes "Performer_A:_Live?" and then
            ' "Performer_A_Live", which is saved as Performer_A_Live.jpg.
            Dim lvFileName As String = RemoveIllegalCharacters(pGCI.Caption.Replace(" ", "_"))
            Dim lvPerformerImagePath As String = Path.Combine(lvMediaFolder, ".actors")
            Try
                ' The directory is created only when no file or directory of that name exists. If
                ' a plain file named ".actors" exists, creation is skipped and the save below
                ' fails into the Catch.
                If Not (File.Exists(lvPerformerImagePath) OrElse Directory.Exists(lvPerformerImagePath)) Then
                    Directory.CreateDirectory(lvPerformerImagePath)
                End If
                If File.Exists(Path.Combine(lvPerformerImagePath, lvFileName & ".jpg")) Then
                    File.Delete(Path.Combine(lvPerformerImagePath, lvFileName & ".jpg"))
                End If
                pGCI.ImageOptions.Image.Save(Path.Combine(lvPerformerImagePath, lvFileName & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                Return True
            Catch ex As Exception
                XtraMessageBox.Show("Error saving file: " & Path.Combine(lvPerformerImagePath, lvFileName & ".jpg") & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

        End If
    End Function

    ''' <summary>
    ''' Strips the characters Windows forbids in file names and turns a double quote into a single
    ''' quote, so 'Say "Hi"' becomes "Say 'Hi'".
    ''' </summary>
    Private Function RemoveIllegalCharacters(pInput As String) As String
        Return pInput.Replace("<", "").Replace(">", "").Replace(":", "").Replace("/", "").Replace("\", "").Replace("|", "").Replace("?", "").Replace("*", "").Replace("""", "'")
    End Function


#End Region

#Region "Event Handlers"
    Private Sub ListBoxControl1_MeasureItem(sender As Object, e As System.Windows.Forms.MeasureItemEventArgs) Handles lbxTags.MeasureItem

    End Sub

    ''' <summary>
    ''' Reads tags from pFileName and binds the list of rows to lbxTags. Found artist, album, year
    ''' and genre values go to the text boxes, and mTMDBID is taken from the first "tmdbid" row.
    ''' Returns False when the reader gives Nothing or an error is shown.
    ''' </summary>
    Private Function LoadNFOTags(pFileName As String) As Boolean

        Dim lvText As String

        Try

            _NFOFileMusicDataSource = New List(Of clsListBoxTMDBdata)

            Dim lvTagsFound As New List(Of clsNFOtag)

            Dim lvNFOs As New clsMusicVideoNFOs
            _NFOFileMusicDataSource = lvNFOs.GetTagsFromConcertNFO(pFileName, lvTagsFound)

            If _NFOFileMusicDataSource Is Nothing Then
                Return False
            End If

            ' From here on both fields refer to the same list, so rows added later by
            ' LoadMetaDatForSelectedRelease also appear in the bound lbxTags.
            _MusicVideoDataList = _NFOFileMusicDataSource 'used for adding to concert.nfo file


            lbxTags.DataSource = _MusicVideoDataList
            lbxTags.DisplayMember = "TagName"

            Dim lvTag As String


            For Each lvTagFound As clsNFOtag In lvTagsFound

                lvTag = lvTagFound.TagName.ToLower

                Select Case lvTag
                    Case "artist"

                        mArtistName = lvTagFound.TagValue.Trim
                        txtUserArtist.Text = mArtistName
                        txtArtist.Text = mArtistName


                    Case "album"

                        ' Keeps the text after the first colon. Example: "Artist: Live at Hall"
                        ' gives "Live at Hall", while "A: B: C" gives only "B".
                        Dim lvStringArray() As String = lvTagFound.TagValue.Split(":")
                        If lvStringArray.Length > 1 Then
                            txtUserAlbum.Text = lvStringArray(1).Trim
                            txtAlbum.Text = lvStringArray(1).Trim
                        Else
                            txtUserAlbum.Text = lvTagFound.TagValue
                            txtAlbum.Text = lvTagFound.TagValue
                        End If

                        ' Uses mArtistName, so the concert name holds the correct artist only if
                        ' the artist tag came before the album tag. This line also overrides the
                        ' value that the txtAlbum TextChanged handler wrote a moment earlier.
                        txtConcertName.Text = mArtistName & ": " & txtUserAlbum.Text
                    Case "year"

                        txtUserYear.Text = lvTagFound.TagValue
                    Case "genre"
                        txtUserGenre.Text = lvTagFound.TagValue

                End Select
            Next

            ' Only the first tmdbid row is used; Exit For ends the loop once it is found.
            For Each lvItem As clsListBoxTMDBdata In lbxTags.DataSource

                lvTag = lvItem.TagName.ToLower

                Select Case lvTag

                    Case "tmdbid"

                        mTMDBID = lvItem.TagValue

                        Exit For

                End Select
            Next


            Dim lvFi As New FileInfo(pFileName)
            ' The name test ignores case, so any casing of concert.nfo shows the fixed label
            ' "Concert.nfo".
            If lvFi.Name.ToLower = "concert.nfo" Then
                lvText = "Concert Tags (existing 'Concert.nfo' file):"
            Else
                lvText = "Concert Tags (existing '" & lvFi.Name & "' file):"
            End If
            GroupBox1.Text = lvText
            lbxTags.Refresh()

            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error Loading concert.nfo file. Cannot display current nfo tags" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Keeps txtConcertName as "artist: album" with both parts trimmed. Example: " X " and "Y" give
    ''' "X: Y".
    ''' </summary>
    Private Sub txtArtist_TextChanged(sender As Object, e As EventArgs) Handles txtArtist.TextChanged
        txtConcertName.Text = txtArtist.Text.Trim & ": " & txtAlbum.Text.Trim
    End Sub

    Private Sub txtAlbum_TextChanged(sender As Object, e As EventArgs) Handles txtAlbum.TextChanged
        txtConcertName.Text = txtArtist.Text.Trim & ": " & txtAlbum.Text.Trim

    End Sub


    Private Sub AddMediaFilesToListview()


    End Sub


    ''' <summary>
    ''' Writes the form's settings through ConfigManager and persists them, then drops the NFO and
    ''' scraper references held by the form.
    ''' </summary>
    Private Sub frmMusicVideoScraper2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
        objNFOs = Nothing
        _VideoSCraper = Nothing
    End Sub

    Private Sub btnSaveArtOnly_Click(sender As Object, e As EventArgs) Handles btnSaveArtOnly.Click
        Dim lvSaveSuccess As Boolean = False

        lvSaveSuccess = SaveArtImagesToFile()
        ' In batch mode the form closes whatever the save result was, so no prompt interrupts the
        ' batch.
        If mScrapingInBatchMode = True Then
            Me.Close()
        Else
            If lvSaveSuccess Then
                If XtraMessageBox.Show("Selected Art saved." & vbNewLine & "Do you want to exit this dialog?", "Exit Dialog?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = vbYes Then
                    Me.Close()
                    Me.DialogResult = DialogResult.OK
                End If
            Else
                XtraMessageBox.Show("Selected Art NOT saved.")
            End If
        End If

    End Sub


#End Region

    Private Sub lbxTags_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxTags.SelectedIndexChanged

    End Sub

#Region "FORM  LOAD  AND  SAVE"

    ''' <summary>
    ''' The initial data is awaited inside Shown, so the form is already visible while it loads.
    ''' </summary>
    Private Async Sub frmMusicVideoScraper2_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim lvOK = Await GetInitialData()

    End Sub


#End Region

End Class
