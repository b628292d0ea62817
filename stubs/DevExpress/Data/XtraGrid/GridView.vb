' Stand-in for the DevExpress WinForms controls (not served by any registry): the grid view (rows and columns in
' a DataGridView, no grouping), its options, appearances, hit information and event arguments. Only the members
' 002_TaggingApp and 004_PriraVan use.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GridMultiSelectMode
        RowSelect
        CellSelect
        CheckBoxRowSelect
    End Enum

    Public Enum GridEditingMode
        [Default]
        Inplace
        EditForm
        EditFormInplace
        EditFormInplaceHideCurrentRow
    End Enum

    Public Class GridViewAppearances
        Public ReadOnly Property Row As New AppearanceObject
        Public ReadOnly Property GroupRow As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property FocusedCell As New AppearanceObject
        Public ReadOnly Property SelectedRow As New AppearanceObject
        Public ReadOnly Property HideSelectionRow As New AppearanceObject
        Public ReadOnly Property EvenRow As New AppearanceObject
        Public ReadOnly Property OddRow As New AppearanceObject
        Public ReadOnly Property Empty As New AppearanceObject
        Public ReadOnly Property FooterPanel As New AppearanceObject
        Public ReadOnly Property GroupPanel As New AppearanceObject
        Public ReadOnly Property GroupFooter As New AppearanceObject
        Public ReadOnly Property Preview As New AppearanceObject
        Public ReadOnly Property ViewCaption As New AppearanceObject
        Public ReadOnly Property FilterPanel As New AppearanceObject
        Public ReadOnly Property TopNewRow As New AppearanceObject
        Public ReadOnly Property Lines As New AppearanceObject
    End Class

    Public Class GridOptionsView
        Inherits ColumnViewOptionsView
        Public Property ShowGroupPanel As Boolean = True
        Public Property ColumnAutoWidth As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowFooter As Boolean
        Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property RowAutoHeight As Boolean
        Public Property ColumnHeaderAutoHeight As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowDetailButtons As Boolean = True
        Public Property ShowGroupedColumns As Boolean
        Public Property ShowPreview As Boolean
        Public Property AllowCellMerge As Boolean
        Public Property BestFitMaxRowCount As Integer = -1
        Public Property ShowGroupExpandCollapseButtons As Boolean = True
        Public Property ShowChildrenInGroupPanel As Boolean
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
        Public Property AllowRowSizing As Boolean
        Public Property AllowChangeColumnParent As Boolean
        Public Property CustomizationFormSearchBoxVisible As Boolean
    End Class

    Public Class GridOptionsEditForm
        Public Property PopupEditFormWidth As Integer = 750
        Public Property EditFormColumnCount As Integer = 3
        Public Property ShowOnDoubleClick As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowOnEnterKey As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowOnF2Key As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class GridOptionsDetail
        Public Property EnableMasterViewMode As Boolean = True
        Public Property ShowDetailTabs As Boolean = True
        Public Property AllowExpandEmptyDetails As Boolean
        Public Property SmartDetailExpand As Boolean = True
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
        Public Property EnableGroupRowMenu As Boolean
        Public Property ShowAutoFilterRowItem As Boolean = True
        Public Property ShowGroupSortSummaryItems As Boolean = True
        Public Property ShowConditionalFormattingItem As Boolean
    End Class

    Public Class GridOptionsNavigation
        Public Property AutoFocusNewRow As Boolean
        Public Property EnterMoveNextColumn As Boolean
        Public Property AutoMoveRowFocus As Boolean = True
        Public Property UseTabKey As Boolean = True
    End Class

    Public Class RowClickEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs, rowHandle As Integer, hitInfo As GridHitInfo)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
            Me.HitInfo = hitInfo
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property HitInfo As GridHitInfo
        Public Property Handled As Boolean
    End Class
    Public Delegate Sub RowClickEventHandler(sender As Object, e As RowClickEventArgs)

    Public Class RowCellClickEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs, rowHandle As Integer, column As GridColumn, cellValue As Object)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property Handled As Boolean
    End Class
    Public Delegate Sub RowCellClickEventHandler(sender As Object, e As RowCellClickEventArgs)

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property HighPriority As Boolean
    End Class
    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, cellValue As Object, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
            Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public ReadOnly Property Appearance As AppearanceObject
    End Class
    Public Delegate Sub RowCellStyleEventHandler(sender As Object, e As RowCellStyleEventArgs)

    Public Class GroupLevelStyleEventArgs
        Inherits EventArgs
        Public Sub New(level As Integer, levelAppearance As AppearanceObject)
            Me.Level = level
            Me.LevelAppearance = levelAppearance
        End Sub
        Public ReadOnly Property Level As Integer
        Public ReadOnly Property LevelAppearance As AppearanceObject
    End Class
    Public Delegate Sub GroupLevelStyleEventHandler(sender As Object, e As GroupLevelStyleEventArgs)

    Public Class InitNewRowEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
    End Class
    Public Delegate Sub InitNewRowEventHandler(sender As Object, e As InitNewRowEventArgs)

    Public Class FilterPopupExcelEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public Property ShowFilters As Boolean = True
        Public Property ShowComparisons As Boolean = True
        Public Property ShowAdvancedFilters As Boolean = True
        Public Property ShowNulls As Boolean = True
        Public Property ShowAggregates As Boolean = True
        Public Property IsRadioMode As Boolean
        Public Property ShowCustomFilters As Boolean = True
        Public Property ShowDatesFilters As Boolean = True
        Friend ReadOnly HiddenFilters As New List(Of DevExpress.Utils.Filtering.Internal.CustomUIFilterType)

        ''' <summary>Leaves an operator out of the column's filter list (kept; no filter popup is shown).</summary>
        Public Sub HideFilter(filterType As DevExpress.Utils.Filtering.Internal.CustomUIFilterType)
            HiddenFilters.Add(filterType)
        End Sub
    End Class

    ''' <summary>The grid's reading of a drag over it: where the rows would go (before or after the row under the mouse).</summary>
    Public Class DragOverGridEventArgs
        Inherits EventArgs
        Public Property InsertType As DevExpress.Utils.DragDrop.InsertType
        Public Property InsertIndicatorLocation As Object
        Public Property Action As DevExpress.Utils.DragDrop.DragDropActions
        Public Property Cursor As Cursor = Cursors.Default
        Public Property Handled As Boolean

        Public Shared Function GetDragOverGridEventArgs(e As DevExpress.Utils.DragDrop.DragOverEventArgs) As DragOverGridEventArgs
            Return New DragOverGridEventArgs With {.InsertType = e.InsertType, .InsertIndicatorLocation = e.InsertIndicatorLocation, .Action = e.Action,
                                                   .Cursor = If(e.Action = DevExpress.Utils.DragDrop.DragDropActions.None, Cursors.No, Cursors.Default)}
        End Function
    End Class
    Public Delegate Sub FilterPopupExcelEventHandler(sender As Object, e As FilterPopupExcelEventArgs)

    ''' <summary>
    ''' The grid view: rows and columns of its GridControl's data source, with row and cell click events,
    ''' row styles and hit testing. Group rows are not shown; every row handle is a data row.
    ''' </summary>
    Public Class GridView
        Inherits ColumnView

        Public Sub New()
        End Sub

        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub

        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property AppearancePrint As New GridViewAppearances
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public Property RowHeight As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1
        Public Property IndicatorWidth As Integer = -1
        Public Property GroupPanelText As String = ""
        Public Property GroupFormat As String = ""
        Public Property PreviewFieldName As String = ""
        Public Property LevelIndent As Integer = -1
        Public Property FixedLineWidth As Integer = 2
        Public Property HorzScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property VertScrollVisibility As ScrollVisibility = ScrollVisibility.Auto

        Public ReadOnly Property GroupCount As Integer
            Get
                Return GroupedColumns().Count
            End Get
        End Property

        Public Event RowClick As RowClickEventHandler
        Public Event RowCellClick As RowCellClickEventHandler
        Public Event RowStyle As RowStyleEventHandler
        Public Event RowCellStyle As RowCellStyleEventHandler
        Public Event GroupLevelStyle As GroupLevelStyleEventHandler
        Public Event GroupRowCollapsing As RowAllowEventHandler
        Public Event GroupRowExpanding As RowAllowEventHandler
        Public Event CustomDrawGroupRow As RowObjectCustomDrawEventHandler
        Public Event ShowFilterPopupExcel As FilterPopupExcelEventHandler

        ' ---- grouping and master/detail: accepted; no group or detail rows are shown ----

        Public Sub ExpandAllGroups()
        End Sub
        Public Sub CollapseAllGroups()
        End Sub
        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return GroupIndexOf(rowHandle) >= 0
        End Function
        ''' <summary>The number of data rows in a group (rows are shown in their groups' order, without group rows).</summary>
        Public Function GetChildRowCount(rowHandle As Integer) As Integer
            Dim k = GroupIndexOf(rowHandle)
            Return If(k < 0, 0, GroupSize(k))
        End Function
        Public Function GetChildRowHandle(rowHandle As Integer, childIndex As Integer) As Integer
            Dim k = GroupIndexOf(rowHandle)
            If k < 0 OrElse childIndex < 0 OrElse childIndex >= GroupSize(k) Then Return GridControl.InvalidRowHandle
            Return GroupStarts(k) + childIndex
        End Function
        Public Function GetParentRowHandle(rowHandle As Integer) As Integer
            Dim k = GroupOfRow(rowHandle)
            Return If(k < 0, GridControl.InvalidRowHandle, -(k + 1))
        End Function
        Public Function GetGroupRowValue(rowHandle As Integer) As Object
            Dim k = GroupIndexOf(rowHandle)
            Return If(k < 0, Nothing, GroupKeys(k))
        End Function
        Public Function GetGroupRowValue(rowHandle As Integer, column As GridColumn) As Object
            Return GetGroupRowValue(rowHandle)
        End Function
        Public Function GetRowLevel(rowHandle As Integer) As Integer
            If GroupStarts.Count = 0 Then Return 0
            Return If(IsGroupRow(rowHandle), 0, 1)
        End Function
        Public Function GetRowExpanded(rowHandle As Integer) As Boolean
            Return False
        End Function
        Public Sub SetRowExpanded(rowHandle As Integer, expanded As Boolean)
        End Sub
        ''' <summary>Expands a master row: when it is focused, its child rows show in the detail grid under the rows.</summary>
        Public Sub SetMasterRowExpanded(rowHandle As Integer, expanded As Boolean)
            SetMasterRowExpandedCore(rowHandle, expanded)
        End Sub
        Public Function GetMasterRowExpanded(rowHandle As Integer) As Boolean
            Return IsMasterRowExpanded(rowHandle)
        End Function
        Public Function GetVisibleDetailView(rowHandle As Integer) As BaseView
            Return GridControl?.DetailViewFor(Me, rowHandle)
        End Function
        Public Sub ShowFindPanel()
            OptionsFind.AlwaysVisible = True
        End Sub
        Public Sub HideFindPanel()
            OptionsFind.AlwaysVisible = False
        End Sub

        ' ---- layout ----

        Public Sub BestFitColumns()
            BeginUpdate()
            For Each c In VisibleColumns
                If c.OptionsColumn.FixedWidth Then Continue For
                c.Width = CalcColumnBestWidth(c)
            Next
            EndUpdate()
        End Sub

        Public Sub BestFitColumns(fitColumnsToSize As Boolean)
            BestFitColumns()
        End Sub

        Protected Overrides Sub ApplyViewOptions(g As DataGridView)
            MyBase.ApplyViewOptions(g)
            g.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            g.RowHeadersVisible = OptionsView.ShowIndicator
            g.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            g.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing
            g.AllowUserToOrderColumns = False
            g.AllowUserToResizeRows = OptionsCustomization.AllowRowSizing
            If RowHeight > 0 Then g.RowTemplate.Height = RowHeight
            If ColumnPanelRowHeight > 0 Then
                g.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                g.ColumnHeadersHeight = ColumnPanelRowHeight
            End If
            g.ReadOnly = True
            If Appearance.Row.FontSet Then g.DefaultCellStyle.Font = Appearance.Row.Font
            If Appearance.Row.BackColor <> Color.Empty Then g.DefaultCellStyle.BackColor = Appearance.Row.BackColor
            If Appearance.Row.ForeColor <> Color.Empty Then g.DefaultCellStyle.ForeColor = Appearance.Row.ForeColor
            If Appearance.HeaderPanel.FontSet Then g.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font
            If OptionsView.EnableAppearanceOddRow AndAlso Appearance.OddRow.BackColor <> Color.Empty Then g.AlternatingRowsDefaultCellStyle.BackColor = Appearance.OddRow.BackColor
        End Sub

        Protected Overrides Function AllowSortByUser() As Boolean
            Return OptionsCustomization.AllowSort
        End Function

        ''' <summary>Applies the row and cell styles the RowStyle and RowCellStyle handlers give.</summary>
        Protected Overrides Sub StyleCell(rowHandle As Integer, column As GridColumn, value As Object, style As DataGridViewCellStyle)
            If RowStyleEvent Is Nothing AndAlso RowCellStyleEvent Is Nothing Then Return
            Dim a As New AppearanceObject
            RaiseEvent RowStyle(Me, New RowStyleEventArgs(rowHandle, a))
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(rowHandle, column, value, a))
            If a.BackColor <> Color.Empty Then style.BackColor = a.BackColor
            If a.ForeColor <> Color.Empty Then style.ForeColor = a.ForeColor
            If a.FontSet Then style.Font = a.Font
        End Sub

        ' ---- hit testing and clicks ----

        ''' <summary>What lies under a point of the GridControl: a cell, a row indicator, a column header or nothing.</summary>
        Public Function CalcHitInfo(pt As Point) As GridHitInfo
            Dim info As New GridHitInfo With {.View = Me, .HitPoint = pt}
            Dim g = Grid
            If g Is Nothing Then Return info
            Dim p = g.PointToClient(GridControl.PointToScreen(pt))
            Dim ht = g.HitTest(p.X, p.Y)
            Select Case ht.Type
                Case DataGridViewHitTestType.Cell
                    info.RowHandle = ht.RowIndex
                    info.Column = TryCast(g.Columns(ht.ColumnIndex).Tag, GridColumn)
                    info.HitTest = GridHitTest.RowCell
                Case DataGridViewHitTestType.RowHeader
                    info.RowHandle = ht.RowIndex
                    info.HitTest = GridHitTest.RowIndicator
                Case DataGridViewHitTestType.ColumnHeader
                    info.Column = TryCast(g.Columns(ht.ColumnIndex).Tag, GridColumn)
                    info.HitTest = GridHitTest.Column
                Case DataGridViewHitTestType.TopLeftHeader
                    info.HitTest = GridHitTest.ColumnPanel
                Case Else
                    info.HitTest = If(p.Y < g.ColumnHeadersHeight AndAlso g.ColumnHeadersVisible, GridHitTest.ColumnPanel, GridHitTest.EmptyRow)
            End Select
            Return info
        End Function

        Public Function CalcHitInfo(x As Integer, y As Integer) As GridHitInfo
            Return CalcHitInfo(New Point(x, y))
        End Function

        Public Function GetViewInfo() As GridViewInfo
            Return New GridViewInfo(Grid)
        End Function

        ' ---- rows dragged within the grid, for a DragDropBehavior attached to this view ----

        Private Const DragFormat = "DevExpressStub.GridRows"
        Private _dragStart As Point?

        Private Function DragBehavior() As DevExpress.Utils.DragDrop.DragDropBehavior
            Return DevExpress.Utils.Behaviors.BehaviorManager.GetBehaviors(Me).OfType(Of DevExpress.Utils.DragDrop.DragDropBehavior)().FirstOrDefault()
        End Function

        Friend Sub OnGridMouseDown(g As DataGridView, e As MouseEventArgs)
            _dragStart = Nothing
            Dim b = DragBehavior()
            If b Is Nothing OrElse Not b.Properties.AllowDrag OrElse e.Button <> MouseButtons.Left OrElse Control.ModifierKeys <> Keys.None Then Return
            Dim ht = g.HitTest(e.X, e.Y)
            If ht.RowIndex < 0 OrElse g.IsCurrentCellInEditMode Then Return
            g.AllowDrop = True
            _dragStart = e.Location
        End Sub

        Friend Sub OnGridMouseMove(g As DataGridView, e As MouseEventArgs)
            If _dragStart Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim size = SystemInformation.DragSize
            If Math.Abs(e.X - _dragStart.Value.X) < size.Width AndAlso Math.Abs(e.Y - _dragStart.Value.Y) < size.Height Then Return
            _dragStart = Nothing
            Dim data As New DataObject
            data.SetData(DragFormat, GetSelectedRows())
            g.DoDragDrop(data, DragDropEffects.Move)
        End Sub

        ''' <summary>Where dropped rows go: before the row under the point when in its upper half, else after it.</summary>
        Private Function DropArgs(Of T As {DevExpress.Utils.DragDrop.DragDropEventArgs, New})(g As DataGridView, e As DragEventArgs) As T
            Dim p = g.PointToClient(New Point(e.X, e.Y))
            Dim ht = g.HitTest(p.X, p.Y)
            Dim args As New T With {.Source = Me, .Target = Me, .Data = e.Data.GetData(DragFormat), .Location = p, .Action = DevExpress.Utils.DragDrop.DragDropActions.Move}
            If ht.RowIndex < 0 Then
                args.InsertType = If(RowCount > 0 AndAlso p.Y > g.ColumnHeadersHeight, DevExpress.Utils.DragDrop.InsertType.After, DevExpress.Utils.DragDrop.InsertType.None)
            Else
                Dim r = g.GetRowDisplayRectangle(ht.RowIndex, False)
                args.InsertType = If(p.Y < r.Top + r.Height \ 2, DevExpress.Utils.DragDrop.InsertType.Before, DevExpress.Utils.DragDrop.InsertType.After)
            End If
            Return args
        End Function

        Friend Function OnGridDragOver(g As DataGridView, e As DragEventArgs) As Boolean
            Dim b = DragBehavior()
            If b Is Nothing OrElse Not e.Data.GetDataPresent(DragFormat) Then Return False
            Dim args = DropArgs(Of DevExpress.Utils.DragDrop.DragOverEventArgs)(g, e)
            If Not b.Properties.AllowDrop Then args.Action = DevExpress.Utils.DragDrop.DragDropActions.None
            b.RaiseDragOver(args)
            e.Effect = If(args.Action = DevExpress.Utils.DragDrop.DragDropActions.None OrElse args.InsertType = DevExpress.Utils.DragDrop.InsertType.None, DragDropEffects.None, DragDropEffects.Move)
            Return True
        End Function

        Friend Function OnGridDragDrop(g As DataGridView, e As DragEventArgs) As Boolean
            Dim b = DragBehavior()
            If b Is Nothing OrElse Not e.Data.GetDataPresent(DragFormat) Then Return False
            b.RaiseDragDrop(DropArgs(Of DevExpress.Utils.DragDrop.DragDropEventArgs)(g, e))
            Return True
        End Function

        Friend Sub OnGridCellMouseClick(g As DataGridView, e As DataGridViewCellMouseEventArgs, clicks As Integer)
            If e.RowIndex < 0 Then Return
            ' Where the mouse is, in the control's coordinates (the cell event's X/Y differ between runtimes).
            Dim p = GridControl.PointToClient(Control.MousePosition)
            Dim me2 As New MouseEventArgs(e.Button, clicks, p.X, p.Y, 0)
            RaiseEvent RowClick(Me, New RowClickEventArgs(me2, e.RowIndex, CalcHitInfo(p)))
            If e.ColumnIndex >= 0 Then
                Dim col = TryCast(g.Columns(e.ColumnIndex).Tag, GridColumn)
                RaiseEvent RowCellClick(Me, New RowCellClickEventArgs(me2, e.RowIndex, col, GetRowCellValue(e.RowIndex, col)))
            End If
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class RowEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
    End Class
    Public Delegate Sub RowEventHandler(sender As Object, e As RowEventArgs)

    Public Class RowAllowEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public Property Allow As Boolean = True
    End Class
    Public Delegate Sub RowAllowEventHandler(sender As Object, e As RowAllowEventArgs)

    ''' <summary>Drawing of a row-level element (a group row); never raised, as no group rows are shown.</summary>
    Public Class RowObjectCustomDrawEventArgs
        Inherits EventArgs
        Public Sub New(graphics As Graphics, bounds As Rectangle, rowHandle As Integer)
            Me.Graphics = graphics
            Me.Bounds = bounds
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property Handled As Boolean
        Public Sub DefaultDraw()
        End Sub
    End Class
    Public Delegate Sub RowObjectCustomDrawEventHandler(sender As Object, e As RowObjectCustomDrawEventArgs)

    Public Enum ScrollVisibility
        Never
        Always
        Auto
    End Enum
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo

    Public Enum GridHitTest
        None
        EmptyRow
        Row
        RowCell
        RowIndicator
        Column
        ColumnPanel
        GroupPanel
        FilterPanel
        Footer
    End Enum

    ''' <summary>What lies at a point of the grid.</summary>
    Public Class GridHitInfo
        Public Property View As GridView
        Public Property HitPoint As Point
        Public Property HitTest As GridHitTest = GridHitTest.None
        Public Property RowHandle As Integer = GridControl.InvalidRowHandle
        Public Property Column As GridColumn

        Public ReadOnly Property InRow As Boolean
            Get
                Return HitTest = GridHitTest.RowCell OrElse HitTest = GridHitTest.RowIndicator OrElse HitTest = GridHitTest.Row
            End Get
        End Property
        Public ReadOnly Property InRowCell As Boolean
            Get
                Return HitTest = GridHitTest.RowCell
            End Get
        End Property
        Public ReadOnly Property InDataRow As Boolean
            Get
                Return InRow AndAlso RowHandle >= 0
            End Get
        End Property
        Public ReadOnly Property InGroupRow As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property InColumn As Boolean
            Get
                Return HitTest = GridHitTest.Column
            End Get
        End Property
        Public ReadOnly Property InColumnPanel As Boolean
            Get
                Return HitTest = GridHitTest.Column OrElse HitTest = GridHitTest.ColumnPanel
            End Get
        End Property
        Public ReadOnly Property InGroupPanel As Boolean
            Get
                Return HitTest = GridHitTest.GroupPanel
            End Get
        End Property
        Public ReadOnly Property InFilterPanel As Boolean
            Get
                Return HitTest = GridHitTest.FilterPanel
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return View IsNot Nothing
            End Get
        End Property
    End Class

    ''' <summary>The areas of the grid: the whole view, the column header panel and the rows.</summary>
    Public Class GridViewRects
        Friend Sub New(g As DataGridView)
            If g Is Nothing Then Return
            Bounds = g.Bounds
            Dim headerHeight = If(g.ColumnHeadersVisible, g.ColumnHeadersHeight, 0)
            Dim indicator = If(g.RowHeadersVisible, g.RowHeadersWidth, 0)
            Dim client = g.DisplayRectangle
            ColumnPanel = New Rectangle(client.Left + indicator, client.Top, Math.Max(0, client.Width - indicator), headerHeight)
            Rows = New Rectangle(client.Left, client.Top + headerHeight, client.Width, Math.Max(0, client.Height - headerHeight))
        End Sub
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property ColumnPanel As Rectangle
        Public ReadOnly Property Rows As Rectangle
        Public ReadOnly Property ColumnPanelWidth As Integer
            Get
                Return ColumnPanel.Width
            End Get
        End Property
        Public ReadOnly Property Client As Rectangle
            Get
                Return New Rectangle(Point.Empty, Bounds.Size)
            End Get
        End Property
    End Class

    Public Class GridViewInfo
        Friend Sub New(g As DataGridView)
            ViewRects = New GridViewRects(g)
        End Sub
        Public ReadOnly Property ViewRects As GridViewRects
        Public ReadOnly Property ColumnRowHeight As Integer
            Get
                Return ViewRects.ColumnPanel.Height
            End Get
        End Property
    End Class
End Namespace
