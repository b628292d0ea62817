' Loads one media type's records from mDB into the DataTables behind GridView1, defines the Music
' schema, persists two codec options, and sets the grid's sort order. SetDataAsMusic builds the
' Music columns, joins the album and track tables with a relation and binds the grid, so it has to
' run before LoadDataFromDatabase fills those tables. LoadDataFromDatabase calls SetSortOrder
' first, then fills the parent rows and then the child rows, pairing BeginUpdate with EndUpdate.
' It also rebuilds _ListOfMediaDirectoriesInDatabase. Option Compare Text makes the media-type
' string comparisons here, such as Select Case and =, case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Timers
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils.Flyout
Imports MMHDatabase
Imports System.Diagnostics.Metrics
Imports DevExpress.Data.Helpers

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

#Region "GridControl Import Routines"

#End Region

    ''' <summary>
    ''' This refills the grid's tables from the database for one media type. It requires _mdtFolders
    ''' to exist, and for Music, Music Videos and TV Series it also needs that type's file table.
    ''' Exceptions during reading end the load and are shown in a message.
    ''' </summary>
    Private Sub LoadDataFromDatabase(ByVal pMediaType As String)

        GridView1.OptionsBehavior.AutoExpandAllGroups = True   ' Needed for Child Rows

        If _mdtFolders Is Nothing Then
            btnRefresh.Visible = False
            Exit Sub    ' Unable to refresh the data
        End If

        ' Sorting is set before any rows are added, so the grid orders the rows as they arrive.
        SetSortOrder(pMediaType)

        ' The bar is reused for each pass below and hidden again at the end of this method.
        ProgressBar1.EditValue = 0
        ProgressBar1.Visible = True
        lblProgressInfo.Text = "Loading Data from database..."

        Select Case pMediaType
            Case "Music"

                ' When the database holds no albums, the Else branch below clears the rows from an
                ' earlier load.
                If mDB.Albums.Any Then

                    ' Both tables are cleared while updates are suspended, so the grid does not
                    ' redraw after each removal.
                    GridView1.BeginUpdate()
                    _mdtFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                    ' The list is rebuilt only when records exist; in the Else branch it keeps
                    ' whatever an earlier load put in it.
                    _ListOfMediaDirectoriesInDatabase = New List(Of clsFolderInDatabase)

                    Try
                        ' Count sets the range before enumeration, so the bar fills once per
                        ' album.
                        ProgressBar1.Properties.Maximum = mDB.Albums.Count
                        For Each dtbMusic As Album In mDB.Albums

                            ' Each entry records the folder, source and hash for the record's ID,
                            ' in the same order as the parent rows.
                            _ListOfMediaDirectoriesInDatabase.Add(New clsFolderInDatabase With {.ID = dtbMusic.AlbumId, .Folder = dtbMusic.Folder, .SoureFolder = dtbMusic.Source, .HashCode = dtbMusic.Hash})

                            Dim dataRow As DataRow = _mdtFolders.NewRow

                            With dtbMusic
                                ' AlbumKey is the parent column of the relation built in
                                ' SetDataAsMusic. The relation's unique constraint means a
                                ' repeated AlbumId throws here, and the Catch ends the load.
                                dataRow("AlbumKey") = .AlbumId
                                dataRow("Artist") = .Artist
                                dataRow("Album") = .AlbumName
                                dataRow("Year") = .Year
                                dataRow("Comment") = .Comment
                                dataRow("Genre") = .Genre
                                dataRow("Tracks") = .Tracks
                                dataRow("Duration") = GetSingle(.Duration)
                                dataRow("DR") = .DR
                                dataRow("Codec") = .Audio
                                dataRow("Media") = .Media
                                dataRow("Folder") = .Folder
                                dataRow("Source") = .Source
                                ' The record's date becomes a DateTime at midnight, so the "Date"
                                ' column holds only the day.
                                dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                ' The stored size is scaled by 0.001 into the Single column; for
                                ' example, 250000 becomes 250.
                                dataRow("MediaSize") = .MediaSize * 0.001
                                dataRow("Poster") = dtbMusic.Poster
                                dataRow("PosterSize") = .PosterSize
                                dataRow("HashCode") = .Hash

                                dataRow("ID") = .AlbumId
                            End With
                            _mdtFolders.Rows.Add(dataRow)
                            ProgressBar1.Increment(1)

                        Next

                        ' The second pass restarts the same bar at 0 with the track count as its
                        ' maximum.
                        If mDB.AlbumTracks.Any Then
                            ProgressBar1.EditValue = 0
                            ProgressBar1.Properties.Maximum = mDB.AlbumTracks.Count

                            For Each dtbTrack As AlbumTrack In mDB.AlbumTracks
                                Dim dataRow As DataRow = _mdtFiles.NewRow
                                With dtbTrack
                                    ' Each AlbumFKey must match an AlbumKey already added above,
                                    ' or the relation's constraint rejects the row. That exception
                                    ' lands in the Catch, which shows it and ends the load, keeping
                                    ' only the rows added so far.
                                    dataRow("AlbumFKey") = .AlbumId
                                    dataRow("FileName") = .FileName
                                    dataRow("Title") = .Title
                                    dataRow("Artist") = .Artist
                                    dataRow("Album") = .Album
                                    dataRow("Duration") = GetSingle(.Duration)
                                    dataRow("Codec") = .Codec
                                    dataRow("BitRate") = .Bitrate
                                    dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                End With
                                _mdtFiles.Rows.Add(dataRow)
                                ProgressBar1.Increment(1)
                            Next

                        End If

                    Catch ex As Exception
                        ' Only the message is shown. Rows added before the failure stay in the
                        ' tables and are displayed once EndUpdate runs.
                        XtraMessageBox.Show(ex.Message)
                    Finally
                        ' EndUpdate runs in Finally, so the grid is redrawn even after an
                        ' exception. It pairs with the BeginUpdate above.
                        GridView1.EndUpdate()

                    End Try
                Else
                    ' These tables are cleared without BeginUpdate, so any rows from an earlier
                    ' load disappear here.
                    _mdtFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                End If

            Case "Music Videos"

                If mDB.MusicVideos.Any Then

                    GridView1.BeginUpdate()
                    _mdtVideoFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                    ' The music-video file rows go into _mdtVideoFiles, not _mdtFiles.
                    _ListOfMediaDirectoriesInDatabase = New List(Of clsFolderInDatabase)

                    Try
                        ProgressBar1.Properties.Maximum = mDB.MusicVideos.Count

                        For Each dtbMusicVideo As MusicVideo In mDB.MusicVideos

                            _ListOfMediaDirectoriesInDatabase.Add(New clsFolderInDatabase With {.ID = dtbMusicVideo.MusicVideoId, .Folder = dtbMusicVideo.Folder, .SoureFolder = dtbMusicVideo.Source, .HashCode = dtbMusicVideo.Hash})

                            Dim dataRow As DataRow = _mdtFolders.NewRow

                            With dtbMusicVideo
                                dataRow("Artist") = .Artist
                                dataRow("Album") = .AlbumName
                                dataRow("Year") = .Year
                                dataRow("Genre") = .Genre
                                dataRow("Tracks") = .Tracks
                                dataRow("Runtime") = GetSingle(.Runtime)
                                dataRow("Video") = .Video
                                dataRow("Audio") = .Audio
                                dataRow("Media") = .Media
                                dataRow("Folder") = .Folder
                                dataRow("Source") = .Source
                                dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                ' This size is scaled by 0.0001; for example, 250000 becomes 25.
                                dataRow("MediaSize") = .MediaSize * 0.0001
                                dataRow("Poster") = dtbMusicVideo.Poster
                                dataRow("PosterSize") = .PosterSize
                                dataRow("HashCode") = .Hash

                                dataRow("ID") = .MusicVideoId
                                ' FolderKey takes the same ID that the child rows below put in
                                ' FileFkey, which is how each file row is tied to its folder row.
                                dataRow("FolderKey") = .MusicVideoId
                            End With

                            _mdtFolders.Rows.Add(dataRow)
                            ProgressBar1.Increment(1)
                        Next

                        If mDB.MusicVideoFiles.Any Then
                            ProgressBar1.EditValue = 0
                            ProgressBar1.Properties.Maximum = mDB.MusicVideoFiles.Count

                            For Each dtbFileName As MusicVideoFile In mDB.MusicVideoFiles

                                Dim dataRow As DataRow = _mdtVideoFiles.NewRow
                                With dtbFileName
                                    ' FileFkey takes the parent's MusicVideoId, matching the
                                    ' FolderKey set on the parent row.
                                    dataRow("FileFkey") = .MusicVideoId
                                    dataRow("FileName") = .FileName
                                    dataRow("Title") = .Title
                                    dataRow("Runtime") = GetSingle(.Runtime)
                                    dataRow("VideoCodec") = .VideoCodec
                                    dataRow("AudioCodec") = .AudioCodec
                                    dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                End With

                                _mdtVideoFiles.Rows.Add(dataRow)
                                ProgressBar1.Increment(1)
                            Next
                        End If

                    Catch ex As Exception
                        XtraMessageBox.Show(ex.Message)
                    Finally
                        GridView1.EndUpdate()

                    End Try
                Else
                    _mdtVideoFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                End If

            Case "Movies"

                If mDB.Movies.Any Then

                    GridView1.BeginUpdate()
                    ' Movies fill only _mdtFolders; no child file table is loaded for this type.
                    _mdtFolders.Rows.Clear()
                    _ListOfMediaDirectoriesInDatabase = New List(Of clsFolderInDatabase)

                    Try

                        ProgressBar1.Properties.Maximum = mDB.Movies.Count
                        For Each dtbMovie As Movie In mDB.Movies

                            _ListOfMediaDirectoriesInDatabase.Add(New clsFolderInDatabase With {.ID = dtbMovie.MovieId, .Folder = dtbMovie.Folder, .SoureFolder = dtbMovie.Source, .HashCode = dtbMovie.Hash})

                            Dim dataRow As DataRow = Me._mdtFolders.NewRow

                            With dtbMovie
                                dataRow("Movie") = .MovieName
                                dataRow("Year") = .Year
                                dataRow("Genre") = GetString(.Genre)
                                dataRow("Cast") = GetString(.Cast)
                                dataRow("Directed") = GetString(.Directed)
                                dataRow("IMDB") = GetString(.IMDB)
                                dataRow("Plot") = GetString(.Plot)
                                dataRow("NFOinfo") = GetString(.NFOinfo)
                                ' A missing runtime is stored as 0 rather than left empty, so the
                                ' column always holds a number.
                                If .Runtime.HasValue Then
                                    dataRow("Runtime") = GetSingle(.Runtime)
                                Else
                                    dataRow("Runtime") = 0
                                End If
                                dataRow("Video") = .Video
                                dataRow("Audio") = .Audio
                                dataRow("Media") = .Media
                                dataRow("Folder") = .Folder
                                dataRow("Source") = .Source
                                dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                dataRow("MediaSize") = .MediaSize * 0.001
                                dataRow("Poster") = dtbMovie.Poster
                                dataRow("PosterSize") = .PosterSize
                                dataRow("FanartSize") = .FanartSize
                                dataRow("HashCode") = .Hash

                                dataRow("ID") = .MovieId
                            End With

                            Me._mdtFolders.Rows.Add(dataRow)
                            ProgressBar1.Increment(1)
                        Next

                    Catch ex As Exception
                        XtraMessageBox.Show(ex.Message)
                    Finally
                        GridView1.EndUpdate()

                    End Try
                Else
                    _mdtFolders.Rows.Clear()
                End If

                ' Auto column width is switched on after a Movies load whether or not any rows
                ' were found.
                GridView1.OptionsView.ColumnAutoWidth = True

            Case "TV Series"

                If mDB.TVSeriesList.Any Then

                    GridView1.BeginUpdate()
                    ' Episode rows live in _mdtEpisodeFiles and are cleared together with the
                    ' series rows.
                    _mdtEpisodeFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                    _ListOfMediaDirectoriesInDatabase = New List(Of clsFolderInDatabase)

                    Try

                        ProgressBar1.Properties.Maximum = mDB.TVSeriesList.Count
                        For Each dtbTVSerie As TVSeries In mDB.TVSeriesList

                            _ListOfMediaDirectoriesInDatabase.Add(New clsFolderInDatabase With {.ID = dtbTVSerie.TVSeriesId, .Folder = dtbTVSerie.Folder, .SoureFolder = dtbTVSerie.Source, .HashCode = dtbTVSerie.Hash})

                            Dim dataRow As DataRow = Me._mdtFolders.NewRow

                            With dtbTVSerie
                                dataRow("TVSeries") = .TVSeriesName
                                dataRow("Episodes") = .Episodes
                                dataRow("Genre") = GetString(.Genre)
                                dataRow("Cast") = GetString(.Cast)
                                dataRow("IMDB") = GetString(.IMDB)
                                dataRow("Plot") = GetString(.Plot)
                                dataRow("NFOinfo") = GetString(.NFOinfo)
                                If .Runtime.HasValue Then
                                    dataRow("Runtime") = GetSingle(.Runtime)
                                Else
                                    dataRow("Runtime") = 0
                                End If
                                dataRow("Video") = .Video
                                dataRow("Audio") = .Audio
                                dataRow("Media") = .Media
                                dataRow("Folder") = .Folder
                                dataRow("Source") = .Source
                                dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))
                                dataRow("MediaSize") = .MediaSize * 0.001
                                dataRow("Poster") = dtbTVSerie.Poster
                                dataRow("PosterSize") = .PosterSize
                                dataRow("FanartSize") = .FanartSize
                                dataRow("HashCode") = .Hash

                                dataRow("ID") = .TVSeriesId
                                ' FolderKey repeats the series ID so the episode rows, whose
                                ' FileFkey is set from the same TVSeriesId, can be tied to it.
                                dataRow("FolderKey") = .TVSeriesId
                            End With

                            Me._mdtFolders.Rows.Add(dataRow)
                            ProgressBar1.Increment(1)
                        Next

                        If mDB.Episodes.Any Then
                            ProgressBar1.EditValue = 0
                            ProgressBar1.Properties.Maximum = mDB.Episodes.Count
                            For Each dtbEpisode As EpisodeFile In mDB.Episodes

                                Dim dataRow As DataRow = _mdtEpisodeFiles.NewRow

                                With dtbEpisode
                                    ' Each episode points to its series through TVSeriesId. Unlike
                                    ' the series fields above, the episode text fields are
                                    ' assigned as they come, without GetString.
                                    dataRow("FileFkey") = .TVSeriesId
                                    dataRow("FileName") = .FileName
                                    dataRow("Title") = .Title
                                    dataRow("EpisodeNo") = .EpisodeNo
                                    dataRow("Season") = .Season
                                    dataRow("Aired") = .Aired
                                    dataRow("Plot") = .Plot
                                    dataRow("IMDB") = .IMDB
                                    dataRow("Cast") = .Cast
                                    dataRow("Directed") = .Directed
                                    dataRow("NFOinfo") = .NFOinfo
                                    dataRow("Runtime") = GetSingle(.Runtime)
                                    dataRow("VideoCodec") = .VideoCodec
                                    dataRow("AudioCodec") = .AudioCodec
                                    dataRow("Date") = .MediaDate.ToDateTime(TimeOnly.Parse("00:00:00"))

                                End With

                                Me._mdtEpisodeFiles.Rows.Add(dataRow)
                                ProgressBar1.Increment(1)
                            Next
                        End If

                    Catch ex As Exception
                        XtraMessageBox.Show(ex.Message)
                    Finally
                        GridView1.EndUpdate()

                    End Try
                Else
                    _mdtEpisodeFiles.Rows.Clear()
                    _mdtFolders.Rows.Clear()
                End If
        End Select

        ' The button is shown when the grid has rows after loading. It is not hidden here when the
        ' grid is empty.
        If GridView1.RowCount > 0 Then btnRefresh.Visible = True
        ProgressBar1.Visible = False
        lblProgressInfo.Text = ""

    End Sub

#Region "Checkbox Definitions"

    ''' <summary>
    ''' Stores the codec option and saves it at once. The first-file option is enabled only for the
    ''' types that load per-file child rows.
    ''' </summary>
    Private Sub chkGetCodecInfo_CheckedChanged(sender As Object, e As EventArgs) Handles chkGetCodecInfo.CheckedChanged
        mGetCodecInfo = chkGetCodecInfo.Checked
        ' CStr writes the Boolean as "True" or "False", and Persist saves the setting on each
        ' change.
        ConfigManager.Write("FileManagerGetCodecInfo", CStr(mGetCodecInfo))
        ConfigManager.Persist()
        ' Movies load no child file table, so for Movies and any other mode the first-file
        ' checkbox stays disabled.
        If mMEDIATYPE_MODE = "Music" Or mMEDIATYPE_MODE = "TV Series" Or mMEDIATYPE_MODE = "Music Videos" Then
            chkOnlyForFirstFileInFolder.Enabled = mGetCodecInfo
        Else
            chkOnlyForFirstFileInFolder.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Saves the first-file-only codec setting at once whenever the checkbox changes.
    ''' </summary>
    Private Sub chkOnlyForFirstFileInFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkOnlyForFirstFileInFolder.CheckedChanged
        mGetCodecForFirstMediaFileOnly = chkOnlyForFirstFileInFolder.Checked
        ConfigManager.Write("GetCodecFirstOnly", CStr(mGetCodecForFirstMediaFileOnly))
        ConfigManager.Persist()
    End Sub

#End Region

    ''' <summary>
    ''' Applies the default grid ordering for the current media type.
    ''' </summary>
    Private Sub SetSortOrder(ByVal pSortType As String)
        Try
            ' The case is picked from mMEDIATYPE_MODE. An empty mode removes all sorting.
            Select Case mMEDIATYPE_MODE
                Case ""
                    GridView1.ClearSorting()
                Case "Music", "Music Videos"
                    ' Artist is added before Album, so rows sort by artist first and then by album
                    ' within each artist.
                    GridView1.SortInfo.AddRange(New GridColumnSortInfo() {
                    New GridColumnSortInfo(Me.GridView1.Columns("Artist"), DevExpress.Data.ColumnSortOrder.Ascending),
                    New GridColumnSortInfo(Me.GridView1.Columns("Album"), DevExpress.Data.ColumnSortOrder.Ascending)})
                ' Movies and TV Series sort on one name column each.
                Case "Movies"
                    GridView1.Columns("Movie").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
                Case "TV Series"
                    GridView1.Columns("TVSeries").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            End Select
        Catch ex As Exception
        End Try
    End Sub

#Region "Create Datatable for Folders and Files"

    ''' <summary>
    ''' Defines the Music columns, links albums to tracks and binds the grid to the album table.
    ''' </summary>
    Private Sub SetDataAsMusic()

        ' The grid is detached before columns are added, so it does not bind to a table whose
        ' schema is changing.
        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()

        mFirstDetailViewHandled = False

        ' Columns added by name only are String columns. The Music columns are added to the
        ' existing _mdtFolders, so that table must not already hold columns with these names.
        With _mdtFolders.Columns
            .Add("AlbumKey", GetType(Integer))
            .Add("Copied")
            .Add("Artist")
            .Add("Album")
            .Add("Year")
            .Add("Tracks", GetType(Integer))
            .Add("Duration", GetType(Single))
            .Add("Genre")
            .Add("Comment")
            .Add("Codec")
            .Add("DR")
            .Add("Media")
            .Add("Folder")
            .Add("Source")
            .Add("Date", GetType(Date))
            .Add("MediaSize", GetType(Single))
            .Add("Poster")
            .Add("PosterSize")
            .Add("HashCode")
            .Add("ID", GetType(Integer))
        End With

        ' The track table is created fresh here, so its columns start empty.
        _mdtFiles = New DataTable
        With _mdtFiles.Columns
            .Add("AlbumFKey", GetType(Integer))
            .Add("FileName")
            .Add("Title")
            .Add("Album")
            .Add("Artist")
            .Add("Duration", GetType(Single))
            .Add("Codec")
            .Add("BitRate")
            .Add("Date", GetType(Date))
        End With

        ' Both tables join a new DataSet. A DataTable can belong to only one DataSet, so
        ' _mdtFolders must not already be in another.
        Dim mydsAlbums As New DataSet()
        mydsAlbums.Tables.Add(_mdtFolders)
        mydsAlbums.Tables.Add(_mdtFiles)
        Dim column1 As DataColumn = mydsAlbums.Tables(0).Columns("AlbumKey")
        Dim column2 As DataColumn = mydsAlbums.Tables(1).Columns("AlbumFKey")
        ' The relation adds a unique constraint on AlbumKey and a foreign key on AlbumFKey. Later
        ' track rows therefore need an existing album key, and album keys must be unique.
        mydsAlbums.Relations.Add("AlbumsTracks", column1, column2)

        ' Binding the parent table lets the grid reach the tracks through the "AlbumsTracks"
        ' relation.
        GridControl1.DataSource = mydsAlbums.Tables(0)
        ' ForceInitialize creates the grid columns now, so the lookups by name below find them.
        GridControl1.ForceInitialize()

        Try
            With GridView1
                ' VisibleColumns(0) refers to whichever column is first visible at this moment.
                .VisibleColumns(0).Width = 40
                .Columns("AlbumKey").Visible = False
                .Columns("AlbumKey").OptionsColumn.AllowShowHide = False
                .Columns("Copied").Width = 40
                .Columns("Artist").Width = 130
                .Columns("Album").Width = 230
                .Columns("Comment").Width = 100
                .Columns("Codec").Width = 150
                ' The DR widths scale with the text size; for example, a factor of 1.25 gives a
                ' width and minimum of 50 and a maximum of CInt(56.25) = 56.
                .Columns("DR").Width = CInt(40 * TextScaleFactor)
                .Columns("DR").MaxWidth = CInt(45 * TextScaleFactor)
                .Columns("DR").MinWidth = CInt(40 * TextScaleFactor)
                .Columns("Folder").Width = 180
                .Columns("Source").Width = 100
                .Columns("PosterSize").Caption = "AlbumArt"
            End With

        Catch ex As Exception

        End Try

        ' Shared column setup runs after the Music-specific widths, even when the block above
        ' failed.
        SetUpCommonGridColumms()

    End Sub

#End Region

End Class
