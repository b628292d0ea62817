' Part of a form that lists audio and video files in a DevExpress grid for tagging and renaming,
' with the grid bound to the mdtFiles table and grouped by folder. SetUpGridForContext binds the
' table, sets up the bound columns, adds the unbound Icon, TrackNo and DiscNo columns on first
' load, and connects a MatroskaHelper, the group-row buttons and the tag editor to GridView1. The
' helper writes to the same table through its AddNewRow event and reports errors and progress
' through its other events, and the handlers move that work onto the UI thread when needed.
' EnableDisableControls switches the commands on or off depending on whether the table has rows,
' and AddRowToGrid turns one file's tag data into a new grid row.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevExpress.DataAccess.Native.Web
Imports DevExpress.Pdf.Native.BouncyCastle.Asn1.X509
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports.Parameters
Imports VelsaVo
Imports NAudio

Partial Public Class frmRenameMusicVideos
    Inherits XtraForm

#Region "Form, Grid Settings, Events & Read & Save Settings"
    ''' <summary>
    ''' Any exception inside the Try, such as a column name the table does not have, silently ends
    ''' the rest of the column setup. The sorting, grouping and helper wiring after the Try still
    ''' run.
    ''' </summary>
    Private Sub SetUpGridForContext(pContext As String)

        ' The tag button stays visible only when the context is "Audio" and _NoSpltMKVOption is
        ' True. For example, with "Audio" and False, this line shows it and the next line hides it
        ' again.
        btnTag.Visible = _AudioOrVideoFileContext = "Audio"
        If Not _NoSpltMKVOption Then btnTag.Visible = _NoSpltMKVOption

        Try

            ' The table is bound first so that the view has bound columns, matching the table's
            ' fields, for the lookups by name below.
            GridControl1.DataSource = mdtFiles

            ' A new helper is created on every call and shares mdtFiles as its UI table, so the
            ' rows it adds through AddNewRow appear in this grid. Because its events are wired
            ' with Handles, assigning a new instance moves those handlers to it.
            oMatroskaHelper = New MatroskaHelper
            oMatroskaHelper.UIDataTable = mdtFiles
            oMatroskaHelper.FileNameTrackSeparator = gFilenameTrackSeparator

            With GridView1
                .Columns("Original").Width = 170
                .Columns("Original").Caption = "File Name"
                .Columns("Original").OptionsColumn.ReadOnly = True
                .Columns("NewName").Width = 170
                .Columns("NewName").Caption = "Proposed (New) File Name"


                .Columns("Folder").Visible = False
                .Columns("Folder").OptionsColumn.ReadOnly = True
                .Columns("Folder").OptionsColumn.AllowShowHide = False

                .Columns("Artist").Width = 160

                .Columns("Title").Width = 200

                .Columns("Album").Width = 190
                .Columns("AlbumArtist").Width = 160
                .Columns("Genre").Width = 80
                .Columns("Comment").Width = 80
                ' Only the maximum width is scaled by TextScaleFactor here, which caps Comment at
                ' 160 scaled units while its starting width stays 80.
                .Columns("Comment").MaxWidth = 160 * TextScaleFactor
                .Columns("Year").Width = 40 * TextScaleFactor
                .Columns("Year").OptionsColumn.FixedWidth = True
                .Columns("Year").OptionsColumn.AllowSize = False
                .Columns("Year").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                .Columns("Year").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                .Columns("DiscSubTitle").Visible = False
                .Columns("DiscSubTitle").Caption = "DiscTitle"

                .Columns("Duration").Visible = False
                .Columns("Duration").OptionsColumn.ReadOnly = True
                .Columns("Duration").OptionsColumn.FixedWidth = True
                .Columns("Duration").Width = 55 * TextScaleFactor
                .Columns("Duration").MaxWidth = 60 * TextScaleFactor
                .Columns("Duration").MinWidth = 55 * TextScaleFactor
                .Columns("Duration").OptionsColumn.AllowSize = False

                .Columns("Remixed").Visible = False

                .Columns("Type").Visible = False
                .Columns("Type").Width = 40 * TextScaleFactor
                .Columns("Type").OptionsColumn.FixedWidth = True
                .Columns("Type").OptionsColumn.AllowSize = False
                .Columns("Type").OptionsColumn.ReadOnly = True
                .Columns("Type").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                .Columns("Type").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center


                .Columns("Info").Visible = False
                .Columns("Info").OptionsColumn.AllowShowHide = False
                .Columns("Info").OptionsColumn.ReadOnly = True

                ' Any non-empty context other than "Audio", for example "Video" with
                ' _NoSpltMKVOption False, hides the music tag columns and shows Duration instead.
                If _AudioOrVideoFileContext <> "Audio" AndAlso _AudioOrVideoFileContext <> "" AndAlso Not _NoSpltMKVOption Then
                    .Columns("Artist").Visible = False
                    .Columns("Title").Visible = False
                    .Columns("Album").Visible = False
                    .Columns("AlbumArtist").Visible = False
                    .Columns("Year").Visible = False
                    .Columns("Genre").Visible = False
                    .Columns("Comment").Visible = False
                    .Columns("Duration").Visible = True
                End If

                .Columns("Track").Visible = False
                .Columns("Track").OptionsColumn.AllowShowHide = False

                .Columns("TrackCount").Visible = False
                .Columns("TrackCount").OptionsColumn.AllowShowHide = False
                .Columns("Disc").Visible = False
                .Columns("Disc").OptionsColumn.AllowShowHide = False
                .Columns("DiscCount").Visible = False
                .Columns("DiscCount").OptionsColumn.AllowShowHide = False
                .Columns("MUSICBRAINZ_ArtistID").Visible = False
                .Columns("MUSICBRAINZ_ArtistID").Caption = "ArtistID"
                .Columns("MUSICBRAINZ_AlbumArtistID").Visible = False
                .Columns("MUSICBRAINZ_AlbumArtistID").Caption = "AlbumArtistID"
                .Columns("MUSICBRAINZ_AlbumID").Visible = False
                .Columns("MUSICBRAINZ_AlbumID").Caption = "AlbumID"
                .Columns("MUSICBRAINZ_ReleaseGroupID").Visible = False
                .Columns("MUSICBRAINZ_ReleaseGroupID").Caption = "ReleaseGroupID"

                .Columns("Cover").Visible = False
                .Columns("Cover").OptionsColumn.ReadOnly = True
                .Columns("Cover").OptionsColumn.FixedWidth = True
                .Columns("Cover").OptionsColumn.AllowSize = False
                .Columns("Cover").OptionsColumn.ShowInCustomizationForm = False
                .Columns("Cover").OptionsColumn.AllowShowHide = False
                .Columns("Cover").Caption = ""

                .Columns("IsChapter").Visible = False
                .Columns("IsChapter").OptionsColumn.ReadOnly = True
                .Columns("IsChapter").OptionsColumn.AllowShowHide = False

                .Columns("MatroskaFileID").Visible = False
                .Columns("MatroskaFileID").OptionsColumn.ReadOnly = True
                .Columns("MatroskaFileID").OptionsColumn.AllowShowHide = False

                .Columns("NoOfChapters").Visible = False
                .Columns("NoOfChapters").OptionsColumn.ReadOnly = True
                .Columns("NoOfChapters").OptionsColumn.AllowShowHide = False

                .Columns("ChapterIndex").Visible = False
                .Columns("ChapterIndex").OptionsColumn.ReadOnly = True
                .Columns("ChapterIndex").OptionsColumn.AllowShowHide = False
                ' The field name must match the table column exactly as written here, or the
                ' lookup fails and the Catch skips the remaining setup.
                .Columns("ChapertUID").Visible = False
                .Columns("ChapertUID").OptionsColumn.ReadOnly = True
                .Columns("ChapertUID").OptionsColumn.AllowShowHide = False
                .Columns("StartTimeDec").Visible = False

                .Columns("StartTimeDec").OptionsColumn.ReadOnly = True
                .Columns("StartTimeDec").OptionsColumn.AllowShowHide = False
                .Columns("EndTimeDec").Visible = False
                .Columns("EndTimeDec").OptionsColumn.ReadOnly = True
                .Columns("EndTimeDec").OptionsColumn.AllowShowHide = False

                ' The unbound columns are added only while the form is loading, so later calls
                ' restyle the existing columns instead of adding duplicates.
                If _IsLoading Then 'Add columns

                    GridView1.Columns.Add(New GridColumn() With {
                                                    .FieldName = "Icon",
                                                    .UnboundDataType = GetType(String),
                                                    .Visible = True
                                                    })
                    .Columns("Icon").OptionsColumn.ShowCaption = False
                    .Columns("Icon").OptionsColumn.ReadOnly = True
                    .Columns("Icon").VisibleIndex = 0
                    ' The column is as wide as the scaled row height, which gives a roughly square
                    ' cell for the icon.
                    .Columns("Icon").Width = GridView1.RowHeight * TextScaleFactor
                    .Columns("Icon").OptionsColumn.FixedWidth = True
                    .Columns("Icon").OptionsColumn.AllowSize = False

                    GridView1.Columns.Add(New GridColumn() With {
                                                    .FieldName = "TrackNo",
                                                    .UnboundDataType = GetType(String),
                                                    .Visible = True
                                                    })
                    .Columns("TrackNo").Caption = "Track"
                    .Columns("TrackNo").OptionsColumn.ReadOnly = True
                    ' Using the current count of visible columns as the index places Track after
                    ' every column that is already visible.
                    .Columns("TrackNo").VisibleIndex = GridView1.VisibleColumns.Count
                    .Columns("TrackNo").Width = 50 * TextScaleFactor
                    .Columns("TrackNo").OptionsColumn.FixedWidth = True
                    .Columns("TrackNo").OptionsColumn.AllowSize = False
                    .Columns("TrackNo").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                    .Columns("TrackNo").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

                    GridView1.Columns.Add(New GridColumn() With {
                                                    .FieldName = "DiscNo",
                                                    .UnboundDataType = GetType(String),
                                                    .Visible = False
                                                    })


                    .Columns("DiscNo").Caption = "Disc"
                    .Columns("DiscNo").OptionsColumn.ReadOnly = True
                    .Columns("DiscNo").VisibleIndex = GridView1.VisibleColumns.Count + 1
                    .Columns("DiscNo").Visible = False
                    .Columns("DiscNo").Width = 50 * TextScaleFactor
                    .Columns("DiscNo").OptionsColumn.FixedWidth = True
                    .Columns("DiscNo").OptionsColumn.AllowSize = False
                    .Columns("DiscNo").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                    .Columns("DiscNo").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                End If

            End With
            ' The handler fills the Icon, TrackNo and DiscNo cells, which have no table field
            ' behind them. It is attached on every call of this method, outside the loading check.
            AddHandler GridView1.CustomUnboundColumnData, AddressOf UpdateUnboundColumn

        Catch ex As Exception

        End Try

        With GridView1
            ' With a Custom sort mode, the view orders file names through its CustomColumnSort
            ' event rather than by plain text comparison.
            .Columns("Original").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            .Columns("Original").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            ' Folder is hidden but still works as the group column, so files are listed under one
            ' group row per folder. ExpandAllGroups opens every group.
            .Columns("Folder").Group()
            .OptionsMenu.EnableGroupPanelMenu = False
            .OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
            .OptionsView.ColumnAutoWidth = True
            .ExpandAllGroups()
        End With
        ' The helper places a "Select TRACKS" button on each Folder group row, sized with the same
        ' TextScaleFactor as the columns.
        _GroupRowButtonHelper = New clsGroupRowButtonHelper(GridView1, GridView1.Columns("Folder"), "Select TRACKS", TextScaleFactor)

        oGridHelper = New GridHelper(GridView1)

        ' The tag editor works directly on GridView1 rows. The artist and cell-update settings are
        ' copied once here, so later changes to the fields do not reach it until this runs again.
        With UcntrlTagEditor1
            .GridView = GridView1
            .UseArtistInFileName = _UseArtistInFileName
            .GridCellUpdateFromTagEditorMode = gCellUpdateFromTagEditorMode
        End With

    End Sub
    ''' <summary>
    ''' With nothing saved, the defaults give an empty last folder, JRiver XML off, output type
    ''' "MKV" and artist-in-filename off. Only the JRiver and output-format settings are pushed into
    ''' controls here, and _UseArtistInFileName reaches the tag editor only when SetUpGridForContext
    ''' runs afterwards.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)
        _LastFolderSelected = ConfigManager.Read("MVRenameListFolder", "")
        _UseJRiverXMLfiles = ConfigManager.ReadBoolean("UseJRiverXMLfiles", False)
        _LastOutputType = ConfigManager.Read("MVLastOutputType", "MKV")
        _UseArtistInFileName = ConfigManager.ReadBoolean("UseArtistInFileName", False)

        chkJRiverXMLFiles.Checked = _UseJRiverXMLfiles
        cboOutputFormat.Text = _LastOutputType

    End Sub

    ''' <summary>
    ''' An empty table disables every file command, hides the JRiver checkbox and clears the tag
    ''' editor. Note that the non-empty branch never makes that checkbox visible again.
    ''' </summary>
    Private Sub EnableDisableControls()
        If mdtFiles.Rows.Count = 0 Then
            btnPaste.Enabled = False
            btnRemove.Enabled = False
            btnClear.Enabled = False
            btnPlay.Enabled = False
            btnRename.Enabled = False
            btnTag.Enabled = False
            btnTagAndRename.Enabled = False
            barBtnReNumberFiles.Enabled = False
            bbtnDiscNoPrefix.Enabled = False
            beditDiscNumber.Enabled = False
            BarStaticItem1.Enabled = False
            bbGetTracksFromMusicBrainz.Enabled = False
            bbtnEditSelctedTags.Enabled = False
            bbCopyTitleTagToNewName.Enabled = False
            bbtnGetInfofromFileName.Enabled = False
            bbFindReplace.Enabled = False
            btnSaveCue.Enabled = False
            btnExportToPDF.Enabled = False
            chkJRiverXMLFiles.Visible = False
            UcntrlTagEditor1.Enabled = False
            UcntrlTagEditor1.ClearData()
        Else
            btnPaste.Enabled = True
            btnRemove.Enabled = True
            btnClear.Enabled = True
            btnPlay.Enabled = True
            barBtnReNumberFiles.Enabled = True
            bbtnDiscNoPrefix.Enabled = True
            beditDiscNumber.Enabled = True
            BarStaticItem1.Enabled = True
            UcntrlTagEditor1.Enabled = True
            bbGetTracksFromMusicBrainz.Enabled = True
            bbtnEditSelctedTags.Enabled = True
            bbCopyTitleTagToNewName.Enabled = True
            bbtnGetInfofromFileName.Enabled = True
            bbFindReplace.Enabled = True

            ' With rows present, the tag and cue buttons are shown whatever the context, which
            ' overrides the visibility chosen in SetUpGridForContext.
            btnTag.Visible = True
            btnTag.Enabled = True
            btnSaveCue.Enabled = True
            btnSaveCue.Visible = True
            btnExportToPDF.Enabled = True

            btnTagAndRename.Enabled = True
            btnRename.Enabled = True

        End If
        ' DoEvents lets the new enabled states paint before the caller continues with any
        ' long-running work.
        Application.DoEvents()
    End Sub


#End Region

    Private Sub oMatroskaHelper_ErrorEvent(pErrorMsg As String) Handles oMatroskaHelper.ErrorEvent
        XtraMessageBox.Show(pErrorMsg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' The helper can raise this event from a worker thread, and controls may only be changed on
    ''' the UI thread. Invoke runs the increment there and waits for it to finish.
    ''' </summary>
    Private Sub oMatroskaHelper_IncrementProgress() Handles oMatroskaHelper.IncrementProgress
        If ProgressBarControl1.InvokeRequired Then
            ProgressBarControl1.Invoke(New Action(Sub()
                                                      ProgressBarControl1.Increment(1)
                                                  End Sub))
        Else
            ProgressBarControl1.Increment(1)
        End If
    End Sub
    ''' <summary>
    ''' Sets an absolute position rather than adding to the current one, so this event and
    ''' IncrementProgress can both drive the same bar.
    ''' </summary>
    Private Sub oMatroskaHelper_ProgressChanged(pProgress As Integer) Handles oMatroskaHelper.ProgressChanged
        If ProgressBarControl1.InvokeRequired Then
            ProgressBarControl1.Invoke(New Action(Sub()
                                                      ProgressBarControl1.Position = pProgress
                                                  End Sub))
        Else
            ProgressBarControl1.Position = pProgress
        End If
    End Sub
    ''' <summary>
    ''' The table is bound to the grid, so adding a row off the UI thread would update the control
    ''' from the wrong thread, and Invoke moves the add onto the UI thread. Any failure is ignored,
    ''' for example a row that already belongs to a table, and that row is simply not added.
    ''' </summary>
    Private Sub oMatroskaHelper_AddNewRow(pRow As DataRow) Handles oMatroskaHelper.AddNewRow
        Try
            If GridControl1.InvokeRequired Then
                GridControl1.Invoke(New Action(Sub()
                                                   mdtFiles.Rows.Add(pRow)
                                               End Sub))
            Else
                mdtFiles.Rows.Add(pRow)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A null focused row means there is nothing to play. Otherwise the focused row handle is used
    ''' to fetch its DataRow.
    ''' </summary>
    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        Dim lRowIndex As Integer = -1
        If GridView1.GetFocusedRow() Is Nothing Then
            XtraMessageBox.Show("No file row selected", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub

        Else
            lRowIndex = GridView1.FocusedRowHandle
        End If

        Try
            Dim lRow As DataRow = GridView1.GetDataRow(lRowIndex)

            ' The full path is built from the hidden Folder field and the original name, not from
            ' the proposed new name, so it points to the file as it exists on disk.
            PlayFile(Path.Combine(GetString(lRow("Folder")), GetString(lRow("Original"))))
        Catch ex As Exception
            ' The message names ffplay.exe as the external player, and it appears for any
            ' exception, including one from reading the row.
            XtraMessageBox.Show("Error running external program  ffplay.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a new row from the tag object, adds it to mdtFiles so that it shows in the grid
    ''' through the binding, and returns it so the caller can adjust it further. On any error it
    ''' shows a message naming the file and returns Nothing, so callers have to check the result.
    ''' </summary>
    Private Function AddRowToGrid(pOriginalFileName As String, pNewFileName As String, pType As String,
                                  pFolderName As String, pDuration As String, pTags As clsAlbumTrackTags) As System.Data.DataRow

        Try

            Dim lRow As DataRow = mdtFiles.NewRow
            With lRow
                .Item("Original") = pOriginalFileName
                .Item("NewName") = pNewFileName
                .Item("Type") = pType
                .Item("Folder") = pFolderName
                .Item("Artist") = pTags.Artist
                .Item("Title") = pTags.Title
                .Item("Album") = pTags.Album
                .Item("AlbumArtist") = pTags.AlbumArtist
                .Item("Year") = pTags.Year
                .Item("Genre") = pTags.Genre
                .Item("Comment") = pTags.Comment
                .Item("Duration") = pDuration
                ' Track and disc numbers go through GetInt before being stored in numeric fields,
                ' while the other tags are copied as given.
                .Item("Track") = GetInt(pTags.Track)
                .Item("TrackCount") = GetInt(pTags.TrackCount)
                .Item("Disc") = GetInt(pTags.Disc)
                .Item("DiscCount") = GetInt(pTags.DiscCount)
                .Item("DiscSubTitle") = pTags.DiscSubTitle
                .Item("Remixed") = pTags.Remixed
                ' DataRow lookups by column name ignore case, so these upper-case names reach the
                ' same fields that the grid refers to as MUSICBRAINZ_ArtistID and so on.
                .Item("MUSICBRAINZ_ARTISTID") = pTags.MUSICBRAINZ_ARTISTID
                .Item("MUSICBRAINZ_ALBUMARTISTID") = pTags.MUSICBRAINZ_ALBUMARTISTID
                .Item("MUSICBRAINZ_ALBUMID") = pTags.MUSICBRAINZ_ALBUMID
                .Item("MUSICBRAINZ_RELEASEGROUPID") = pTags.MUSICBRAINZ_RELEASEGROUPID

                ' Cover is cleared first and only replaced when cover art exists. IsChapter False
                ' marks a whole-file row, as opposed to the chapter rows whose chapter columns are
                ' set up in the grid.
                .Item("Cover") = Nothing
                .Item("Info") = pTags.Info
                .Item("IsChapter") = False

                If Not pTags.CoverArt Is Nothing Then
                    .Item("Cover") = pTags.CoverArt
                End If
            End With
            ' The row is added only after every field is set, so the grid and the tag editor never
            ' see it half filled.
            mdtFiles.Rows.Add(lRow)
            Return lRow
        Catch ex As Exception

            XtraMessageBox.Show("Error in AddRowToGrid for " & pOriginalFileName & vbCrLf & ex.Message)
        End Try
        ' Reached only after the Catch, so Nothing here means the row was not added.
        Return Nothing


    End Function

End Class
