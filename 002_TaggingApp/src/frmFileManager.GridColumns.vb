' Sets up the file manager grid's columns for each media mode. Each SetDataAs method unbinds
' GridControl1 and adds that mode's columns to _mdtFolders. For Music Videos and TV Series it also
' builds a child files table joined on FolderKey to FileFKey, so each folder row expands into
' detail rows. After binding and ForceInitialize it sizes the mode's own columns, then calls
' SetUpCommonGridColumms, then turns on ColumnAutoWidth. ViewRegistered styles each detail view
' when it is created, based on mMEDIATYPE_MODE. Option Compare Text makes this file's string tests
' case-insensitive, such as the Select Case on the mode and the "Date" field check.
Option Compare Text

Imports DevExpress.Utils.Filtering
Imports DevExpress.Utils.Filtering.Internal
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports MMHDatabase
Imports VelsaVo
Imports Newtonsoft.Json

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

#Region " DevX Properties "

    ''' <summary>
    ''' Runs when GridControl1 registers a view. The selection settings apply to whatever view
    ''' arrives, and the column layout below applies only to detail views. Column 0 of a detail view
    ''' is its first table column, which is FileFKey in both child tables built in this file.
    ''' </summary>
    Private Sub GridControl1_ViewRegistered(sender As Object, e As ViewOperationEventArgs) Handles GridControl1.ViewRegistered
        Dim detailView As GridView = TryCast(e.View, GridView)
        detailView.Columns(0).Visible = False
        detailView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
        detailView.OptionsSelection.MultiSelect = True
        detailView.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.False

        If e.View.IsDetailView Then

            ' the detail rows are not yet initialised with data but will be when we expand any them.
            ' Now set some column widths which will be applied to the detail rows when they are initialised. 

            Select Case mMEDIATYPE_MODE
                ' Music detail rows link on AlbumFKey. Setting AllowShowHide to False keeps the
                ' hidden key out of the column chooser, so the user cannot show it again.
                Case "Music"

                    detailView.Columns("AlbumFKey").Visible = False
                    detailView.Columns("AlbumFKey").OptionsColumn.AllowShowHide = False

                    detailView.Columns("FileName").Width = 220
                    detailView.Columns("Title").Width = 200
                    detailView.Columns("Album").Width = 180
                    detailView.Columns("Artist").Width = 180
                    ' Only the narrow numeric columns scale with TextScaleFactor, and the text
                    ' columns keep fixed widths. For example, a factor of 1.5 gives Duration a
                    ' width and cap of 135.
                    detailView.Columns("Duration").Width = 90 * TextScaleFactor
                    detailView.Columns("Duration").MaxWidth = 90 * TextScaleFactor
                    detailView.Columns("Duration").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                    detailView.Columns("Duration").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

                    detailView.Columns("Codec").Width = 120
                    detailView.Columns("BitRate").Width = 80 * TextScaleFactor
                    detailView.Columns("Date").Width = 80 * TextScaleFactor

                    ' Marks that a detail view has been configured. SetDataAsMusicVideo and
                    ' SetDataAsTVSeries reset the flag to False before they rebind.
                    mFirstDetailViewHandled = True
                    ' The handler is attached to this particular detail view, so each detail view
                    ' registered here gets its own subscription.
                    AddHandler detailView.CustomColumnDisplayText, New CustomColumnDisplayTextEventHandler(AddressOf CustomColumnDisplayTextForMusicFilesView)

                ' Both modes can share one layout because _mdtVideoFiles and _mdtEpisodeFiles both
                ' have FileFKey, FileName, Title, Runtime, VideoCodec, AudioCodec and Date.
                Case "Music Videos", "TV Series"

                    detailView.Columns("FileFKey").Visible = False
                    detailView.Columns("FileFKey").OptionsColumn.AllowShowHide = False

                    detailView.Columns("FileName").Width = 220
                    detailView.Columns("Title").Width = 200
                    detailView.Columns("Runtime").Width = 90 * TextScaleFactor
                    detailView.Columns("Runtime").MaxWidth = 90 * TextScaleFactor
                    detailView.Columns("Runtime").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                    detailView.Columns("Runtime").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

                    detailView.Columns("VideoCodec").Width = 180
                    detailView.Columns("AudioCodec").Width = 120
                    detailView.Columns("Date").Width = 80 * TextScaleFactor

                    mFirstDetailViewHandled = True
                    AddHandler detailView.CustomColumnDisplayText, New CustomColumnDisplayTextEventHandler(AddressOf CustomColumnDisplayTextForTVSeriesFilesView)

            End Select

        End If

    End Sub

#End Region

#Region " Common Filter Methods "

    ''' <summary>
    ''' Applies only to GridView1's Excel-style filter popups. For the Date column it removes
    ''' text-pattern operators and Between, which leaves the popup's remaining date filters.
    ''' </summary>
    Private Sub gridView1_ShowFilterPopupExcel(sender As Object, e As FilterPopupExcelEventArgs) Handles GridView1.ShowFilterPopupExcel

        If e.Column.FieldName = "Date" Then

            e.HideFilter(CustomUIFilterType.StartsWith)
            e.HideFilter(CustomUIFilterType.DoesNotContain)
            e.HideFilter(CustomUIFilterType.Like)
            e.HideFilter(CustomUIFilterType.NotLike)
            e.HideFilter(CustomUIFilterType.Between)

        End If

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Shared formatting for GridView1. It must run after a SetDataAs method has bound and
    ''' force-initialized the grid, or the column lookups find nothing. Columns that not every mode
    ''' has are guarded with IsNot Nothing. Media, MediaSize, Date, Poster, HashCode and ID are used
    ''' directly because all three SetDataAs methods add them. Any exception ends the method at that
    ''' point, and the settings after it are not applied.
    ''' </summary>
    Private Sub SetUpCommonGridColumms()

        Dim gridView As GridView
        Try

            gridView = GridView1
            For Each col As DevExpress.XtraGrid.Columns.GridColumn In gridView.Columns
                ' Every header starts left-aligned. Later steps, here and in the callers, override
                ' this per column, so they must come after this loop.
                col.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near

                If col.ColumnType = GetType(Date) Then
                    col.OptionsFilter.FilterPopupMode = Columns.FilterPopupMode.Excel
                Else
                    col.OptionsFilter.FilterPopupMode = Columns.FilterPopupMode.Excel
                End If

            Next col

            ' Year exists in Music Videos and Movies but not TV Series, hence the guard.
            If gridView.Columns("Year") IsNot Nothing Then
                gridView.Columns("Year").Width = 40 * TextScaleFactor
                gridView.Columns("Year").MaxWidth = 45 * TextScaleFactor
                gridView.Columns("Year").MinWidth = 40 * TextScaleFactor
                gridView.Columns("Year").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                gridView.Columns("Year").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            End If

            If gridView.Columns("Genre") IsNot Nothing Then
                gridView.Columns("Genre").Width = 60 * TextScaleFactor
                gridView.Columns("Genre").MinWidth = 50 * TextScaleFactor
            End If

            ' Of the folder tables built here, only Music Videos has Tracks.
            If gridView.Columns("Tracks") IsNot Nothing Then
                gridView.Columns("Tracks").Width = 45 * TextScaleFactor
                gridView.Columns("Tracks").MaxWidth = 50 * TextScaleFactor
                gridView.Columns("Tracks").MinWidth = 45 * TextScaleFactor
                gridView.Columns("Tracks").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                gridView.Columns("Tracks").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            End If

            If gridView.Columns("Duration") IsNot Nothing Then
                gridView.Columns("Duration").Width = 60 * TextScaleFactor
                gridView.Columns("Duration").MaxWidth = 70 * TextScaleFactor
                gridView.Columns("Duration").MinWidth = 60 * TextScaleFactor
                gridView.Columns("Duration").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                gridView.Columns("Duration").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            End If

            ' Runtime is present in all three folder tables, but it keeps the guard anyway.
            If gridView.Columns("Runtime") IsNot Nothing Then
                gridView.Columns("Runtime").Width = 60 * TextScaleFactor
                gridView.Columns("Runtime").MaxWidth = 70 * TextScaleFactor
                gridView.Columns("Runtime").MinWidth = 60 * TextScaleFactor
                gridView.Columns("Runtime").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                gridView.Columns("Runtime").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            End If

            gridView.Columns("Media").Width = 40 * TextScaleFactor
            gridView.Columns("Media").MinWidth = 45 * TextScaleFactor

            gridView.Columns("MediaSize").Width = 65 * TextScaleFactor
            gridView.Columns("MediaSize").MaxWidth = 70 * TextScaleFactor
            gridView.Columns("MediaSize").MinWidth = 60 * TextScaleFactor
            ' MediaSize is a Single. With the "n3" format, a value of 4.5 shows as 4.500 with the
            ' current culture's separators.
            gridView.Columns("MediaSize").Caption = "Size (GB)"
            gridView.Columns("MediaSize").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            gridView.Columns("MediaSize").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            gridView.Columns("MediaSize").DisplayFormat.FormatString = "n3"

            gridView.Columns("Date").Width = 80 * TextScaleFactor
            gridView.Columns("Date").MaxWidth = 80 * TextScaleFactor
            gridView.Columns("Date").MinWidth = 80 * TextScaleFactor
            gridView.Columns("Date").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            ' The fixed year-month-day pattern gives every date the same length, which fits the
            ' locked 80-unit width.
            gridView.Columns("Date").DisplayFormat.FormatString = "yyyy-MM-dd"

            ' The raw Poster value is hidden for good. The callers instead caption PosterSize as
            ' "Poster".
            gridView.Columns("Poster").Visible = False
            gridView.Columns("Poster").OptionsColumn.AllowShowHide = False
            If gridView.Columns("PosterSize") IsNot Nothing Then
                gridView.Columns("PosterSize").Width = 80 * TextScaleFactor
                gridView.Columns("PosterSize").MaxWidth = 80 * TextScaleFactor
                gridView.Columns("PosterSize").MinWidth = 80 * TextScaleFactor
            End If

            If gridView.Columns("FanartSize") IsNot Nothing Then
                gridView.Columns("FanartSize").Caption = "FanArt"
                gridView.Columns("FanartSize").Width = 80 * TextScaleFactor
                gridView.Columns("FanartSize").MaxWidth = 80 * TextScaleFactor
                gridView.Columns("FanartSize").MinWidth = 80 * TextScaleFactor
            End If

            ' HashCode and ID stay in the table for the code to use. Neither the grid nor the
            ' column chooser shows them.
            gridView.Columns("HashCode").Visible = False
            gridView.Columns("HashCode").OptionsColumn.AllowShowHide = False

            gridView.Columns("ID").Visible = False
            gridView.Columns("ID").OptionsColumn.AllowShowHide = False

            ' Only clears this local reference. GridView1 itself is untouched.
            gridView = Nothing

        Catch ex As Exception
        End Try

    End Sub

#Region " Music Videos "

    ''' <summary>
    ''' Detaching the data source first lets the grid drop its old binding before the table schema
    ''' changes. _mdtFolders must not already hold these column names, or Add throws
    ''' DuplicateNameException. It must also not belong to another DataSet, or the Tables.Add below
    ''' fails.
    ''' </summary>
    Private Sub SetDataAsMusicVideo()

        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()

        ' Reset so that the next detail view created under this binding starts unhandled.
        mFirstDetailViewHandled = False

        With _mdtFolders.Columns
            ' Columns added without a type are String columns, so Copied, Artist, Year and the
            ' like hold text.
            .Add("Copied")

            .Add("Artist")
            .Add("Album")
            .Add("Year")
            .Add("Tracks", GetType(Integer))
            .Add("Runtime", GetType(Single))
            .Add("Genre")
            .Add("Video")
            .Add("Audio")
            .Add("Media")
            .Add("Folder")
            .Add("Source")
            .Add("Date", GetType(Date))
            .Add("MediaSize", GetType(Single))
            .Add("Poster")
            .Add("PosterSize")

            .Add("HashCode")
            .Add("ID", GetType(Integer))
            ' FolderKey is the parent side of the relation, and it must be Integer to match
            ' FileFKey in the child table.
            .Add("FolderKey", GetType(Integer))
        End With

        '_mdtVideoFiles columns
        _mdtVideoFiles = New DataTable
        ' A new child table is created on every call, so its columns never collide with an earlier
        ' call's.
        With _mdtVideoFiles.Columns
            .Add("FileFKey", GetType(Integer))
            .Add("FileName")
            .Add("Title")
            .Add("Runtime", GetType(Integer))
            .Add("VideoCodec")
            .Add("AudioCodec")
            .Add("Date", GetType(Date))
        End With

        Dim ds As New DataSet
        ds.Tables.Add(_mdtFolders)
        ds.Tables.Add(_mdtVideoFiles)

        ' Set up Relationship between tables
        Dim parentCol As DataColumn = ds.Tables(0).Columns("FolderKey")
        Dim childCol As DataColumn = ds.Tables(1).Columns("FileFKey")
        ' Adding this relation also creates a unique constraint on FolderKey and a foreign key on
        ' FileFKey. For example, a file row with FileFKey 7 appears under the folder row whose
        ' FolderKey is 7, and FolderKey values must be unique.
        Dim relation As New DataRelation("MVFiles", parentCol, childCol)
        ds.Relations.Add(relation)

        ' Binding to the parent table rather than the DataSet lets the grid follow the relation,
        ' so folder rows expand into their file rows.
        GridControl1.DataSource = ds.Tables(0)
        ' Forces the grid to build GridView1's columns now, so the Columns lookups below return
        ' real columns.
        GridControl1.ForceInitialize()

        ' Folder View
        With GridView1

            .VisibleColumns(0).Width = 40

            .Columns("FolderKey").Visible = False
            .Columns("FolderKey").OptionsColumn.AllowShowHide = False

            .Columns("Copied").Width = 45

            .Columns("Artist").Width = 140
            .Columns("Album").Width = 220
            ' Genre is hidden in this mode, but SetUpCommonGridColumms still sizes it because the
            ' column exists.
            .Columns("Genre").Visible = False
            .Columns("Genre").OptionsColumn.AllowShowHide = False
            .Columns("Video").Width = 160
            .Columns("Audio").Width = 150
            .Columns("Folder").Width = 180
            .Columns("Source").Width = 100

            ' This caption stands in for the Poster column, which SetUpCommonGridColumms hides.
            .Columns("PosterSize").Caption = "Poster"

        End With

        ' Runs after the mode-specific widths, so its settings win for any column both touch.
        SetUpCommonGridColumms()

        ' With auto width on, the view stretches the columns to fill its width, so the widths set
        ' above act as proportions within the min and max limits.
        GridView1.OptionsView.ColumnAutoWidth = True

    End Sub

#End Region

#Region " Movies "

    ''' <summary>
    ''' Movies have no child table or relation. _mdtFolders is bound directly, there is no FolderKey
    ''' column, and mFirstDetailViewHandled is left as it is.
    ''' </summary>
    Private Sub SetDataAsMovies()

        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()

        With _mdtFolders.Columns

            .Add("Copied")

            .Add("Movie")
            .Add("Year")
            .Add("Genre")
            .Add("Directed")
            .Add("Cast")
            .Add("IMDB")
            .Add("Plot")
            .Add("NFOinfo")

            .Add("Runtime", GetType(Int32))
            .Add("Video")
            .Add("Audio")
            .Add("Media")
            .Add("Folder")
            .Add("Source")
            .Add("Date", GetType(Date))
            .Add("MediaSize", GetType(Single))
            .Add("Poster")
            .Add("PosterSize")
            .Add("FanartSize")

            .Add("HashCode")
            .Add("ID", GetType(Integer))

        End With

        GridControl1.DataSource = _mdtFolders
        GridControl1.ForceInitialize()

        With GridView1

            .VisibleColumns(0).Width = 40

            .Columns("Copied").Width = 45

            .Columns("Movie").Width = 230
            .Columns("Directed").Width = 100
            .Columns("Cast").Width = 200

            ' IMDB widths scale with TextScaleFactor, like the other short fixed-content columns.
            .Columns("IMDB").Width = 45 * TextScaleFactor
            .Columns("IMDB").MaxWidth = 50 * TextScaleFactor
            .Columns("IMDB").MinWidth = 40 * TextScaleFactor

            .Columns("Plot").Visible = False
            .Columns("Plot").OptionsColumn.AllowShowHide = False

            .Columns("NFOinfo").Visible = False
            .Columns("NFOinfo").OptionsColumn.AllowShowHide = False

            .Columns("Video").Width = 160
            .Columns("Audio").Width = 150

            .Columns("Folder").Width = 180
            .Columns("Source").Width = 100

            .Columns("PosterSize").Caption = "Poster"

        End With

        SetUpCommonGridColumms()

        GridView1.OptionsView.ColumnAutoWidth = True

        ' Custom sort mode makes GridView1 raise its CustomColumnSort event when ordering by
        ' Movie, instead of comparing the cell strings itself.
        GridView1.Columns("Movie").SortMode = ColumnSortMode.Custom

    End Sub

#End Region

#Region " TV Series "

    ''' <summary>
    ''' This follows the same sequence as SetDataAsMusicVideo: unbind, add the folder columns, build
    ''' the child table, relate it, bind and initialize, then apply mode widths and the common
    ''' setup. The same preconditions on _mdtFolders apply.
    ''' </summary>
    Private Sub SetDataAsTVSeries()

        GridControl1.DataSource = Nothing
        GridControl1.RefreshDataSource()

        mFirstDetailViewHandled = False

        With _mdtFolders.Columns
            .Add("Copied")

            .Add("TVSeries")
            .Add("Episodes", GetType(Int32))
            .Add("Runtime", GetType(Int32))
            .Add("Genre")
            .Add("Cast")
            .Add("IMDB")
            .Add("Plot")
            .Add("NFOinfo")
            .Add("Video")
            .Add("Audio")
            .Add("Media")
            .Add("Folder")
            .Add("Source")
            .Add("Date", GetType(Date))
            .Add("MediaSize", GetType(Single))
            .Add("Poster")
            .Add("PosterSize")
            .Add("FanartSize")

            .Add("HashCode")
            .Add("ID", GetType(Integer))
            .Add("FolderKey", GetType(Integer))
        End With

        '_mdtEpisodeFiles columns
        _mdtEpisodeFiles = New DataTable
        With _mdtEpisodeFiles.Columns
            .Add("FileFKey", GetType(Integer))
            .Add("FileName")
            .Add("Title")
            ' EpisodeNo is typed Integer so it sorts numerically. Season and Aired are left as
            ' String columns.
            .Add("EpisodeNo", GetType(Integer))
            .Add("Season")
            .Add("Runtime", GetType(Integer))
            .Add("Aired")
            .Add("Cast")
            .Add("Plot")
            .Add("IMDB")
            .Add("Directed")
            .Add("NFOinfo")

            .Add("VideoCodec")
            .Add("AudioCodec")
            .Add("Date", GetType(Date))

        End With

        Dim ds As New DataSet

        ds.Tables.Add(_mdtFolders)
        ds.Tables.Add(_mdtEpisodeFiles)

        ' Set up Relationship between tables
        Dim parentCol As DataColumn = ds.Tables(0).Columns("FolderKey")
        Dim childCol As DataColumn = ds.Tables(1).Columns("FileFKey")
        ' The relation is named TVEpisodes and joins FolderKey to FileFKey. Both are Integer
        ' columns, which the relation requires.
        Dim relation As New DataRelation("TVEpisodes", parentCol, childCol)
        ds.Relations.Add(relation)

        GridControl1.DataSource = ds.Tables(0)
        GridControl1.ForceInitialize()

        With GridView1

            .VisibleColumns(0).Width = 40

            .Columns("FolderKey").Visible = False
            .Columns("FolderKey").OptionsColumn.AllowShowHide = False

            .Columns("Copied").Width = 45

            .Columns("TVSeries").Width = 230
            ' The field stays "TVSeries" for the code, and only the visible header text changes.
            .Columns("TVSeries").Caption = "TV Series"
            .Columns("Episodes").Width = 60 * TextScaleFactor
            .Columns("Episodes").MaxWidth = 65 * TextScaleFactor
            .Columns("Episodes").MinWidth = 55 * TextScaleFactor

            .Columns("Cast").Width = 200

            .Columns("IMDB").Width = 45 * TextScaleFactor
            .Columns("IMDB").MaxWidth = 50 * TextScaleFactor
            .Columns("IMDB").MinWidth = 40 * TextScaleFactor

            .Columns("Plot").Visible = False
            .Columns("Plot").OptionsColumn.AllowShowHide = False

            .Columns("NFOinfo").Visible = False
            .Columns("NFOinfo").OptionsColumn.AllowShowHide = False

            .Columns("Video").Width = 170
            .Columns("Audio").Width = 160

            .Columns("Folder").Width = 180
            .Columns("Source").Width = 100

            .Columns("PosterSize").Caption = "Poster"

        End With

        SetUpCommonGridColumms()

        ' Applied after SetUpCommonGridColumms because that method first sets every header to
        ' Near. Done earlier, this alignment would be overwritten.
        GridView1.Columns("Episodes").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far

        GridView1.OptionsView.ColumnAutoWidth = True

    End Sub

#End Region

#End Region

End Class
