' Creates and reports folder-level album art for music folders, one folder per call.
' ExtractAlbumArtFromFile writes folder.jpg from the first embedded front cover it finds, but only
' when neither folder.jpg nor cover.jpg exists. ProcessAlbumArtMediaFilesAsync can call it first.
' It then either reports the embedded art of one file or writes the folder image into every
' supported file, and returns a row of strings. ProcessAlbumDiscArtMediaFilesAsync reports disc
' art in the folder and renames cdart.png to discart.png. The caller sets OnlyCheckForMissingArt
' and CancelProcessing beforehand and reads FolderContainsMediaFiles after a
' ProcessAlbumArtMediaFilesAsync call.
Imports System.IO
Imports System.Threading.Tasks
Imports DevExpress.XtraEditors


Public Class clsAlbumArtFolderProcessor
    ''' <summary>
    ''' A file is supported when its trimmed, lowercased extension appears inside this string as a
    ''' substring, so ".MP3" becomes ".mp3" and matches.
    ''' </summary>
    Private mSupportedsForTagging As String = ".flac .mp3 .wav .wavpack .m4a .mp4 .dsf .ape .aiff .mpc .ogg"
    ''' <summary>
    ''' Holds the full path of the folder most recently processed by either async method, and
    ''' supplies the first column of each result row.
    ''' </summary>
    Private _CurrentFolder As String = ""
    ''' <summary>
    ''' Defaults to check mode. When False, ProcessAlbumArtMediaFilesAsync embeds the folder image
    ''' into files instead of reporting on them.
    ''' </summary>
    Private _OnlyCheckForMissingArt As Boolean = True
    ''' <summary>
    ''' Each method checks this only on entry, so setting it stops the next folder, not the one
    ''' already being processed.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    ''' <summary>
    ''' Reset to False by ProcessAlbumArtMediaFilesAsync only after its cancel and extrafanart
    ''' checks pass, so an early return leaves the previous folder's value.
    ''' </summary>
    Private _FolderContainsMediaFiles As Boolean


#Region "Properties"

    Public WriteOnly Property OnlyCheckForMissingArt As Boolean
        Set(value As Boolean)
            _OnlyCheckForMissingArt = value
        End Set
    End Property

    Public WriteOnly Property CancelProcessing As Boolean
        Set(value As Boolean)
            mCancelProcessing = value
        End Set
    End Property

    ''' <summary>
    ''' Meaningful only after ProcessAlbumArtMediaFilesAsync has run past its early returns for the
    ''' current folder.
    ''' </summary>
    Public ReadOnly Property FolderContainsMediaFiles As Boolean
        Get
            Return _FolderContainsMediaFiles
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns True only when it wrote folder.jpg. Returning Nothing from a Boolean function yields
    ''' False, so a cancelled call or an extrafanart folder reports that no art was created.
    ''' </summary>
    Public Function ExtractAlbumArtFromFile(pDirectory As DirectoryInfo) As Boolean
        If mCancelProcessing = True Then Return Nothing
        If pDirectory.Name = "extrafanart" Then Return Nothing

        ' Captured before any file is written, so the folder's timestamp can be put back after
        ' folder.jpg is added; creating a file changes the directory's last write time.
        Dim _CurrentFolderSaved As DateTime = pDirectory.LastWriteTime

        Dim _CurrentFolderPath As String = pDirectory.FullName
        Dim _AlbumArtExists As Boolean = False
        Dim _AlbumArtCreated As Boolean = False
        ' Either image counts as existing art, and then nothing is extracted.
        _AlbumArtExists = File.Exists(Path.Combine(_CurrentFolderPath, "folder.jpg")) Or File.Exists(Path.Combine(_CurrentFolderPath, "cover.jpg"))
        Try
            If _AlbumArtExists = False Then
                ' Files are visited in name order, so the first file by name that has a front
                ' cover supplies the image.
                For Each fi As System.IO.FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                    If fi.Extension.Trim <> "" AndAlso Me.mSupportedsForTagging.Contains(fi.Extension.Trim.ToLower) Then
                        Try
                            ' A file that fails to open, parse or decode is ignored, and the loop
                            ' moves on to the next file.
                            Using tagFile As TagLib.File = TagLib.File.Create(fi.FullName)
                                If tagFile.Tag.Pictures.Count > 0 Then
                                    For i As Integer = 0 To tagFile.Tag.Pictures.Count - 1
                                        If tagFile.Tag.Pictures(i).Type = TagLib.PictureType.FrontCover Then
                                            ' The tag bytes are decoded and re-encoded as JPEG
                                            ' whatever their stored format, so an embedded PNG
                                            ' cover is written out as JPEG data in folder.jpg.
                                            Using ms As New MemoryStream(tagFile.Tag.Pictures(i).Data.Data)
                                                Using bmp As Image = Image.FromStream(ms)
                                                    bmp.Save(Path.Combine(_CurrentFolderPath, "folder.jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                                                End Using
                                                _AlbumArtCreated = True
                                                ' This leaves only the picture loop; the check after
                                                ' this block then leaves the file loop.
                                                Exit For
                                            End Using
                                        End If
                                    Next
                                End If
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                    If _AlbumArtCreated = True Then Exit For
                Next
            End If
            ' The original timestamp is restored only when a file was actually written.
            If _AlbumArtCreated Then pDirectory.LastWriteTime = _CurrentFolderSaved
        Catch ex As Exception
        End Try
        Return _AlbumArtCreated
    End Function


    ''' <summary>
    ''' Each call yields at most one row, for the first supported file that is read without error.
    ''' It returns Nothing when cancelled, for "extrafanart", or when no row is produced. In check
    ''' mode the row is folder, file, embedded status and folder-image text; in write mode every
    ''' supported file is tagged and the row is folder, file and update result.
    ''' </summary>
    Public Async Function ProcessAlbumArtMediaFilesAsync(pDirectory As DirectoryInfo, pExtractEmbeddedArtIfFileMissing As Boolean) As Task(Of List(Of String))

        ' Records whether art was extracted during this call, so the image text can mark it.
        Dim _ExtractedFolderArt As Boolean = False
        Dim _CurrentFolderPath As String = pDirectory.FullName

        If mCancelProcessing = True Then
            Return Nothing
        End If
        If pDirectory.Name = "extrafanart" Then Return Nothing

        Dim _ImageText As String = ""
        _FolderContainsMediaFiles = False
        Dim _AlbumArtExists As Boolean = False
        _AlbumArtExists = File.Exists(Path.Combine(_CurrentFolderPath, "folder.jpg")) Or File.Exists(Path.Combine(_CurrentFolderPath, "cover.jpg"))

        ' Extraction runs only when the caller asks for it and neither folder.jpg nor cover.jpg
        ' exists.
        If pExtractEmbeddedArtIfFileMissing = True And _AlbumArtExists = False Then
            _AlbumArtExists = ExtractAlbumArtFromFile(pDirectory)
            If _AlbumArtExists = True Then _ExtractedFolderArt = True
        End If
        ' folder.jpg takes precedence over cover.jpg. The text is height then width, so an image
        ' 500 pixels high and 600 wide gives "500x600".
        If _AlbumArtExists Then
            If File.Exists(Path.Combine(_CurrentFolderPath, "folder.jpg")) Then
                Using img As Image = Image.FromFile(Path.Combine(_CurrentFolderPath, "folder.jpg"))
                    _ImageText = img.Height.ToString & "x" & img.Width.ToString
                End Using
            Else
                Using img As Image = Image.FromFile(Path.Combine(_CurrentFolderPath, "cover.jpg"))
                    _ImageText = img.Height.ToString & "x" & img.Width.ToString
                End Using
            End If
            If _ExtractedFolderArt = True Then _ImageText += " (extracted now)"
            ' Pumps pending window messages so the UI keeps responding between folders.
            Application.DoEvents()
        Else
            _ImageText = "No Cover File"
        End If

        _CurrentFolder = pDirectory.FullName
        Dim ImageText As String = ""
        Dim _WriteResult As List(Of String) = Nothing

        ' Files are visited in the order OrderByNatural gives their names; in check mode this
        ' decides which file is reported.
        For Each fi As System.IO.FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
            If fi.Extension.Trim <> "" AndAlso mSupportedsForTagging.Contains(fi.Extension.Trim.ToLower) = True Then
                _FolderContainsMediaFiles = True
                Dim _embeddedExists As Boolean = False
                ImageText = ""

                Dim nextFile As String = fi.FullName
                ' In check mode the method returns at the first file read without error. A file
                ' that throws shows a message box, and the loop tries the next file.
                If _OnlyCheckForMissingArt = True Then
                    Try
                        Using tagFile As TagLib.File = TagLib.File.Create(nextFile)
                            If tagFile.Tag.Pictures.Count > 0 Then
                                ' Only the first FrontCover picture counts; a file that has only
                                ' other picture types is reported as "No".
                                For i As Integer = 0 To tagFile.Tag.Pictures.Count - 1
                                    If tagFile.Tag.Pictures(i).Type = TagLib.PictureType.FrontCover Then
                                        _embeddedExists = True
                                        Using ms As New MemoryStream(tagFile.Tag.Pictures(i).Data.Data)
                                            Using bmp As Image = Image.FromStream(ms)
                                                ImageText = bmp.Height.ToString & "x" & bmp.Width.ToString
                                            End Using
                                        End Using
                                        Exit For
                                    End If
                                Next
                            Else
                                _embeddedExists = False
                            End If
                        End Using

                        ''Await files in order when _OnlyCheckForMissingArt = True
                        Try
                            Dim _ResultList As New List(Of String)
                            _ResultList.Add(_CurrentFolder)
                            _ResultList.Add(nextFile)
                            If _embeddedExists = True Then
                                _ResultList.Add("Embedded (" & ImageText & ")")
                            Else
                                _ResultList.Add("No")
                            End If
                            _ResultList.Add(_ImageText)
                            ' Awaiting the delay yields to the caller's context before the row is
                            ' returned.
                            Await Task.Delay(10)
                            Return _ResultList
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        Try
                            XtraMessageBox.Show("Error: Getting Album Art failed File: " & nextFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Catch ex2 As Exception
                        End Try
                    End Try

                ElseIf _AlbumArtExists = True Then
                    Try
                        Dim _albumResult As String = ""
                        Using tagFile As TagLib.File = TagLib.File.Create(nextFile)
                            If File.Exists(Path.Combine(_CurrentFolderPath, "folder.jpg")) Then
                                ' Replaces every existing picture in the tag with the single image
                                ' loaded from the folder file.
                                tagFile.Tag.Pictures = {New TagLib.Picture(Path.Combine(_CurrentFolderPath, "folder.jpg"))}
                                _albumResult = "Updated (folder.jpg)"
                            Else
                                tagFile.Tag.Pictures = {New TagLib.Picture(Path.Combine(_CurrentFolderPath, "cover.jpg"))}
                                _albumResult = "Updated (cover.jpg)"
                            End If
                            ' Index 0 is the picture just assigned, marked as the front cover with
                            ' a JPEG MIME type before saving.
                            tagFile.Tag.Pictures(0).Type = TagLib.PictureType.FrontCover
                            tagFile.Tag.Pictures(0).MimeType = System.Net.Mime.MediaTypeNames.Image.Jpeg
                            tagFile.Save()
                        End Using

                        ''Await files in order
                        Try
                            Dim _ResultList As New List(Of String)
                            _ResultList.Add(_CurrentFolder)
                            _ResultList.Add(nextFile)
                            _ResultList.Add(_albumResult)
                            Await Task.Delay(10)
                            ' Only the first successfully tagged file's row is kept. Later files
                            ' are still tagged but produce no row.
                            If _WriteResult Is Nothing Then _WriteResult = _ResultList
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        Try
                            XtraMessageBox.Show("Error: Tagging Album Art failed" & vbCrLf & "File: " & nextFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Catch ex2 As Exception
                        End Try
                    End Try
                End If
            End If
        Next

        ''Await files in order
        Await Task.Delay(10)
        ' Nothing when no file was tagged, when every file failed in check mode, or when the
        ' folder has no supported files.
        Return _WriteResult
    End Function

    ''' <summary>
    ''' Returns a row of folder path, "Exists" or "Missing", and the disc-art file found with any
    ''' rename outcome. Returns Nothing when cancelled or for an extrafanart folder.
    ''' </summary>
    Public Async Function ProcessAlbumDiscArtMediaFilesAsync(pDirectory As DirectoryInfo) As Task(Of List(Of String))
        Dim _CurrentFolderPath As String = pDirectory.FullName
        If mCancelProcessing = True Then
            Return Nothing
        End If
        If pDirectory.Name = "extrafanart" Then Return Nothing
        Dim _AlbumArtExists As Boolean = False
        ' Computed before any rename, so a folder holding only cdart.png is reported as "Exists".
        _AlbumArtExists = File.Exists(Path.Combine(_CurrentFolderPath, "discart.png")) Or File.Exists(Path.Combine(_CurrentFolderPath, "discart.jpg")) Or File.Exists(Path.Combine(_CurrentFolderPath, "cdart.png"))
        Dim _FileFound As String = ""
        ' Precedence is discart.png, then discart.jpg, then cdart.png. For example, a folder with
        ' discart.jpg and cdart.png reports "discart.jpg" and leaves cdart.png untouched.
        If File.Exists(Path.Combine(_CurrentFolderPath, "discart.png")) = True Then
            _FileFound = "discart.png"
        ElseIf File.Exists(Path.Combine(_CurrentFolderPath, "discart.jpg")) = True Then
            _FileFound = "discart.jpg"
        Else
            If File.Exists(Path.Combine(_CurrentFolderPath, "cdart.png")) = True Then
                _FileFound = "cdart.png" & " renamed"
                Try
                    ' This is reached only when neither discart.png nor discart.jpg exists.
                    ' RenameFile takes a bare new name, so the file stays in the same folder.
                    FileIO.FileSystem.RenameFile(Path.Combine(_CurrentFolderPath, "cdart.png"), "discart.png")
                Catch ex As Exception
                    ' A failed rename is recorded in the row text rather than raised.
                    _FileFound = "cdart.png" & " not renamed"
                End Try
            Else
                _FileFound = ""
            End If
        End If

        _CurrentFolder = pDirectory.FullName
        Try
            Dim _ResultList As New List(Of String)
            _ResultList.Add(_CurrentFolder)
            If _AlbumArtExists = True Then
                _ResultList.Add("Exists")
            Else
                _ResultList.Add("Missing")
            End If
            _ResultList.Add(_FileFound)

            ''Await files in order
            Await Task.Delay(2)
            Return _ResultList

        Catch ex As Exception
        End Try
        ' Reached only if building the row throws.
        Return Nothing
    End Function

End Class
