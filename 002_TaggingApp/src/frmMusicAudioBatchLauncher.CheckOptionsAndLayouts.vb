' Sets up and persists the batch audio launcher form and switches it between its processing modes:
' ReplayGain, cover art, disc art, dynamic range, MusicBrainz IDs and silent channels. Load reads
' saved values through ConfigManager, builds the eight-column table mdtSources and binds it to
' GridView1, then checks the saved mode's radio button. Checking a radio button runs its handler,
' which unchecks the others, relabels the buttons and recaptions or hides the same eight grid
' columns for that mode. EnableDisableControls works out control states from the source text, the
' checked mode and the grid row count, and Closing writes the settings back.
Imports DevExpress.Charts.Native
Imports DevExpress.Utils
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel
Imports System.Configuration
Imports System.Data.Common
Imports System.Runtime.InteropServices

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' The order of steps matters here: the grid columns must exist before a mode is restored,
    ''' because each mode handler looks up and relabels those columns.
    ''' </summary>
    Private Sub frmMusicAudioBatchLauncher_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ConfigManager.ReadFormSettings(Me, False)
        ' Read saved settings
        _LastAudioBatchCommandUsed = ConfigManager.Read("BALastCommand", "1")
        tbSource.Text = ConfigManager.Read("BASource", "")

        ' The three ReplayGain options default to off and are copied onto their check boxes near
        ' the end of Load.
        _RemoveReplayGain = ConfigManager.ReadBoolean("BA_RemoveReplayGain", False)
        _GetExistingReplayGain = ConfigManager.ReadBoolean("BA_GetExistingReplayGain", False)
        _AnalyzeReplayGain = ConfigManager.ReadBoolean("BA_AnalyzeReplayGain", False)

        GetPreferenceSettings()
        btnCancelProcessing.Enabled = False

        ' Auto width stays off while the explicit widths are assigned so they are applied as
        ' given; it is turned back on once the layout is built.
        GridView1.OptionsView.ColumnAutoWidth = False
        GridView1.ColumnPanelRowHeight = 35

        Try
            ' Scales header widths to the screen DPI relative to the 96 DPI baseline. At 144 DPI
            ' the factor is 1.5, so a width of 75 becomes CInt(112.5) = 112, because CInt rounds
            ' halves to the even number.
            TextScaleFactor = GridControl1.DeviceDpi / 96
        Catch ex As Exception
            ' Any failure reading the DPI leaves widths unscaled.
            TextScaleFactor = 1.0  ' Default fallback value
        End Try

        ' Initialize mdtSources with appropriate structure
        mdtSources = New DataTable
        ' Columns are added without a type, so they hold strings. They are general slots: every
        ' mode reuses the same eight columns under its own captions.
        With mdtSources.Columns
            .Add("Folder")
            .Add("FileName")
            .Add("TrackGain")
            .Add("AlbumGain")
            .Add("Reference")
            .Add("ExTrackGain")
            .Add("ExAlbumGain")
            .Add("ExReference")
        End With

        ' Add columns with better visual settings
        Dim col As DevExpress.XtraGrid.Columns.GridColumn
        ' Grid columns are created from the DataTable column names by index, so this order must
        ' match the Add calls above.
        col = GridView1.Columns.AddVisible(mdtSources.Columns(0).ColumnName)
        col.Caption = "Folder"
        col.Width = 280

        col = GridView1.Columns.AddVisible(mdtSources.Columns(1).ColumnName)
        col.Caption = "Media File Name"
        col.Width = 180

        col = GridView1.Columns.AddVisible(mdtSources.Columns(2).ColumnName)
        ' The vbNewLine in the caption, the header word wrap and the 35-pixel header row height
        ' together give two-line headers.
        col.Caption = "Analyzed " & vbNewLine & "Track Gain"
        col.Width = CInt(75 * TextScaleFactor)
        col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        col = GridView1.Columns.AddVisible(mdtSources.Columns(3).ColumnName)
        col.Caption = "Analyzed " & vbNewLine & "Album Gain"
        col.Width = CInt(75 * TextScaleFactor)
        col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        col = GridView1.Columns.AddVisible(mdtSources.Columns(4).ColumnName)
        col.Caption = "Analyzed " & vbNewLine & "Algorithm"
        col.Width = CInt(85 * TextScaleFactor)
        col.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        ' These three grid columns are added by literal name and must match the names of
        ' mdtSources columns 5 to 7 to bind to them.
        GridView1.Columns.AddVisible("ExTrackGain")
        GridView1.Columns("ExTrackGain").Caption = "Existing " & vbNewLine & "Track Gain"
        GridView1.Columns("ExTrackGain").Width = CInt(75 * TextScaleFactor)
        GridView1.Columns("ExTrackGain").AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        GridView1.Columns.AddVisible("ExAlbumGain")
        GridView1.Columns("ExAlbumGain").Caption = "Existing " & vbNewLine & "Album Gain"
        GridView1.Columns("ExAlbumGain").Width = CInt(75 * TextScaleFactor)
        GridView1.Columns("ExAlbumGain").AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

        GridView1.Columns.AddVisible("ExReference")
        GridView1.Columns("ExReference").Caption = "Existing " & vbNewLine & "Algorithm"
        GridView1.Columns("ExReference").Width = CInt(85 * TextScaleFactor)
        GridView1.Columns("ExReference").AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap


        ' Bind data to the grid view
        GridControl1.DataSource = mdtSources

        ' Apply filtering and sorting
        For Each col In GridView1.Columns
            ' The mdtSources columns are untyped strings, so they take the Excel-style filter
            ' popup rather than the date popup.
            If col.ColumnType = GetType(Date) Then
                col.OptionsFilter.FilterPopupMode = FilterPopupMode.Date
            Else
                col.OptionsFilter.FilterPopupMode = FilterPopupMode.Excel
            End If
        Next

        ' instruct grid to show checkboxes in first column to allow rows to be marked
        GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
        ' Check boxes in CheckBoxRowSelect mode mark rows by selection, so the checked rows are
        ' the view's selected rows.
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DefaultBoolean.True
        GridView1.VisibleColumns(0).Width = 40

        GridControl1.UseEmbeddedNavigator = True
        ' The navigator stays for moving through rows, but its add, remove and edit buttons are
        ' hidden so rows cannot be changed from it.
        With GridControl1.EmbeddedNavigator.Buttons
            .Remove.Visible = False
            .Edit.Visible = False
            .Append.Visible = False
            .EndEdit.Visible = False
            .CancelEdit.Visible = False
        End With

        ' With auto width back on, the widths assigned above act as proportions when the columns
        ' are stretched to fill the grid.
        GridView1.OptionsView.ColumnAutoWidth = True

        ' Determine which option to use
        Select Case _LastAudioBatchCommandUsed
            Case "1"
                rbtnAnalyzeReplyGain.Checked = True
            Case "2"
                rbtnAnalyzeAlbumArt.Checked = True
            Case "3"
                rbtnAnalyzeDiscArt.Checked = True
            Case "3a"
                rbtnGetDynamicRange.Checked = True
            Case "4"
                rbtnMusicBrainzIDs.Checked = True
            Case "5"
                rbtnCheckSilentChannels.Checked = True
        End Select

        ' Each assignment raises the check box's CheckedChanged handler, which writes the same
        ' value back into its field.
        chkRemoveReplayGain.Checked = _RemoveReplayGain
        chkGetExistingReplayGain.Checked = _GetExistingReplayGain
        chkAnalyzeReplayGain.Checked = _AnalyzeReplayGain

        ' Called last so the control states reflect the restored mode and check boxes together.
        EnableDisableControls()

    End Sub

    Private Sub frmMusicAudioBatchLauncher_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Sets the cancel flag before saving, so any processing loop that watches
        ' mCancelProcessing can stop while the form closes.
        mCancelProcessing = True

        ConfigManager.Write("BASource", tbSource.Text.Trim)
        ConfigManager.Write("BALastCommand", _LastAudioBatchCommandUsed)

        ' Booleans are stored as the text "True" or "False" through CStr, under the same keys that
        ' Load reads.
        ConfigManager.Write("BA_RemoveReplayGain", CStr(chkRemoveReplayGain.Checked))
        ConfigManager.Write("BA_GetExistingReplayGain", CStr(chkGetExistingReplayGain.Checked))
        ConfigManager.Write("BA_AnalyzeReplayGain", CStr(chkAnalyzeReplayGain.Checked))

        ConfigManager.WriteFormSettings(Me)

        ' Called after every Write and WriteFormSettings call so that all of them are included.
        ConfigManager.Persist()

    End Sub

    Private Sub GetPreferenceSettings()

    End Sub

    ''' <summary>
    ''' Builds the control states in layers: the source text gates the start button and every mode,
    ''' the checked mode gates its own options, and the last two checks settle btnUpdate.
    ''' </summary>
    Private Sub EnableDisableControls()
        ' A source that is empty or only whitespace disables Start and every mode radio button.
        If tbSource.Text.Trim <> "" Then
            btnStartProcessing.Enabled = True
            rbtnAnalyzeAlbumArt.Enabled = True
            rbtnAnalyzeReplyGain.Enabled = True
            rbtnAnalyzeDiscArt.Enabled = True
            rbtnGetDynamicRange.Enabled = True
            rbtnMusicBrainzIDs.Enabled = True
            rbtnCheckSilentChannels.Enabled = True
        Else
            btnStartProcessing.Enabled = False
            rbtnAnalyzeAlbumArt.Enabled = False
            rbtnAnalyzeReplyGain.Enabled = False
            rbtnAnalyzeDiscArt.Enabled = False
            rbtnGetDynamicRange.Enabled = False
            rbtnMusicBrainzIDs.Enabled = False
            rbtnCheckSilentChannels.Enabled = False
        End If

        ' In ReplayGain mode the remove option needs rows in the grid to act on.
        If rbtnAnalyzeReplyGain.Checked Then
            If GridView1.RowCount > 0 Then
                btnUpdate.Enabled = True
                chkRemoveReplayGain.Enabled = True
            Else
                btnUpdate.Enabled = False
                chkRemoveReplayGain.Enabled = False
            End If

            ' The existing and analyze options are only enabled here. If the source is empty they
            ' keep whatever enabled state they had before.
            If rbtnAnalyzeReplyGain.Enabled = True Then
                chkGetExistingReplayGain.Enabled = True
                chkAnalyzeReplayGain.Enabled = True
            End If
        Else
            chkRemoveReplayGain.Enabled = False
            chkGetExistingReplayGain.Enabled = False
            chkAnalyzeReplayGain.Enabled = False
        End If

        If rbtnAnalyzeAlbumArt.Checked Then
            chkExractEmbeddedArt.Enabled = True
            If GridView1.RowCount > 0 Then
                btnUpdate.Enabled = True
            Else
                btnUpdate.Enabled = False
            End If
        Else
            chkExractEmbeddedArt.Enabled = False
        End If

        If rbtnAnalyzeDiscArt.Checked Then
            btnUpdate.Visible = False
        Else
            btnUpdate.Visible = False
        End If

        If rbtnGetDynamicRange.Checked Then
            btnUpdate.Visible = False
            chkCreateNewDRFiles.Enabled = True
        Else
            btnUpdate.Visible = False
            chkCreateNewDRFiles.Enabled = False
        End If

        If rbtnMusicBrainzIDs.Checked Then
            btnUpdate.Visible = False
        Else
            btnUpdate.Visible = True
        End If


        ' This check settles btnUpdate's visibility: it is shown only when ReplayGain or cover art
        ' is checked, or when no mode is checked.
        If rbtnAnalyzeDiscArt.Checked OrElse rbtnGetDynamicRange.Checked OrElse rbtnMusicBrainzIDs.Checked OrElse rbtnCheckSilentChannels.Checked Then
            btnUpdate.Visible = False
        Else
            btnUpdate.Visible = True
        End If

        ' The enabled state comes from the row count alone, whatever the mode. With three rows
        ' loaded, btnUpdate is enabled even when it is hidden.
        If GridView1.RowCount > 0 Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Restores the ReplayGain captions and makes every column visible again, since other modes
    ''' hide some of them. Auto width is turned off while widths are set and back on at the end.
    ''' </summary>
    Private Sub SetColumnHeadersForReplayGain()
        GridView1.OptionsView.ColumnAutoWidth = False

        GridView1.VisibleColumns(0).Width = 40
        GridView1.ColumnPanelRowHeight = 35

        Dim colMermusicFile = GridView1.Columns.Item(mdtSources.Columns(1).ColumnName)
        colMermusicFile.Caption = "Media File Name"
        colMermusicFile.Width = 180

        Dim colTrackGain = GridView1.Columns.Item(mdtSources.Columns(2).ColumnName)
        colTrackGain.Caption = "Analyzed " & vbNewLine & "Track Gain"
        colTrackGain.Width = CInt(75 * TextScaleFactor)
        colTrackGain.Visible = True

        Dim colAlbumGain = GridView1.Columns.Item(mdtSources.Columns(3).ColumnName)
        colAlbumGain.Width = CInt(75 * TextScaleFactor)
        colAlbumGain.Caption = "Analyzed " & vbNewLine & "Album Gain"
        colAlbumGain.Visible = True

        Dim colCalculatedBy = GridView1.Columns.Item(mdtSources.Columns(4).ColumnName)
        colCalculatedBy.Caption = "Analyzed " & vbNewLine & "Algorithm"
        colCalculatedBy.Width = CInt(80 * TextScaleFactor)
        colCalculatedBy.Visible = True

        ' The existing-value columns use fixed pixel widths, without the DPI factor used for the
        ' analyzed columns.
        Dim colExTrackGain = GridView1.Columns.Item(mdtSources.Columns(5).ColumnName)
        colExTrackGain.Caption = "Existing " & vbNewLine & "Track Gain"
        colExTrackGain.Width = 75
        colExTrackGain.Visible = True

        Dim colExAlbumGain = GridView1.Columns.Item(mdtSources.Columns(6).ColumnName)
        colExAlbumGain.Caption = "Existing " & vbNewLine & "Album Gain"
        colExAlbumGain.Width = 75
        colExAlbumGain.Visible = True

        Dim colExCalculatedBy = GridView1.Columns.Item(mdtSources.Columns(7).ColumnName)
        colExCalculatedBy.Caption = "Existing " & vbNewLine & "Algorithm"
        colExCalculatedBy.Width = 85
        colExCalculatedBy.Visible = True

        GridView1.OptionsView.ColumnAutoWidth = True

    End Sub

    ''' <summary>
    ''' Reuses the TrackGain and AlbumGain slots as the Cover Embedded and Cover File columns and
    ''' hides slots 4 to 7. The Folder column and ColumnAutoWidth are left as they were.
    ''' </summary>
    Private Sub SetColunHeadersForCoverARt()
        ' Captions here have no line break, so a 20-pixel single-line header row is used instead
        ' of 35.
        GridView1.ColumnPanelRowHeight = 20

        GridView1.VisibleColumns(0).Width = 40


        Dim colMediaFile = GridView1.Columns.Item(mdtSources.Columns(1).ColumnName)
        colMediaFile.Caption = "Media File Name"
        colMediaFile.Width = 180
        colMediaFile.Visible = True

        Dim colCoverEmbedded = GridView1.Columns.Item(mdtSources.Columns(2).ColumnName)
        colCoverEmbedded.Caption = "Cover Embedded"
        colCoverEmbedded.Width = CInt(90 * TextScaleFactor)
        colCoverEmbedded.Visible = True

        Dim colCoverFile = GridView1.Columns.Item(mdtSources.Columns(3).ColumnName)
        colCoverFile.Caption = "Cover File"
        colCoverFile.Width = CInt(80 * TextScaleFactor)
        colCoverFile.Visible = True

        Dim colWd7 = GridView1.Columns.Item(mdtSources.Columns(4).ColumnName)
        colWd7.Visible = False

        Dim colWd8 = GridView1.Columns.Item(mdtSources.Columns(5).ColumnName)
        colWd8.Visible = False

        Dim colWd9 = GridView1.Columns.Item(mdtSources.Columns(6).ColumnName)
        colWd9.Visible = False

        Dim colWd10 = GridView1.Columns.Item(mdtSources.Columns(7).ColumnName)
        colWd10.Visible = False

    End Sub

    ''' <summary>
    ''' Relabels the FileName slot as Disc Art and the TrackGain slot as the Disc Art file column,
    ''' then hides slots 3 to 7.
    ''' </summary>
    Private Sub SetColunHeadersForDiscARt()
        GridView1.ColumnPanelRowHeight = 20

        GridView1.VisibleColumns(0).Width = 40


        Dim colMediaFile = GridView1.Columns.Item(mdtSources.Columns(1).ColumnName)
        colMediaFile.Caption = "Disc Art"
        colMediaFile.Width = CInt(100 * TextScaleFactor)
        colMediaFile.Visible = True

        Dim colCoverFile = GridView1.Columns.Item(mdtSources.Columns(2).ColumnName)
        colCoverFile.Caption = "Disc Art file"
        colCoverFile.Width = CInt(90 * TextScaleFactor)
        colCoverFile.Visible = True

        Dim colWd6 = GridView1.Columns.Item(mdtSources.Columns(3).ColumnName)
        colWd6.Visible = False

        Dim colWd7 = GridView1.Columns.Item(mdtSources.Columns(4).ColumnName)
        colWd7.Visible = False

        Dim colWd8 = GridView1.Columns.Item(mdtSources.Columns(5).ColumnName)
        colWd8.Visible = False

        Dim colWd9 = GridView1.Columns.Item(mdtSources.Columns(6).ColumnName)
        colWd9.Visible = False

        Dim colWd10 = GridView1.Columns.Item(mdtSources.Columns(7).ColumnName)
        colWd10.Visible = False

    End Sub

    ''' <summary>
    ''' Only the FileName slot stays in use, captioned DR. Every slot after it is hidden, and column
    ''' 1 keeps whatever visibility the previous mode gave it.
    ''' </summary>
    Private Sub SetColunHeadersForDynamicRange()

        GridView1.ColumnPanelRowHeight = 20
        GridView1.VisibleColumns(0).Width = 40

        Dim colDRFile = GridView1.Columns.Item(mdtSources.Columns(1).ColumnName)
        colDRFile.Caption = "DR"
        colDRFile.Width = CInt(70 * TextScaleFactor)

        Dim colSource = GridView1.Columns.Item(mdtSources.Columns(2).ColumnName)
        colSource.Visible = False

        Dim colSource1 = GridView1.Columns.Item(mdtSources.Columns(3).ColumnName)
        colSource1.Visible = False

        Dim colSource2 = GridView1.Columns.Item(mdtSources.Columns(4).ColumnName)
        colSource2.Visible = False

        Dim colSource3 = GridView1.Columns.Item(mdtSources.Columns(5).ColumnName)
        colSource3.Visible = False

        Dim colSource4 = GridView1.Columns.Item(mdtSources.Columns(6).ColumnName)
        colSource4.Visible = False

        Dim colSource5 = GridView1.Columns.Item(mdtSources.Columns(7).ColumnName)
        colSource5.Visible = False


    End Sub

    ''' <summary>
    ''' Looks up columns by their index in the grid's Columns collection rather than by name, so it
    ''' relies on the grid column order matching the order columns were added in Load.
    ''' </summary>
    Private Sub SetColunHeadersForMusicBrainzIDs()

        ' Set column headers
        With GridView1.Columns(1)
            .Caption = "Media File Name"
            .Width = 180
            .Visible = True
        End With
        With GridView1.Columns(2)
            .Caption = "Artist tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(3)
            .Caption = "Album Tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(4)
            .Caption = "Album Artist Tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(5)
            .Caption = "MusicBrainz AlbumArtistID"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(6)
            .Caption = "MusicBrainz AlbumID"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(7)
            .Caption = "MusicBrainz ReleaseGroupID"
            .Width = 150
            .Visible = True
        End With

        ' Refresh the GridControl to apply changes
        GridView1.Invalidate()

        ' Auto width is turned on after the widths are set, so the 150-pixel widths act as
        ' proportions across the grid.
        GridView1.OptionsView.ColumnAutoWidth = True
    End Sub

    ''' <summary>
    ''' Shows slots 2 to 6 under tag and channel captions and hides slot 7. Column 1 is renamed but
    ''' its visibility is left unchanged.
    ''' </summary>
    Private Sub SetColunHeadersForSilentChannelCheck()
        ' Set column headers
        With GridView1.Columns(1)
            .Caption = "Media File Name"
            .Width = 180
        End With
        With GridView1.Columns(2)
            .Caption = "Artist tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(3)
            .Caption = "Album Tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(4)
            .Caption = "Album Artist Tag"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(5)
            .Caption = "No. Channels"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(6)
            .Caption = "Silent Channels"
            .Width = 150
            .Visible = True
        End With
        With GridView1.Columns(7)
            .Caption = "Comment"
            .Width = 150
            .Visible = False
        End With

        ' Refresh the GridControl to apply changes
        GridView1.Invalidate()

        GridView1.OptionsView.ColumnAutoWidth = True
    End Sub

    ''' <summary>
    ''' The handler also runs when this button becomes unchecked; then only EnableDisableControls
    ''' runs. Unchecking the other buttons raises their handlers too, so EnableDisableControls runs
    ''' again once the selection has settled.
    ''' </summary>
    Private Sub rbtnAnalyzeReplyGain_CheckedChanged_1(sender As Object, e As EventArgs) Handles rbtnAnalyzeReplyGain.CheckedChanged
        EnableDisableControls()
        If rbtnAnalyzeReplyGain.Checked = True Then
            rbtnAnalyzeAlbumArt.Checked = False
            rbtnAnalyzeDiscArt.Checked = False
            rbtnGetDynamicRange.Checked = False
            rbtnMusicBrainzIDs.Checked = False
            rbtnCheckSilentChannels.Checked = False
            btnStartProcessing.Text = "Start Analyzing ReplayGain"
            ' btnUpdate is shown in this mode and enabled only when the grid has rows.
            btnUpdate.Text = "Update ReplayGain For Selected"
            SetColumnHeadersForReplayGain()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the ReplayGain handler, and it also enables the embedded-art extraction
    ''' option while this mode is checked.
    ''' </summary>
    Private Sub rbtnAnalyzeAlbumArt_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnAnalyzeAlbumArt.CheckedChanged
        EnableDisableControls()
        If rbtnAnalyzeAlbumArt.Checked = True Then
            chkExractEmbeddedArt.Enabled = True
            rbtnAnalyzeReplyGain.Checked = False
            rbtnAnalyzeDiscArt.Checked = False
            rbtnGetDynamicRange.Checked = False
            rbtnMusicBrainzIDs.Checked = False
            rbtnCheckSilentChannels.Checked = False
            btnStartProcessing.Text = "Start Analyzing Cover Art"
            btnUpdate.Text = "Update Cover Art For Selected"
            SetColunHeadersForCoverARt()
        Else
            ' Leaving cover art mode disables the extraction option, matching what
            ' EnableDisableControls does.
            chkExractEmbeddedArt.Enabled = False
        End If
    End Sub

    Private Sub chkExractEmbeddedArt_CheckedChanged(sender As Object, e As EventArgs) Handles chkExractEmbeddedArt.CheckedChanged

    End Sub

    ''' <summary>
    ''' In this mode the combined check in EnableDisableControls hides btnUpdate, so its "Not Used"
    ''' text is never visible.
    ''' </summary>
    Private Sub rbtnAnalyzeDiscArt_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnAnalyzeDiscArt.CheckedChanged
        EnableDisableControls()
        If rbtnAnalyzeDiscArt.Checked = True Then
            rbtnAnalyzeReplyGain.Checked = False
            rbtnAnalyzeAlbumArt.Checked = False
            rbtnGetDynamicRange.Checked = False
            rbtnMusicBrainzIDs.Checked = False
            rbtnCheckSilentChannels.Checked = False
            btnStartProcessing.Text = "Start Analyzing Disc Art"
            btnUpdate.Text = "Not Used"
            SetColunHeadersForDiscARt()
        End If
    End Sub

    ''' <summary>
    ''' Checking this mode enables the new DR files option through EnableDisableControls and hides
    ''' btnUpdate.
    ''' </summary>
    Private Sub rbtnGetDynamicRange_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnGetDynamicRange.CheckedChanged
        EnableDisableControls()
        If rbtnGetDynamicRange.Checked = True Then
            rbtnAnalyzeReplyGain.Checked = False
            rbtnAnalyzeAlbumArt.Checked = False
            rbtnAnalyzeDiscArt.Checked = False
            rbtnMusicBrainzIDs.Checked = False
            rbtnCheckSilentChannels.Checked = False
            btnStartProcessing.Text = "Get Dynamic Range"
            btnUpdate.Text = "Not Used"
            SetColunHeadersForDynamicRange()
        End If
    End Sub

    ''' <summary>
    ''' The MusicBrainz layout shows all seven data columns after the first, so switching here also
    ''' brings back columns that earlier modes hid.
    ''' </summary>
    Private Sub rbtnMusicBrainzIDs_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnMusicBrainzIDs.CheckedChanged
        EnableDisableControls()
        If rbtnMusicBrainzIDs.Checked = True Then
            rbtnAnalyzeReplyGain.Checked = False
            rbtnAnalyzeAlbumArt.Checked = False
            rbtnAnalyzeDiscArt.Checked = False
            rbtnGetDynamicRange.Checked = False
            rbtnCheckSilentChannels.Checked = False
            btnStartProcessing.Text = "Start Checking Musicbrainz IDs"
            btnUpdate.Text = "Not Used"
            SetColunHeadersForMusicBrainzIDs()
        End If
    End Sub

    ''' <summary>
    ''' Hides btnUpdate through the combined check in EnableDisableControls and applies the
    ''' silence-check column layout.
    ''' </summary>
    Private Sub rbtnCheckSilentChannels_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnCheckSilentChannels.CheckedChanged
        EnableDisableControls()
        If rbtnCheckSilentChannels.Checked = True Then
            rbtnAnalyzeReplyGain.Checked = False
            rbtnAnalyzeAlbumArt.Checked = False
            rbtnAnalyzeDiscArt.Checked = False
            rbtnGetDynamicRange.Checked = False
            rbtnMusicBrainzIDs.Checked = False
            btnStartProcessing.Text = "Start Checking for Silence"
            btnUpdate.Text = "Not Used"
            SetColunHeadersForSilentChannelCheck()
        End If
    End Sub

    ''' <summary>
    ''' Keeps _RemoveReplayGain equal to the check box, including when Load sets the check box from
    ''' saved settings.
    ''' </summary>
    Private Sub chkRemoveReplayGain_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveReplayGain.CheckedChanged
        If chkRemoveReplayGain.Checked Then
            _RemoveReplayGain = True
        Else
            _RemoveReplayGain = False
        End If
    End Sub

    Private Sub chkGetExistingReplayGain_CheckedChanged(sender As Object, e As EventArgs) Handles chkGetExistingReplayGain.CheckedChanged
        If chkGetExistingReplayGain.Checked Then
            _GetExistingReplayGain = True
        Else
            _GetExistingReplayGain = False
        End If
    End Sub

    Private Sub chkAnalyzeReplayGain_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnalyzeReplayGain.CheckedChanged
        If chkAnalyzeReplayGain.Checked Then
            _AnalyzeReplayGain = True
        Else
            _AnalyzeReplayGain = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the check box into _CreateNewDRFiles. Unlike the ReplayGain options, Closing does
    ''' not save this value.
    ''' </summary>
    Private Sub chkCreateNewDRFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateNewDRFiles.CheckedChanged
        _CreateNewDRFiles = chkCreateNewDRFiles.Checked
    End Sub
End Class
