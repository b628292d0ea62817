' Keeps a media-folder grid and its child tables in step with scanned folder data, and tallies
' which folders are selected for copying to a destination. Each Add…FolderInfo method does one of
' two things. In add mode it builds a new folder row from a clsMediaFolderInfo. In update mode it
' finds the existing row by ID, queues its removal, removes the child rows that share its key and
' hands that key back. The Add…Info methods add those child rows keyed to a folder. Tables are
' read and rows are created through GridControl1.Invoke, while adds and removes are queued with
' BeginInvoke, so the four DataTables change only on the grid's thread even when callers run
' elsewhere.
Option Compare Text

Imports VelsaVo
Imports TagLib
Imports System.IO
Imports MMHDatabase
Imports Microsoft.EntityFrameworkCore

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Keeps mNoOfSelectedFolders in step with the grid selection and passes each affected folder,
    ''' with its derived destination path, to ProcessSpaceREquiredForFolder. e.ControllerRow is the
    ''' row whose state changed. Its current selection state decides both the ±1 on the counter and
    ''' the flag passed on.
    ''' </summary>
    Private Sub GridView1_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        Dim lSelectAll As Boolean
        Dim R As DataRow
        Dim lSourceFolder As String
        Dim lDestinationFolder As String
        Dim lSourcePath As String
        Dim I As Integer

        ' The counter is moved by one before the special case below, which may overwrite it with a
        ' full recount.
        I = e.ControllerRow
        If GridView1.IsRowSelected(I) Then
            lSelectAll = True
            mNoOfSelectedFolders = mNoOfSelectedFolders + 1
        Else
            lSelectAll = False
            mNoOfSelectedFolders = mNoOfSelectedFolders - 1
        End If
        ' When the controller row is Integer.MinValue, no single row is identified. The handler
        ' then rebuilds its state from every selected row of the view instead of trusting the ±1
        ' step above.
        If I = -2147483648 Then
            Dim lListOfSelectedfolders As New ArrayList
            Dim lIndex As Integer
            For lIndex = 0 To GridView1.SelectedRowsCount - 1
                ' Negative handles are skipped, so only non-negative handles reach GetDataRow. The
                ' list holds the DataRow objects themselves.
                If GridView1.GetSelectedRows(lIndex) >= 0 Then
                    If GridView1.IsGroupRow(lIndex) = False Then

                        lListOfSelectedfolders.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(lIndex)))

                    End If
                End If
            Next
            ' A non-empty list makes the recount authoritative: the counter becomes the list
            ' length and every listed folder is reported as selected.
            If lListOfSelectedfolders.Count > 0 Then
                lSelectAll = True
                mNoOfSelectedFolders = lListOfSelectedfolders.Count
                ' The recounted total is kept even when no destination is entered; only the path
                ' work is skipped. Under Option Compare Text this is a text comparison, while the
                ' String.Replace calls below are not affected by that option.
                If txtDestination.Text.Trim = "" Then
                    Exit Sub
                End If

                For lIndex = 0 To lListOfSelectedfolders.Count - 1
                    R = lListOfSelectedfolders.Item(lIndex)
                    lSourceFolder = R("Folder").ToString
                    lSourcePath = R("Source").ToString
                    ' The destination mirrors the folder's place under its source root. With
                    ' Source "D:\Music", Folder "D:\Music\Artist\Album" and destination
                    ' "E:\Backup", the result is "E:\Backup\Artist\Album". Replace removes every
                    ' occurrence of the source text, and no separator is inserted between the two
                    ' parts.
                    lDestinationFolder = txtDestination.Text.Trim & lSourceFolder.Replace(lSourcePath, "")
                    ProcessSpaceREquiredForFolder(lSourceFolder, lDestinationFolder, lSelectAll)
                Next

            Else
                ' With no data rows selected, the selection totals and the label all go back to
                ' zero.
                lSelectAll = False
                mFolderCount = 0
                mTotalSizeRequired = 0
                mNoOfSelectedFolders = 0
                lblDriveSpace.Text = "Folders Selected " & CStr(0)
            End If

        End If

        ' The changed row itself is processed here after any recount, using the flag from its own
        ' state or from the recount. If GetDataRow yields Nothing for the handle, nothing more
        ' happens.
        If txtDestination.Text.Trim <> "" Then

            R = GridView1.GetDataRow(I)
            If R IsNot Nothing Then
                lSourceFolder = R("Folder").ToString
                lSourcePath = R("Source").ToString

                lDestinationFolder = txtDestination.Text.Trim & lSourceFolder.Replace(lSourcePath, "")
                ProcessSpaceREquiredForFolder(lSourceFolder, lDestinationFolder, lSelectAll)
            End If
        End If

    End Sub

    Private Sub ProcessSpaceREquiredForFolder(ByVal pSourceFolder As String, ByVal pDestinationFolder As String, ByVal pSelected As Boolean)

    End Sub

    ''' <summary>
    ''' Returns the bytes that would remain free on the destination's drive after using
    ''' pSourceSpaceRequired bytes, so a negative result is the shortfall. For example, 10,000 bytes
    ''' free and 12,500 required gives -2,500.
    ''' </summary>
    Private Function CheckIfEnoughDriveSpace(ByVal pSourceSpaceRequired As Long, ByVal pDestinationFolder As String, Optional ByVal recurse As Boolean = False) As Long
        Try
            ' DirectoryInfo only supplies the root of the path, for example "E:\" from
            ' "E:\Backup\Album", which DriveInfo takes as the drive name.
            Dim lDirDestDrive As New DirectoryInfo(pDestinationFolder)
            Dim lDesDrive As New DriveInfo(lDirDestDrive.Root.Name)
            Return lDesDrive.TotalFreeSpace - pSourceSpaceRequired
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error checking available Drive space. " & ex.Message)
            ' Any failure here shows the message and returns 0.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Formats a byte count with binary units (1 KB = 1024 bytes): three decimals from MB upward,
    ''' two below, and no space before the unit. For example, 1572864 is 1.5 × 1024 × 1024 and
    ''' becomes "1.500MB", and 1536 becomes "1.50KB". FormatNumber follows the current culture's
    ''' separators.
    ''' </summary>
    Private Function ConvertFromBytes(ByVal pValue As Long) As String
        Try

            Select Case pValue
                Case Is >= 1099511627776
                    Return FormatNumber((pValue / 1024.0 / 1024.0 / 1024.0 / 1024.0), 3) & "TB"
                Case 1073741824 To 1099511627775
                    Return FormatNumber((pValue / 1024.0 / 1024.0 / 1024.0), 3) & "GB"
                Case 1048576 To 1073741823
                    Return FormatNumber((pValue / 1024.0 / 1024.0), 3) & "MB"
                Case 1024 To 1048575
                    Return FormatNumber((pValue / 1024.0), 2) & "KB"
                ' Negative values match no case and fall through to the empty string at the end,
                ' as does any exception raised while formatting.
                Case 0 To 1023
                    Return FormatNumber((pValue), 2) & "bytes"
            End Select
        Catch
        End Try
        Return ""
    End Function


#Region "Music files"

    ''' <summary>
    ''' Builds or retires the grid row for a music album folder. Update mode looks up the row whose
    ''' ID matches pFolderInfo.ID, reads its AlbumKey, queues the row's removal, clears the album's
    ''' track rows and returns that key. Add mode fills a new row, queues its Add and returns 0. An
    ''' exception shows a message and the function ends without a Return, so it also yields 0.
    ''' </summary>
    Private Function AddAlbumFolderInfo(pFolderInfo As clsMediaFolderInfo, Optional UpdateByID As Boolean = False) As Integer
        Try
            Dim lAlbumKey As Integer
            Dim lRow As DataRow
            Dim lFolderInfo As clsMediaFolderInfo = pFolderInfo
            Dim lFound As Boolean
            Dim lValue As String
            Dim lNewValue As String

            If UpdateByID = True Then

                lAlbumKey = 0
                ' When called off the grid's thread, this Invoke runs after anything the same
                ' thread queued earlier with BeginInvoke, so the lookup sees those adds and
                ' removes. The "ID=" text is a DataTable filter expression, and FirstOrDefault
                ' gives Nothing when no row matches.
                lRow = GridControl1.Invoke(Function() _mdtFolders.Select("ID=" & lFolderInfo.ID).FirstOrDefault)
                If lRow IsNot Nothing Then
                    lAlbumKey = GetInt(lRow("AlbumKey"))
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Remove(lRow))
                End If
                lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder & ": removing tracks")
                ' With no matching row, the key stays 0, and 0 is what is passed here and
                ' returned.
                RemoveAlbumTracks(lAlbumKey)
                Return lAlbumKey
            Else

                ' The row is created on the grid's thread, where the queued adds and removes change
                ' the table, and filled here while detached. The Add is marshalled there too.
                Dim lNewRow As DataRow = GridControl1.Invoke(Function() _mdtFolders.NewRow)
                With lFolderInfo
                    lNewRow("AlbumKey") = .AlbumKey
                    lNewRow("Artist") = .AlbumProperties.Artist
                    lNewRow("Album") = .AlbumProperties.Album
                    lNewRow("Year") = .AlbumProperties.Year
                    lNewRow("Genre") = .AlbumProperties.Genre
                    lNewRow("Comment") = .AlbumProperties.Comment
                    lNewRow("Codec") = .AlbumProperties.Audio
                    lNewRow("Tracks") = .AlbumProperties.Tracks
                    lNewRow("Duration") = GetSingle(.AlbumProperties.Duration)
                    lNewRow("DR") = .AlbumProperties.DR
                    lNewRow("Media") = .Media
                    lNewRow("Folder") = .Folder
                    lNewRow("Source") = .Source
                    lNewRow("Date") = .DateInfo
                    lNewRow("MediaSize") = .MediaSize
                    lNewRow("Poster") = .Poster
                    lNewRow("PosterSize") = .PosterSize
                    lNewRow("HashCode") = .HashCodeForFolder

                    ' The Add is queued, not awaited, so the row may not be in the table yet when
                    ' this method returns.
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Add(lNewRow))

                End With

                lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder)
                ' A failure to increment the progress bar is swallowed, so it cannot reach the
                ' outer handler and its message box.
                Try
                    ProgressBar1.Invoke(Sub() ProgressBar1.Increment(1))
                Catch ex As Exception
                End Try
                Return 0

            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding Album folder info " & pFolderInfo.Folder & " - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes every row of _mdtFiles whose AlbumFKey equals pAlbumKey, the column AddTrackInfo
    ''' fills. The matches are gathered in one Invoke, and each removal is queued separately.
    ''' </summary>
    Private Sub RemoveAlbumTracks(pAlbumKey As Integer)
        Try
            Dim lRows() As DataRow
            Dim lCount As Integer

            lRows = GridControl1.Invoke(Function() _mdtFiles.Select("AlbumFKey=" & pAlbumKey))
            For lCount = 0 To lRows.Count - 1
                ' The row is copied into a variable declared inside the loop so each queued lambda
                ' captures its own row. Capturing lRows(lCount) would read lCount when the lambda
                ' runs, after the loop has moved on.
                Dim row As DataRow = lRows(lCount)
                GridControl1.BeginInvoke(Sub() _mdtFiles.Rows.Remove(row))
            Next
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error removing AlbumTracks " & mFolderName & " - " & ex.Message)
        End Try
    End Sub

#End Region


#Region "Media files"

    ''' <summary>
    ''' Follows the album method's update/add pattern but is keyed by FolderKey. Update mode returns
    ''' the removed row's FolderKey after clearing its video file rows. Add mode stores .FolderKey
    ''' on the new row and, having no Return, yields 0.
    ''' </summary>
    Private Function AddMusicVideoFolderInfo(pFolderInfo As clsMediaFolderInfo, Optional UpdateByID As Boolean = False) As Integer
        Try
            Dim lFolderInfo As clsMediaFolderInfo = pFolderInfo

            If UpdateByID = True Then
                Dim lFolderKey As Integer
                Dim lRow As DataRow

                lFolderKey = 0
                lRow = GridControl1.Invoke(Function() _mdtFolders.Select("ID=" & lFolderInfo.ID).FirstOrDefault)
                If lRow IsNot Nothing Then
                    lFolderKey = GetInt(lRow("FolderKey"))
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Remove(lRow))
                End If
                RemoveVideoFiles(lFolderKey)
                Return lFolderKey
            Else

                Dim lNewRow As DataRow = GridControl1.Invoke(Function() _mdtFolders.NewRow)
                With lFolderInfo
                    lNewRow("Artist") = .AlbumProperties.Artist
                    lNewRow("Album") = .AlbumProperties.Album
                    lNewRow("Year") = .AlbumProperties.Year
                    lNewRow("Video") = .AlbumProperties.Video
                    lNewRow("Audio") = .AlbumProperties.Audio
                    lNewRow("Tracks") = .AlbumProperties.Tracks
                    lNewRow("Runtime") = GetSingle(.AlbumProperties.Duration)
                    lNewRow("Media") = .Media
                    lNewRow("Folder") = .Folder
                    lNewRow("Source") = .Source
                    lNewRow("Date") = .DateInfo
                    lNewRow("MediaSize") = .MediaSize
                    lNewRow("Poster") = .Poster
                    lNewRow("PosterSize") = .PosterSize
                    lNewRow("HashCode") = .HashCodeForFolder
                    lNewRow("FolderKey") = .FolderKey
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Add(lNewRow))
                End With

                lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder)
                Try
                    ProgressBar1.Invoke(Sub() ProgressBar1.Increment(1))
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding Music Video folder info " & pFolderInfo.Folder & " - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Handles movie folders, which have no child rows in this code. Update mode removes the grid
    ''' row and, only when a row was found, writes the folder's details onto the database Movie
    ''' whose MovieId equals the folder ID. Add mode fills a new grid row. Both paths then update
    ''' the progress label and bar.
    ''' </summary>
    Private Sub AddMovieFolderInfo(pFolderInfo As clsMediaFolderInfo, Optional UpdateByID As Boolean = False)
        Try
            Dim lFolderInfo As clsMediaFolderInfo = pFolderInfo

            If UpdateByID = True Then
                Dim lRow As DataRow = GridControl1.Invoke(Function() _mdtFolders.Select("ID=" & lFolderInfo.ID).FirstOrDefault)
                If lRow IsNot Nothing Then
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Remove(lRow))

                    ' A context is created for each update and disposed by Using, so tracked
                    ' entities do not outlive this call.
                    Using CMyFilmTagDatabase As New MediaContext

                        Dim lMovie As Movie

                        ' Single requires exactly one matching movie. None or several raise an
                        ' exception that reaches the outer Catch and its message box, by which
                        ' point the grid row's removal has already been queued.
                        lMovie = (From m In CMyFilmTagDatabase.Movies
                                     Where m.MovieId = lFolderInfo.ID).Single

                        If lMovie IsNot Nothing Then

#Region "Set new details"
                            lMovie.MovieName = lFolderInfo.Movie.Title
                            lMovie.Year = lFolderInfo.Movie.Year

                            lMovie.Cast = lFolderInfo.Movie.Cast
                            lMovie.Directed = lFolderInfo.Movie.Directed
                            lMovie.Genre = lFolderInfo.Movie.Genre
                            lMovie.IMDB = lFolderInfo.Movie.IMDB
                            lMovie.Plot = lFolderInfo.Movie.Plot
                            lMovie.NFOinfo = lFolderInfo.Movie.NFOinfo

                            lMovie.Runtime = GetSingle(lFolderInfo.Movie.Runtime)

                            lMovie.Video = lFolderInfo.Video
                            lMovie.Audio = lFolderInfo.Audio

                            lMovie.Media = lFolderInfo.Media
                            ' DateOnly.FromDateTime keeps only the date part of DateInfo.
                            lMovie.MediaDate = DateOnly.FromDateTime(lFolderInfo.DateInfo)
                            ' The database receives MediaSize multiplied by 1000, while the grid
                            ' row keeps the unscaled value; for example, 5 is stored here as 5000.
                            lMovie.MediaSize = lFolderInfo.MediaSize * 1000
                            lMovie.Poster = lFolderInfo.Poster
                            lMovie.PosterSize = lFolderInfo.PosterSize
                            ' Fanart receives FanartSize, the same value the add path puts in the
                            ' grid's FanartSize column.
                            lMovie.Fanart = lFolderInfo.FanartSize
                            lMovie.Hash = lFolderInfo.HashCodeForFolder
#End Region

                            ' Marking the entity Modified makes SaveChanges write all its mapped
                            ' properties, not only those that changed.
                            CMyFilmTagDatabase.Entry(lMovie).State = EntityState.Modified
                            CMyFilmTagDatabase.SaveChanges()

                        End If

                    End Using
                End If
            Else

                Dim lNewRow As DataRow = GridControl1.Invoke(Function() _mdtFolders.NewRow)
                With lFolderInfo
                    lNewRow("Movie") = .Movie.Title
                    lNewRow("Year") = .Movie.Year
                    lNewRow("Genre") = .Movie.Genre
                    lNewRow("Cast") = .Movie.Cast
                    lNewRow("Directed") = .Movie.Directed
                    lNewRow("IMDB") = .Movie.IMDB
                    lNewRow("Plot") = .Movie.Plot
                    lNewRow("NFOinfo") = .Movie.NFOinfo
                    ' Runtime is stored as an Integer here, whereas the music and music-video rows
                    ' store a Single.
                    lNewRow("Runtime") = GetInt(.Movie.Runtime)
                    lNewRow("Video") = .Video
                    lNewRow("Audio") = .Audio
                    lNewRow("Media") = .Media
                    lNewRow("Folder") = .Folder
                    lNewRow("Source") = .Source
                    lNewRow("Date") = .DateInfo
                    lNewRow("MediaSize") = .MediaSize
                    lNewRow("Poster") = .Poster
                    lNewRow("PosterSize") = .PosterSize
                    lNewRow("FanartSize") = .FanartSize
                    lNewRow("HashCode") = .HashCodeForFolder

                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Add(lNewRow))

                End With

            End If
            ' Runs for both paths, including an update whose row was not found.
            lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder)
            Try
                ProgressBar1.Invoke(Sub() ProgressBar1.Increment(1))
            Catch ex As Exception
            End Try

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding Movies folder info " & pFolderInfo.Folder & " - " & ex.Message)
        End Try

    End Sub

#End Region


#Region "TV Series files"

    ''' <summary>
    ''' TV series folders follow the same pattern keyed by FolderKey, with RemoveEpisodes clearing
    ''' the episode rows. Update mode returns the key early only when a matching row exists; with no
    ''' match it falls through to the progress update below. Every other path, including an
    ''' exception, yields 0.
    ''' </summary>
    Private Function AddTVSeriesFolderInfo(pFolderInfo As clsMediaFolderInfo, Optional UpdateByID As Boolean = False) As Integer
        Try
            Dim lFolderInfo As clsMediaFolderInfo = pFolderInfo

            If UpdateByID = True Then
                Dim lFolderKey As Integer
                Dim lRow As DataRow

                lFolderKey = 0
                lRow = GridControl1.Invoke(Function() _mdtFolders.Select("ID=" & lFolderInfo.ID).FirstOrDefault)
                If lRow IsNot Nothing Then
                    lFolderKey = GetInt(lRow("FolderKey"))
                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Remove(lRow))
                    lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder & ": removing Episodes and Files")
                    RemoveEpisodes(lFolderKey)
                    Return lFolderKey

                End If

            Else

                Dim lNewRow As DataRow = GridControl1.Invoke(Function() _mdtFolders.NewRow)
                With lFolderInfo

                    lNewRow("TVSeries") = .TVSeries.Title
                    lNewRow("Episodes") = .TVSeries.Episodes
                    lNewRow("Genre") = .TVSeries.Genre
                    lNewRow("Cast") = .TVSeries.Cast
                    lNewRow("IMDB") = .TVSeries.IMDB
                    lNewRow("Plot") = .TVSeries.Plot
                    lNewRow("NFOinfo") = .TVSeries.NFOinfo
                    ' Runtime comes from the folder-level Duration, not from the TVSeries
                    ' properties.
                    lNewRow("Runtime") = GetInt(.Duration)
                    lNewRow("Video") = .Video
                    lNewRow("Audio") = .Audio
                    lNewRow("Media") = .Media
                    lNewRow("Folder") = .Folder
                    lNewRow("Source") = .Source
                    lNewRow("Date") = .DateInfo
                    lNewRow("MediaSize") = .MediaSize
                    lNewRow("Poster") = .Poster
                    lNewRow("PosterSize") = .PosterSize
                    lNewRow("FanartSize") = .FanartSize
                    lNewRow("HashCode") = .HashCodeForFolder
                    lNewRow("FolderKey") = .FolderKey

                    GridControl1.BeginInvoke(Sub() _mdtFolders.Rows.Add(lNewRow))

                End With

            End If
            ' Reached by add mode and by an update that found no row. An update that found its row
            ' has already returned, so it skips this progress step.
            lblProgressInfo.Invoke(Sub() lblProgressInfo.Text = lFolderInfo.Folder)
            Try
                ProgressBar1.Invoke(Sub() ProgressBar1.Increment(1))
            Catch ex As Exception
            End Try

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding TV Series folder info " & pFolderInfo.Folder & " - " & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Removes _mdtVideoFiles rows whose FileFKey equals the folder key, the column AddFileInfo
    ''' fills. Each removal is queued through its own loop-local row variable.
    ''' </summary>
    Private Sub RemoveVideoFiles(pFolderKey As Integer)
        Try
            Dim lRows() As DataRow
            Dim lCount As Integer

            lRows = GridControl1.Invoke(Function() _mdtVideoFiles.Select("FileFKey=" & pFolderKey))
            For lCount = 0 To lRows.Length - 1
                Dim row As DataRow = lRows(lCount)
                GridControl1.BeginInvoke(Sub() _mdtVideoFiles.Rows.Remove(row))
            Next
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error removing AlbumTracks " & mFolderName & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like RemoveVideoFiles, but on _mdtEpisodeFiles, whose FileFKey is filled by
    ''' AddEpisodeInfo.
    ''' </summary>
    Private Sub RemoveEpisodes(pFolderKey As Integer)
        Try

            Dim lRows() As DataRow
            Dim lCount As Integer

            lRows = GridControl1.Invoke(Function() _mdtEpisodeFiles.Select("FileFKey=" & pFolderKey))
            For lCount = 0 To lRows.Length - 1
                Dim row As DataRow = lRows(lCount)
                GridControl1.BeginInvoke(Sub() _mdtEpisodeFiles.Rows.Remove(row))
            Next
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error removing AlbumTracks " & mFolderName & " - " & ex.Message)
        End Try

    End Sub

#End Region


#Region "AlbumTrack"

    ''' <summary>
    ''' Adds one track row under an album. pAlbumKey goes into AlbumFKey, which is how
    ''' RemoveAlbumTracks later finds the row. As with the folder rows, the row is created through
    ''' Invoke and added through a queued BeginInvoke.
    ''' </summary>
    Private Sub AddTrackInfo(pAlbumKey As Integer,
                             pFileName As String,
                             pTitle As String,
                             pArtist As String,
                             pAlbum As String,
                             pCodec As String,
                             pBitRate As String,
                             pDate As Date,
                             pDuration As Single)
        Try

            Dim newRow As DataRow = GridControl1.Invoke(Function() _mdtFiles.NewRow)
            newRow("AlbumFKey") = pAlbumKey
            newRow("FileName") = pFileName
            newRow("Title") = pTitle
            newRow("Artist") = pArtist
            newRow("Album") = pAlbum
            newRow("Duration") = pDuration
            newRow("Codec") = pCodec

            newRow("BitRate") = pBitRate
            newRow("Date") = pDate

            GridControl1.BeginInvoke(Sub() _mdtFiles.Rows.Add(newRow))
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding Album track info " & pFileName & " - " & ex.Message)
        End Try
    End Sub

#End Region


#Region "MediaFile"

    ''' <summary>
    ''' Adds one video file row. pFolderKey goes into FileFKey, the column RemoveVideoFiles selects
    ''' on.
    ''' </summary>
    Private Sub AddFileInfo(pFolderKey As Integer,
                            pFileName As String,
                            pVideoCodec As String,
                            pAudioCodec As String,
                            pDate As Date,
                            pDuration As Single,
                            pTitle As String)
        Try

            Dim lRow As DataRow = GridControl1.Invoke(Function() _mdtVideoFiles.NewRow)
            lRow("FileFKey") = pFolderKey
            lRow("FileName") = pFileName
            lRow("Title") = pTitle
            lRow("Runtime") = pDuration
            lRow("VideoCodec") = pVideoCodec
            lRow("AudioCodec") = pAudioCodec
            lRow("Date") = pDate

            GridControl1.BeginInvoke(Sub() _mdtVideoFiles.Rows.Add(lRow))
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding media file info " & pFileName & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one episode row from an EpisodeProperties object. pFolderKey goes into FileFKey, the
    ''' column RemoveEpisodes selects on, and the other fields are copied one for one.
    ''' </summary>
    Private Sub AddEpisodeInfo(pFolderKey As Integer,
                            pEpisode As EpisodeProperties)
        Try

            Dim lRow As DataRow = GridControl1.Invoke(Function() _mdtEpisodeFiles.NewRow)
            With pEpisode
                lRow("FileFKey") = pFolderKey
                lRow("FileName") = .FileName
                lRow("Title") = .Title
                lRow("EpisodeNo") = .EpisodeNo
                lRow("Season") = .Season
                lRow("Aired") = .Aired
                lRow("IMDB") = .IMDB
                lRow("Plot") = .Plot
                lRow("Cast") = .Cast
                lRow("Directed") = .Directed
                lRow("NFOinfo") = .NFOinfo
                lRow("Runtime") = .Runtime
                lRow("VideoCodec") = .Video
                lRow("AudioCodec") = .Audio
                lRow("Date") = .DateInfo
            End With
            GridControl1.BeginInvoke(Sub() _mdtEpisodeFiles.Rows.Add(lRow))
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error adding episode media file info " & pEpisode.FileName & " - " & ex.Message)
        End Try
    End Sub

#End Region

End Class
