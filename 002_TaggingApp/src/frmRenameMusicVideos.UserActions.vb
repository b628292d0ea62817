' Handles the user actions on the music-video rename form: grid keyboard, mouse, selection and
' double-click events keep UcntrlTagEditor1 in step with the selected rows, option checkboxes copy
' their state into form fields, and the folder buttons import files into the grid. Two flags carry
' state between handlers: IsShortCut links ProcessGridKey to the KeyPress that follows it, and
' IsRunning stops SelectionChanged from re-entering itself. The folder handlers await
' ImportFolderFiles one folder at a time, with recursion for the subfolder variant, and then save
' the last folder under "MVRenameListFolder" through ConfigManager.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports VelsaVo

Partial Public Class frmRenameMusicVideos
    Inherits XtraForm

#Region "Variables"

#End Region

    ''' <summary>
    ''' Appends one FILE/TRACK block to the CUE sheet, creating the file if it is missing, with
    ''' INDEX 01 at 00:00:00, so each track is its own file that plays from its start. Errors are
    ''' shown in a message box and are not thrown to the caller.
    ''' </summary>
    Private Sub WriteTrackToCUEFile(ByVal pCUEFileName As String, pFileName As String, pTrackNo As String, ByVal pTitle As String, pArtist As String, pIndex As String)
        Try
            Using sw As StreamWriter = File.AppendText(pCUEFileName)
                ' File.AppendText has already created the file when it opened the writer, so this
                ' test passes whenever that call succeeded.
                If File.Exists(pCUEFileName) Then
                    sw.Write("FILE " & AddQuotes(pFileName) & " WAVE")
                    sw.Write(Environment.NewLine)
                    ' The track number is left-padded to two digits: "3" becomes "03", and "12" or
                    ' "123" stay as they are.
                    sw.Write("  TRACK " & pTrackNo.PadLeft(2, "0"c) & " AUDIO")
                    sw.Write(Environment.NewLine)
                    sw.Write("    TITLE " & AddQuotes(pTitle))
                    sw.Write(Environment.NewLine)
                    sw.Write("    PERFORMER " & AddQuotes(pArtist))
                    sw.Write(Environment.NewLine)
                    sw.Write("    INDEX 01 00:00:00")
                    sw.Write(Environment.NewLine)
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pCUEFileName & " file - " & ex.Message)
        End Try
    End Sub

    Private Sub chkJRiverXMLFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkJRiverXMLFiles.CheckedChanged
        _UseJRiverXMLfiles = chkJRiverXMLFiles.Checked
    End Sub


    Private Sub btnExportToPDF_Click(sender As Object, e As EventArgs) Handles btnExportToPDF.Click
        GridView1.ShowRibbonPrintPreview()
    End Sub

    Private Sub bbFindReplace_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbFindReplace.ItemClick
        Dim objFindReplace As New frmGridFindAndReplace(Me.GridView1)
        objFindReplace.Show(Me)
    End Sub


    Private Sub chkUseArtistInFileName_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseArtistInFileName.CheckedChanged
        ' The flag must be stored before the refresh because RefreshFileNamesForAllRows reads
        ' _UseArtistInFileName for every row.
        _UseArtistInFileName = chkUseArtistInFileName.Checked
        RefreshFileNamesForAllRows()
    End Sub

#Region "Do the renaming"

    ''' <summary>
    ''' Recomputes the new file name for every row through UpdateTrackNewName, passing each loop
    ''' index from 0 to RowCount-1 as the row argument. BeginUpdate suppresses a repaint per row,
    ''' and EndUpdate sits in Finally so the grid is unlocked even when one row throws.
    ''' </summary>
    Private Sub RefreshFileNamesForAllRows()
        Try
            GridView1.BeginUpdate()
            For i As Integer = 0 To GridView1.RowCount - 1 Step 1
                UpdateTrackNewName(GridView1, i, _UseArtistInFileName, "")
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in RefreshFileNamesForAllRows: " & ex.Message)
        Finally
            GridView1.EndUpdate()
        End Try
    End Sub
#End Region

    Private Sub gridControl1_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles GridControl1.ProcessGridKey
        ' Only Control combinations reach this block, so IsShortCut is reset to False for any
        ' Control key this handler does not consume.
        If e.Control AndAlso TypeOf GridControl1.FocusedView Is DevExpress.XtraGrid.Views.Grid.GridView Then
            ' Keys.None is zero, so the modifier test matches Ctrl alone; Ctrl+Shift+A does not
            ' select all.
            If e.KeyCode = Keys.A And e.Modifiers = (Keys.Control Or Keys.None) Then
                GridView1.SelectAll()
                UcntrlTagEditor1.LoadTagFromGrid("All")
                e.Handled = True
            End If
            ' The handled state is kept so that gridControl1_KeyPress can swallow the character
            ' event that follows the same keystroke.
            IsShortCut = e.Handled
        End If
    End Sub

    ''' <summary>
    ''' KeyPress arrives after ProcessGridKey for the same key. Consuming it here stops the grid
    ''' from also acting on the character of a shortcut that was already handled.
    ''' </summary>
    Private Sub gridControl1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridControl1.KeyPress
        If IsShortCut Then
            IsShortCut = False
            e.Handled = True
        End If
    End Sub

    Private Sub gridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Ensure double-click on a cell, in a data row, occurred with the left mouse button.        
        If e.Button = MouseButtons.Left AndAlso e.RowHandle >= 0 Then
            If e.Clicks = 2 Then
                Try
                    ' Retrieve the clicked row's information and display it to users.
                    Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GridView1.CalcHitInfo(e.Location)
                    If hitInfo.InRow OrElse hitInfo.InRowCell Then
                        Dim rowHandle As Integer = hitInfo.RowHandle
                        If GridView1.IsGroupRow(rowHandle) Then Return
                        Dim row As DataRow = GridView1.GetDataRow(rowHandle)

                        ' The field list starts with Original and NewName and then gains every
                        ' read-only column, and it is handed to ShowTagEditDialog together with
                        ' the artist-in-file-name option.
                        Dim SelectedFields As New List(Of String) From {"Original", "NewName"}
                        For Each LoopColumn In GridView1.Columns
                            If LoopColumn.OptionsColumn.ReadOnly Then
                                SelectedFields.Add(LoopColumn.FieldName)
                            End If
                        Next

                        oGridHelper.ShowTagEditDialog(row, SelectedFields, _UseArtistInFileName, Me)
                        ' The editor is reloaded from the same row after the dialog, so it shows
                        ' any values changed there. Any exception from this double-click path is
                        ' discarded without a message.
                        UcntrlTagEditor1.LoadTagsFromGridRow(rowHandle)
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes group rows from the selection and then mirrors the selection in the tag editor.
    ''' UnselectRow raises this event again, so IsRunning makes the nested calls return at once.
    ''' </summary>
    Private Sub GridView1_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        If IsRunning Then
            Return
        End If

        IsRunning = True
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        ' For a single Add, only the row just added is checked; a group row is unselected at once.
        If e.Action = CollectionChangeAction.Add AndAlso view.IsGroupRow(e.ControllerRow) Then
            view.UnselectRow(e.ControllerRow)
        End If

        ' A Refresh action, such as a select-all, can bring in many rows at once, so every
        ' selected row is swept. BeginSelection/EndSelection batch the unselects into one change.
        If e.Action = CollectionChangeAction.Refresh AndAlso view.SelectedRowsCount > 0 Then
            view.BeginSelection()
            Dim rowHandle As Integer
            For Each rowHandle In view.GetSelectedRows()
                If view.IsGroupRow(rowHandle) Then
                    view.UnselectRow(rowHandle)
                End If
            Next
            view.EndSelection()
        End If
        IsRunning = False

        ' More than one row puts the editor in "All" mode and exactly one row loads that row. With
        ' no selection the editor keeps what it last showed.
        If GridView1.GetSelectedRows.Count > 1 Then
            UcntrlTagEditor1.LoadTagFromGrid("All")
            Return
        Else
            If GridView1.GetSelectedRows.Count = 1 Then
                Dim selectedRows() As Integer = view.GetSelectedRows()
                ' Display the rows selected in the edit fields
                UcntrlTagEditor1.LoadTagsFromGridRow(selectedRows(0))
            End If
        End If
    End Sub

    Private Sub bbtnEditSelctedTags_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditSelctedTags.ItemClick
        Try
            ' After the bulk dialog, the editor is refreshed by the same rule as in
            ' SelectionChanged: "All" for several rows, or the single selected row.
            oGridHelper.ShowTagEditDialogForSelectedRows(_UseArtistInFileName, Me)

            If GridView1.GetSelectedRows.Count > 1 Then
                UcntrlTagEditor1.LoadTagFromGrid("All")
            ElseIf GridView1.GetSelectedRows.Count = 1 Then
                Dim selectedRows() As Integer = GridView1.GetSelectedRows()
                ' Display the rows selected in the edit fields
                UcntrlTagEditor1.LoadTagsFromGridRow(selectedRows(0))
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub


#Region "Drag and Drop"

    Private Sub btnCancelProcessing_Click(sender As Object, e As EventArgs) Handles btnCancelProcessing.Click
        ' Cancellation is signalled to the mkvmerge runner, to the Matroska helper and to the
        ' form's own _CancelProcessing flag.
        objRunMKVMergeWithProgress.CancelProcess()
        objRunMKVMergeWithProgress.CancelProcess()
        oMatroskaHelper.CancelProcess = True
        _CancelProcessing = True
    End Sub

    Private Sub grid_DragOver(sender As Object, e As DragEventArgs) Handles GridControl1.DragOver
        ' Only file-drop data gets an effect. Any other data leaves Effect unchanged, so the drop
        ' is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub gridView1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridView1.MouseMove
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        ' This handler initiates a drag operation.
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' A drag starts only when the pointer, held down with the left button, leaves a rectangle
        ' of SystemInformation.DragSize centred on downHitInfo.HitPoint. For example, a 4x4 size
        ' and a press at (100,50) give a rectangle from (98,48) that covers x 98 to 101, so a move
        ' to (103,50) starts the drag.
        If e.Button = MouseButtons.Left AndAlso downHitInfo IsNot Nothing Then
            ' Using a double size Drag Rectangle will provide better drag experience,
            ' especially when you drag an item at high speed.
            Dim dragSize As Size = SystemInformation.DragSize
            ' Create DragRectangle centered on MouseDownPoint
            Dim DragRectangle As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)
            If Not DragRectangle.Contains(New Point(e.X, e.Y)) Then
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                ' Initiates the drag-and-drop operation 
                ' if the pointer has been moved 
                ' beyond the system drag threshold.
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)
                ' Resets the downHitInfo
                downHitInfo = Nothing
            End If
        End If
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

    End Sub

    Private Async Sub btnAddSubFoldersFiles_Click(sender As Object, e As EventArgs) Handles btnAddSubFoldersFiles.Click
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        ' The last folder is restored only if it still exists, and an exception from setting the
        ' path is ignored so the dialog still opens.
        If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then
            Try
                XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
            Catch
            End Try
        End If

        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            XtraFolderBrowserDialog1.Multiselect = False
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim dir = New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                mLastFolder = dir.FullName
                _LastFolderSelected = mLastFolder

                ' The setting is written and persisted only after the whole tree has been
                ' imported. An exception on the way skips the save and shows a message.
                Await ProcessDirectoryTree(dir)
                ConfigManager.Write("MVRenameListFolder", _LastFolderSelected)
                ConfigManager.Persist()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error In btnAddSubFoldersFiles  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Imports the folder's own files first and then walks its subfolders depth-first, one awaited
    ''' call at a time. An exception while listing or walking subfolders ends the walk at that level
    ''' without a message, but files already imported stay in the grid. The result is always True.
    ''' </summary>
    Private Async Function ProcessDirectoryTree(pDirectory As DirectoryInfo) As Task(Of Boolean)
        Await ImportFolderFiles(pDirectory)

        Try
            Dim directories = pDirectory.GetDirectories

            For Each subDir In directories
                ' Hidden and System folders are skipped by testing their attribute bits, and so is
                ' any folder named $RECYCLE.BIN.
                If (subDir.Attributes And System.IO.FileAttributes.Hidden) <> System.IO.FileAttributes.Hidden AndAlso (subDir.Attributes And System.IO.FileAttributes.System) <> System.IO.FileAttributes.System AndAlso subDir.Name <> "$RECYCLE.BIN" Then ' to avoid security problem appearing in windows 8
                    Await ProcessDirectoryTree(subDir)
                End If
            Next
        Catch ex As Exception
        End Try

        Return True
    End Function

    Private Async Sub btnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddFolderFiles.Click

        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

        ' The starting folder is passed through GetInitialDirectory, and it is applied to the
        ' dialog only when the result is not blank.
        _LastFolderSelected = GetInitialDirectory(_LastFolderSelected.Trim)
        If _LastFolderSelected.Trim <> "" Then
            XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
        End If


        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            Dim filecount As Integer = 0

            XtraFolderBrowserDialog1.Title = "Select folder(s) - CTRL+Click selects multiple"
            XtraFolderBrowserDialog1.ShowNewFolderButton = False
            ' This numeric style replaces the gFolderDialogStyle value set a few lines above, so
            ' that value has no effect in this dialog.
            XtraFolderBrowserDialog1.DialogStyle = CType(0, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
            XtraFolderBrowserDialog1.Multiselect = True
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                ' Selected folders are imported in order, and each becomes the last folder for the
                ' form and the tag editor. filecount is overwritten on each pass and ends with the
                ' count for the last folder only.
                For Each folder In XtraFolderBrowserDialog1.SelectedPaths

                    Dim dir = New DirectoryInfo(folder)
                    mLastFolder = dir.FullName
                    _LastFolderSelected = mLastFolder
                    UcntrlTagEditor1.LastFolderSelected = mLastFolder

                    filecount = Await ImportFolderFiles(dir)
                    _MusicBrainzRealeaseID = ""
                Next

                ' With one folder, the saved path comes from GetInitialDirectory of that folder.
                ' With several, the marker text "ForceParentDir" is appended before the same call.
                If XtraFolderBrowserDialog1.SelectedPaths.Count = 1 Then
                    ConfigManager.Write("MVRenameListFolder", GetInitialDirectory(_LastFolderSelected))
                    ConfigManager.Persist()
                ElseIf XtraFolderBrowserDialog1.SelectedPaths.Count > 1 Then
                    ConfigManager.Write("MVRenameListFolder", GetInitialDirectory(_LastFolderSelected & "ForceParentDir"))
                    ConfigManager.Persist()
                End If
            End If
            ' Multi-select is turned off again after the dialog closes, but only when no exception
            ' has occurred.
            XtraFolderBrowserDialog1.Multiselect = False

        Catch ex As Exception
            XtraMessageBox.Show("Error " & ex.Message)
        End Try

        Return
    End Sub
#End Region
End Class
