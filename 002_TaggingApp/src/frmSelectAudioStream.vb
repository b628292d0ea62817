' Shows a media file's audio streams in a DevExpress grid and lets the user pick either one
' stream, or several through checkbox rows, optionally with an extraction type per stream. The
' constructor fixes the mode and binds a DataTable to the grid. The caller then sets AudioStreams,
' and may set FileName, OutputFormat, NoOfChapters and StreamSelectMode, before showing the form.
' After it closes, the caller reads SelectedStream, SelectedStreamNo, SelectedStreamInfo or
' SelectedStreams. Grid rows carry only the stream number, and each choice is mapped back by that
' number to the object in the caller's list. Form settings are written through the IsolatedStorage
' configuration manager whenever the form closes.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports VelsaVo

Public Class frmSelectAudioStream

    Dim ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' The caller's list as given to AudioStreams; GetSelectedStreamFromStreamNo searches it to
    ''' turn a grid row back into a stream object.
    ''' </summary>
    Dim mAudioStreamList As List(Of clsAudioStream)
    Dim mInMultSelectMode As Boolean
    Dim mInSelectAudioExtractMode As Boolean
    ''' <summary>
    ''' Filled only by btnSelect_Click in multi-select mode.
    ''' </summary>
    Dim mSelectedStreams As New List(Of clsAudioStream)
    ''' <summary>
    ''' Order matters: GetDefaultExtractionTypeFromCodecChannels takes the first entry for Atmos
    ''' streams and the last entry for every other stream.
    ''' </summary>
    Dim AudioExtractionTypes As New List(Of AudioExtractionType)
    ''' <summary>
    ''' Backs the grid; its column names are the keys later passed to GetRowCellValue and
    ''' GetDataRow.
    ''' </summary>
    Dim mdtStreams As DataTable
    Dim mSelectedStream As clsAudioStream = Nothing
    ''' <summary>
    ''' -1 means no stream is chosen; Cancel and a double-click outside a row reset it to -1.
    ''' </summary>
    Dim mSelectedStreamNo As Integer = -1
    Dim mSelectedStreamInfo As String = ""
    Dim mNoOfChapters As Integer = 0
    Dim mOutputFormat As String = ""
    ''' <summary>
    ''' Only the value "CHANGEDEFAULT" changes behaviour: it relabels the form and turns on the
    ''' default-row highlight in GridView1_RowStyle.
    ''' </summary>
    Dim _StreamSelectMode As String = "SELECT"
    ''' <summary>
    ''' One combo repository item serves every cell of the AudioExtractionType column; its items are
    ''' filled in the AudioStreams setter.
    ''' </summary>
    Dim RepEditCombo As RepositoryItemComboBox
    Dim mFileName As String = ""


    ''' <summary>
    ''' Any non-empty pMultiSelectMode turns on checkbox multi-select; only the exact text
    ''' "MultiSelect+SelectAudioExtractType" also shows the editable extraction-type column.
    ''' </summary>
    Public Sub New(Optional pMultiSelectMode As String = "")
        ' This call is required by the designer.
        InitializeComponent()
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        RepEditCombo = New RepositoryItemComboBox
        ' The grid is initialized before the repository item is registered and before any column
        ' is looked up.
        GridControl1.ForceInitialize()
        GridControl1.RepositoryItems.Add(RepEditCombo)
        If pMultiSelectMode <> "" Then
            mInMultSelectMode = True
            If pMultiSelectMode = "MultiSelect+SelectAudioExtractType" Then mInSelectAudioExtractMode = True
        End If
        mdtStreams = New DataTable
        With mdtStreams.Columns
            .Add("Stream", GetType(Integer))
            .Add("StreamInfo", GetType(String))
            .Add("ChannelPositions", GetType(String))
            .Add("CodecChannels", GetType(String))
            .Add("AudioExtractionType", GetType(String))
        End With
        ' Binding generates the grid columns from the DataTable, so the Columns("...") lookups
        ' below only work after this assignment.
        GridControl1.DataSource = mdtStreams
        With GridView1
            .OptionsBehavior.Editable = True
            .Columns("Stream").Visible = False
            .Columns("Stream").OptionsColumn.ReadOnly = True
            .Columns("StreamInfo").Caption = "Audio Stream"
            .Columns("StreamInfo").OptionsColumn.ReadOnly = True
            .Columns("ChannelPositions").Caption = "Channels"
            .Columns("ChannelPositions").Visible = True
            .Columns("ChannelPositions").OptionsColumn.ReadOnly = True
            .Columns("CodecChannels").Visible = False
            If mInSelectAudioExtractMode Then
                .OptionsBehavior.Editable = True
                .Columns("AudioExtractionType").Visible = True
                .Columns("AudioExtractionType").Caption = "Audio Extraction Type"
                .Columns("AudioExtractionType").OptionsColumn.ReadOnly = False
                .Columns("AudioExtractionType").OptionsColumn.AllowEdit = True
                GridView1.Columns("AudioExtractionType").ColumnEdit = RepEditCombo
                ' Extraction types are loaded only in extraction mode; in other modes the list
                ' stays empty, and the default lookup is never called.
                Dim mkae As New MatroskaAudioExtraction
                AudioExtractionTypes = mkae.MatroskaAudioExtractionTypes
            Else
                .Columns("AudioExtractionType").Visible = False
            End If
        End With
        If mInMultSelectMode Then
            With GridView1
                .OptionsSelection.MultiSelect = True
                .OptionsSelection.CheckBoxSelectorColumnWidth = 40
                .OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
                lblDefaultAudioStream.Text = "Select Audio Stream(s) to Use"
                LabelControl1.Text = "Use Checkboxes to multi-select"
                lblInfo.Text = "All streams will remain in your Source file"
                Text = "Select Audio Streams"
                btnUseAll.Visible = True
            End With
        Else
            With GridView1
                ' In single-select mode, rows stay in ascending stream-number order because user
                ' sorting is switched off.
                .Columns("Stream").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            End With
            GridView1.OptionsCustomization.AllowSort = False
        End If
        GridView1.OptionsView.ColumnAutoWidth = True
        ' This also clears the multi-select hint set just above, so lblInfo stays blank until
        ' NoOfChapters or StreamSelectMode fills it.
        lblInfo.Text = ""

    End Sub

    Private Sub frmSelectAudioStream_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            ' Asks the DevExpress form to appear only after its initialization has finished.
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmSelectAudioStream_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every way out: Select, Use All, Cancel, double-click and the window's close box.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Public ReadOnly Property SelectedStream As clsAudioStream
        Get
            Return mSelectedStream
        End Get
    End Property
    Public ReadOnly Property SelectedStreams As List(Of clsAudioStream)
        Get
            Return mSelectedStreams
        End Get
    End Property
    Public ReadOnly Property SelectedStreamNo As Integer
        Get
            Return mSelectedStreamNo
        End Get
    End Property
    Public ReadOnly Property SelectedStreamInfo As String
        Get
            Return mSelectedStreamInfo
        End Get
    End Property
    Public ReadOnly Property CreateACUEFile As Boolean
        Get
            Return chkCreateCUE.Checked
        End Get
    End Property
    Public ReadOnly Property IncludeVideo As Boolean
        Get
            Return chkIncludeVideo.Checked
        End Get
    End Property
    Public WriteOnly Property FileName As String
        Set(value As String)
            mFileName = value
            ' A later StreamSelectMode of "CHANGEDEFAULT" replaces this title.
            Me.Text = "Select Audio Stream for File: " & value
        End Set
    End Property
    Public WriteOnly Property NoOfChapters As Integer
        Set(value As Integer)
            mNoOfChapters = value
            ' Reads mOutputFormat at the moment of assignment, so OutputFormat must be set first.
            ' For example, OutputFormat "FLAC" followed by NoOfChapters 12 gives "Selected Output:
            ' FLAC  (File contains 12 chapters)".
            lblInfo.Text = "Selected Output: " & mOutputFormat & "  (File contains " & mNoOfChapters & " chapters)"
        End Set
    End Property
    Public WriteOnly Property OutputFormat As String
        Set(value As String)
            mOutputFormat = value
        End Set
    End Property
    Public WriteOnly Property StreamSelectMode As String
        Set(value As String)
            _StreamSelectMode = value
            ' Set this after NoOfChapters if its info text should win, because both write lblInfo.
            If value = "CHANGEDEFAULT" Then
                lblDefaultAudioStream.Visible = True
                lblDefaultStream.Visible = True
                Me.Text = "Change Default Stream to selected Audio Stream"
                lblInfo.Text = "All Audio Streams will remain from your Source MKV/MKA"
            End If
        End Set

    End Property
    ''' <summary>
    ''' The setter appends one row per stream to the existing table without clearing it first, so
    ''' assigning twice lists each stream twice.
    ''' </summary>
    Public Property AudioStreams As List(Of clsAudioStream)
        Get
            Return mAudioStreamList
        End Get
        Set(value As List(Of clsAudioStream))
            mAudioStreamList = value
            If mInSelectAudioExtractMode Then
                RepEditCombo.Items.Clear()
                ' Makes the dropdown tall enough to show every extraction type without scrolling.
                RepEditCombo.DropDownRows = AudioExtractionTypes.Count
                For Each ae As AudioExtractionType In AudioExtractionTypes
                    RepEditCombo.Items.Add(ae.Description)
                Next
            End If
            For Each au As clsAudioStream In mAudioStreamList
                ' A stream whose row throws while being built is left out, and the remaining
                ' streams still load.
                Try
                    Dim drm As DataRow = mdtStreams.NewRow
                    drm("Stream") = au.StreamNo
                    drm("StreamInfo") = au.StreamInfo
                    Dim cc As String = DisplayChannelPositionsWithChannels(au)
                    ' The visible Channels text is the channel label passed through
                    ' FixedLengthStringL with width 6, then the raw channel positions. For
                    ' example, a 6-channel stream shows "5.1" followed by its positions.
                    drm("ChannelPositions") = (FixedLengthStringL(cc, 6) & " " & au.ChannelPositions)
                    ' The hidden CodecChannels column keeps the trimmed label, so later default
                    ' lookups can match text such as "Atmos".
                    drm("CodecChannels") = cc.Trim
                    If mInSelectAudioExtractMode Then
                        drm("AudioExtractionType") = GetDefaultExtractionTypeFromCodecChannels(cc)
                    Else
                        drm("AudioExtractionType") = ""
                    End If
                    mdtStreams.Rows.Add(drm)
                Catch ex As Exception

                End Try

            Next
            GridControl1.DataSource = mdtStreams
        End Set
    End Property
    ''' <summary>
    ''' Turns a channel count into a short label: 8→"7.1", 6→"5.1", 4→"Quad", 2→"Stereo", 1→"Mono",
    ''' and any other count→"".
    ''' </summary>
    Private Function DisplayChannelPositionsWithChannels(ByVal pAudioStream As clsAudioStream) As String
        Dim vc As String
        Select Case pAudioStream.Channels
            Case 8
                vc = "7.1"
            Case 6
                vc = "5.1"
            Case 4
                vc = "Quad"
            Case 2
                vc = "Stereo"
            Case 1
                vc = "Mono"
            Case Else
                vc = ""
        End Select
        ' These text checks override the count and are case-sensitive. An 8-channel stream whose
        ' StreamInfo contains "Atmos" returns "Atmos" rather than "7.1". "Atmos" is tested first,
        ' so it wins over a "DTS:X" format.
        If pAudioStream.StreamInfo.Contains("Atmos") Then
            vc = "Atmos"
        ElseIf pAudioStream.Format.Contains("DTS:X") Then
            vc = "DTS:X"
        End If
        Return vc
    End Function


    ''' <summary>
    ''' Enables drag-and-drop row reordering inside GridView1 through BehaviorManager1 and wires the
    ''' two handlers below.
    ''' </summary>
    Public Sub HandleBehaviorDragDropEvents()
        Dim behavior1 As DevExpress.Utils.DragDrop.DragDropBehavior = BehaviorManager1.GetBehavior(Of DevExpress.Utils.DragDrop.DragDropBehavior)(GridView1)
        behavior1.Properties.AllowDrag = True
        behavior1.Properties.AllowDrop = True
        behavior1.Properties.InsertIndicatorVisible = True
        behavior1.Properties.PreviewVisible = True
        AddHandler behavior1.DragDrop, AddressOf Behavior_DragDrop
        AddHandler behavior1.DragOver, AddressOf Behavior_DragOver
    End Sub
    ''' <summary>
    ''' Moves the dragged rows within the bound DataTable itself, so the new order is what the grid
    ''' shows.
    ''' </summary>
    Private Sub Behavior_DragDrop(ByVal sender As Object, ByVal e As DevExpress.Utils.DragDrop.DragDropEventArgs)
        Dim targetView As GridView = TryCast(e.Target, GridView)
        Dim sourceView As GridView = TryCast(e.Source, GridView)
        ' Drops from another view, and drops with no action, are ignored.
        If e.Action = DevExpress.Utils.DragDrop.DragDropActions.None OrElse targetView IsNot sourceView Then Return
        Dim table As DataTable = TryCast(sourceView.GridControl.DataSource, DataTable)
        Dim gridPoint As Point = targetView.GridControl.PointToClient(Cursor.Position)
        Dim hitInfo As GridHitInfo = targetView.CalcHitInfo(gridPoint)
        ' array of selected rows indexes  
        Dim selection() As Integer = e.GetData(Of Integer())()
        ' The target is the row under the cursor at the moment of the drop, converted from a row
        ' handle to a DataTable index.
        Dim targetHandle As Integer = hitInfo.RowHandle
        Dim targetIndex As Integer = targetView.GetDataSourceRowIndex(targetHandle)
        Dim draggedRows As New List(Of DataRow)()

        ' The DataRow objects are collected before anything moves, because each removal shifts the
        ' indexes of later rows.
        For Each handle As Integer In selection
            Dim rowIndex As Integer = sourceView.GetDataSourceRowIndex(handle)
            Dim searchRows = table.Rows(rowIndex)
            draggedRows.Add(searchRows)
        Next
        Dim insertIndex As Integer

        Select Case e.InsertType
            Case DevExpress.Utils.DragDrop.InsertType.After
                ' Example with rows 0–4: dragging row 3 after row 0 gives insertIndex 1, so row 3
                ' lands at index 1. Dragging row 1 after row 3 keeps insertIndex 3: removing row 1
                ' shifts the old row 3 to index 2, and the moved row lands right after it.
                If targetIndex < selection(0) Then
                    insertIndex = targetIndex + 1
                Else
                    insertIndex = targetIndex
                End If
                For i As Integer = 0 To draggedRows.Count - 1
                    Dim row As DataRow = draggedRows(i)
                    Dim newRow As DataRow = table.NewRow()
                    ' Each moved row is rebuilt as a fresh row holding the same values, the
                    ' original is removed, and the copy is inserted at the computed position.
                    newRow.ItemArray = row.ItemArray
                    table.Rows.Remove(row)
                    table.Rows.InsertAt(newRow, If(targetIndex < selection(0), insertIndex + i, insertIndex))
                Next i
            Case DevExpress.Utils.DragDrop.InsertType.Before
                ' Dragging a row down past the target works the same way: removing the dragged
                ' rows above the target shifts it up by one for each of them.
                If targetIndex > selection(selection.Length - 1) Then
                    ' Example with rows 0–5: dragging rows 0 and 1 before row 4 gives insertIndex
                    ' 4−2=2. The reverse loop first puts row 1 at index 3, then row 0 at index 2,
                    ' which gives 2,3,0,1,4,5.
                    insertIndex = targetIndex - selection.Length
                Else
                    insertIndex = targetIndex
                End If
                ' Walking the dragged rows from last to first keeps their original relative order
                ' in the result.
                For i As Integer = draggedRows.Count - 1 To 0 Step -1
                    Dim row As DataRow = draggedRows(i)
                    Dim newRow As DataRow = table.NewRow()
                    newRow.ItemArray = row.ItemArray
                    table.Rows.Remove(row)
                    table.Rows.InsertAt(newRow, If(targetIndex > selection(selection.Length - 1), insertIndex + i, insertIndex))
                Next i
            Case Else
                insertIndex = -1
        End Select

        ' Focuses and selects the row now at insertIndex, so the moved block stays highlighted.
        targetView.FocusedRowHandle = targetView.GetRowHandle(insertIndex)
        targetView.SelectRow(targetView.FocusedRowHandle)

    End Sub

    Private Sub Behavior_DragOver(ByVal sender As Object, ByVal e As DevExpress.Utils.DragDrop.DragOverEventArgs)
        ' Takes the insert position, the indicator location, the action and the cursor from the
        ' grid-specific drag arguments, and marks them handled.
        Dim tableViewEventArgs As DragOverGridEventArgs = DragOverGridEventArgs.GetDragOverGridEventArgs(e)
        e.InsertType = tableViewEventArgs.InsertType
        e.InsertIndicatorLocation = tableViewEventArgs.InsertIndicatorLocation
        e.Action = tableViewEventArgs.Action
        Cursor.Current = tableViewEventArgs.Cursor
        tableViewEventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Fills only the single-selection fields from the hit row and closes the form; SelectedStreams
    ''' is not touched here.
    ''' </summary>
    Private Sub DoRowDoubleClick(ByVal view As GridView, ByVal pt As Point)
        Try
            Dim info As GridHitInfo = view.CalcHitInfo(pt)
            If info.InRow OrElse info.InRowCell Then
                mSelectedStreamNo = GetInt(view.GetRowCellValue(info.RowHandle, "Stream"))
                mSelectedStreamInfo = GetString(view.GetRowCellValue(info.RowHandle, "StreamInfo"))
                mSelectedStream = GetSelectedStreamFromStreamNo(mSelectedStreamNo)
                Me.Close()
            Else
                mSelectedStreamNo = -1
                mSelectedStream = Nothing
                XtraMessageBox.Show("You didn't select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub



    Private Sub gridView1_RowCellClick(ByVal sender As Object, ByVal e As RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Acts only on a left double-click over a data row; negative row handles belong to
        ' non-data rows and are skipped.
        If e.Button = MouseButtons.Left AndAlso e.RowHandle >= 0 AndAlso e.Clicks = 2 Then
            DoRowDoubleClick(GridView1, e.Location)
        End If
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        ' The highlight applies only in CHANGEDEFAULT single-select mode, so the user can see
        ' which stream is the current default.
        If _StreamSelectMode = "CHANGEDEFAULT" AndAlso Not mInMultSelectMode Then
            Dim View As GridView = CType(sender, GridView)
            If e.RowHandle >= 0 Then
                Dim StreamInfo As String = View.GetRowCellDisplayText(e.RowHandle, View.Columns("StreamInfo"))
                ' Matching uses the displayed StreamInfo text, so any row whose text contains
                ' "(Default" gets the colour.
                If StreamInfo.Contains("(Default") Then
                    e.Appearance.BackColor = Color.CornflowerBlue
                End If
            End If
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        ' Clears the single-selection result so that a cancelled dialog reports no stream.
        mSelectedStream = Nothing
        mSelectedStreamNo = -1
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click

        Try
            If Not mInMultSelectMode Then
                ' A negative focused handle means no data row is focused, so the dialog stays open
                ' with a warning.
                If GridView1.FocusedRowHandle < 0 Then
                    XtraMessageBox.Show("You didn't select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    ' For a DataTable source, GetRow returns the bound DataRowView, which is
                    ' indexed here by column name.
                    Dim row As Object = GridView1.GetRow(GridView1.FocusedRowHandle)
                    mSelectedStreamNo = GetInt(row("Stream"))
                    mSelectedStreamInfo = GetString(row("StreamInfo"))
                    mSelectedStream = GetSelectedStreamFromStreamNo(mSelectedStreamNo)
                End If
            Else
                ' GetSelectedRows returns the handles of the checked rows; negative handles are
                ' skipped.
                Dim RowHandles() As Integer = GridView1.GetSelectedRows
                For x As Integer = 0 To RowHandles.Length - 1
                    Dim handle As Integer = RowHandles(x)
                    If handle >= 0 Then
                        ' The stream is found by the hidden Stream column, so sorting or
                        ' reordering the grid rows does not change which stream is returned.
                        Dim stream As clsAudioStream = GetSelectedStreamFromStreamNo(GetInt(GridView1.GetRowCellValue(handle, "Stream")))
                        If mInSelectAudioExtractMode Then
                            ' The extraction type chosen in the grid is written onto the stream
                            ' object before it is added to the result list.
                            stream.AudioExractionType = GetString(GridView1.GetDataRow(handle)("AudioExtractionType"))
                        End If
                        mSelectedStreams.Add(stream)
                    End If
                Next
                ' If no data row is checked, the dialog stays open and shows a warning.
                If mSelectedStreams.Count = 0 Then
                    XtraMessageBox.Show("You didn't select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search that returns the first stream with a matching number, or Nothing if there is
    ''' none.
    ''' </summary>
    Private Function GetSelectedStreamFromStreamNo(ByVal pStreamNo As Integer) As clsAudioStream
        For Each stream As clsAudioStream In mAudioStreamList
            If stream.StreamNo = pStreamNo Then Return stream
        Next
        Return Nothing
    End Function

    Private Sub btnUseAll_Click(sender As Object, e As EventArgs) Handles btnUseAll.Click
        ' No stream is added to SelectedStreams, so the caller receives an empty list. (None would
        ' close the dialog as Cancel.)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub GridView1_RowClick(sender As Object, e As RowClickEventArgs) Handles GridView1.RowClick
        ' A single click opens the cell editor, so the extraction-type combo can be used without a
        ' second click; read-only columns stay closed.
        GridView1.ShowEditor()
    End Sub

    Private Sub GridView1_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        ' Automatically set the AudioextractionType to the default one on Selecting a Row
        If Not mInSelectAudioExtractMode Then Exit Sub
        ' Runs only when the focused row is among the checked rows, that is, when a row has just
        ' been checked.
        If GridView1.GetSelectedRows.Contains(GridView1.FocusedRowHandle) Then
            Dim row As DataRow = GridView1.GetDataRow(GridView1.FocusedRowHandle)
            Dim ae As String = GetString(row("AudioExtractionType"))
            ' A non-blank value, for example one the user picked, is kept; only a blank cell gets
            ' the default again.
            If ae.Trim = "" Then
                Dim cc As String = GetString(row("CodecChannels")).Trim
                row("AudioExtractionType") = GetDefaultExtractionTypeFromCodecChannels(cc)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: "Atmos" gets the first extraction type's description, while "5.1", "DTS:X" or ""
    ''' gets the last one's.
    ''' </summary>
    Private Function GetDefaultExtractionTypeFromCodecChannels(ByVal pCodecChannels As String) As String
        If pCodecChannels.Contains("Atmos") Then
            Return AudioExtractionTypes.First.Description
        End If
        Return AudioExtractionTypes.Last.Description
    End Function

    Private Sub chkCreateCUE_CheckedChanged(sender As Object, e As EventArgs) Handles chkCreateCUE.CheckedChanged

    End Sub
End Class
