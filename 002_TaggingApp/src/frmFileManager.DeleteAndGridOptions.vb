' Handles three jobs for the file manager form: checking that a CSV file has the expected header,
' deleting selected grid folders from the destination directory, and switching grid display and
' print options. The delete handler checks the selected rows first and then deletes them.
' DoesDestinationFolderExist maps each source folder to a destination path, and
' DeleteDestinationFolder removes that folder and then an empty parent. Other handlers share the
' mCancelProcessing flag, and the DoEvents calls let them run during the loop. Option Compare Text
' makes the = and <> string tests case-insensitive, but String.Contains and String.Replace stay
' case-sensitive.
Option Compare Text

Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Columns
Imports MMHDatabase
Imports VelsaVo
Imports TaggingApp.Classes
Imports TaggingApp.IsolatedStorage
Imports TaggingApp.UI
Imports System.Runtime.InteropServices
Imports DevExpress.XtraGrid.Views.Base

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Reads only the first CSV row and accepts the file when the field at mCSVFolderNameIndex
    ''' contains "Folder Name". Any failure shows the error text and returns False, for example a
    ''' missing file, a first row with too few fields, or an empty file where ReadFields gives
    ''' Nothing.
    ''' </summary>
    Private Function CheckIfValidCSVImportFile(ByVal pImportFile As String) As Boolean

        Try

            ' The Using block closes the parser on every return path, including the early Return
            ' inside it.
            Using parser As New FileIO.TextFieldParser(pImportFile)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(",")
                ' With quoted fields enabled, a comma inside a quoted folder name does not split
                ' the field.
                parser.HasFieldsEnclosedInQuotes = True

                ' Read in the first row.
                Dim currentRow As String() = parser.ReadFields

                If currentRow(mCSVFolderNameIndex).Contains("Folder Name") Then
                    'correct CSV file
                    Return True
                Else
                    'wrong CSV File
                    Return False
                End If

            End Using

        Catch ex As Exception
            XtraMessageBox.Show("CSV File Error:  " & ex.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Searches the grid for the first data row whose Folder value contains the last segment of
    ''' pFolderName. It marks that row's Copied cell as "Found" and returns True; otherwise it
    ''' returns False.
    ''' </summary>
    Private Function FindFolderNameInGrid(ByVal pFolderName As String) As Boolean

        Dim lMediaEntries As Integer
        Dim lFolderName As String
        Dim lDataRow As DataRow

        Try

            ' Removes the parent path and keeps the leaf with its leading separator. For example,
            ' "C:\Media\Alien" minus "C:\Media" gives "\Alien", which is then matched as a
            ' substring.
            lFolderName = pFolderName.Replace(System.IO.Path.GetDirectoryName(pFolderName), "")

            ' DataRowCount counts data rows only, so the loop below visits handles 0 to count-1
            ' and never visits group rows.
            lMediaEntries = GridView1.DataRowCount - 1

            For lMovieCounter As Integer = 0 To lMediaEntries
                'get folder name from grid
                If GridView1.GetRowCellValue(lMovieCounter, "Folder").ToString.Contains(lFolderName) Then

                    lDataRow = GridView1.GetDataRow(lMovieCounter)
                    ' Only the first match is marked, because the function returns at once.
                    lDataRow("Copied") = "Found"
                    Return True

                Else
                    ' Pumps UI messages between rows so that a long grid scan does not freeze the
                    ' form.
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            Return False

        Catch ex As Exception
            XtraMessageBox.Show("Error Searching for Folder name:  " & ex.Message)
        End Try

        ' Reached only after an exception has been shown.
        Return False

    End Function


    Private Sub barBtnPreferences_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnPreferences.ItemClick

        Call SetPreferences()

    End Sub

    ''' <summary>
    ''' Shows the preferences dialog modally, then reloads the cached option fields from
    ''' configuration. Later copy and export code therefore sees whatever the dialog saved.
    ''' </summary>
    Private Sub SetPreferences()

        'launch File Copier Preferences form

        Dim frmPref As New frmFileCopierPreferences
        frmPref.ShowDialog()
        System.Windows.Forms.Application.DoEvents()

        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        _CSVExportFolder = ConfigManager.Read("CSVExportFolder", "")
        _ExcludeExtrafanart = ConfigManager.ReadBoolean("FileManagerExcludeExtraFanArtFolder", False)
        _ExcludeImages = ConfigManager.ReadBoolean("FileManagerExcludeImages", False)
        _ExcludeMediaFilesOnlyCoptMetaData = ConfigManager.ReadBoolean("FileManagerExcludeMediaFiles", False)
        _CopyArtistMetadataOnlyNoAlbumArtEtc = ConfigManager.ReadBoolean("FileManagerCopyArtistMetadataOnly", False)

    End Sub

    ''' <summary>
    ''' Works in two passes. The first pass collects the selected data rows and counts how many have
    ''' no matching destination folder. After the checks and warnings, the second pass deletes each
    ''' destination folder that exists.
    ''' </summary>
    Private Sub barBtnDeleteSelectedFromDest_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnDeleteSelectedFromDest.ItemClick


        Dim lMsg As String
        Dim lDestFolderPath As String
        Dim lSelectedCount As Integer
        Dim lProgressCounter As Integer

        ' Each guard below stops the run before any file system change.
        If txtDestination.Text.Trim = "" Then
            XtraMessageBox.Show("You must set a Destination Folder", "Error")
            Exit Sub
        End If

        If _mdtFolders.Rows.Count = 0 Then
            XtraMessageBox.Show("You must Scan source Folders before Copying", "Error")
            Exit Sub
        End If

        If GridView1.RowCount = 0 Then
            XtraMessageBox.Show("Grid data not supported", "Error")
            Exit Sub
        End If


        Dim lCount As Integer

        ' For example, if 5 rows are selected and 2 have no destination folder, lCount ends at 2.
        ' The warning then says "2 Destination Folder(s) don't exist" and 3 folders are deleted.
        lCount = 0 'Number of selected folders missing at destination

        lblProgressInfo.Visible = True
        lblProgressInfo.AutoSize = True
        lblProgressInfo.Text = "Checking..."

        mNoOfSelectedFolders = 0

        Dim lSourceFolders As New ArrayList
        For lMediaCounter As Integer = 0 To GridView1.SelectedRowsCount - 1

            ' Group rows have negative handles, so the >= 0 test limits collection to data rows.
            If GridView1.GetSelectedRows(lMediaCounter) >= 0 AndAlso Not GridView1.IsGroupRow(lMediaCounter) Then
                lSourceFolders.Add(GridView1.GetDataRow(GridView1.GetSelectedRows(lMediaCounter)))

                Dim lROw As DataRow = GridView1.GetDataRow(GridView1.GetSelectedRows(lMediaCounter))
                Dim lSourceMediaFolder As String = lROw("Folder").ToString()
                Dim lSource As String = lROw("Source").ToString()

                ' An empty string from DoesDestinationFolderExist means the mapped destination
                ' folder is not on disk.
                Dim lDestMediaFolder As String = DoesDestinationFolderExist(lSourceMediaFolder, txtDestination.Text.Trim, lSource)

                If lDestMediaFolder = "" Then
                    'destination folder doesn't exist
                    lCount += 1
                End If

            End If
        Next

        mNoOfSelectedFolders = lSourceFolders.Count
        lblProgressInfo.Text = ""

        If mNoOfSelectedFolders = 0 Then
            XtraMessageBox.Show("You must select at least one folder to Delete", "Error")
            Exit Sub
        End If

        ' If every selected folder is missing there is nothing to delete, so the run stops without
        ' touching the disk.
        If mNoOfSelectedFolders = lCount Then
            XtraMessageBox.Show("None of the Selected folders exists in the Destination Folder", "Error")
            Exit Sub
        End If


        If lCount > 0 Then
            lMsg = lCount & " Destination Folder(s) don't exist"
            XtraMessageBox.Show(lMsg, "Warning")
        End If


        'Do the deleting of Selected Folders

        mCancelProcessing = False
        ' Both processing flags are reset here, so a cancel or import from an earlier run does not
        ' affect this loop.
        mImportingCSVFile = False

        ProgressBar1.Visible = True
        lblProgressInfo.Visible = True

        ' The maximum is the number of selected rows, but the value rises only on successful
        ' deletes. In the 5-selected, 2-missing example the bar stops at 3 of 5.
        ProgressBar1.Properties.Maximum = mNoOfSelectedFolders
        btnCancel.Enabled = True

        lSelectedCount = 0
        lProgressCounter = 0


        ' Each destination path is resolved again here, so folders removed since the first pass,
        ' such as by parent cleanup, are skipped instead of failing.
        For lMediaCounter As Integer = 0 To lSourceFolders.Count - 1

            ' The cancel flag is checked only at the start of each folder. A folder already being
            ' deleted is finished first.
            If mCancelProcessing Then
                Exit For
            End If

            lProgressCounter += 1
            lblProgressInfo.Text = String.Format("Deleting {0} of {1}", lProgressCounter, mNoOfSelectedFolders)
            ProgressBar1.Properties.Maximum = mNoOfSelectedFolders
            ' DoEvents lets the Cancel button's click run and set mCancelProcessing during the
            ' loop.
            System.Windows.Forms.Application.DoEvents()

            'Get Folder to be deleted
            Dim lROw As DataRow = CType(lSourceFolders(lMediaCounter), DataRow)
            Dim lSourceMediaFolder As String = lROw("Folder").ToString()
            Dim lSource As String = lROw("Source").ToString()

            lDestFolderPath = DoesDestinationFolderExist(lSourceMediaFolder, txtDestination.Text.Trim, lSource)

            ' Missing folders were already reported in the warning, so they are skipped here
            ' without another message.
            If Not lDestFolderPath = "" Then

                Dim lRetVal As Boolean = DeleteDestinationFolder(lDestFolderPath)

                If lRetVal = True Then
                    lSelectedCount += 1
                    ProgressBar1.Properties.Maximum = mNoOfSelectedFolders
                    ' Any error from setting the progress value is ignored, so it cannot stop the
                    ' remaining deletions.
                    Try
                        ProgressBar1.EditValue = lSelectedCount
                    Catch ex As Exception

                    End Try
                End If

            End If

            System.Windows.Forms.Application.DoEvents()

        Next

        ' The final message reports a cancel or a completion; folders that failed were already
        ' reported one by one in DeleteDestinationFolder.
        If mCancelProcessing Then
            lMsg = "Deletion Cancelled by User"
            XtraMessageBox.Show(lMsg, "Info")

        Else
            lMsg = "Deletion Completed"
            XtraMessageBox.Show(lMsg, "Info")
        End If


        ' The progress controls are hidden and Cancel is disabled on both the cancel and
        ' completion paths.
        ProgressBar1.Visible = False
        lblProgressInfo.Visible = False
        btnCancel.Enabled = False

    End Sub


    ''' <summary>
    ''' Builds the destination path by removing the source root from the folder path and putting the
    ''' destination root in front; no separator is added. For example, source "D:\Movies", folder
    ''' "D:\Movies\Alien" and destination "E:\Backup" give "E:\Backup\Alien". Returns that path if
    ''' it exists, otherwise "".
    ''' </summary>
    Private Function DoesDestinationFolderExist(ByVal pSourceMediaFolder As String, ByVal pDestinationFolder As String, ByVal pSource As String) As String


        'destination directory doesn't have subdirectories
        'so we can simply replace the sourcefolder with the destinationfolder
        Dim lDestinationFolder As String = pDestinationFolder & pSourceMediaFolder.Replace(pSource, "")

        ' The path is returned only when the directory already exists. Callers use an empty string
        ' to mean nothing to delete.
        If Directory.Exists(lDestinationFolder) Then
            'folder copied already
            Return lDestinationFolder
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Deletes the folder tree recursively and then tries to remove an empty parent. It returns
    ''' True only when the main delete succeeded and False after showing any error. Errors inside
    ''' the parent cleanup are handled there and do not change the result.
    ''' </summary>
    Private Function DeleteDestinationFolder(ByVal DestinationMediaFolder As String) As Boolean

        Try

            lblProgressInfo.Text = "Deleting: " & DestinationMediaFolder

            ' The recursive delete removes all files and subfolders. Without it, Delete would
            ' throw on any folder that is not empty.
            System.IO.Directory.Delete(DestinationMediaFolder, True)

            System.Windows.Forms.Application.DoEvents()

            ' Parent cleanup runs only after the child is gone, because the parent's subdirectory
            ' count must already exclude it.
            DeleteParentFolderIfParentHasNoSubFolder(DestinationMediaFolder)

            System.Windows.Forms.Application.DoEvents()

            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting Destination Folder: " & DestinationMediaFolder & vbNewLine & vbNewLine &
                                ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Removes the parent of a deleted folder when the parent has no subdirectories left. For
    ''' example, after deleting "E:\Backup\Artist\Album", "E:\Backup\Artist" is removed if it has no
    ''' other subfolders.
    ''' </summary>
    Private Sub DeleteParentFolderIfParentHasNoSubFolder(ByVal DestinationMediaFolder As String)

        Dim DestinationMovie As New DirectoryInfo(DestinationMediaFolder)
        ' These objects are built outside the Try, so an error here, such as a path with no
        ' parent, goes up to the handler in DeleteDestinationFolder.
        Dim ParentFolder As New DirectoryInfo(DestinationMovie.Parent.FullName)

        Try
            ' The delete below is not recursive, so a parent that still holds files throws. That
            ' error is caught and shown, and the parent is kept.
            If ParentFolder.GetDirectories.Length = 0 Then
                ' No sub directories, so delete the Parent folder
                System.IO.Directory.Delete(ParentFolder.FullName)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting Destination Parent Folder: " & DestinationMovie.Parent.FullName & vbNewLine & vbNewLine &
                                ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub gridView1_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles GridView1.RowCellClick

        ' Only a left-button double click on a data row, which has a non-negative handle, is
        ' passed on.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.RowHandle >= 0 Then
            If e.Clicks = 2 Then
                DoRowDoubleClick(GridView1, e.Location)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Chooses an action from the column that was hit. The path, poster and fanart columns open
    ''' Explorer at the row's Folder. Any other column expands the row's detail level. Every
    ''' exception is ignored, including a hit inside a row that has no column.
    ''' </summary>
    Private Sub DoRowDoubleClick(view As GridView, pt As Point)

        Dim info As GridHitInfo
        info = view.CalcHitInfo(pt)
        Try

            If info.InRow OrElse info.InRowCell Then
                Dim lRowHandle As Integer = info.RowHandle
                Dim colCaption As String = info.Column.FieldName

                If lRowHandle > -1 And (colCaption = "Folder" Or colCaption = "Source" Or colCaption = "PosterSize" Or colCaption = "FanartSize") Then

                    Dim lMovieFolder As String = view.GetDataRow(lRowHandle).Item("Folder")

                    ' Explorer is started only for a folder that still exists, so a stale path
                    ' does nothing.
                    If Directory.Exists(lMovieFolder) Then
                        System.Diagnostics.Process.Start("explorer.exe", lMovieFolder)
                    End If

                Else

                    ' Expanding the master row shows its detail rows, which the detail-view
                    ' handlers below respond to.
                    DirectCast(GridControl1.MainView, GridView).SetMasterRowExpanded(lRowHandle, True)

                End If
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' True switches to plain row selection and hides the listed columns. False restores them, and
    ''' when a destination is set it also turns on checkbox selection and the Copied column. The
    ''' optional columns are checked for Nothing first. If Copied, Folder, Source or Date is
    ''' missing, the exception skips the remaining steps.
    ''' </summary>
    Private Sub HideGridColumns(ByVal pHide As Boolean)

        If GridView1.Columns.Count = 0 Then Exit Sub

        If pHide Then

            Try
                With GridView1
                    .OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
                    .Columns("Copied").Visible = False
                    .Columns("Folder").Visible = False
                    If Not .Columns("PosterSize") Is Nothing Then .Columns("PosterSize").Visible = False
                    If Not .Columns("FanartSize") Is Nothing Then .Columns("FanartSize").Visible = False
                    If Not .Columns("Duration") Is Nothing Then .Columns("Duration").Visible = False
                    If Not .Columns("Genre") Is Nothing Then .Columns("Genre").Visible = False
                    If Not .Columns("Directed") Is Nothing Then .Columns("Directed").Visible = False
                    If Not .Columns("Cast") Is Nothing Then .Columns("Cast").Visible = False
                    If Not .Columns("IMDB") Is Nothing Then .Columns("IMDB").Visible = False
                    If Not .Columns("Runtime") Is Nothing Then .Columns("Runtime").Visible = False

                End With
            Catch ex As Exception
                'do nothing
            End Try

        Else

            Try
                With GridView1
                    ' Checkbox selection and the Copied column only apply when there is a
                    ' destination to copy or delete into.
                    If txtDestination.Text.Trim <> "" Then

                        .OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
                        .Columns("Copied").Visible = True

                    End If

                    .Columns("Folder").Visible = True
                    .Columns("Source").Visible = True

                    .Columns("Date").Visible = True
                    If Not .Columns("PosterSize") Is Nothing Then .Columns("PosterSize").Visible = True
                    If Not .Columns("FanartSize") Is Nothing Then .Columns("FanartSize").Visible = True
                    If Not .Columns("Duration") Is Nothing Then .Columns("Duration").Visible = True
                    If Not .Columns("Genre") Is Nothing Then .Columns("Genre").Visible = True
                    If Not .Columns("Directed") Is Nothing Then .Columns("Directed").Visible = True
                    If Not .Columns("Cast") Is Nothing Then .Columns("Cast").Visible = True
                    If Not .Columns("IMDB") Is Nothing Then .Columns("IMDB").Visible = True
                    If Not .Columns("Runtime") Is Nothing Then .Columns("Runtime").Visible = True

                End With
            Catch ex As Exception
                'do nothing
            End Try

        End If

    End Sub

    ''' <summary>
    ''' The choice is saved on every toggle. It is applied to the grid only when rows are loaded,
    ''' because HideGridColumns needs columns to exist.
    ''' </summary>
    Private Sub chkHideColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chkHideColumns.CheckedChanged

        _HideGridColumns = chkHideColumns.Checked
        ConfigManager.Write("FileManagerHidGridCols", CStr(_HideGridColumns))
        ConfigManager.Persist()

        If GridView1.RowCount > 0 Then
            Call HideGridColumns(_HideGridColumns)
        End If


    End Sub

    Private Sub GridControl1_FocusedViewChanged(sender As Object, e As DevExpress.XtraGrid.ViewFocusEventArgs) Handles GridControl1.FocusedViewChanged

        Dim MasterView As GridView = GridControl1.MainView
        ' mDetailView is bound with Handles. Assigning it here moves the RowCellClick handler to
        ' the newly focused detail view, and setting it to Nothing when the master view is focused
        ' removes the handler.
        mDetailView = GridControl1.FocusedView

        If MasterView Is mDetailView Then
            mDetailView = Nothing
        End If

    End Sub

    Private Sub gridView2_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles mDetailView.RowCellClick

        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.RowHandle >= 0 Then
            If e.Clicks = 2 Then
                DoDetailRowDoubleClick(mDetailView, e.Location)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a file path from the parent row's Folder value and the detail row's FileName value
    ''' and raises AddNewSongToPlayList with it. SourceRowHandle identifies the master row that owns
    ''' this detail view. Nothing is raised when the first column's value is Nothing.
    ''' </summary>
    Private Sub DoDetailRowDoubleClick(view As GridView, pt As Point)

        Dim info As GridHitInfo
        info = view.CalcHitInfo(pt)

        If info.InRow OrElse info.InRowCell Then
            Dim col As GridColumn = view.Columns(0)
            Dim val As Object = view.GetRowCellValue(info.RowHandle, col)
            Dim lRowHandle As Integer = info.RowHandle

            If Not val Is Nothing AndAlso lRowHandle > -1 Then

                Dim lRow As Object = mDetailView.GetRow(lRowHandle)
                Dim lMP3Path As String = Path.Combine(GridView1.GetRowCellValue(view.SourceRowHandle, "Folder"), lRow("FileName").ToString)

                RaiseEvent AddNewSongToPlayList(lMP3Path)

            End If

        End If

    End Sub

    Private Sub chkShowSearchBox_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowSearchBox.CheckedChanged

        ' AlwaysVisible keeps the find panel shown while the box is checked.
        CType(GridView1.OptionsFind, DevExpress.XtraGrid.Views.Base.ColumnViewOptionsFind).AlwaysVisible = chkShowSearchBox.Checked

    End Sub


    ''' <summary>
    ''' Only saves the setting; rows already in the grid are not changed until they are loaded
    ''' again.
    ''' </summary>
    Private Sub chkAddAlbumTracks_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddFolderFiles.CheckedChanged

        _AddFolderMediaFilesToGrid = chkAddFolderFiles.Checked
        ConfigManager.Write("FileManagerAddMediaFiles", CStr(_AddFolderMediaFilesToGrid))
        ConfigManager.Persist()

    End Sub

    ''' <summary>
    ''' Expands or collapses the detail level of every data row to match the checkbox. BeginUpdate
    ''' and EndUpdate group the changes into one repaint, and Finally ensures EndUpdate runs even if
    ''' an expand call throws.
    ''' </summary>
    Private Sub chkShowAllGridGroups_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllGridGroups.CheckedChanged

        _ShowFolderMediaFilesInGrid = chkShowAllGridGroups.Checked

        Dim lRowsCount As Integer
        GridView1.BeginUpdate()

        Try
            lRowsCount = GridView1.DataRowCount - 1
            For lRow As Integer = 0 To lRowsCount
                GridView1.SetMasterRowExpanded(lRow, _ShowFolderMediaFilesInGrid)
            Next
        Finally
            GridView1.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Sets narrow page margins and landscape orientation for printing the grid, so the wide column
    ''' set fits across each page.
    ''' </summary>
    Private Sub GridView1_PrintInitialize(sender As Object, e As DevExpress.XtraGrid.Views.Base.PrintInitializeEventArgs) Handles GridView1.PrintInitialize

        CType(e.PrintingSystem, DevExpress.XtraPrinting.PrintingSystemBase).PageSettings.LeftMargin = 20
        CType(e.PrintingSystem, DevExpress.XtraPrinting.PrintingSystemBase).PageSettings.RightMargin = 20
        CType(e.PrintingSystem, DevExpress.XtraPrinting.PrintingSystemBase).PageSettings.TopMargin = 30
        CType(e.PrintingSystem, DevExpress.XtraPrinting.PrintingSystemBase).PageSettings.BottomMargin = 25
        CType(e.PrintingSystem, DevExpress.XtraPrinting.PrintingSystemBase).PageSettings.Landscape = True

    End Sub

End Class
