' Prints a report of the rows that match the grid's current filter, for whichever media type the
' form is showing. For each mode the code points a DevExpress SqlDataSource at the SQLite file
' given by mDB.DbPath and builds a select query over that mode's table. It copies GridView1's
' active filter into the query, renaming grid columns whose names differ from the table's, then
' binds a report class to the data source, replaces its detail sort order and opens a print
' preview. Errors from any of these steps are caught per mode and shown with the filter text.
' Option Compare Text makes the Select Case on the mode string case-insensitive.
Option Compare Text

Imports DevExpress.DataAccess
Imports DevExpress.DataAccess.ConnectionParameters
Imports DevExpress.DataAccess.Sql
Imports DevExpress.Drawing.Internal.Fonts
Imports DevExpress.UnitConversion
Imports DevExpress.Utils.Filtering
Imports DevExpress.Utils.Filtering.Internal
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports FanartTv
Imports Hqub.MusicBrainz.API.Entities
Imports MMHDatabase
Imports VelsaVo
Imports VelsaVo.MovieFilesParser
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports TagLib
Imports TMDbLib.Objects.Collections
Imports TMDbLib.Objects.Folders
Imports TMDbLib.Objects.Search

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs only one branch, chosen by mMEDIATYPE_MODE, and each branch opens its own connection
    ''' and data source. Nothing is kept between clicks, so every click reads the database again.
    ''' Nothing is reused from the grid's rows: the grid supplies only its filter expression, and
    ''' the report is filled by a fresh query against the database.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        ' Because of Option Compare Text, a mode of "music" or "TV SERIES" still matches its case.
        ' A mode matching none of the four cases falls through, and the click then does nothing,
        ' with no message.
        Select Case mMEDIATYPE_MODE
            Case "Music"
                Try
                    ' The connection is built from the database path at the time of the click. In
                    ' this branch only, the same parameters are also given to the
                    ' SqlDataSourceMusic component on the form. The report itself is bound to the
                    ' new DS created on the next line.
                    Dim connectionParameters As New SQLiteConnectionParameters With {.FileName = mDB.DbPath, .Password = ""}
                    SqlDataSourceMusic.ConnectionParameters = connectionParameters
                    Dim DS As New SqlDataSource(connectionParameters)
                    ' Build("Albums") names the query "Albums", and that name must match
                    ' R.DataMember set below, or the report finds no data member. The grid filter
                    ' is applied against these table columns, so it must use the table's names,
                    ' such as AlbumName and Audio.
                    Dim query As SelectQuery = SelectQueryFluentBuilder.AddTable("Albums").SelectColumns("Artist", "AlbumName", "Year", "Genre", "Comment", "DR", "Tracks", "TracksAsText", "Duration", "Media", "MediaSize", "MediaDate", "Audio", "Folder", "Source", "Poster", "PosterSize").Build("Albums")

                    ' Each parameter's value is an expression that refers by name to "?Artist"
                    ' with the stated result type. The parameter name and its expression name are
                    ' kept the same in every entry below.
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Artist",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Artist", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "AlbumName",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?AlbumName", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Year",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Year", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Genre",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Genre", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Comment",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Comment", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "DR",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?DR", GetType(String))
                                         })
                    ' Tracks is typed Integer here, while Year is typed String above.
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Tracks",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Tracks", GetType(Integer))
                                         })
                    ' Duration and MediaSize are typed Single, so they carry fractional values.
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Duration",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Duration", GetType(Single))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Audio",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Audio", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Media",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Media", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "MediaSize",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?MediaSize", GetType(Single))
                                         })
                    ' MediaDate is typed DateOnly, not DateTime, so any time-of-day part is not
                    ' part of the parameter type.
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "MediaDate",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?MediaDate", GetType(DateOnly))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Folder",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Folder", GetType(String))
                                         })
                    ' Parameters end here. TracksAsText, Poster and PosterSize are selected above
                    ' but get no parameter.
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Source",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Source", GetType(String))
                                         })
                    ' The grid shows columns named Album and Codec, which are AlbumName and Audio
                    ' in the table. Example: "[Album] = 'Help' And [Codec] = 'FLAC'" becomes
                    ' "[AlbumName] = 'Help' And [Audio] = 'FLAC'". The brackets are part of the
                    ' search text, so an existing "[AlbumName]" is left alone. String.Replace
                    ' stays case-sensitive despite Option Compare Text. An empty filter stays
                    ' empty, and then every album row is selected.
                    query.FilterString = GridView1.ActiveFilterString.Replace("[Album]", "[AlbumName]").Replace("[Codec]", "[Audio]")

                    ' The query must be added to DS before DS is assigned to the report, so that
                    ' DataMember "Albums" can resolve against it.
                    DS.Queries.Add(query)


                    ' The report reads its rows from DS, using the query whose name equals
                    ' DataMember.
                    Dim R As New xtraReportMusic
                    R.DataSource = DS
                    R.DataMember = "Albums"

                    ' TryCast yields Nothing if the report has no DetailBand. In that case the
                    ' next line throws, and the Catch below reports the error.
                    Dim band = TryCast(R.Bands(BandKind.Detail), DetailBand)
                    ' Clearing first replaces any sort order set in the report's designer. Rows
                    ' are then ordered by Artist, then AlbumName within an artist, then Year.
                    band.SortFields.Clear()
                    band.SortFields.Add(New GroupField("Artist"))
                    band.SortFields.Add(New GroupField("AlbumName"))
                    band.SortFields.Add(New GroupField("Year"))
                    Dim printTool As DevExpress.XtraPrinting.PrintTool
                    ' The document, and with it the SQL query, is built when the preview is shown.
                    ' Database and filter errors therefore surface at that call and land in the
                    ' Catch.
                    printTool = New DevExpress.XtraReports.UI.ReportPrintTool(R, False)

                    ' Invoke the Print Preview dialog. 
                    printTool.ShowPreview()
                Catch ex As Exception
                    ' The filter panel text is shown with "Codec" changed to "Audio", so the
                    ' message names the column that was actually queried. Album is not renamed in
                    ' this message.
                    XtraMessageBox.Show("Error creating Music Report: Filter: " & GridView1.FilterPanelText.Replace("Codec", "Audio") & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try

            Case "Music Videos"
                Try
                    ' This follows the same steps as the Music case, against the MusicVideos
                    ' table. It does not touch SqlDataSourceMusic.
                    Dim connectionParameters As New SQLiteConnectionParameters With {.FileName = mDB.DbPath, .Password = ""}
                    Dim DS As New SqlDataSource(connectionParameters)
                    ' This table has Video and Runtime in place of Comment, DR and Duration. The
                    ' query name "MusicVideos" must equal the DataMember set below.
                    Dim query As SelectQuery = SelectQueryFluentBuilder.AddTable("MusicVideos").SelectColumns("Artist", "AlbumName", "Year", "Genre", "Video", "Audio", "Tracks", "TracksAsText", "Runtime", "Media", "MediaSize", "MediaDate", "Folder", "Source", "Poster", "PosterSize").Build("MusicVideos")

                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Artist",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Artist", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "AlbumName",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?AlbumName", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Year",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Year", GetType(String))
                                        })
                    query.Parameters.Add(New QueryParameter With {
                                        .Name = "Genre",
                                        .Type = GetType(Expression),
                                        .Value = New Expression("?Genre", GetType(String))
                                        })
                    ' Runtime, TracksAsText, Poster and PosterSize are selected but get no
                    ' parameter in this branch.
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Tracks",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Tracks", GetType(Integer))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Video",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Video", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Audio",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Audio", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Media",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Media", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "MediaSize",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?MediaSize", GetType(Single))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "MediaDate",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?MediaDate", GetType(DateOnly))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Folder",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Folder", GetType(String))
                                         })
                    query.Parameters.Add(New QueryParameter With {
                                         .Name = "Source",
                                         .Type = GetType(Expression),
                                         .Value = New Expression("?Source", GetType(String))
                                         })

                    ' Only Album is renamed here. A [Codec] term in the grid filter is passed to
                    ' the query unchanged, so the filter can succeed only if MusicVideos has a
                    ' column with the grid's name.
                    query.FilterString = GridView1.ActiveFilterString.Replace("[Album]", "[AlbumName]")

                    DS.Queries.Add(query)


                    ' The report class name is used as declared. Its DataMember matches the
                    ' "MusicVideos" query name built above.
                    Dim R As New XtraReporMusicVideos
                    R.DataSource = DS
                    R.DataMember = "MusicVideos"

                    ' The sort order matches the Music case: Artist, then AlbumName, then Year.
                    Dim band = TryCast(R.Bands(BandKind.Detail), DetailBand)
                    band.SortFields.Clear()
                    band.SortFields.Add(New GroupField("Artist"))
                    band.SortFields.Add(New GroupField("AlbumName"))
                    band.SortFields.Add(New GroupField("Year"))
                    Dim printTool As DevExpress.XtraPrinting.PrintTool
                    printTool = New DevExpress.XtraReports.UI.ReportPrintTool(R, False)

                    ' Invoke the Print Preview dialog. 
                    printTool.ShowPreview()
                Catch ex As Exception
                    ' The title still reads "Music Report", and "Codec" is shown as "Audio" even
                    ' though the query filter was not renamed that way.
                    XtraMessageBox.Show("Error creating Music Report: Filter: " & GridView1.FilterPanelText.Replace("Codec", "Audio") & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            ' As in the two music cases, an error from a bad filter or a missing column is shown
            ' with the filter text rather than raised out of the click handler.
            Case "Movies"
                ' This branch follows the same steps against the Movies table. Its filter is used
                ' with no renaming.
                Try
                    Dim connectionParameters As New SQLiteConnectionParameters With {.FileName = mDB.DbPath, .Password = ""}
                    Dim DS As New SqlDataSource(connectionParameters)
                    ' Twenty columns are selected. Plot, NFOinfo, Poster, PosterSize, Fanart and
                    ' FanartSize get no parameter below.
                    Dim query As SelectQuery = SelectQueryFluentBuilder.AddTable("Movies").SelectColumns(
                                                                                                                         "MovieName",
                                                                                                                         "Year",
                                                                                                                         "Genre",
                                                                                                                         "Cast",
                                                                                                                         "Directed",
                                                                                                                         "Plot",
                                                                                                                         "IMDB",
                                                                                                                         "Runtime",
                                                                                                                         "NFOinfo",
                                                                                                                         "Video",
                                                                                                                         "Audio",
                                                                                                                         "Media",
                                                                                                                         "MediaSize",
                                                                                                                         "MediaDate",
                                                                                                                         "Folder",
                                                                                                                         "Source",
                                                                                                                         "Poster",
                                                                                                                         "PosterSize",
                                                                                                                         "Fanart",
                                                                                                                         "FanartSize").Build("Movies")

                    ' The parameters follow the same name and expression pattern as the music
                    ' cases, keyed to the movie columns.
                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "MovieName",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?MovieName", GetType(String))
                                            })
                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "Year",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?Year", GetType(String))
                                            })
                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "Genre",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?Genre", GetType(String))
                                            })

                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "Cast",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?Cast", GetType(String))
                                            })
                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "Directed",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?Directed", GetType(String))
                                            })
                    query.Parameters.Add(New QueryParameter With {
                                            .Name = "IMDB",
                                            .Type = GetType(Expression),
                                            .Value = New Expression("?IMDB", GetType(String))
                                            })
                    ' Runtime is typed Integer here, while the Music Videos branch gives Runtime
                    ' no parameter.
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Runtime",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Runtime", GetType(Integer))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Video",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Video", GetType(String))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Audio",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Audio", GetType(String))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Media",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Media", GetType(String))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "MediaSize",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?MediaSize", GetType(Single))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "MediaDate",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?MediaDate", GetType(DateOnly))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Folder",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Folder", GetType(String))
                                             })
                    query.Parameters.Add(New QueryParameter With {
                                             .Name = "Source",
                                             .Type = GetType(Expression),
                                             .Value = New Expression("?Source", GetType(String))
                                             })

                    ' The grid filter is passed verbatim, so every column it names must exist
                    ' under that name in Movies. For example, "[MovieName] Like '%Alien%'" works
                    ' as written. An empty filter selects every movie.
                    query.FilterString = GridView1.ActiveFilterString

                    DS.Queries.Add(query)


                    ' DataMember "Movies" matches the name given to the query by Build.
                    Dim R As New XtraReportMovies
                    R.DataSource = DS
                    R.DataMember = "Movies"

                    ' Rows are ordered by MovieName, and titles that share a name are ordered by
                    ' Year.
                    Dim band = TryCast(R.Bands(BandKind.Detail), DetailBand)
                    band.SortFields.Clear()
                    band.SortFields.Add(New GroupField("MovieName"))
                    band.SortFields.Add(New GroupField("Year"))

                    Dim printTool As DevExpress.XtraPrinting.PrintTool
                    printTool = New DevExpress.XtraReports.UI.ReportPrintTool(R, False)

                    ' Invoke the Print Preview dialog. 
                    printTool.ShowPreview()
                Catch ex As Exception
                    ' The filter panel text is shown as-is here, with no column renaming.
                    XtraMessageBox.Show("Error creating Movies Report: Filter: " & GridView1.FilterPanelText & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ' Here too an error from the filter or a missing column is shown in a message.
            Case "TV Series"

                ' This branch adds no query parameters at all. It only selects columns, applies
                ' the filter and binds the report.
                Try
                    Dim connectionParameters As New SQLiteConnectionParameters With {.FileName = mDB.DbPath, .Password = ""}
                    Dim DS As New SqlDataSource(connectionParameters)
                    ' The TV series table is named TVSeriesList, and the query takes that same
                    ' name. It must equal the DataMember set below.
                    Dim query As SelectQuery = SelectQueryFluentBuilder.AddTable("TVSeriesList").SelectColumns("TVSeriesName",
                                                                                                           "Genre",
                                                                                                       "Cast",
                                                                                                              "Plot",
                                                                                                              "IMDB",
                                                                                                              "Runtime",
                                                                                                                     "Episodes",
                                                                                                                     "EpisodesAsText",
                                                                                                                         "Video",
                                                                                                                     "Audio",
                                                                                                             "Media",
                                                                                                     "MediaSize",
                                                                                                      "MediaDate",
                                                                                                      "Folder",
                                                                                                      "Source",
                                                                                                      "Poster",
                                                                                                      "PosterSize",
                                                                                                      "Fanart",
                                                                                                      "FanartSize").Build("TVSeriesList")

                    ' The grid filter is passed verbatim, as in Movies, so the grid's column names
                    ' must equal the TVSeriesList column names.
                    query.FilterString = GridView1.ActiveFilterString

                    DS.Queries.Add(query)

                    ' The report reads the TVSeriesList query from DS.
                    Dim R As New XtraReportTVSeries
                    R.DataSource = DS
                    R.DataMember = "TVSeriesList"

                    ' There is no Year column here, so the detail rows are sorted by TVSeriesName
                    ' alone.
                    Dim band = TryCast(R.Bands(BandKind.Detail), DetailBand)
                    band.SortFields.Clear()
                    band.SortFields.Add(New GroupField("TVSeriesName"))

                    Dim printTool As DevExpress.XtraPrinting.PrintTool
                    printTool = New DevExpress.XtraReports.UI.ReportPrintTool(R, False)

                    ' Invoke the Print Preview dialog. 
                    printTool.ShowPreview()
                Catch ex As Exception
                    ' This is the same error display as Movies, with this report's title. The
                    ' exception does not leave the click handler.
                    XtraMessageBox.Show("Error creating TV Series Report: Filter: " & GridView1.FilterPanelText & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
        End Select

    End Sub

End Class
