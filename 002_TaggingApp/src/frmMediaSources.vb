' Edits a list of media source folders, each tagged with a media type (Music, Music Videos, Movies
' or TV Series), kept in a DataTable bound to a grid. On load, four pipe-delimited folder lists
' from the configuration manager become rows with rising Order values, and Save writes them back
' grouped by type. The user can add rows through a multi-select folder dialog, remove them,
' reorder them with buttons or drag and drop, and export or import them as a pipe-delimited file
' with a "Folder Name" header. Order is the hidden sort column, so every reordering works by
' changing Order values, and ResetRowOrder then renumbers the rows in display order. A
' duplicate-folder check marks clashing rows with column errors and blocks saving and exporting.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Views.Base
Imports VelsaVo
Imports System.IO
Imports TaggingApp.IsolatedStorage
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Public Class frmMediaSources
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Configuration store obtained in the constructor; it supplies form layout and folder lists on
    ''' load and receives them again on Save.
    ''' </summary>
    Private ConfigManager As ConfigurationManager

    ''' <summary>
    ''' Backing table for GridControl1; its columns Order, SourceFolder, SourceType and Disable are
    ''' created in Form1_Load before any row is added.
    ''' </summary>
    Private mdtSources As DataTable
    ''' <summary>
    ''' Raw pipe-delimited folder strings as read from configuration; they are only read into rows
    ''' here, and Save builds fresh strings from the grid instead.
    ''' </summary>
    Private _MusicFolders As String
    Private _MusicVideoFolders As String
    Private _MovieFolders As String
    Private _TVSeriesFolders As String
    Private _CSVExportFolder As String = AppContext.BaseDirectory
    ''' <summary>
    ''' Last folder picked in the folder dialog; it seeds the dialog's starting path and is
    ''' persisted under MediaSourcesLastFolder.
    ''' </summary>
    Private mLastFolderSelected As String = ""
    ''' <summary>
    ''' Hit info from a plain left press on a data row; when not Nothing, a drag may start in
    ''' gridView1_MouseMove, and it is cleared on every press and after each drag.
    ''' </summary>
    Private downHitInfo As GridHitInfo = Nothing
    ''' <summary>
    ''' Name of the hidden column whose ascending sort decides the display order of every row.
    ''' </summary>
    Private OrderFieldName As String = "Order"
    ''' <summary>
    ''' Next Order value for rows added without an explicit order; e.g. after loading three Music
    ''' and two Movies folders it is 5.
    ''' </summary>
    Private _LastIndex As Decimal = 0
    Private check As RepositoryItemCheckEdit = New RepositoryItemCheckEdit()
    Private mFormCancelled As Boolean = False

    ''' <summary>
    ''' True only after btnCancel was clicked; closing through Save or the window's close box leaves
    ''' it False.
    ''' </summary>
    Public ReadOnly Property FormWasCancelled() As Boolean
        Get
            Return mFormCancelled
        End Get
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Singleton - Need to check if another instance of ConfigurationManager already exists
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub
    Protected Overloads Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' The table is built and bound before the grid columns are set up, because the column objects
    ''' only exist once the DataSource is assigned.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)

        mdtSources = New DataTable

        With mdtSources.Columns
            .Add(OrderFieldName, GetType(System.Decimal))
            .Add("SourceFolder")
            .Add("SourceType")
            .Add("Disable", GetType(System.Boolean))
        End With

        Me.GridControl1.DataSource = mdtSources

        Dim riCheckEdit As New RepositoryItemCheckEdit()

        With Me.GridView1
            ' Hiding Order and Disable leaves SourceFolder and SourceType as visible columns 0 and
            ' 1, which the width lines below rely on.
            .Columns(OrderFieldName).Visible = False
            .Columns("Disable").Visible = False
            .VisibleColumns(0).Width = Me.GridControl1.Width * 0.65
            .VisibleColumns(1).Width = Me.GridControl1.Width * 0.35
            ' Sorting ascending on the hidden Order column, with user sorting turned off, keeps
            ' display order tied to Order values alone.
            .Columns(OrderFieldName).SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            .OptionsCustomization.AllowSort = False
        End With
        Me.GridControl1.AllowDrop = True
        Me.GridControl1.MainView = Me.GridView1

        ' Rows are loaded after binding so they appear at once; button states are set only after
        ' the rows exist.
        GetPreferenceSettings(False)
        EnableDisableControls()
    End Sub
    ''' <summary>
    ''' Commits the active in-place editor's value to the underlying row as soon as it changes, not
    ''' when focus leaves the cell.
    ''' </summary>
    Private Sub OnEditValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.GridView1.PostEditor()

    End Sub
    ''' <summary>
    ''' Reads the four type keys plus the last folder; an empty stored value adds no rows for that
    ''' type, and rows are numbered across types in the order Music, Music Videos, Movies, TV
    ''' Series.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional ByVal pIgnoreLasteFolderSelected As Object = False)

        _MusicFolders = ConfigManager.Read("SMusicFolders", "")
        _MusicVideoFolders = ConfigManager.Read("SMusicVideoFolders", "")
        _MovieFolders = ConfigManager.Read("SMovieFolders", "")
        _TVSeriesFolders = ConfigManager.Read("STVSeriesFolders", "")
        mLastFolderSelected = ConfigManager.Read("MediaSourcesLastFolder", "")

        AddSourcesToListview(_MusicFolders, "Music")
        AddSourcesToListview(_MusicVideoFolders, "Music Videos")
        AddSourcesToListview(_MovieFolders, "Movies")
        AddSourcesToListview(_TVSeriesFolders, "TV Series")

    End Sub
    ''' <summary>
    ''' With no rows, removing, exporting and moving are disabled; Save is not touched in that
    ''' branch, so an emptied list can still be saved.
    ''' </summary>
    Private Sub EnableDisableControls()

        If Me.GridView1.DataRowCount = 0 Then
            Me.btnRemove.Enabled = False
            Me.barBtnExportSourceFile.Enabled = False
            Me.btnMoveBottom.Enabled = False
            Me.btnMoveTop.Enabled = False
            Me.btnMoveUp.Enabled = False
            Me.btnMoveDown.Enabled = False
        Else
            Me.btnSave.Enabled = True
            Me.btnRemove.Enabled = True
            Me.barBtnExportSourceFile.Enabled = True
            Me.btnMoveBottom.Enabled = True
            Me.btnMoveTop.Enabled = True
            Me.btnMoveUp.Enabled = True
            Me.btnMoveDown.Enabled = True
        End If
        ' Processes pending window messages so the changed button states repaint at once.
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Splits one stored string on "|" and adds a trimmed row per part with consecutive Order
    ''' values; e.g. "C:\A | D:\B" with _LastIndex 0 gives Orders 0 and 1 and leaves _LastIndex at
    ''' 2.
    ''' </summary>
    Private Sub AddSourcesToListview(ByVal pFolders As String, ByVal pType As String)
        Dim sourceroot As String

        If pFolders.Length > 0 Then
            For Each sourceroot In pFolders.Split("|")
                Dim newRow As DataRow = mdtSources.NewRow

                newRow(OrderFieldName) = _LastIndex
                newRow("SourceFolder") = sourceroot.Trim
                newRow("SourceType") = pType
                newRow("Disable") = False
                mdtSources.Rows.Add(newRow)
                _LastIndex += 1
            Next

        End If

    End Sub
    ''' <summary>
    ''' A positive pOrder is used as given and raises _LastIndex to at least that value before the
    ''' increment; zero or negative takes _LastIndex. E.g. importing with pOrder 1, 2, 3 leaves
    ''' _LastIndex at 2, 3, 4.
    ''' </summary>
    Private Sub AddSourceFolderToListview(ByVal pFolder As String, ByVal pType As String, Optional ByVal pOrder As Decimal = 0)
        Dim newRow As DataRow = mdtSources.NewRow

        If pOrder > 0 Then
            newRow(OrderFieldName) = pOrder
            _LastIndex = Math.Max(_LastIndex, pOrder)
        Else
            newRow(OrderFieldName) = _LastIndex
        End If

        newRow("SourceFolder") = pFolder.Trim
        newRow("SourceType") = pType
        newRow("Disable") = False
        mdtSources.Rows.Add(newRow)
        _LastIndex += 1

    End Sub

    ''' <summary>
    ''' Adds one row of type pType for each folder picked in a multi-select dialog, then checks for
    ''' duplicates. When a duplicate is found, the new rows stay in the grid with their folder cells
    ''' marked, and the last folder is not persisted.
    ''' </summary>
    Private Sub AddNewSourceFolder(ByVal pType As String)
        Dim path As String

        Me.XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

        ' The stored last folder is passed through modUtils.GetInitialDirectory; the dialog's
        ' SelectedPath is set only when the result is not blank.
        mLastFolderSelected = modUtils.GetInitialDirectory(mLastFolderSelected.Trim)
        If mLastFolderSelected.Trim <> "" Then
            Me.XtraFolderBrowserDialog1.SelectedPath = mLastFolderSelected
        End If

        Try
            Me.XtraFolderBrowserDialog1.Title = "Select " & pType & " root folder(s) - CTRL+Click selects multiple"
            Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False

            Me.XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            Me.XtraFolderBrowserDialog1.Multiselect = True

            If Me.XtraFolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                For Each path In Me.XtraFolderBrowserDialog1.SelectedPaths
                    mLastFolderSelected = path
                    Me.AddSourceFolderToListview(mLastFolderSelected, pType)
                Next

                If FindFileDuplicatesInGrid() = True Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Duplicate Source Folders. You can not add a folder multiple times.", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' The last-folder setting is written and persisted here at once, so it survives
                ' even if the form is later cancelled; with several selections, the last path goes
                ' in with the ForceParentDir suffix.
                Select Case Me.XtraFolderBrowserDialog1.SelectedPaths.Count
                    Case 1
                        ConfigManager.Write("MediaSourcesLastFolder", modUtils.GetInitialDirectory(mLastFolderSelected))
                        ConfigManager.Persist()
                    Case Is > 1
                        ConfigManager.Write("MediaSourcesLastFolder", modUtils.GetInitialDirectory(mLastFolderSelected & "ForceParentDir"))
                        ConfigManager.Persist()

                End Select
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in AddNewSourceFolder: " & ex.Message)
        End Try

        EnableDisableControls()
    End Sub

    Private Sub btnAddMusic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMusic.Click
        AddNewSourceFolder("Music")
    End Sub
    Private Sub btnAddMusicVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMusicVideos.Click
        AddNewSourceFolder("Music Videos")
    End Sub
    Private Sub btnAddMovies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMovies.Click
        AddNewSourceFolder("Movies")
    End Sub
    Private Sub btnAddTVSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTVSeries.Click
        AddNewSourceFolder("TV Series")
    End Sub

    ''' <summary>
    ''' Selected rows are first gathered as DataRow objects and only then deleted, because deleting
    ''' by handle would shift the handles of the rows still to be removed; negative handles
    ''' (non-data rows) are skipped.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim idx As Integer
        Dim hits As System.Collections.ArrayList = New System.Collections.ArrayList()

        For idx = 0 To GridView1.SelectedRowsCount - 1
            If Me.GridView1.GetSelectedRows(idx) >= 0 Then
                hits.Add(Me.GridView1.GetDataRow(Me.GridView1.GetSelectedRows(idx)))
            End If
        Next

        Try
            ' BeginUpdate/EndUpdate in Try/Finally makes the grid redraw once after all deletions,
            ' even if a Delete throws.
            Me.GridView1.BeginUpdate()

            For idx = 0 To hits.Count - 1
                CType(hits(idx), DataRow).Delete()
            Next
        Finally
            Me.GridView1.EndUpdate()
        End Try
        ' Once the table is empty, new rows are numbered from 0 again.
        If GridView1.DataRowCount = 0 Then
            _LastIndex = 0
        End If
        ' Rerunning the check clears stale marks; e.g. with "C:\A" at rows 0 and 2, removing row 2
        ' lets row 0 have its errors cleared, since it is now first and unique.
        FindFileDuplicatesInGrid()

        EnableDisableControls()
    End Sub
    ''' <summary>
    ''' The Delete key removes the selected rows through the view and is marked handled so the grid
    ''' does no more with it; button states are refreshed after any key.
    ''' </summary>
    Private Sub GridControl1_ProcessGridKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridControl1.ProcessGridKey
        Dim grid As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(grid.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)

        If e.KeyData = Keys.Delete Then
            view.DeleteSelectedRows()
            e.Handled = True
            FindFileDuplicatesInGrid()
        End If
        EnableDisableControls()
    End Sub
    ''' <summary>
    ''' Refuses to save while duplicates exist, then rebuilds the four type strings from the grid in
    ''' display order. E.g. rows Movies A, Music B, Movies C store "A|C" and "B", so a reload shows
    ''' B, A, C because types load in a fixed order. Unknown types and the Disable column are not
    ''' stored.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim MusicFolders As String = ""
        Dim MovieFolders As String = ""
        Dim MusicVideoFolders As String = ""
        Dim TVSeriesFolders As String = ""
        Dim SourceFolderName As String

        If FindFileDuplicatesInGrid() = True Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Duplicate Source Folders. You can not add a folder multiple times", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For idx As Integer = 0 To Me.GridView1.DataRowCount - 1
            SourceFolderName = Me.GridView1.GetRowCellValue(idx, "SourceFolder").ToString
            Select Case Me.GridView1.GetRowCellValue(idx, "SourceType").ToString
                Case "Music"
                    MusicFolders += SourceFolderName & "|"
                Case "Music Videos"
                    MusicVideoFolders += SourceFolderName & "|"
                Case "Movies"
                    MovieFolders += SourceFolderName & "|"
                Case "TV Series"
                    TVSeriesFolders += SourceFolderName & "|"
            End Select
        Next

        ' TrimEnd drops the trailing separator left by the loop; a type with no rows is written as
        ' an empty string.
        ConfigManager.Write("SMusicFolders", MusicFolders.TrimEnd("|"c))
        ConfigManager.Write("SMusicVideoFolders", MusicVideoFolders.TrimEnd("|"c))
        ConfigManager.Write("SMovieFolders", MovieFolders.TrimEnd("|"c))
        ConfigManager.Write("STVSeriesFolders", TVSeriesFolders.TrimEnd("|"c))

        ' Form layout and folder lists are persisted together, and only then is the form closed.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mFormCancelled = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes a header line, then one "folder|type" line per grid row in display order, to a file
    ''' picked in a save dialog; duplicates block the export, and cancelling the dialog exits.
    ''' </summary>
    Private Sub barBtnExportSourceFile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnExportSourceFile.ItemClick
        Dim filename As String = "Sources (" & Now().ToString & ")"
        Dim sourceFolderName As String
        Dim mediatype As String
        Dim idx As Integer

        If FindFileDuplicatesInGrid() Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Duplicate Source Folders. You can not add a folder multiple times", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            ' The file name defaults to "Sources (" plus the current time when the dialog returns
            ' OK with a blank FileName.
            Me.XtraSaveFileDialog1.Filter = "CSV|*.csv"

            If Me.XtraSaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Me.XtraSaveFileDialog1.FileName <> "" Then
                    filename = Me.XtraSaveFileDialog1.FileName
                End If
            Else
                Exit Sub
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Export Error. Saving file: " & ex.Message)
        End Try

        Try
            ' An existing file is deleted first because UpdateCSVSourceFile only appends;
            ' otherwise the new lines would follow the old content.
            If File.Exists(filename) Then
                File.Delete(filename)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting CSV file: " & filename & " " & ex.Message)
            Exit Sub
        End Try

        Try
            ' The "Folder Name" header is what CheckIfValidCSVImportFile looks for when the file
            ' is imported.
            UpdateCSVSourceFile(filename, "Folder Name", "Media Type")

            For idx = 0 To Me.GridView1.DataRowCount - 1
                sourceFolderName = Me.GridView1.GetRowCellValue(idx, "SourceFolder").ToString
                mediatype = Me.GridView1.GetRowCellValue(idx, "SourceType").ToString
                UpdateCSVSourceFile(filename, sourceFolderName, mediatype)
            Next
        Catch ex As Exception
            ' UpdateCSVSourceFile has already shown its error and rethrown, so this ends the
            ' export without the "Done" message.
            Exit Sub
        End Try

        DevExpress.XtraEditors.XtraMessageBox.Show("Done. File saved to: " & filename)
    End Sub
    Private Sub barBtnImportSourceFile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnImportSourceFile.ItemClick
        ImportFromFromCSVFile()
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Opens the file for appending (File.AppendText creates it when missing), writes p1 and p2
    ''' joined by "|" plus a newline, and closes it again, so each call adds one line.
    ''' </summary>
    Private Sub UpdateCSVSourceFile(ByVal pFileName As String, ByVal p1 As String, ByVal p2 As String)

        Try
            Dim sw As StreamWriter = File.AppendText(pFileName)

            If File.Exists(pFileName) Then
                sw.Write(p1 & "|")
                sw.Write(p2)
                sw.Write(Environment.NewLine)
            End If

            sw.Close()
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFileName & " file - " & ex.Message)
            ' Rethrows so the export loop in the caller stops at the first failed line.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the whole list with the rows of a chosen file once its header passes the format
    ''' check. The existing rows are cleared before parsing, so an import that fails part way leaves
    ''' only the rows read so far.
    ''' </summary>
    Private Sub ImportFromFromCSVFile()
        Dim fileName As String = ""
        Dim lCount As Integer = 0

        Try
            Me.XtraOpenCSVFileDialog.Multiselect = False
            Me.XtraOpenCSVFileDialog.Filter = "CSV|*.csv"

            If Me.XtraOpenCSVFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Me.XtraOpenCSVFileDialog.FileName <> "" Then
                    fileName = Me.XtraOpenCSVFileDialog.FileName
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Import Error. Opening file: " & ex.Message)
        End Try

        If fileName <> "" Then

            If Not CheckIfValidCSVImportFile(fileName) Then
                DevExpress.XtraEditors.XtraMessageBox.Show("CSV File is not in the expected format (this program's Source file format)", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                GridView1.BeginUpdate()
                mdtSources.Clear()
                ' Clearing the column filter keeps an active filter from hiding the imported rows.
                GridView1.ClearColumnsFilter()
                _LastIndex = 0
            Catch ex As Exception
            Finally
                GridView1.EndUpdate()
            End Try

            Try
                Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(fileName)
                    parser.TextFieldType = FileIO.FieldType.Delimited
                    parser.SetDelimiters("|")
                    parser.HasFieldsEnclosedInQuotes = True
                    Dim currentRow As String()


                    'Loop through all fields in the file. 
                    'If any lines are corrupt, report an error and continue parsing. 
                    While Not parser.EndOfData
                        ' Record 0 is the header and is read and discarded. Each later record gets
                        ' its record number as Order, so rows keep file order: 1, 2, 3…
                        If lCount <> 0 Then
                            Try
                                currentRow = parser.ReadFields()
                                ' A line with fewer than two fields raises an index error that
                                ' only the outer handler catches, ending the import at that point.
                                AddSourceFolderToListview(currentRow(0).ToString, currentRow(1).ToString, lCount)
                            Catch ex As FileIO.MalformedLineException
                                ' A malformed line is reported and skipped; lCount still advances,
                                ' so its Order value is simply left unused, which does not affect
                                ' the sort.
                                XtraMessageBox.Show("Line " & ex.Message & " is not valid and will be skipped.")
                            End Try
                        Else
                            currentRow = parser.ReadFields()
                        End If
                        lCount += 1

                    End While
                End Using
                If FindFileDuplicatesInGrid() Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Duplicate Source Folders. You can not add a folder multiple times", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                XtraMessageBox.Show("Import Error:  " & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads only the first record and accepts the file when its first field is exactly "Folder
    ''' Name" (case-sensitive). An empty file makes ReadFields return Nothing; the resulting
    ''' exception is caught and reported, and False is returned.
    ''' </summary>
    Private Function CheckIfValidCSVImportFile(ByVal pImportFile As String) As Boolean
        Dim firstcell As String

        Try
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(pImportFile)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters("|")
                parser.HasFieldsEnclosedInQuotes = True
                Dim currentRow As String()

                currentRow = parser.ReadFields()
                firstcell = currentRow(0).ToString

                If firstcell = "Folder Name" Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("CSV File Error (not valid MMH Sources format):  " & ex.Message)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Walks rows in display order with a dictionary from folder text to the row handle of its
    ''' first occurrence. A first occurrence has its errors cleared, and each repeat marks both
    ''' itself and the first occurrence on column 1 (SourceFolder). Matching is exact and
    ''' case-sensitive. E.g. "C:\A", "D:\B", "C:\A" marks rows 0 and 2 and returns True, while
    ''' "C:\A" and "c:\a" do not match.
    ''' </summary>
    Private Function FindFileDuplicatesInGrid() As Boolean
        Dim foundDuplicates As List(Of String) = New List(Of String)()
        Dim SourceFolders As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
        Dim row As DataRow
        Dim folderToCheck As String

        For idx As Integer = 0 To GridView1.DataRowCount - 1
            row = GridView1.GetDataRow(idx)
            ' Lets the UI process messages for every row, so the form stays responsive on long
            ' lists.
            Application.DoEvents()
            folderToCheck = GetString(row("SourceFolder"))
            If Not SourceFolders.ContainsKey(folderToCheck) Then
                SourceFolders.Add(folderToCheck, idx)
                row.ClearErrors()
            Else
                Dim DuplicateFirstIndex As Integer = CInt(SourceFolders.Item(folderToCheck.ToString).ToString)
                GridView1.GetDataRow(DuplicateFirstIndex).SetColumnError(1, "Duplicate")
                foundDuplicates.Add(folderToCheck)
                row.SetColumnError(1, "Duplicate")
            End If
        Next
        If foundDuplicates.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Swaps the Order values of the focused row and the row above it, so the sort exchanges their
    ''' places; e.g. Orders 3 and 4 swap and the focused row moves up one. The set of Order values
    ''' is unchanged, so no renumbering is needed.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        With GridView1
            .GridControl.Focus()
            Dim focusedIndex As Integer = .FocusedRowHandle

            If focusedIndex > 0 Then
                Dim sourceRow As DataRow = .GetDataRow(focusedIndex)
                Dim targetRow As DataRow = .GetDataRow(focusedIndex - 1)

                Dim sourceOrder As Object = sourceRow(OrderFieldName)
                Dim targetOrder As Object = targetRow(OrderFieldName)

                sourceRow(OrderFieldName) = targetOrder
                targetRow(OrderFieldName) = sourceOrder

                ' Focus follows the moved row, so repeated clicks keep moving the same row.
                .FocusedRowHandle = focusedIndex - 1
            End If
        End With
    End Sub
    ''' <summary>
    ''' Mirror of btnMoveUp_Click; the guard leaves the last row where it is.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        With GridView1
            .GridControl.Focus()
            Dim focusedIndex As Integer = .FocusedRowHandle

            If focusedIndex < .DataRowCount - 1 Then
                Dim sourceRow As DataRow = .GetDataRow(focusedIndex)
                Dim targetRow As DataRow = .GetDataRow(focusedIndex + 1)

                Dim sourceOrder As Object = sourceRow(OrderFieldName)
                Dim targetOrder As Object = targetRow(OrderFieldName)

                sourceRow(OrderFieldName) = targetOrder
                targetRow(OrderFieldName) = sourceOrder

                .FocusedRowHandle = focusedIndex + 1
            End If
        End With
    End Sub
    Private Sub btnMoveTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveTop.Click
        With GridView1
            .GridControl.Focus()

            Dim focusedIndex As Integer = .FocusedRowHandle

            If focusedIndex > 0 Then
                ' After the move the chosen row sorts first, so MoveFirst focuses it.
                MoveRowToTop(.FocusedRowHandle)
                .MoveFirst()
            End If
        End With
    End Sub
    Private Sub btnMoveBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveBottom.Click
        With GridView1
            .GridControl.Focus()

            Dim focusedIndex As Integer = .FocusedRowHandle

            ' The guard is against RowCount rather than DataRowCount.
            If focusedIndex <> Me.GridView1.RowCount - 1 Then
                MoveRowToBottom(focusedIndex)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Gives the chosen row Order 0 and pushes the current first row to its Order plus 0.05, then
    ''' renumbers. E.g. Orders 0, 1, 2, 3 with handle 2 chosen: 0 becomes 0.05 and 2 becomes 0,
    ''' sorting as chosen, old first, 1, 3 before ResetRowOrder makes them 0 to 3.
    ''' </summary>
    Private Sub MoveRowToTop(ByVal sourceRow As Integer)
        If sourceRow = 0 Then
            Exit Sub
        End If
        With GridView1
            Dim nextRow As DataRow
            Dim sourceDataRow As DataRow = .GetDataRow(sourceRow)

            nextRow = .GetDataRow(1)
            Dim firstRow As DataRow = .GetDataRow(0)
            Dim firstIndex = CType(firstRow(OrderFieldName), Decimal)
            Dim nextIndex = CType(nextRow(OrderFieldName), Decimal)

            ' After a prior ResetRowOrder the first row already holds 0, so without this bump it
            ' would tie with the moved row.
            firstRow(OrderFieldName) = firstIndex + 0.05
            sourceDataRow(OrderFieldName) = 0

            ResetRowOrder()

        End With
    End Sub
    ''' <summary>
    ''' MoveLast focuses the last row to find its handle; the chosen row then gets the last row's
    ''' Order plus 0.05 and the last row its Order minus 0.05. E.g. Orders 0, 1, 2, 3 with handle 1
    ''' chosen: 3 becomes 2.95 and 1 becomes 3.05, and renumbering gives 0 to 3 with the chosen row
    ''' last.
    ''' </summary>
    Private Sub MoveRowToBottom(ByVal sourceRow As Integer)
        With GridView1
            .MoveLast()
            Dim focusedRow As Integer = .FocusedRowHandle

            Try
                If sourceRow = focusedRow Then
                    Exit Sub
                End If
                Dim sourceDataRow As DataRow = .GetDataRow(sourceRow)
                Dim previousRow As DataRow = .GetDataRow(focusedRow - 1)

                Dim focusedDataRow As DataRow = .GetDataRow(focusedRow)

                Dim focusedIndex As Decimal = focusedDataRow(OrderFieldName)
                Dim previousIndex As Decimal = previousRow(OrderFieldName)

                focusedDataRow(OrderFieldName) = focusedIndex - 0.05
                sourceDataRow(OrderFieldName) = focusedIndex + 0.05

                ResetRowOrder()

                ' The moved row is now last, so MoveLast leaves it focused.
                .MoveLast()
            Catch ex As Exception
                XtraMessageBox.Show(String.Format("Error in MoveRowToBottom: " & ex.Message))
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Copies the table's default view into a new DataTable, clears the view's sorting and binds
    ''' the copy as the grid's data source.
    ''' </summary>
    Private Sub GridView1_EndSorting(ByVal sender As Object, ByVal e As EventArgs)
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim dv As DataView = TryCast(view.GridControl.DataSource, DataTable).DefaultView
        view.ClearSorting()
        Me.GridControl1.DataSource = dv.ToTable()

    End Sub
    ''' <summary>
    ''' Records a press as a possible drag start only for a left button with no modifier keys, on a
    ''' data row other than the auto-filter row, so Ctrl or Shift clicks for multi-selection never
    ''' start a drag.
    ''' </summary>
    Private Sub gridView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseDown
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        downHitInfo = Nothing
        Dim hitInfo As GridHitInfo = view.CalcHitInfo(New Point(e.X, e.Y))

        If ModifierKeys <> Keys.None Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso hitInfo.InRow AndAlso hitInfo.RowHandle <> DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then
            downHitInfo = hitInfo
        End If
    End Sub
    ''' <summary>
    ''' A drag starts only when the pointer leaves a DragSize rectangle centred on the press point;
    ''' e.g. DragSize 4x4 and a press at (100,50) give (98,48)-(102,52), so a move to (103,50)
    ''' starts it. The GridHitInfo itself is the drag data.
    ''' </summary>
    Private Sub gridView1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseMove
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If e.Button = Windows.Forms.MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            Dim dragRect As Rectangle = New Rectangle(New Point(downHitInfo.HitPoint.X - dragSize.Width / 2, downHitInfo.HitPoint.Y - dragSize.Height / 2), dragSize)

            If Not dragRect.Contains(New Point(e.X, e.Y)) Then

                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)

                downHitInfo = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Allows Move only over a data row other than the source and the auto-filter row.
    ''' </summary>
    Private Sub gridControl1_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(GetType(GridHitInfo)) Then
            Dim sourceHitInfo As GridHitInfo = TryCast(e.Data.GetData(GetType(GridHitInfo)), GridHitInfo)

            If sourceHitInfo IsNot Nothing Then
                Dim grid As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
                Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                Dim targetHitInfo As GridHitInfo = view.CalcHitInfo(grid.PointToClient(New Point(e.X, e.Y)))

                If targetHitInfo.InRow AndAlso targetHitInfo.RowHandle <> sourceHitInfo.RowHandle AndAlso targetHitInfo.RowHandle <> DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The drop point arrives in screen coordinates and is converted to grid client coordinates
    ''' before hit testing; MoveRow places the source next to the target row, then the order is
    ''' renumbered.
    ''' </summary>
    Private Sub gridControl1_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles GridControl1.DragDrop
        Dim grid As DevExpress.XtraGrid.GridControl = TryCast(sender, DevExpress.XtraGrid.GridControl)
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim sourceHitInfo As GridHitInfo = TryCast(e.Data.GetData(GetType(GridHitInfo)), GridHitInfo)
        Dim targetHitInfo As GridHitInfo = view.CalcHitInfo(grid.PointToClient(New Point(e.X, e.Y)))

        If sourceHitInfo Is Nothing Then
            Exit Sub
        End If

        MoveRow(sourceHitInfo.RowHandle, targetHitInfo.RowHandle)

        ResetRowOrder()

    End Sub
    ''' <summary>
    ''' Places the source row just beside the target by giving both Orders 0.05 on either side of
    ''' the target's old value, leaving all other rows where they are. Dragging up puts the source
    ''' before the target and dragging down puts it after. E.g. Orders 0, 1, 2, 3, dragging 3 onto
    ''' 1: source 0.95 and target 1.05. Nothing happens when the target has no data row.
    ''' </summary>
    Private Sub MoveRow(ByVal pSourceRow As Integer, ByVal pTargetRow As Integer)

        If pSourceRow <> pTargetRow Then
            With GridView1
                Dim sourceDataRow As DataRow = .GetDataRow(pSourceRow)
                Dim targetDataRow As DataRow = .GetDataRow(pTargetRow)

                If targetDataRow IsNot Nothing Then
                    Dim newOrder As Decimal

                    If sourceDataRow(OrderFieldName) > targetDataRow(OrderFieldName) Then
                        newOrder = targetDataRow(OrderFieldName) - 0.05

                        sourceDataRow(OrderFieldName) = newOrder
                        targetDataRow(OrderFieldName) = newOrder + 0.1
                    Else
                        newOrder = targetDataRow(OrderFieldName) + 0.05

                        sourceDataRow(OrderFieldName) = newOrder
                        targetDataRow(OrderFieldName) = newOrder - 0.1
                    End If
                    ' Commits the source row's pending changes, leaving its row state Unchanged.
                    sourceDataRow.AcceptChanges()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Also handles GridControl1.DragOver, next to gridControl1_DragOver; both assign e.Effect,
    ''' allowing All when files are dropped and Move otherwise.
    ''' </summary>
    Private Sub grid_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Renumbers Order to 0 to n-1 in display order so the fractional values left by moves become
    ''' whole numbers again; the ±0.05 offsets of later moves then always fall between neighbouring
    ''' rows.
    ''' </summary>
    Private Sub ResetRowOrder()
        For i As Integer = 0 To GridView1.DataRowCount - 1
            GridView1.GetDataRow(i)("Order") = i
        Next
    End Sub
End Class
