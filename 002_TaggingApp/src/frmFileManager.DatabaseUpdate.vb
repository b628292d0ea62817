Option Compare Text

Imports MMHDatabase

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Rewrites the album record of a changed folder (found by its ID) and replaces its tracks, so
    ''' the reload after a refresh shows the folder as it is now.
    ''' </summary>
    Private Sub UpdateAlbumInDatabase(pFolderInfo As clsMediaFolderInfo)
        Try
            Using lDB As New MediaContext
                Dim lAlbum As Album = lDB.Albums.SingleOrDefault(Function(a) a.AlbumId = pFolderInfo.ID)
                If lAlbum Is Nothing Then Return
                With pFolderInfo.AlbumProperties
                    lAlbum.Artist = .Artist : lAlbum.AlbumName = .Album : lAlbum.Year = .Year : lAlbum.Genre = .Genre
                    lAlbum.Comment = .Comment : lAlbum.DR = .DR : lAlbum.Audio = .Audio : lAlbum.Tracks = .Tracks
                    lAlbum.Duration = GetSingle(.Duration) : lAlbum.TracksAsText = .TracksAsText
                End With
                lAlbum.Media = pFolderInfo.Media
                lAlbum.MediaDate = DateOnly.FromDateTime(pFolderInfo.DateInfo)
                lAlbum.MediaSize = CInt(pFolderInfo.MediaSize * 1000)
                lAlbum.Poster = pFolderInfo.Poster
                lAlbum.PosterSize = pFolderInfo.PosterSize
                lAlbum.Hash = pFolderInfo.HashCodeForFolder
                lDB.AlbumTracks.RemoveRange(lDB.AlbumTracks.Where(Function(t) t.AlbumId = lAlbum.AlbumId))
                For Each pt As MusicTrackProperties In pFolderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
                    lDB.AlbumTracks.Add(New AlbumTrack With {.AlbumId = lAlbum.AlbumId, .FileName = pt.FileName, .Title = pt.Title, .Artist = pt.Artist,
                                        .Album = pFolderInfo.AlbumProperties.Album, .Duration = pt.Duration, .Codec = pt.Audio, .MediaDate = DateOnly.FromDateTime(pt.DateInfo)})
                Next
                lDB.Albums.Update(lAlbum)
                lDB.SaveChanges()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error updating album " & pFolderInfo.Folder & " in the database: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Rewrites the music video record of a changed folder (found by its ID) and replaces its files.</summary>
    Private Sub UpdateMusicVideoInDatabase(pFolderInfo As clsMediaFolderInfo)
        Try
            Using lDB As New MediaContext
                Dim lVideo As MusicVideo = lDB.MusicVideos.SingleOrDefault(Function(m) m.MusicVideoId = pFolderInfo.ID)
                If lVideo Is Nothing Then Return
                With pFolderInfo.AlbumProperties
                    lVideo.Artist = .Artist : lVideo.AlbumName = .Album : lVideo.Year = .Year : lVideo.Video = .Video
                    lVideo.Audio = .Audio : lVideo.Tracks = .Tracks : lVideo.Runtime = GetSingle(.Duration) : lVideo.TracksAsText = .TracksAsText
                End With
                lVideo.Media = pFolderInfo.Media
                lVideo.MediaDate = DateOnly.FromDateTime(pFolderInfo.DateInfo)
                lVideo.MediaSize = CInt(pFolderInfo.MediaSize * 1000)
                lVideo.Poster = pFolderInfo.Poster
                lVideo.PosterSize = pFolderInfo.PosterSize
                lVideo.Hash = pFolderInfo.HashCodeForFolder
                lDB.MusicVideos.Update(lVideo)
                lDB.MusicVideoFiles.RemoveRange(lDB.MusicVideoFiles.Where(Function(f) f.MusicVideoId = lVideo.MusicVideoId))
                For Each pt As MusicTrackProperties In pFolderInfo.AlbumProperties.TrackList.OrderBy(Function(x) x.Track)
                    lDB.MusicVideoFiles.Add(New MusicVideoFile With {.MusicVideoId = lVideo.MusicVideoId, .FileName = pt.FileName, .Title = pt.Title, .Runtime = pt.Duration,
                                            .VideoCodec = pt.Video, .AudioCodec = pt.Audio, .MediaDate = DateOnly.FromDateTime(pt.DateInfo)})
                Next
                lDB.SaveChanges()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error updating music video " & pFolderInfo.Folder & " in the database: " & ex.Message)
        End Try
    End Sub
End Class
