Imports System.IO
Imports Microsoft.EntityFrameworkCore
Imports MMHDatabase

Public Class MediaContextTests
    ''' <summary>
    ''' As frmFileManager does: Migrate creates the missing database file with its tables, then an
    ''' album is saved, its tracks are added and its track list is set by raw SQL, and all of it
    ''' reads back from a new context.
    ''' </summary>
    <Fact>
    Public Sub AlbumWithTracksRoundTrips()
        ' Under Mono, ApplicationData is $XDG_CONFIG_HOME, so the database lands in a new folder.
        Dim home = Path.Combine(Path.GetTempPath(), "mmhdb-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Try
            Using db As New MediaContext
                Assert.StartsWith(home, db.DbPath)
                Assert.False(File.Exists(db.DbPath))
                db.Database.Migrate()
            End Using

            Dim albumId As Integer
            Using db As New MediaContext
                Dim album As New Album With {.Artist = "Band", .AlbumName = "Live", .Tracks = 2, .Duration = 601.5,
                                             .MediaDate = DateOnly.FromDateTime(New Date(2024, 5, 17)), .MediaSize = 2500}
                db.Albums.Add(album)
                db.SaveChanges()
                albumId = album.AlbumId
                For Each title In {"Intro", "Song"}
                    db.AlbumTracks.Add(New AlbumTrack With {.AlbumId = albumId, .Title = title, .FileName = title & ".flac",
                                                            .MediaDate = album.MediaDate})
                Next
                db.Database.ExecuteSql($"UPDATE Albums SET TracksAsText={"1.Intro,  2.Song"} WHERE AlbumId={albumId}")
                db.SaveChanges()
            End Using

            Using db As New MediaContext
                Dim album = db.Albums.Single()
                Assert.Equal(albumId, album.AlbumId)
                Assert.Equal("Live", album.AlbumName)
                Assert.Equal(601.5F, album.Duration)
                Assert.Equal("1.Intro,  2.Song", album.TracksAsText)
                Assert.Equal(New Date(2024, 5, 17), album.MediaDate.ToDateTime(TimeOnly.Parse("00:00:00")))
                Assert.Equal({"Intro", "Song"}, db.AlbumTracks.Where(Function(t) t.AlbumId = albumId).Select(Function(t) t.Title).ToArray())
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
            Directory.Delete(home, True)
        End Try
    End Sub
End Class
