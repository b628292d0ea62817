' Switches the file manager form between media source types: the combo box handler clears the
' grid, loads the folder list for the chosen type, saves the mode and then calls
' SetFormUIControls. SetFormUIControls shows, hides, enables and disables controls based on the
' shared mMEDIATYPE_MODE field and, when asked, reloads grid data. Because of Option Compare Text,
' the Select Case string matches are case-insensitive, so "music" takes the "Music" branch.
' DoRegexFileNameString is a separate helper that prepares strings for digit-aware ordering.
Option Compare Text

Imports System.IO
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports VelsaVo

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <returns>Regex correctly formated</returns>
    Private Function DoRegexFileNameString(ByVal pS As String) As String

        ' Pads every run of digits to ten characters so plain string comparison orders numbers
        ' naturally, for example "Track 2" becomes "Track 0000000002" and sorts before "Track
        ' 0000000010"; runs already longer than ten digits are left as they are.
        Try
            Return Regex.Replace(pS, "\d+", Function(match) match.Value.PadLeft(10, "0"c))
        Catch ex As Exception
            ' If the first replace throws, such as when pS is Nothing, the same padding is tried
            ' again on the value returned by modUtils.GetString(pS).
            Return Regex.Replace(modUtils.GetString(pS), "\d+", Function(match) match.Value.PadLeft(10, "0"c))
        End Try

    End Function

    Private Sub cboSetSourceType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSetSourceType.SelectedIndexChanged

        ' A fresh empty table replaces the previous one, so rows from the old media type never
        ' show under the new one.
        _mdtFolders = New Data.DataTable

        btnExportToExcel.Enabled = False
        btnExportCSV.Enabled = False

        ' Unbinding and clearing the columns before binding the empty table drops the column
        ' layout left from the previous mode's data.
        GridControl1.DataSource = Nothing ' force a clear
        GridControl1.RefreshDataSource()
        GridView1.Columns.Clear()

        GridControl1.DataSource = _mdtFolders
        GridControl1.RefreshDataSource()

        ' The trimmed text drives both the branch below and SetFormUIControls. Text that matches
        ' no case leaves the source list and checkbox captions unchanged, but it is still saved.
        mMEDIATYPE_MODE = cboSetSourceType.Text.Trim

        Select Case mMEDIATYPE_MODE
            Case "Music"
                ' default to music working folders
                AddSourcesToCurrentList(_MusicFolders.Trim)

                chkAddFolderFiles.Text = "Add Album tracks To Grid"
                chkOnlyForFirstFileInFolder.Enabled = True

                chkShowAllGridGroups.Enabled = True
                chkShowAllGridGroups.Text = "Show All Album tracks"

                SetDataAsMusic()

            Case "Music Videos"
                ' default to Music Video working folders
                AddSourcesToCurrentList(_MusicVideoFolders.Trim)

                chkAddFolderFiles.Text = "Add Video files To Grid"
                chkOnlyForFirstFileInFolder.Enabled = True

                chkShowAllGridGroups.Text = "Show All Music Video files"
                chkShowAllGridGroups.Enabled = True

                SetDataAsMusicVideo()

            Case "Movies"
                ' default to Movie working folders
                AddSourcesToCurrentList(_MovieFolders.Trim)

                ' Movies do not set chkAddFolderFiles.Text, because SetFormUIControls hides that
                ' checkbox in this mode.
                chkOnlyForFirstFileInFolder.Enabled = False
                chkShowAllGridGroups.Enabled = False

                SetDataAsMovies()

            Case "TV Series"
                ' default to TV Series working folders
                AddSourcesToCurrentList(_TVSeriesFolders.Trim)

                chkAddFolderFiles.Text = "Add Episode files To Grid"

                chkOnlyForFirstFileInFolder.Enabled = True
                chkShowAllGridGroups.Enabled = True
                chkShowAllGridGroups.Text = "Show All TV Episodes (files)"

                SetDataAsTVSeries()
        End Select

        ' The mode is written and persisted whichever branch ran.
        ConfigManager.Write("SMediaMode", mMEDIATYPE_MODE)
        ConfigManager.Persist()

        ' Data is loaded only when the form is not still loading, so a selection change made
        ' during startup refreshes controls without querying the database.
        SetFormUIControls(Not _FormIsLoading)

    End Sub

    Private Sub AddSourcesToCurrentList(ByVal pFolders As String)

        ' Each call replaces the list rather than adding to it. An empty string leaves the list
        ' empty.
        _ListOfCurrentSources = New List(Of String)

        If pFolders.Length > 0 Then
            ' Splits a pipe-delimited list, so "A | B" gives "A" and "B" after trimming. Because
            ' StringSplitOptions.None is used, "A||B" also adds an empty entry.
            Dim lFolderList() As String = pFolders.Split("|", StringSplitOptions.None)
            For Each lFolder As String In lFolderList
                _ListOfCurrentSources.Add(lFolder.Trim)
            Next
        End If

    End Sub

    Private Sub SetFormUIControls(ByVal pLoadData As Boolean)

        Select Case mMEDIATYPE_MODE
            ' With no mode chosen, almost everything is hidden or disabled. The source combo is
            ' enabled again only if it has items to pick from.
            Case ""
                btnScan.Enabled = False
                btnRefresh.Visible = False
                btnPrint.Visible = False

                lblSourceType.Enabled = False
                cboSetSourceType.Enabled = False

                chkShowAlreadyInDestination.Visible = False
                chkShowAllGridGroups.Visible = False
                chkGetCodecInfo.Visible = False
                chkOnlyForFirstFileInFolder.Visible = False
                chkHideColumns.Visible = False
                chkAddFolderFiles.Visible = False
                chkShowSearchBox.Visible = False

                btnExportToExcel.Enabled = False
                btnExportToPDF.Enabled = False
                btnExportCSV.Enabled = False

                ' no filter set so disable the export controls
                pnlBottom.Enabled = False

                If cboSetSourceType.Properties.Items.Count > 0 Then
                    lblSourceType.Enabled = True
                    cboSetSourceType.Enabled = True
                End If

            Case "Music"

                chkShowAlreadyInDestination.Text = "Show Albums in Destination folders"
                chkOnlyForFirstFileInFolder.Visible = True
                chkShowAllGridGroups.Visible = True
                chkAddFolderFiles.Visible = True

            Case "Music Videos"

                chkShowAlreadyInDestination.Text = "Show Music Videos in Destination folders"
                chkOnlyForFirstFileInFolder.Visible = True
                chkShowAllGridGroups.Visible = True
                chkAddFolderFiles.Visible = True

            ' Movies leave chkOnlyForFirstFileInFolder visibility as it was; the change handler
            ' disables it for this mode.
            Case "Movies"

                chkShowAlreadyInDestination.Text = "Show Movies in Destination folders"
                chkAddFolderFiles.Visible = False
                chkShowAllGridGroups.Visible = False

            Case "TV Series"

                chkShowAlreadyInDestination.Text = "Show TV Series in Destination folders"
                chkOnlyForFirstFileInFolder.Visible = True
                chkShowAllGridGroups.Visible = True
                chkAddFolderFiles.Visible = True

        End Select

        ' These settings apply to any non-empty mode, including unrecognised text.
        If mMEDIATYPE_MODE <> "" Then
            ' scan and re-scan
            btnScan.Enabled = True
            lblSourceType.Enabled = True
            cboSetSourceType.Enabled = True
            chkShowAlreadyInDestination.Visible = True
            chkGetCodecInfo.Visible = True
            chkHideColumns.Visible = True
            chkShowSearchBox.Visible = True

            ' Exports start disabled here and are enabled further down only when the grid ends up
            ' with rows.
            btnExportToExcel.Enabled = False
            btnExportToPDF.Enabled = False
            btnExportCSV.Enabled = False

            pnlBottom.Enabled = True

            If pLoadData Then

                ' Column hiding runs after the load, so it acts on the columns the new data
                ' produced.
                LoadDataFromDatabase(mMEDIATYPE_MODE)

                HideGridColumns(_HideGridColumns)

            End If

        End If

        ' RowCount is read after any load above, so it reflects the data for the current mode.
        If GridView1.RowCount > 0 Then

            SetSortOrder(mMEDIATYPE_MODE)

            ' if there is no where to copy data, then dont let the user copy
            If txtDestination.Text.Trim <> "" Then

                ' The destination check runs only when the flag is set and the destination
                ' directory exists. mCancelProcessing is cleared first, so the check starts with
                ' no cancel pending.
                If mShowAlbumsInDestinationFolder And Directory.Exists(txtDestination.Text.Trim) Then

                    mCancelProcessing = False
                    ' check to see if the source folders exist on the Destination as you could already have copied the data previously
                    CheckIfSourceFoldersExistOnDst()
                End If

                ' Print is enabled only when a destination is entered, although the button becomes
                ' visible whenever there are rows.
                btnPrint.Enabled = True
            End If

            btnRefresh.Visible = True
            btnPrint.Visible = True

            btnBrowse.Enabled = True
            lblDest.Enabled = True
            txtDestination.Enabled = True
            btnExportToExcel.Enabled = True
            btnExportToPDF.Enabled = True
            btnExportCSV.Enabled = True

            ResizeColumns()
        Else
            btnRefresh.Visible = False
            btnPrint.Visible = False
        End If

        If txtDestination.Text.Trim = "" Then

            btnCopy.Enabled = False

        Else

            ' Any destination text switches the grid to checkbox row selection and shows the
            ' Copied, Folder and Source columns.
            With GridView1
                .OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
                .Columns("Copied").Visible = True
                .Columns("Folder").Visible = True
                .Columns("Source").Visible = True
            End With

            ' with a valid destination then we can turn on the buttons we need to do this action
            If GridView1.RowCount = 0 Then
                btnCopy.Enabled = False
            Else
                btnCopy.Enabled = True
            End If

        End If

    End Sub

End Class
