' Rebuilds the Movies, TVSeriesList and Episodes tables of a SQLite-backed Entity Framework Core
' context from the form's in-memory folder table _mdtFolders and, for series, its episode table
' _mdtEpisodeFiles. Each save routine first empties its tables and resets their autoincrement
' counters in one context. It then opens a fresh context and inserts one entity per folder row.
' Movies are committed in a single SaveChanges at the end, while each series is committed on its
' own so its generated key can be written onto its episodes.
Imports System.Data.Common
Imports DevExpress.XtraEditors
Imports Microsoft.EntityFrameworkCore

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub SaveMoviesToDatabase()

        Try

            Using db As New MMHDatabase.MediaContext
                ' Disabling automatic change detection avoids a scan of all tracked entities on
                ' each Add; Add still marks new entities as Added, so SaveChanges still inserts
                ' them.
                db.ChangeTracker.AutoDetectChangesEnabled = False
                db.Database.ExecuteSql($"DELETE FROM Movies")
                ' ExecuteSql runs immediately, outside change tracking; resetting the
                ' SQLITE_SEQUENCE counter makes the next inserted movie get key 1 again.
                db.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='Movies'")
                db.SaveChanges()
            End Using

        Catch ex As Exception
            ' A clearing error stops here, so the movies are not inserted again beside the old
            ' rows.
            XtraMessageBox.Show("Error adding in SaveMoviesToDatabase (table refresh) " & ex.Message)
            Exit Sub
        End Try

        Dim m As MMHDatabase.Movie
        Try


            Using db As New MMHDatabase.MediaContext
                db.ChangeTracker.AutoDetectChangesEnabled = False
                ' Rows are only added to the context inside this loop, so an exception on any row
                ' skips the SaveChanges below and no movie is written.
                For Each rw In _mdtFolders.Rows
                    m = New MMHDatabase.Movie
                    With m
                        .MovieName = GetString(rw("Movie"))
                        .Year = GetString(rw("Year"))
                        .Cast = GetString(rw("Cast"))
                        .Directed = GetString(rw("Directed"))
                        .Genre = GetString(rw("Genre"))
                        .IMDB = GetString(rw("IMDB"))
                        .Plot = GetString(rw("Plot"))
                        .NFOinfo = GetString(rw("NFOinfo"))
                        .Runtime = GetSingle(rw("Runtime"))
                        .Video = GetString(rw("Video"))
                        .Audio = GetString(rw("Audio"))
                        .Media = GetString(rw("Media"))
                        .Folder = rw("Folder")
                        .Source = rw("Source")
                        ' CDate converts the column value and FromDateTime keeps only its date
                        ' part, dropping the time of day.
                        .MediaDate = DateOnly.FromDateTime(CDate(rw("Date")))
                        ' The stored size is the column value times 1000, e.g. 4.7 becomes 4700.
                        .MediaSize = rw("MediaSize") * 1000
                        .Poster = GetString(rw("Poster"))
                        .PosterSize = GetString(rw("PosterSize"))
                        .Fanart = ""
                        .FanartSize = GetString(rw("FanartSize"))
                        .Hash = rw("HashCode")
                    End With
                    db.Movies.Add(m)
                    ProgressBar1.Increment(1)
                    ' DoEvents lets the form repaint and show the progress bar while this loop
                    ' runs on the UI thread.
                    Application.DoEvents()
                Next
                db.SaveChanges()
            End Using


        Catch ex As Exception
            XtraMessageBox.Show("Error adding in SaveMoviesToDatabase " & ex.Message)
        End Try

    End Sub

    Private Sub SaveTVSeriesToDatabase()

        Try

            Using db As New MMHDatabase.MediaContext

                db.ChangeTracker.AutoDetectChangesEnabled = False
                db.Database.ExecuteSql($"DELETE FROM TVSeriesList")
                ' Episodes are cleared together with their series so no episode keeps a TVSeriesId
                ' that points to a removed series.
                db.Database.ExecuteSql($"DELETE FROM Episodes")
                db.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='TVSeriesList'")
                db.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='Episodes'")

                db.SaveChanges()

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error adding in SaveTVSeriesToDatabase (table refresh) " & ex.Message)
            Exit Sub
        End Try

        Try

            Using db As New MMHDatabase.MediaContext

                db.ChangeTracker.AutoDetectChangesEnabled = False

                ' FKey links a folder row to its episode rows through FileFKey; TVSeriesFKey holds
                ' the database key given to the series just inserted.
                Dim FKey As Integer
                Dim TVSeriesFKey As Integer
                For Each rw In _mdtFolders.Rows

                    FKey = rw("FolderKey")

                    Dim nt As New MMHDatabase.TVSeries
                    With nt
                        .TVSeriesName = GetString(rw("TVSeries"))
                        .Episodes = GetInt(rw("Episodes"))
                        .EpisodesAsText = ""
                        .Runtime = GetInt(rw("Runtime"))
                        .Cast = GetString(rw("Cast"))
                        .Genre = GetString(rw("Genre"))
                        .IMDB = GetString(rw("IMDB"))
                        .Plot = GetString(rw("Plot"))
                        .NFOinfo = GetString(rw("NFOinfo"))
                        .Video = GetString(rw("Video"))
                        .Audio = GetString(rw("Audio"))
                        .Media = GetString(rw("Media"))
                        .Folder = rw("Folder")
                        .Source = rw("Source")
                        .MediaDate = DateOnly.FromDateTime(CDate(rw("Date")))
                        .MediaSize = rw("MediaSize") * 1000
                        .Poster = GetString(rw("Poster"))
                        .PosterSize = GetString(rw("PosterSize"))
                        .Fanart = ""
                        .FanartSize = GetString(rw("FanartSize"))
                        .Hash = rw("HashCode")
                    End With
                    db.TVSeriesList.Add(nt)
                    ' Saving each series on its own fills nt.TVSeriesId with the generated key
                    ' before its episodes need it; series saved here stay in the database even if
                    ' a later row fails.
                    db.SaveChanges()

                    TVSeriesFKey = nt.TVSeriesId

                    'add episode records and build the episode list text
                    Dim sb As New System.Text.StringBuilder
                    Dim title As String
                    Dim episodeNo As Integer = 0
                    ' With an empty episode table this block is skipped and EpisodesAsText keeps
                    ' the empty string set above.
                    If _mdtEpisodeFiles.Rows.Count > 0 Then
                        Try

                            Dim drTV() As DataRow
                            ' DataTable.Select returns an empty array when nothing matches, in
                            ' which case no episodes are added and the UPDATE below writes an
                            ' empty string.
                            drTV = _mdtEpisodeFiles.Select("FileFKey=" & FKey)
                            If Not drTV Is Nothing Then

                                Dim ntf As MMHDatabase.EpisodeFile
                                For Each r As DataRow In drTV

                                    title = GetString(r("Title"))
                                    ' Entries are numbered by position from 1, not by the
                                    ' EpisodeNo column, e.g. titles A and B give "1.A,  2.B".
                                    ' Positions 1 to 100 are listed, the 101st adds the note once,
                                    ' and later ones add nothing.
                                    If episodeNo = 0 Then
                                        sb.Append(String.Format("{0}.{1}", 1, title))
                                    ElseIf episodeNo < 100 Then
                                        sb.Append(String.Format(",  {0}.{1}", episodeNo + 1, title))
                                    ElseIf episodeNo = 100 Then
                                        sb.Append(" ...more episodes not listed")
                                    End If

                                    ntf = New MMHDatabase.EpisodeFile
                                    With ntf
                                        .TVSeriesId = TVSeriesFKey
                                        .FileName = GetString(r("FileName"))
                                        .Title = title
                                        .EpisodeNo = GetInt(r("EpisodeNo"))
                                        .Season = GetString(r("Season"))
                                        .Aired = GetString(r("Aired"))
                                        .Runtime = GetInt(r("Runtime"))
                                        .Plot = GetString(r("Plot"))
                                        .IMDB = GetString(r("IMDB"))
                                        .Cast = GetString(r("Cast"))
                                        .Directed = GetString(r("Directed"))
                                        .NFOinfo = GetString(r("NFOinfo"))
                                        .VideoCodec = GetString(r("VideoCodec"))
                                        .AudioCodec = GetString(r("AudioCodec"))
                                        .MediaDate = DateOnly.FromDateTime(CDate(r("Date")))
                                    End With
                                    db.Episodes.Add(ntf)
                                    episodeNo += 1
                                Next

                                'update EpisodesAsText in TVSeries table
                                Dim s As String
                                s = sb.ToString
                                ' ExecuteSql turns the interpolated values into SQL parameters and
                                ' updates the row directly, so the tracked nt still holds an empty
                                ' EpisodesAsText. This runs before the episode inserts are
                                ' committed on the next line.
                                db.Database.ExecuteSql($"UPDATE TVSeriesList SET EpisodesAsText={s} WHERE TVSeriesId={TVSeriesFKey}")
                                db.SaveChanges()

                            End If

                        Catch ex As Exception
                            XtraMessageBox.Show("Error adding in SaveTVSeriesToDatabase " & ex.Message)
                            ' Detaching every tracked entry drops this series' pending episodes,
                            ' so the next series' SaveChanges does not try to insert them again;
                            ' the loop then continues with the next folder row.
                            db.ChangeTracker.Entries().ToList().ForEach(Sub(entry) entry.State = EntityState.Detached)
                        End Try
                    End If

                    ' Advances once per series, whether or not its episodes were saved.
                    ProgressBar1.Increment(1)
                    Application.DoEvents()
                Next
            End Using

        Catch ex As Exception
            ' An error outside the episode block ends the whole loop, while series committed
            ' before it remain.
            XtraMessageBox.Show("Error adding in SaveTVSeriesToDatabase " & ex.Message)
        End Try

    End Sub

End Class
