Imports System.IO

''' <summary>
''' Cover-art check of one album folder for the batch screen: for every audio file, whether a front
''' cover is embedded and at what size, and which folder image (folder.jpg, else cover.jpg) the
''' folder holds. Missing folder art can first be extracted from the tracks. Each file's row is
''' announced through RowProcessed as soon as it is known.
''' </summary>
Public Class BatchAlbumArtInfoProcessor
    Public Shared Event RowProcessed(pInfo As List(Of String))

    Private ReadOnly mSupportedsForTagging As String = ".flac .mp3 .wav .wavpack .m4a .mp4 .dsf .ape .aiff .mpc .ogg"
    Private ReadOnly _Directory As DirectoryInfo
    Private _AudioFiles As New List(Of FileInfo)
    Private _Reports As List(Of AlbumArtProcessingInfo)

    Public Sub New(pDirectory As DirectoryInfo)
        _Directory = pDirectory
    End Sub

    Public Async Function InitializeAudioFiles() As Task
        _AudioFiles = Await Task.Run(Function() _Directory.GetFiles("*.*").
                                         Where(Function(f) f.Extension <> "" AndAlso mSupportedsForTagging.Contains(f.Extension.ToLower)).
                                         OrderBy(Function(f) f.Name, StringComparer.OrdinalIgnoreCase).ToList)
    End Function

    ''' <summary>
    ''' Builds the report; pProcessFresh = False keeps a report already built by this instance.
    ''' </summary>
    Public Async Function ProcessArt(pProcessFresh As Boolean, pExtractEmbeddedArtIfFileMissing As Boolean) As Task
        If _Reports IsNot Nothing AndAlso Not pProcessFresh Then Return
        _Reports = New List(Of AlbumArtProcessingInfo)
        If _AudioFiles.Count = 0 OrElse _Directory.Name = "extrafanart" Then Return

        Dim lFolderImage As String = Await Task.Run(Function() GetFolderImageText(pExtractEmbeddedArtIfFileMissing))

        For Each lFile In _AudioFiles
            Dim lReport As New AlbumArtProcessingInfo With {.Folder = _Directory.FullName, .FileName = lFile.FullName,
                                                          .Embedded = "No", .FolderImage = lFolderImage}
            Try
                Using lTagFile As TagLib.File = TagLib.File.Create(lFile.FullName)
                    For Each lPicture In lTagFile.Tag.Pictures
                        If lPicture.Type = TagLib.PictureType.FrontCover Then
                            Using ms As New MemoryStream(lPicture.Data.Data)
                                Using bmp As Image = Image.FromStream(ms)
                                    lReport.Embedded = "Embedded (" & bmp.Height & "x" & bmp.Width & ")"
                                End Using
                            End Using
                            Exit For
                        End If
                    Next
                End Using
            Catch ex As Exception
                lReport.Embedded = "Error: " & ex.Message
            End Try
            _Reports.Add(lReport)
            RaiseEvent RowProcessed(lReport.ToRow)
        Next
    End Function

    Public Function CreateAlbumArtProcessingInfo() As List(Of AlbumArtProcessingInfo)
        Return If(_Reports, New List(Of AlbumArtProcessingInfo))
    End Function

    ''' <summary>"600x500" (height first) for the folder image, or "No Cover File".</summary>
    Private Function GetFolderImageText(pExtractEmbeddedArtIfFileMissing As Boolean) As String
        Dim lFolderJpg As String = Path.Combine(_Directory.FullName, "folder.jpg")
        Dim lCoverJpg As String = Path.Combine(_Directory.FullName, "cover.jpg")
        Dim lExtracted As Boolean = False
        If Not File.Exists(lFolderJpg) AndAlso Not File.Exists(lCoverJpg) AndAlso pExtractEmbeddedArtIfFileMissing Then
            lExtracted = New clsAlbumArtFolderProcessor().ExtractAlbumArtFromFile(_Directory)
        End If
        Dim lImageFile As String = If(File.Exists(lFolderJpg), lFolderJpg, lCoverJpg)
        If Not File.Exists(lImageFile) Then Return "No Cover File"
        Try
            Using img As Image = Image.FromFile(lImageFile)
                Return img.Height & "x" & img.Width & If(lExtracted, " (extracted now)", "")
            End Using
        Catch ex As Exception
            Return "Unreadable: " & Path.GetFileName(lImageFile)
        End Try
    End Function
End Class
