' Rebuilds the album and music-video tables of the SQLite media database from the in-memory
' DataTables, and exports the grid to Excel or print preview. Each save routine first empties its
' tables with raw SQL and resets their autoincrement counters, then walks _mdtFolders. For each
' folder row it inserts a parent row, reads back the generated id, queues child rows matched by
' key from a file table, and writes a comma-separated track summary into the parent. Option
' Compare Text makes the = and <> string tests in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Text
Imports DevExpress
Imports DevExpress.XtraEditors
Imports MMHDatabase
Imports VelsaVo
Imports VelsaVo.MMHEnums
Imports Microsoft.EntityFrameworkCore
Imports Newtonsoft.Json
Imports FlacLibSharp
Imports DevExpress.XtraReports.UI
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports DevExpress.XtraCharts
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Must run after _mdtFolders and _mdtFiles are filled, since the tables are wiped first and
    ''' rebuilt only from those rows.
    ''' </summary>
    Private Sub SaveAlbumsToDatabase()

        ' Database-generated AlbumId of the row just inserted, used as the foreign key of its
        ' tracks.
        Dim myAlbumFKey As Integer
        ' In-memory key of the folder row; tracks in _mdtFiles point to it through their AlbumFKey
        ' column.
        Dim myAlbumKey As Integer

        Try
            ' If any statement in this clean-up fails, the method shows the error and stops before
            ' inserting anything.
            Using _dbcmd As New MediaContext
                ' Entities added with Add are still tracked as Added, so they are saved; turning
                ' detection off avoids rescanning every tracked entity on each Add and SaveChanges
                ' as they pile up in the long-lived context below.
                _dbcmd.ChangeTracker.AutoDetectChangesEnabled = False
                ' ExecuteSql runs at once, outside the change tracker; the child table is cleared
                ' before its parent.
                _dbcmd.Database.ExecuteSql($"DELETE FROM AlbumTracks")
                _dbcmd.Database.ExecuteSql($"DELETE FROM Albums")
                ' Resetting the sqlite_sequence counters makes the new AUTOINCREMENT ids start
                ' again at 1.
                _dbcmd.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='AlbumTracks'")
                _dbcmd.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='Albums'")
                _dbcmd.SaveChanges()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveAlbumsToDatabase (table refresh) " & ex.Message)
            Exit Sub
        End Try


        ' One context serves the whole loop, so every saved album and track stays tracked until
        ' the end.
        Using _dbcmd As New MediaContext
            _dbcmd.ChangeTracker.AutoDetectChangesEnabled = False

            For Each dr In _mdtFolders.Rows

                Try
                    ' Read before the insert so the matching tracks can be selected after the
                    ' album gets its new id.
                    myAlbumKey = dr("AlbumKey")

                    ' Nullable columns go through GetString, GetInt and GetSingle; Folder, Source,
                    ' Date, MediaSize and HashCode are converted directly, so a DBNull in them
                    ' fails here and lands in the Catch. MediaSize is scaled by 1000, so 2.5 is
                    ' stored as 2500. TracksAsText starts empty and is filled by the UPDATE after
                    ' the tracks.
                    Dim myAlbum As New Album With
                                    {
                                        .Artist = GetString(dr("Artist")),
                                        .AlbumName = GetString(dr("Album")),
                                        .Year = GetString(dr("Year")),
                                        .Tracks = GetInt(dr("Tracks")),
                                        .Duration = GetSingle(dr("Duration")),
                                        .Media = GetString(dr("Media")),
                                        .TracksAsText = "",
                                        .Comment = GetString(dr("Comment")),
                                        .Genre = GetString(dr("Genre")),
                                        .DR = GetString(dr("DR")),
                                        .Video = "",
                                        .Audio = GetString(dr("Codec")),
                                        .Folder = dr("Folder"),
                                        .Source = dr("Source"),
                                        .MediaDate = DateOnly.FromDateTime(dr("Date")),
                                        .MediaSize = dr("MediaSize") * 1000,
                                        .Poster = GetString(dr("Poster")),
                                        .PosterSize = GetString(dr("PosterSize")),
                                        .Hash = dr("HashCode")
                                    }

                    _dbcmd.Albums.Add(myAlbum)
                    ' Saving each album on its own makes EF write the generated AlbumId back into
                    ' myAlbum before the tracks need it.
                    _dbcmd.SaveChanges()
                    myAlbumFKey = myAlbum.AlbumId
                Catch ex As Exception
                    DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveAlbumsToDatabase " & ex.Message)
                    ' Detaching every tracked entry drops the failed Album, so the next
                    ' SaveChanges does not try to insert it again.
                    _dbcmd.ChangeTracker.Entries().ToList().ForEach(Sub(entry) entry.State = Microsoft.EntityFrameworkCore.EntityState.Detached)
                    ' Progress still advances for a skipped folder, keeping the bar in step with
                    ' the folder rows.
                    ProgressBar1.Increment(1)
                    Application.DoEvents()
                    Continue For
                End Try

                Dim intTracks As Integer = 0
                Dim sb As New StringBuilder

                If _mdtFiles.Rows.Count > 0 Then
                    Try
                        ' DataTable.Select returns an empty array when nothing matches, so an
                        ' album without tracks gets an empty TracksAsText.
                        Dim _drs = _mdtFiles.Select("AlbumFKey=" & myAlbumKey)
                        If Not _drs Is Nothing Then
                            Dim mTrackTitle As String
                            For Each drTrackRecord In _drs

                                mTrackTitle = GetString(drTrackRecord("Title"))

                                ' Titles A, B, C give "1.A,  2.B,  3.C". Only the first 100 titles
                                ' are listed; the 101st adds the "more tracks" note once and later
                                ' ones add nothing, yet every track is still inserted.
                                If intTracks = 0 Then
                                    sb.Append(String.Format("{0}.{1}", 1, mTrackTitle))
                                ElseIf intTracks < 100 Then
                                    sb.Append(String.Format(",  {0}.{1}", intTracks + 1, mTrackTitle))
                                ElseIf intTracks = 100 Then
                                    sb.Append(" ...more tracks not listed")
                                End If

                                ' AlbumId uses the generated key, not the in-memory myAlbumKey.
                                Dim myAlbumTrack As New AlbumTrack With
                                    {
                                        .AlbumId = myAlbumFKey,
                                        .FileName = drTrackRecord("FileName"),
                                        .Artist = GetString(drTrackRecord("Artist")),
                                        .Title = mTrackTitle,
                                        .Album = GetString(drTrackRecord("Album")),
                                        .Duration = GetSingle(drTrackRecord("Duration")),
                                        .Codec = GetString(drTrackRecord("Codec")),
                                        .Bitrate = GetString(drTrackRecord("BitRate")),
                                        .MediaDate = DateOnly.FromDateTime(drTrackRecord("Date"))
                                    }

                                _dbcmd.AlbumTracks.Add(myAlbumTrack)
                                intTracks += 1
                            Next

                            'Store the track list for this album
                            Dim mTrackList = sb.ToString()
                            ' ExecuteSql takes the interpolated string as a FormattableString, so
                            ' mTrackList and myAlbumFKey go in as SQL parameters rather than
                            ' spliced text.
                            _dbcmd.Database.ExecuteSql($"UPDATE Albums SET TracksAsText={mTrackList} WHERE AlbumId={myAlbumFKey}")
                            ' Writes the tracks queued for this album; they were only tracked
                            ' until now.
                            _dbcmd.SaveChanges()

                        End If

                    Catch ex As Exception
                        DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveAlbumsToDatabase " & ex.Message)
                    End Try
                End If
                ProgressBar1.Increment(1)
                Application.DoEvents()

            Next
        End Using

    End Sub


    ''' <summary>
    ''' Same wipe-and-rebuild pattern as SaveAlbumsToDatabase, but children come from _mdtVideoFiles
    ''' matched on FileFKey = FolderKey, and titles come from file names.
    ''' </summary>
    Private Sub SaveMusicVideosToDatabase()

        Try
            Using _dbcmd As New MediaContext
                _dbcmd.ChangeTracker.AutoDetectChangesEnabled = False
                _dbcmd.Database.ExecuteSql($"DELETE FROM MusicVideos")
                _dbcmd.Database.ExecuteSql($"DELETE FROM MusicVideoFiles")
                _dbcmd.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='MusicVideos'")
                _dbcmd.Database.ExecuteSql($"UPDATE SQLITE_SEQUENCE SET SEQ=0 WHERE NAME='MusicVideoFiles'")
                _dbcmd.SaveChanges()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveMusicVideosToDatabase (table refresh) " & ex.Message)
            Exit Sub
        End Try


        ' Unlike the album routine, a failure while adding a MusicVideo is caught only by this
        ' outer Try, which ends the whole loop and skips the remaining folders.
        Try
            Using _dbcmd As New MediaContext
                _dbcmd.ChangeTracker.AutoDetectChangesEnabled = False

                For Each dr In _mdtFolders.Rows

                    ' Links this folder to its files through their FileFKey column.
                    Dim intFolderKey As Integer = dr("FolderKey")

                    Dim myMusicVideo As New MusicVideo With
                                {
                                    .Artist = GetString(dr("Artist")),
                                    .AlbumName = GetString(dr("Album")),
                                    .Year = GetString(dr("Year")),
                                    .Tracks = GetInt(dr("Tracks")),
                                    .Runtime = GetSingle(dr("Runtime")),
                                    .Genre = GetString(dr("Genre")),
                                    .TracksAsText = "",
                                    .Media = GetString(dr("Media")),
                                    .Video = GetString(dr("Video")),
                                    .Audio = GetString(dr("Audio")),
                                    .Folder = dr("Folder"),
                                    .Source = dr("Source"),
                                    .MediaDate = DateOnly.FromDateTime(dr("Date")),
                                    .MediaSize = dr("MediaSize") * 1000,
                                    .Poster = GetString(dr("Poster")),
                                    .PosterSize = GetString(dr("PosterSize")),
                                    .Hash = dr("HashCode")
                                }

                    _dbcmd.MusicVideos.Add(myMusicVideo)
                    _dbcmd.SaveChanges()

                    ' Filled in by the SaveChanges above; every file row of this folder uses it as
                    ' its MusicVideoId.
                    Dim myMusicVideoFKey As Integer = myMusicVideo.MusicVideoId
                    Dim intTracks As Integer = 0
                    Dim sbMusicVideoTracklist As String = ""

                    If _mdtVideoFiles.Rows.Count > 0 Then
                        Try
                            Dim _drs = _mdtVideoFiles.Select("FileFKey=" & intFolderKey)
                            If Not _drs Is Nothing Then
                                For Each drTrackRecord In _drs

                                    ' The title comes from the file name after
                                    ' RemoveLeadingNumbers, since these rows have no Title column.
                                    Dim mTrackTitle = RemoveLeadingNumbers(GetString(drTrackRecord("FileName")))

                                    If intTracks = 0 Then
                                        sbMusicVideoTracklist = String.Format("{0}.{1}", 1, mTrackTitle)
                                    ElseIf intTracks < 100 Then
                                        ' Rebuilds the whole string each time; the format and
                                        ' 100-title limit match the album summary.
                                        sbMusicVideoTracklist = String.Format("{0},  {1}.{2}", sbMusicVideoTracklist, intTracks + 1, mTrackTitle)
                                    ElseIf intTracks = 100 Then
                                        sbMusicVideoTracklist &= " ...more tracks not listed"
                                    End If

                                    Dim myAlbumTrack As New MusicVideoFile With
                                            {
                                                .MusicVideoId = myMusicVideoFKey,
                                                .FileName = drTrackRecord("FileName"),
                                                .Runtime = GetSingle(drTrackRecord("Runtime")),
                                                .VideoCodec = GetString(drTrackRecord("VideoCodec")),
                                                .AudioCodec = GetString(drTrackRecord("AudioCodec")),
                                                .MediaDate = DateOnly.FromDateTime(drTrackRecord("Date"))
                                            }

                                    _dbcmd.MusicVideoFiles.Add(myAlbumTrack)
                                    intTracks += 1
                                Next

                                'Store the track list for this music video
                                sbMusicVideoTracklist = sbMusicVideoTracklist.Trim()
                                ' Trimmed list and id are passed as parameters; the following
                                ' SaveChanges writes the queued file rows.
                                _dbcmd.Database.ExecuteSql($"UPDATE MusicVideos SET TracksAsText={sbMusicVideoTracklist} WHERE MusicVideoId={myMusicVideoFKey}")
                                _dbcmd.SaveChanges()
                            End If
                        Catch ex As Exception
                            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveAlbumsToDatabase " & ex.Message)
                        End Try
                    End If

                    ProgressBar1.Increment(1)
                    Application.DoEvents()
                Next

            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding in SaveMusicVideosToDatabase " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' EnumerateFiles is lazy, so the scan stops at the first match; only files directly in
    ''' pDirectory are checked, not subfolders.
    ''' </summary>
    Private Function DoesFolderContainMediaFiles(pDirectory As DirectoryInfo) As Boolean

        For Each myFile In pDirectory.EnumerateFiles("*.*")
            ' Contains with a comparison type is a case-insensitive substring search in
            ' mFileMediaTypesToDisplay, so ".MP3" matches a list holding ".mp3". The empty check
            ' matters because an empty string is found in any string.
            If myFile.Extension <> "" AndAlso mFileMediaTypesToDisplay.Contains(myFile.Extension, StringComparison.CurrentCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Two lowercase hex digits per byte, in order, so the bytes 10 and 255 give "0aff".
    ''' </summary>
    Private Function BytesToStringConverted(bytes As Byte()) As String
        Dim sb As New StringBuilder()

        For i = 0 To bytes.Length - 1
            sb.Append(bytes(i).ToString("x2"))
        Next
        Return sb.ToString()
    End Function

    Private Sub btnExportToExcel_Click(sender As Object, e As EventArgs) Handles btnExportToExcel.Click
        ' Only the bare name until the folder is checked; an error before the Path.Combine shows
        ' this in its message.
        Dim mFullFilename As String = mMEDIATYPE_MODE & ".xlsx"

        'Get the Export folder
        If _CSVExportFolder.Trim = "" Then
            XtraMessageBox.Show("No Excel Export folder set. Please use 'Preferences' to set an Export folder", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Opens the preferences so the user can pick a folder, then rechecks; if it is still
            ' blank the export is dropped.
            SetPreferences()
            If _CSVExportFolder.Trim = "" Then
                Exit Sub
            End If
        End If

        'Check export file and folder
        Try
            If Not Directory.Exists(_CSVExportFolder) Then
                XtraMessageBox.Show("Excel Export folder does not exist. Please use 'Preferences' to set a new Export folder", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SetPreferences()
                ' Ends this click even if a new folder was chosen, so the user must click Export
                ' again.
                Exit Sub
            End If
            mFullFilename = Path.Combine(_CSVExportFolder, mMEDIATYPE_MODE & ".xlsx")

            ' The old workbook is removed first, so the export replaces it; if it cannot be
            ' deleted, nothing is exported.
            If File.Exists(mFullFilename) Then
                File.Delete(mFullFilename)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting xlsx file: " & mFullFilename & vbCrLf & ex.Message)
            Exit Sub
        End Try

        'Write to Excel
        Try
            ' Writes what GridView1 currently shows to mFullFilename.
            GridView1.ExportToXlsx(mFullFilename)

            ' Display an alert notification.
            Dim info As DevExpress.XtraBars.Alerter.AlertInfo =
                 New DevExpress.XtraBars.Alerter.AlertInfo("INFORMATION", "Completed Export. File saved to: " & mFullFilename)
            ' A non-blocking alert confirms the saved path instead of a modal message box.
            AlertControl1.Show(Me, info)

        Catch ex As Exception
            XtraMessageBox.Show(String.Format("Error Exporting grid to XLSX: {0} {1}", mFullFilename, ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' No file is written here; the button only opens the ribbon print preview of GridView1.
    ''' </summary>
    Private Sub btnExportToPDF_Click(sender As Object, e As EventArgs) Handles btnExportToPDF.Click

        GridView1.ShowRibbonPrintPreview()

    End Sub

End Class
