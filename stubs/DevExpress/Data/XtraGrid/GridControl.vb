' Stand-in for the DevExpress WinForms controls (not served by any registry): the grid control, a UserControl
' hosting a DataGridView in which its main view shows the data source. Only the members 002_TaggingApp and
' 004_PriraVan use.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Class ViewFocusEventArgs
        Inherits EventArgs
        Public Sub New(previousView As BaseView, view As BaseView)
            Me.PreviousView = previousView
            Me.View = view
        End Sub
        Public ReadOnly Property PreviousView As BaseView
        Public ReadOnly Property View As BaseView
    End Class
    Public Delegate Sub ViewFocusEventHandler(sender As Object, e As ViewFocusEventArgs)

    Public Class ViewOperationEventArgs
        Inherits EventArgs
        Public Sub New(view As BaseView)
            Me.View = view
        End Sub
        Public ReadOnly Property View As BaseView
    End Class
    Public Delegate Sub ViewOperationEventHandler(sender As Object, e As ViewOperationEventArgs)

    ''' <summary>A level of the master/detail tree: a relation name and the view that shows it (kept only).</summary>
    Public Class GridLevelNode
        Public Property RelationName As String = ""
        Public Property LevelTemplate As BaseView
        Public ReadOnly Property Nodes As New GridLevelNodeCollection
    End Class

    Public Class GridLevelNodeCollection
        Inherits List(Of GridLevelNode)
    End Class

    Public Class ViewRepositoryCollection
        Inherits List(Of BaseView)

        Public Shadows Sub AddRange(views As IEnumerable(Of BaseView))
            For Each v In views
                If Not Contains(v) Then Add(v)
            Next
        End Sub
    End Class

    ''' <summary>The navigator under the grid (kept only; its buttons are settings).</summary>
    Public Class GridEmbeddedNavigator
        Public ReadOnly Property Buttons As New DevExpress.XtraEditors.ControlNavigatorButtons
        Public Property Margin As Padding
        Public Property TextStringFormat As String = ""
        Public Property Visible As Boolean = True
    End Class

    ''' <summary>
    ''' Shows its data source (DataTable, DataView, BindingSource, DataSet + DataMember, any IList) through its
    ''' main view in a DataGridView and hands the DataGridView's mouse, key and drag events on as its own and as
    ''' the view's events.
    ''' </summary>
    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize

        Public Const InvalidRowHandle As Integer = -2147483648
        Public Const NewItemRowHandle As Integer = -2147483647
        Public Const AutoFilterRowHandle As Integer = -2147483646

        Friend ReadOnly Grid As New GridDataGridView(Me)
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _mainView As BaseView
        Private _initializing As Boolean

        Public ReadOnly Property ViewCollection As New ViewRepositoryCollection
        Public ReadOnly Property LevelTree As New GridLevelNode
        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
        Public ReadOnly Property EmbeddedNavigator As New GridEmbeddedNavigator
        Public Property UseEmbeddedNavigator As Boolean

        ''' <summary>The screen's dots per inch (96 at 100 %).</summary>
        Public ReadOnly Property DeviceDpi As Integer
            Get
                Using g = CreateGraphics()
                    Return CInt(g.DpiX)
                End Using
            End Get
        End Property
        Public Property UseDirectXPaint As DevExpress.Utils.DefaultBoolean
        Public Property ShowOnlyPredefinedDetails As Boolean

        Public Event FocusedViewChanged As ViewFocusEventHandler
        Public Event ViewRegistered As ViewOperationEventHandler
        Public Event ViewRemoved As ViewOperationEventHandler
        Public Event DataSourceChanged As EventHandler
        Public Event EditorKeyPress As KeyPressEventHandler
        Public Event EditorKeyDown As KeyEventHandler
        Public Event ProcessGridKey As KeyEventHandler

        Public Sub New()
            Grid.Dock = DockStyle.Fill
            Grid.AllowUserToAddRows = False
            Grid.AllowUserToDeleteRows = False
            Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            Grid.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            Grid.RowHeadersWidth = 24
            Grid.BackgroundColor = SystemColors.Window
            Grid.BorderStyle = BorderStyle.None
            Grid.StandardTab = True
            Controls.Add(Grid)
            Size = New Size(400, 200)
            BorderStyle = BorderStyle.FixedSingle
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If _dataSource Is value Then Return
                _dataSource = value
                Rebind()
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                Rebind()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                If _mainView Is value Then Return
                Dim old = _mainView
                _mainView = value
                If value IsNot Nothing Then
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                    If value.GridControl IsNot Me Then value.GridControl = Me
                    TryCast(value, ColumnView)?.Attach(Grid)
                    Dim cv = TryCast(value, ColumnView)
                    If cv IsNot Nothing AndAlso (cv.OptionsFind.AlwaysVisible OrElse _findPanel IsNot Nothing) Then ShowFindPanel(cv, cv.OptionsFind.AlwaysVisible)
                End If
                Rebind()
                RaiseEvent FocusedViewChanged(Me, New ViewFocusEventArgs(old, value))
            End Set
        End Property

        Private _focusedView As BaseView

        ''' <summary>The view whose grid has the focus (the main view, or the detail view under it).</summary>
        Public Property FocusedView As BaseView
            Get
                Return If(_focusedView, _mainView)
            End Get
            Set(value As BaseView)
                SetFocusedView(value)
            End Set
        End Property

        Private Sub SetFocusedView(view As BaseView)
            If view Is Nothing OrElse view Is FocusedView Then Return
            Dim old = FocusedView
            _focusedView = view
            RaiseEvent FocusedViewChanged(Me, New ViewFocusEventArgs(old, view))
        End Sub

        ' ---- master-detail: the child rows of the focused master row (when it is expanded), in a second grid below ----

        Private _detailGrid As GridDataGridView
        Private _detailSplitter As Splitter
        Private _detailView As GridView

        Friend Function DetailViewFor(master As GridView, rowHandle As Integer) As BaseView
            If _detailView Is Nothing OrElse Not _detailGrid.Visible OrElse master IsNot _mainView OrElse _detailView.SourceRowHandle <> rowHandle Then Return Nothing
            Return _detailView
        End Function

        ''' <summary>Shows, refreshes or hides the detail grid for the main view's focused row.</summary>
        Friend Sub UpdateDetail()
            Dim master = TryCast(_mainView, GridView)
            If master Is Nothing Then Return
            Dim h = master.FocusedRowHandle
            Dim relation = master.DetailRelationName()
            If relation = "" OrElse Not master.OptionsDetail.EnableMasterViewMode OrElse Not master.GetMasterRowExpanded(h) Then
                If _detailGrid IsNot Nothing AndAlso _detailGrid.Visible Then
                    _detailGrid.Visible = False
                    _detailSplitter.Visible = False
                    If _focusedView Is _detailView Then SetFocusedView(master)
                End If
                Return
            End If
            If _detailGrid Is Nothing Then
                _detailSplitter = New Splitter With {.Dock = DockStyle.Bottom, .Height = 4}
                _detailGrid = New GridDataGridView(Me) With {.Dock = DockStyle.Bottom, .Height = Math.Max(80, Height \ 3), .AllowUserToAddRows = False,
                    .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersWidth = 24,
                    .BackgroundColor = SystemColors.Window, .BorderStyle = BorderStyle.None, .StandardTab = True, .Font = Font}
                Controls.Add(_detailSplitter)
                Controls.Add(_detailGrid)
            End If
            Dim first = _detailView Is Nothing
            If first Then
                _detailView = New GridView With {.ParentView = master, .Name = master.Name & "Detail"}
                _detailView.OptionsBehavior.Editable = master.OptionsBehavior.Editable ' with no view of its own a detail takes the master view's settings
                _detailView.HostIn(Me, _detailGrid)
                _detailGrid.ViewOverride = _detailView
                If Not ViewCollection.Contains(_detailView) Then ViewCollection.Add(_detailView)
            End If
            _detailView.SourceRowHandle = h
            _detailView.BindDetail(master.GetChildList(h, relation))
            _detailGrid.Visible = True
            _detailSplitter.Visible = True
            If first Then
                RaiseEvent ViewRegistered(Me, New ViewOperationEventArgs(_detailView))
                _detailView.LayoutChanged()
            End If
        End Sub

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return _mainView
            End Get
        End Property

        Public ReadOnly Property Views As ViewRepositoryCollection
            Get
                Return ViewCollection
            End Get
        End Property

        Friend Sub AttachView(view As BaseView)
            If Not ViewCollection.Contains(view) Then ViewCollection.Add(view)
            If _mainView Is Nothing Then MainView = view
        End Sub

        Friend Sub DetachView(view As BaseView)
            ViewCollection.Remove(view)
            If _mainView Is view Then MainView = Nothing
        End Sub

        Private Sub Rebind()
            If _initializing Then Return
            TryCast(_mainView, ColumnView)?.BindData()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebind()
        End Sub

        ''' <summary>Binds the main view now (it is otherwise bound when the data source or view is set).</summary>
        Public Sub ForceInitialize()
            If _initializing Then Return
            Dim v = TryCast(_mainView, ColumnView)
            If v IsNot Nothing AndAlso v.DataSource Is Nothing Then v.BindData()
        End Sub

        ''' <summary>Reads the data source again (needed for lists that do not report their changes).</summary>
        Public Sub RefreshDataSource()
            Rebind()
        End Sub

        ' ---- find panel: a search box over the grid that filters the main view's rows ----

        Private _findPanel As Panel
        Private _findBox As TextBox

        Friend Sub ShowFindPanel(view As ColumnView, visible As Boolean)
            If view IsNot _mainView Then Return
            If _findPanel Is Nothing Then
                If Not visible Then Return
                _findPanel = New Panel With {.Dock = DockStyle.Top, .Height = 28}
                _findBox = New TextBox With {.Left = 4, .Top = 3, .Width = 260}
                Dim clear As New Button With {.Text = "Clear", .Left = 270, .Top = 2, .Height = 23, .Width = 60}
                AddHandler _findBox.TextChanged, Sub() TryCast(_mainView, ColumnView)?.ApplyFindFilter(_findBox.Text)
                AddHandler clear.Click, Sub() _findBox.Text = ""
                _findPanel.Controls.AddRange({_findBox, clear})
                Controls.Add(_findPanel)
            End If
            _findPanel.Visible = visible
            If Not visible Then _findBox.Text = ""
        End Sub

        Public Sub ShowPrintPreview()
            _mainView?.ShowPrintPreview()
        End Sub

        Public Sub ShowRibbonPrintPreview()
            _mainView?.ShowPrintPreview()
        End Sub

        Public Sub Print()
            _mainView?.Print()
        End Sub

        Public Sub ExportToXlsx(filePath As String)
            _mainView?.ExportToXlsx(filePath)
        End Sub

        Public Sub ExportToCsv(filePath As String)
            _mainView?.ExportToCsv(filePath)
        End Sub

        Public Sub ExportToPdf(filePath As String)
            _mainView?.ExportToPdf(filePath)
        End Sub

        Public Sub ExportToHtml(filePath As String)
            _mainView?.ExportToHtml(filePath)
        End Sub

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(value As Boolean)
                MyBase.AllowDrop = value
                Grid.AllowDrop = value
            End Set
        End Property

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            Grid.ContextMenuStrip = ContextMenuStrip
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            Grid.Font = Font
        End Sub

        ' ---- the DataGridView's events, handed on ----

        Private Function ToOwn(g As DataGridView, e As MouseEventArgs) As MouseEventArgs
            Dim p = PointToClient(g.PointToScreen(e.Location))
            Return New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)
        End Function

        Friend Sub GridMouseDown(g As GridDataGridView, e As MouseEventArgs)
            Dim own = ToOwn(g, e)
            g.View?.RaiseMouseDown(own)
            OnMouseDown(own)
        End Sub

        Friend Sub GridMouseUp(g As GridDataGridView, e As MouseEventArgs)
            Dim own = ToOwn(g, e)
            g.View?.RaiseMouseUp(own)
            OnMouseUp(own)
        End Sub

        Friend Sub GridMouseMove(g As GridDataGridView, e As MouseEventArgs)
            Dim own = ToOwn(g, e)
            g.View?.RaiseMouseMove(own)
            OnMouseMove(own)
        End Sub

        Friend Sub GridMouseWheel(g As GridDataGridView, e As MouseEventArgs)
            g.View?.RaiseMouseWheel(ToOwn(g, e))
        End Sub

        Friend Sub GridClick(g As GridDataGridView, e As EventArgs)
            g.View?.RaiseClick(e)
            OnClick(e)
        End Sub

        Friend Sub GridDoubleClick(g As GridDataGridView, e As MouseEventArgs)
            Dim own = ToOwn(g, e)
            g.View?.RaiseDoubleClick(own)
            OnDoubleClick(own)
        End Sub

        Friend Function GridKeyDown(g As GridDataGridView, e As KeyEventArgs) As Boolean
            RaiseEvent ProcessGridKey(Me, e)
            If e.Handled Then Return True
            g.View?.RaiseKeyDown(e)
            If Not e.Handled Then OnKeyDown(e)
            Return e.Handled
        End Function

        Friend Sub GridKeyUp(g As GridDataGridView, e As KeyEventArgs)
            g.View?.RaiseKeyUp(e)
            If Not e.Handled Then OnKeyUp(e)
        End Sub

        Friend Sub GridKeyPress(g As GridDataGridView, e As KeyPressEventArgs)
            g.View?.RaiseKeyPress(e)
            If Not e.Handled Then OnKeyPress(e)
        End Sub

        Friend Sub EditorKeyPressed(view As ColumnView, e As KeyPressEventArgs)
            RaiseEvent EditorKeyPress(Me, e)
            If Not e.Handled Then view?.RaiseKeyPress(e)
        End Sub

        Friend Sub EditorKeyDowned(e As KeyEventArgs)
            RaiseEvent EditorKeyDown(Me, e)
        End Sub

        Friend Sub GridDragEnter(g As GridDataGridView, e As DragEventArgs)
            OnDragEnter(e)
        End Sub

        Friend Sub GridDragOver(g As GridDataGridView, e As DragEventArgs)
            OnDragOver(e)
        End Sub

        Friend Sub GridDragDrop(g As GridDataGridView, e As DragEventArgs)
            OnDragDrop(e)
        End Sub

        Friend Sub GridDragLeave(g As GridDataGridView, e As EventArgs)
            OnDragLeave(e)
        End Sub

        Friend Sub GridGotFocus(g As GridDataGridView, e As EventArgs)
            ' An editor left open in the other grid (master or detail) is closed.
            If _mainView IsNot g.View Then TryCast(_mainView, ColumnView)?.CloseEditor()
            If _detailView IsNot Nothing AndAlso _detailView IsNot g.View Then _detailView.CloseEditor()
            g.View?.RaiseGotFocus(e)
            SetFocusedView(g.View)
        End Sub

        Friend Sub GridLostFocus(g As GridDataGridView, e As EventArgs)
            g.View?.RaiseLostFocus(e)
        End Sub
    End Class

    ''' <summary>The DataGridView inside a GridControl; it reports its events to the control and its main view.</summary>
    Friend Class GridDataGridView
        Inherits DataGridView

        Private ReadOnly _owner As GridControl
        Private _mouseDownOnCurrent As Boolean

        Public Sub New(owner As GridControl)
            _owner = owner
            DoubleBuffered = True
        End Sub

        ''' <summary>The view shown in this grid: the control's main view, or the detail view in the detail grid.</summary>
        Friend Property ViewOverride As ColumnView

        Friend ReadOnly Property View As ColumnView
            Get
                Return If(ViewOverride, TryCast(_owner.MainView, ColumnView))
            End Get
        End Property

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            ' A click on the cell that already has the focus opens its editor (see OnCellMouseClick).
            Dim ht = HitTest(e.X, e.Y)
            ' In the check box selector column a click adds or removes its row from the selection (the header: all rows).
            Dim v = View
            If v IsNot Nothing AndAlso e.Button = MouseButtons.Left AndAlso ht.ColumnIndex >= 0 AndAlso Columns(ht.ColumnIndex).Tag Is v.SelectorColumn Then
                v.CloseEditor()
                If ht.RowIndex >= 0 Then
                    Rows(ht.RowIndex).Selected = Not Rows(ht.RowIndex).Selected
                ElseIf ht.Type = DataGridViewHitTestType.ColumnHeader Then
                    If SelectedRows.Count = Rows.Count Then v.ClearSelection() Else v.SelectAll()
                End If
                _owner.GridMouseDown(Me, e)
                Return
            End If
            _mouseDownOnCurrent = e.Button = MouseButtons.Left AndAlso CurrentCell IsNot Nothing AndAlso ht.RowIndex = CurrentCell.RowIndex AndAlso ht.ColumnIndex = CurrentCell.ColumnIndex
            View?.CloseEditor()
            Focus() ' the clicked grid's view becomes the focused view (under Mono a click does not focus a grid of a form never activated)
            MyBase.OnMouseDown(e)
            _owner.GridMouseDown(Me, e)
            TryCast(View, GridView)?.OnGridMouseDown(Me, e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _owner.GridMouseUp(Me, e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            ' A row drag for the view's drag-and-drop behaviour replaces the grid's own range selection.
            TryCast(View, GridView)?.OnGridMouseMove(Me, e)
            MyBase.OnMouseMove(e)
            _owner.GridMouseMove(Me, e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            _owner.GridMouseWheel(Me, e)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            _owner.GridClick(Me, e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            _owner.GridDoubleClick(Me, e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If _owner.GridKeyDown(Me, e) Then Return
            If e.KeyData = Keys.F2 Then
                View?.ShowEditor()
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            _owner.GridKeyPress(Me, e)
            If e.Handled Then Return
            MyBase.OnKeyPress(e)
            ' Typing in a cell opens its editor with the typed character; a space flips a check box.
            Dim v = View
            If v Is Nothing OrElse CurrentCell Is Nothing OrElse (Control.ModifierKeys And (Keys.Control Or Keys.Alt)) <> Keys.None Then Return
            Dim col = TryCast(Columns(CurrentCell.ColumnIndex).Tag, DevExpress.XtraGrid.Columns.GridColumn)
            If col Is Nothing Then Return
            If v.IsCheckColumn(col) Then
                If e.KeyChar = " "c Then v.ToggleCheck(CurrentCell.RowIndex, col)
            ElseIf Not Char.IsControl(e.KeyChar) Then
                v.ShowEditorCore(e.KeyChar.ToString())
            End If
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            _owner.GridKeyUp(Me, e)
            MyBase.OnKeyUp(e)
        End Sub

        ' Enter, Tab and Escape in a cell's editor close it (they reach the grid before the editor sees them).
        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            Dim v = View
            If v IsNot Nothing AndAlso v.IsEditing Then
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Tab
                        v.CloseEditor()
                        Focus()
                        Return True
                    Case Keys.Escape
                        v.HideEditor()
                        Focus()
                        Return True
                End Select
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            ' Ctrl+A selects all rows as in the grid being stood in for.
            If e.KeyData = (Keys.Control Or Keys.A) AndAlso Not IsCurrentCellInEditMode Then
                View?.SelectAll()
                Return True
            End If
            Return MyBase.ProcessDataGridViewKey(e)
        End Function

        Protected Overrides Sub OnDragEnter(e As DragEventArgs)
            MyBase.OnDragEnter(e)
            _owner.GridDragEnter(Me, e)
        End Sub

        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            MyBase.OnDragOver(e)
            If TryCast(View, GridView)?.OnGridDragOver(Me, e) Then Return
            _owner.GridDragOver(Me, e)
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            MyBase.OnDragDrop(e)
            If TryCast(View, GridView)?.OnGridDragDrop(Me, e) Then Return
            _owner.GridDragDrop(Me, e)
        End Sub

        Protected Overrides Sub OnDragLeave(e As EventArgs)
            MyBase.OnDragLeave(e)
            _owner.GridDragLeave(Me, e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            _owner.GridGotFocus(Me, e)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            _owner.GridLostFocus(Me, e)
        End Sub

        ' Mono's grid drops its current cell and selection when its handle is made: keep the view's instead.
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            Dim v = View
            Dim kept = v?.KeepFocusAndSelection()
            MyBase.OnHandleCreated(e)
            If kept IsNot Nothing Then v.RestoreFocusAndSelection(kept)
        End Sub

        Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
            Dim v = View
            Dim kept = v?.KeepFocusAndSelection()
            MyBase.OnBindingContextChanged(e)
            If kept IsNot Nothing Then v.RestoreFocusAndSelection(kept)
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            View?.OnGridCurrentCellChanged()
        End Sub

        Protected Overrides Sub OnSelectionChanged(e As EventArgs)
            MyBase.OnSelectionChanged(e)
            View?.SyncSelector(Me)
            View?.OnGridSelectionChanged()
        End Sub

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            View?.OnGridCellFormatting(Me, e)
            MyBase.OnCellFormatting(e)
        End Sub

        Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
            View?.OnGridCellPainting(Me, e)
            If Not e.Handled Then MyBase.OnCellPainting(e)
        End Sub

        Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            View?.OnGridCellValueChanged(Me, e)
        End Sub

        Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseClick(e)
            TryCast(View, GridView)?.OnGridCellMouseClick(Me, e, 1)
            If View Is Nothing OrElse e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim col = TryCast(Columns(e.ColumnIndex).Tag, DevExpress.XtraGrid.Columns.GridColumn)
            If col IsNot Nothing AndAlso View.IsCheckColumn(col) Then
                View.ToggleCheck(e.RowIndex, col)
            ElseIf _mouseDownOnCurrent AndAlso Control.ModifierKeys = Keys.None Then
                View.ShowEditor()
            End If
        End Sub

        Protected Overrides Sub OnCellMouseDoubleClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseDoubleClick(e)
            TryCast(View, GridView)?.OnGridCellMouseClick(Me, e, 2)
            If e.Button = MouseButtons.Left AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then View?.ShowEditor()
        End Sub

        Protected Overrides Sub OnScroll(e As ScrollEventArgs)
            View?.CloseEditor()
            MyBase.OnScroll(e)
        End Sub

        Protected Overrides Sub OnRowHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnRowHeaderMouseClick(e)
            Dim v = TryCast(View, GridView)
            If v Is Nothing OrElse ViewOverride IsNot Nothing OrElse e.Button <> MouseButtons.Left OrElse v.DetailRelationName() = "" Then Return
            v.SetMasterRowExpanded(e.RowIndex, Not v.GetMasterRowExpanded(e.RowIndex))
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            View?.OnGridColumnHeaderClick(Me, e)
        End Sub

        Protected Overrides Sub OnColumnWidthChanged(e As DataGridViewColumnEventArgs)
            View?.CloseEditor()
            MyBase.OnColumnWidthChanged(e)
            ' Keep a width the user drags in the column (not the widths the fill mode computes).
            If AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                Dim c = TryCast(e.Column.Tag, DevExpress.XtraGrid.Columns.GridColumn)
                If c IsNot Nothing AndAlso c.Width <> e.Column.Width Then c.SetWidthSilently(e.Column.Width)
            End If
        End Sub

        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            ' A value that cannot be read as the column's type: say so and keep the old value.
            e.ThrowException = False
            If e.Context.HasFlag(DataGridViewDataErrorContexts.Commit) OrElse e.Context.HasFlag(DataGridViewDataErrorContexts.Parsing) Then
                MessageBox.Show(e.Exception.Message, "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = False
                CancelEdit()
            End If
        End Sub
    End Class
End Namespace
