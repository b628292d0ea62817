' Stand-in for the DevExpress WinForms controls (not served by any registry): the grid's views. A ColumnView
' shows its GridControl's data source in the control's DataGridView: one grid row per visible data row, a row
' handle being the row's position on screen. Only the members 002_TaggingApp and 004_PriraVan use.
Imports System.Globalization
Imports System.Xml.Linq
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraGrid.Views.Base

    ''' <summary>A view shown by a GridControl: update locking, print/export and the input events.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Private _gridControl As GridControl
        Protected UpdateLock As Integer
        Protected Initializing As Boolean

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property DetailHeight As Integer = 350
        Public Property ParentView As BaseView
        Public Property SourceRowHandle As Integer = GridControl.InvalidRowHandle
        Public ReadOnly Property IsDetailView As Boolean
            Get
                Return ParentView IsNot Nothing
            End Get
        End Property

        Public Property GridControl As GridControl
            Get
                Return _gridControl
            End Get
            Set(value As GridControl)
                If _gridControl Is value Then Return
                Dim old = _gridControl
                _gridControl = value
                If old IsNot Nothing Then old.DetachView(Me)
                If value IsNot Nothing Then value.AttachView(Me)
            End Set
        End Property

        ''' <summary>Belongs to the control without being one of its registered views (a detail view).</summary>
        Friend Sub SetGridControlOnly(grid As GridControl)
            _gridControl = grid
        End Sub

        Public ReadOnly Property IsFocusedView As Boolean
            Get
                Return _gridControl IsNot Nothing AndAlso _gridControl.FocusedView Is Me
            End Get
        End Property

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event MouseWheel As MouseEventHandler
        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event GotFocus As EventHandler
        Public Event LostFocus As EventHandler
        Public Event DataSourceChanged As EventHandler
        Public Event PrintInitialize As PrintInitializeEventHandler

        Friend Sub RaiseClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub
        Friend Sub RaiseDoubleClick(e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
        Friend Sub RaiseMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub
        Friend Sub RaiseMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub
        Friend Sub RaiseMouseMove(e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub
        Friend Sub RaiseMouseWheel(e As MouseEventArgs)
            RaiseEvent MouseWheel(Me, e)
        End Sub
        Friend Sub RaiseMouseEnter(e As EventArgs)
            RaiseEvent MouseEnter(Me, e)
        End Sub
        Friend Sub RaiseMouseLeave(e As EventArgs)
            RaiseEvent MouseLeave(Me, e)
        End Sub
        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Friend Sub RaiseKeyUp(e As KeyEventArgs)
            RaiseEvent KeyUp(Me, e)
        End Sub
        Friend Sub RaiseKeyPress(e As KeyPressEventArgs)
            RaiseEvent KeyPress(Me, e)
        End Sub
        Friend Sub RaiseGotFocus(e As EventArgs)
            RaiseEvent GotFocus(Me, e)
        End Sub
        Friend Sub RaiseLostFocus(e As EventArgs)
            RaiseEvent LostFocus(Me, e)
        End Sub
        Protected Sub RaiseDataSourceChanged()
            RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
            Initializing = True
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            Initializing = False
            LayoutChanged()
        End Sub

        Public Overridable Sub BeginUpdate()
            UpdateLock += 1
        End Sub

        Public Overridable Sub EndUpdate()
            If UpdateLock > 0 Then UpdateLock -= 1
            If UpdateLock = 0 Then RefreshData()
        End Sub

        Public Sub CancelUpdate()
            If UpdateLock > 0 Then UpdateLock -= 1
        End Sub

        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub

        Public Sub EndDataUpdate()
            EndUpdate()
        End Sub

        Public Function IsLockUpdate() As Boolean
            Return UpdateLock > 0
        End Function

        Public Overridable Sub RefreshData()
        End Sub

        Public Overridable Sub LayoutChanged()
        End Sub

        Public Overridable Sub Invalidate()
            _gridControl?.Invalidate(True)
        End Sub

        Public Sub Focus()
            _gridControl?.Focus()
        End Sub

        ''' <summary>The text table printed and exported: a header line of captions, then one line per row.</summary>
        Friend Overridable Function GetExportTable() As List(Of String())
            Return New List(Of String())
        End Function

        Public Sub ExportToCsv(filePath As String)
            PlainExport.WriteCsv(filePath, GetExportTable())
        End Sub
        Public Sub ExportToCsv(filePath As String, options As Object)
            ExportToCsv(filePath)
        End Sub
        Public Sub ExportToText(filePath As String)
            PlainExport.WriteText(filePath, GetExportTable())
        End Sub
        Public Sub ExportToXlsx(filePath As String)
            PlainExport.WriteXlsx(filePath, GetExportTable())
        End Sub
        Public Sub ExportToXlsx(filePath As String, options As Object)
            ExportToXlsx(filePath)
        End Sub
        Public Sub ExportToXls(filePath As String)
            PlainExport.WriteXlsx(filePath, GetExportTable())
        End Sub
        Public Sub ExportToHtml(filePath As String)
            PlainExport.WriteHtml(filePath, Name, GetExportTable())
        End Sub
        Public Sub ExportToPdf(filePath As String)
            PlainExport.WritePdf(filePath, PlainExport.ToLines(GetExportTable()))
        End Sub
        Public Sub ExportToPdf(filePath As String, options As Object)
            ExportToPdf(filePath)
        End Sub

        Private Function CreatePrintTool() As DevExpress.XtraPrinting.PrintTool
            Dim ps As New DevExpress.XtraPrinting.PrintingSystemBase
            RaiseEvent PrintInitialize(Me, New PrintInitializeEventArgs(ps))
            Return New DevExpress.XtraPrinting.PrintTool(ps, Name, PlainExport.ToLines(GetExportTable()))
        End Function

        Public Sub Print()
            CreatePrintTool().Print()
        End Sub
        Public Sub PrintDialog()
            CreatePrintTool().PrintDialog()
        End Sub
        Public Sub ShowPrintPreview()
            CreatePrintTool().ShowPreview()
        End Sub
        Public Sub ShowRibbonPrintPreview()
            CreatePrintTool().ShowPreview()
        End Sub
        Public ReadOnly Property IsPrintingAvailable As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>Keeps the column layout as a small XML file (field, caption, visible index, width, sort).</summary>
        Public Overridable Sub SaveLayoutToXml(xmlFile As String)
        End Sub
        Public Overridable Sub RestoreLayoutFromXml(xmlFile As String)
        End Sub
    End Class

    Public Class PrintInitializeEventArgs
        Inherits EventArgs
        Public Sub New(printingSystem As Object)
            Me.PrintingSystem = printingSystem
        End Sub
        Public ReadOnly Property PrintingSystem As Object
    End Class
    Public Delegate Sub PrintInitializeEventHandler(sender As Object, e As PrintInitializeEventArgs)

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Value = value
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Public Class CustomColumnDisplayTextEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn, value As Object, displayText As String, listSourceRowIndex As Integer)
            Me.Column = column
            Me.Value = value
            Me.DisplayText = displayText
            Me.ListSourceRowIndex = listSourceRowIndex
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property GroupRowHandle As Integer
        Public ReadOnly Property IsForGroupRow As Boolean
    End Class
    Public Delegate Sub CustomColumnDisplayTextEventHandler(sender As Object, e As CustomColumnDisplayTextEventArgs)

    Public Class CustomColumnSortEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn, value1 As Object, value2 As Object, listSourceRowIndex1 As Integer, listSourceRowIndex2 As Integer, sortOrder As ColumnSortOrder)
            Me.Column = column
            Me.Value1 = value1
            Me.Value2 = value2
            Me.ListSourceRowIndex1 = listSourceRowIndex1
            Me.ListSourceRowIndex2 = listSourceRowIndex2
            Me.SortOrder = sortOrder
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value1 As Object
        Public ReadOnly Property Value2 As Object
        Public ReadOnly Property ListSourceRowIndex1 As Integer
        Public ReadOnly Property ListSourceRowIndex2 As Integer
        Public ReadOnly Property SortOrder As ColumnSortOrder
        Public Property Result As Integer
        Public Property Handled As Boolean
    End Class
    Public Delegate Sub CustomColumnSortEventHandler(sender As Object, e As CustomColumnSortEventArgs)

    Public Class CustomColumnDataEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn, listSourceRowIndex As Integer, row As Object, value As Object, isGetData As Boolean)
            Me.Column = column
            Me.ListSourceRowIndex = listSourceRowIndex
            Me.Row = row
            Me.Value = value
            Me.IsGetData = isGetData
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property Row As Object
        Public Property Value As Object
        Public ReadOnly Property IsGetData As Boolean
        Public ReadOnly Property IsSetData As Boolean
            Get
                Return Not IsGetData
            End Get
        End Property
    End Class
    Public Delegate Sub CustomColumnDataEventHandler(sender As Object, e As CustomColumnDataEventArgs)

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
    End Class
    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

    Public Class FocusedColumnChangedEventArgs
        Inherits EventArgs
        Public Sub New(prevFocusedColumn As GridColumn, focusedColumn As GridColumn)
            Me.PrevFocusedColumn = prevFocusedColumn
            Me.FocusedColumn = focusedColumn
        End Sub
        Public ReadOnly Property PrevFocusedColumn As GridColumn
        Public ReadOnly Property FocusedColumn As GridColumn
    End Class
    Public Delegate Sub FocusedColumnChangedEventHandler(sender As Object, e As FocusedColumnChangedEventArgs)

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Private ReadOnly _defaultDraw As Action
        Private _cache As DevExpress.Utils.Drawing.GraphicsCache

        Friend Sub New(graphics As Graphics, bounds As Rectangle, appearance As AppearanceObject, rowHandle As Integer,
                       column As GridColumn, cellValue As Object, displayText As String, defaultDraw As Action)
            Me.Graphics = graphics
            Me.Bounds = bounds
            Me.Appearance = appearance
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
            Me.DisplayText = displayText
            _defaultDraw = defaultDraw
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Cache As DevExpress.Utils.Drawing.GraphicsCache
            Get
                If _cache Is Nothing Then _cache = New DevExpress.Utils.Drawing.GraphicsCache(Graphics)
                Return _cache
            End Get
        End Property
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property DisplayText As String
        Public Property Handled As Boolean
        Friend Property DefaultDrawn As Boolean

        ''' <summary>Paints the cell the usual way now (so the handler can draw over it).</summary>
        Public Sub DefaultDraw()
            If DefaultDrawn Then Return
            DefaultDrawn = True
            _defaultDraw?.Invoke()
        End Sub
    End Class
    Public Delegate Sub RowCellCustomDrawEventHandler(sender As Object, e As RowCellCustomDrawEventArgs)

    Public Class ColumnViewOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AutoPopulateColumns As Boolean = True
        Public Property EditorShowMode As EditorShowMode = EditorShowMode.Default
        Public Property FocusLeaveOnTab As Boolean
        Public Property ImmediateUpdateRowPosition As Boolean = True
        Public Property KeepFocusedRowOnUpdate As Boolean = True
        Public Property AllowIncrementalSearch As Boolean
        Public Property AutoSelectAllInEditor As Boolean = True
        Public Property AllowPartialGroups As DefaultBoolean = DefaultBoolean.Default
        Public Property AutoExpandAllGroups As Boolean
        Public Property AllowFixedGroups As DefaultBoolean = DefaultBoolean.Default
        Public Property EditingMode As DevExpress.XtraGrid.Views.Grid.GridEditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.Default
        Public Property AlignGroupSummaryInGroupRow As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowPixelScrolling As DefaultBoolean = DefaultBoolean.Default
        Public Property SmartVertScrollBar As Boolean = True
        Public Property CopyToClipboardWithColumnHeaders As Boolean = True
    End Class

    Public Class ColumnViewOptionsSelection
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
        Public Property EnableAppearanceHideSelection As Boolean = True
        Public Property InvertSelection As Boolean
        Public Property UseIndicatorForSelection As Boolean = True
        Public Property ShowCheckBoxSelectorInColumnHeader As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowCheckBoxSelectorInGroupRow As DefaultBoolean = DefaultBoolean.Default
        Public Property CheckBoxSelectorColumnWidth As Integer
        Public Property ResetSelectionClickOutsideCheckboxSelector As Boolean
    End Class

    Public Class ColumnViewOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
        Public Property AllowColumnMRUFilterList As Boolean = True
        Public Property AllowMRUFilterList As Boolean = True
        Public Property ShowAllTableValuesInFilterPopup As Boolean
        Public Property ColumnFilterPopupMode As ColumnFilterPopupMode = ColumnFilterPopupMode.Default
        Public Property DefaultFilterEditorView As Integer
        Public Property FilterEditorUseMenuForOperandsAndOperators As Boolean = True
        Public Property InHeaderSearchMode As Integer
    End Class

    Public Class ColumnViewOptionsFind
        Private _alwaysVisible As Boolean
        Friend Event Changed As EventHandler

        ''' <summary>Shows the find panel (a search box over the grid) all the time.</summary>
        Public Property AlwaysVisible As Boolean
            Get
                Return _alwaysVisible
            End Get
            Set(value As Boolean)
                _alwaysVisible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property AllowFindPanel As Boolean = True
        Public Property FindNullPrompt As String = ""
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowFindButton As Boolean = True
        Public Property ShowClearButton As Boolean = True
        Public Property FindDelay As Integer = 1000
        Public Property HighlightFindResults As Boolean = True
        Public Property FindFilterColumns As String = "*"
        Public Property SearchInPreview As Boolean
    End Class

    Public Class ColumnViewOptionsView
        Public Property ShowFilterPanelMode As Integer
        Public Property ShowViewCaption As Boolean
    End Class

    Public Class ColumnViewOptionsPrint
        Public Property PrintDetails As Boolean
        Public Property PrintVertLines As Boolean = True
        Public Property PrintHorzLines As Boolean = True
        Public Property PrintHeader As Boolean = True
        Public Property PrintGroupFooter As Boolean = True
        Public Property PrintFooter As Boolean = True
        Public Property PrintFilterInfo As Boolean
        Public Property PrintSelectedRowsOnly As Boolean
        Public Property AutoWidth As Boolean = True
        Public Property ExpandAllDetails As Boolean
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property UsePrintStyles As Boolean = True
    End Class

    ''' <summary>
    ''' A view of rows and columns. It reads the rows from its GridControl's data source (DataTable, DataView,
    ''' BindingSource, any IList), keeps a row handle for each one (its position after sorting) and shows them in
    ''' the control's DataGridView when it is the main view.
    ''' </summary>
    Public MustInherit Class ColumnView
        Inherits BaseView

        Private _list As IList
        Private _props As PropertyDescriptorCollection
        Private _bindingList As IBindingList
        Friend Order As New List(Of Integer)
        Private _pendingRefresh As Boolean
        Private _filling As Boolean
        Private _lastFocusedHandle As Integer = GridControl.InvalidRowHandle
        Private _lastFocusedColumn As GridColumn
        Private _selectionLock As Integer
        Private _selectionChangedWhileLocked As Boolean
        Private _columnsDirty As Boolean = True

        ''' <summary>The check box column shown first in CheckBoxRowSelect mode; its boxes show and change the row selection.</summary>
        Friend ReadOnly SelectorColumn As New GridColumn With {.FieldName = "DX$CheckboxSelectorColumn", .Caption = " ", .UnboundDataType = GetType(Boolean), .Width = 30}

        ''' <summary>Sets the selector column's boxes to the rows' selection.</summary>
        Friend Sub SyncSelector(g As DataGridView)
            If g.Columns.Count = 0 OrElse g.Columns(0).Tag IsNot SelectorColumn Then Return
            Dim wasFilling = _filling
            _filling = True
            Try
                For Each r As DataGridViewRow In g.Rows
                    Dim cell = r.Cells(0)
                    If Not Equals(cell.Value, r.Selected) Then cell.Value = r.Selected
                Next
            Finally
                _filling = wasFilling
            End Try
        End Sub

        Friend Function ShowsSelector() As Boolean
            Return OptionsSelection.MultiSelect AndAlso OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        End Function

        Public Sub New()
            SelectorColumn.OptionsColumn.ReadOnly = True
            SelectorColumn.OptionsColumn.AllowSort = DefaultBoolean.False
            Columns = New GridColumnCollection(Me)
            SortInfo = New GridColumnSortInfoCollection(Me)
            AddHandler OptionsFind.Changed, Sub() GridControl?.ShowFindPanel(Me, OptionsFind.AlwaysVisible AndAlso OptionsFind.AllowFindPanel)
        End Sub

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property SortInfo As GridColumnSortInfoCollection
        Public ReadOnly Property OptionsBehavior As New ColumnViewOptionsBehavior
        Public ReadOnly Property OptionsSelection As New ColumnViewOptionsSelection
        Public ReadOnly Property OptionsFilter As New ColumnViewOptionsFilter
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public ReadOnly Property OptionsPrint As New ColumnViewOptionsPrint
        Public Property ActiveFilterString As String = ""
        Public Property ActiveFilterEnabled As Boolean = True
        Public Property FindFilterText As String = ""
        Public Property ViewCaption As String = ""

        ''' <summary>The filter shown in the filter panel (the active filter string).</summary>
        Public ReadOnly Property FilterPanelText As String
            Get
                Return If(ActiveFilterString, "")
            End Get
        End Property

        Public Sub ClearColumnsFilter()
            ActiveFilterString = ""
        End Sub

        ''' <summary>Shows only the rows with a cell whose text contains the given text (case-insensitive).</summary>
        Public Sub ApplyFindFilter(text As String)
            If FindFilterText = If(text, "") Then Return
            FindFilterText = If(text, "")
            RefreshData()
        End Sub

        Private Function MatchesFind(listIndex As Integer) As Boolean
            For Each c In VisibleColumns
                Dim text = GetDisplayText(listIndex, c, GetListValue(listIndex, c))
                If text.IndexOf(FindFilterText, StringComparison.CurrentCultureIgnoreCase) >= 0 Then Return True
            Next
            Return False
        End Function

        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event CellValueChanging As CellValueChangedEventHandler
        Public Event CustomColumnDisplayText As CustomColumnDisplayTextEventHandler
        Public Event CustomColumnSort As CustomColumnSortEventHandler
        Public Event CustomUnboundColumnData As CustomColumnDataEventHandler
        Public Event FocusedRowChanged As FocusedRowChangedEventHandler
        Public Event FocusedColumnChanged As FocusedColumnChangedEventHandler
        Public Event SelectionChanged As SelectionChangedEventHandler
        Public Event ShowingEditor As CancelEventHandler
        Public Event ShownEditor As EventHandler
        Public Event HiddenEditor As EventHandler
        Public Event ColumnFilterChanged As EventHandler
        Public Event EndSorting As EventHandler
        Public Event InitNewRow As DevExpress.XtraGrid.Views.Grid.InitNewRowEventHandler
        Public Event CustomDrawCell As RowCellCustomDrawEventHandler
        Public Event RowLoaded As RowEventHandler

        ' ---- the grid this view shows itself in ----

        Private _pendingAppend As Boolean
        Private _flushQueued As Boolean

        ''' <summary>The grid this view is shown in (Nothing unless it is its control's main view), with all rows in it.</summary>
        Private _hostGrid As DataGridView
        Private _isDetail As Boolean
        Private _detailSource As Object

        ''' <summary>Shows this view in another grid of the control (the detail grid).</summary>
        Friend Sub HostIn(grid As GridControl, g As DataGridView)
            SetGridControlOnly(grid)
            _hostGrid = g
            _isDetail = True
            _columnsDirty = True
        End Sub

        ''' <summary>Shows the given rows (a master row's child rows).</summary>
        Friend Sub BindDetail(list As Object)
            _detailSource = list
            BindData()
        End Sub

        Friend ReadOnly Property Grid As DataGridView
            Get
                If _hostGrid IsNot Nothing Then
                    If _pendingAppend AndAlso Not _filling Then FlushAppended(_hostGrid)
                    Return _hostGrid
                End If
                If GridControl Is Nothing OrElse GridControl.MainView IsNot Me Then Return Nothing
                Dim g = GridControl.Grid
                If _pendingAppend AndAlso Not _filling Then FlushAppended(g)
                Return g
            End Get
        End Property

        ' ---- data ----

        ''' <summary>Reads the list and its fields from the control's data source again.</summary>
        Friend Sub BindData()
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
            _list = Nothing : _props = Nothing : _bindingList = Nothing
            Dim ds = If(_isDetail, _detailSource, GridControl?.DataSource)
            If ds IsNot Nothing Then
                _list = ResolveList(ds, If(_isDetail, "", If(GridControl.DataMember, "")))
                _props = ItemProperties(_list)
                _bindingList = TryCast(_list, IBindingList)
                If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf OnListChanged
                If Columns.Count = 0 AndAlso OptionsBehavior.AutoPopulateColumns Then PopulateColumns()
            End If
            RaiseDataSourceChanged()
            _columnsDirty = True
            RefreshData()
        End Sub

        ''' <summary>The list a data source stands for (a DataTable's default view, a DataSet table, the source itself).</summary>
        Private Shared Function ResolveList(ds As Object, member As String) As IList
            Dim dataSet = TryCast(ds, DataSet)
            If dataSet IsNot Nothing Then
                Dim t = If(member <> "" AndAlso dataSet.Tables.Contains(member), dataSet.Tables(member), If(dataSet.Tables.Count > 0, dataSet.Tables(0), Nothing))
                Return t?.DefaultView
            End If
            Dim src = TryCast(ds, IListSource)
            If src IsNot Nothing Then ds = src.GetList()
            If TypeOf ds Is IList Then Return CType(ds, IList)
            If TypeOf ds Is IEnumerable Then Return CType(ds, IEnumerable).Cast(Of Object).ToList()
            Return New List(Of Object) From {ds}
        End Function

        ''' <summary>The fields of the list's items: its typed-list properties, else those of its item type or first item.</summary>
        Private Shared Function ItemProperties(list As IList) As PropertyDescriptorCollection
            Dim typed = TryCast(list, ITypedList)
            If typed IsNot Nothing Then Return typed.GetItemProperties(Nothing)
            Dim itemType = list.GetType().GetInterfaces().Where(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(IList(Of ))).Select(Function(i) i.GetGenericArguments()(0)).FirstOrDefault()
            If (itemType Is Nothing OrElse itemType Is GetType(Object)) AndAlso list.Count > 0 AndAlso list(0) IsNot Nothing Then Return TypeDescriptor.GetProperties(list(0))
            Return If(itemType Is Nothing, New PropertyDescriptorCollection(Nothing), TypeDescriptor.GetProperties(itemType))
        End Function

        ''' <summary>The first field of the rows that holds child rows (a data relation), or "".</summary>
        Friend Function DetailRelationName() As String
            If _props Is Nothing OrElse _isDetail Then Return ""
            For Each pd As PropertyDescriptor In _props
                If GetType(IList).IsAssignableFrom(pd.PropertyType) AndAlso pd.PropertyType IsNot GetType(Byte()) Then Return pd.Name
            Next
            Return ""
        End Function

        ''' <summary>The child rows of a row through a relation field.</summary>
        Friend Function GetChildList(rowHandle As Integer, relation As String) As Object
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return Nothing
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then Return drv.CreateChildView(relation)
            Return FindProperty(relation)?.GetValue(item)
        End Function

        Private ReadOnly _expandedRows As New HashSet(Of Object)

        Friend Function IsMasterRowExpanded(rowHandle As Integer) As Boolean
            Dim key = ItemKey(GetRow(rowHandle))
            Return key IsNot Nothing AndAlso _expandedRows.Contains(key)
        End Function

        Friend Sub SetMasterRowExpandedCore(rowHandle As Integer, expanded As Boolean)
            Dim key = ItemKey(GetRow(rowHandle))
            If key Is Nothing Then Return
            If expanded Then _expandedRows.Add(key) Else _expandedRows.Remove(key)
            If Not _isDetail AndAlso rowHandle = FocusedRowHandle Then GridControl?.UpdateDetail()
        End Sub

        Friend Function FindProperty(fieldName As String) As PropertyDescriptor
            If _props Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return Nothing
            Return _props.Find(fieldName, True)
        End Function

        Public ReadOnly Property DataSource As Object
            Get
                Return _list
            End Get
        End Property

        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            If _filling Then Return
            ' A list changed by another thread is shown again on the grid's own thread.
            If GridControl IsNot Nothing AndAlso GridControl.IsHandleCreated AndAlso GridControl.InvokeRequired Then
                GridControl.BeginInvoke(New MethodInvoker(AddressOf RefreshData))
                Return
            End If
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    Dim h = Order.IndexOf(e.NewIndex)
                    If h >= 0 AndAlso UpdateLock = 0 AndAlso Not NeedsResort(h) Then RefreshRow(h) Else RefreshData()
                Case ListChangedType.ItemAdded
                    If UpdateLock = 0 AndAlso SortInfo.Count = 0 AndAlso GroupedColumns().Count = 0 AndAlso e.NewIndex = _list.Count - 1 AndAlso Order.Count = _list.Count - 1 AndAlso Grid IsNot Nothing Then
                        Order.Add(e.NewIndex)
                        AppendGridRow(Order.Count - 1)
                    Else
                        RefreshData()
                    End If
                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorChanged, ListChangedType.PropertyDescriptorDeleted
                    _props = ItemProperties(_list)
                    _columnsDirty = True
                    RefreshData()
                Case Else
                    RefreshData()
            End Select
        End Sub

        ''' <summary>True when a changed row no longer sits between its neighbours in the sort order.</summary>
        Private Function NeedsResort(h As Integer) As Boolean
            If GroupedColumns().Count > 0 Then Return True
            If SortInfo.Count = 0 Then Return False
            Return (h > 0 AndAlso CompareListRows(Order(h - 1), Order(h)) > 0) OrElse (h < Order.Count - 1 AndAlso CompareListRows(Order(h), Order(h + 1)) > 0)
        End Function

        Private Function CompareListRows(a As Integer, b As Integer) As Integer
            For Each s As GridColumnSortInfo In SortInfo
                If s.Column Is Nothing OrElse s.SortOrder = ColumnSortOrder.None Then Continue For
                Dim va = GetListValue(a, s.Column), vb = GetListValue(b, s.Column)
                If s.Column.SortMode = ColumnSortMode.DisplayText Then
                    va = GetDisplayText(a, s.Column, va)
                    vb = GetDisplayText(b, s.Column, vb)
                End If
                Dim values(Math.Max(a, b)) As Object
                values(a) = va
                values(b) = vb
                Dim r = CompareRows(s, values, a, b)
                If r <> 0 Then Return r
            Next
            Return 0
        End Function

        ''' <summary>Creates a visible column for each field of the data source.</summary>
        Public Sub PopulateColumns()
            If _props Is Nothing Then Return
            BeginUpdate()
            Columns.Clear()
            For Each pd As PropertyDescriptor In _props
                If GetType(IList).IsAssignableFrom(pd.PropertyType) AndAlso pd.PropertyType IsNot GetType(Byte()) Then Continue For
                Dim c As New GridColumn With {.FieldName = pd.Name, .Name = "col" & pd.Name}
                Columns.Add(c)
                c.Visible = True
            Next
            EndUpdate()
        End Sub

        Public Sub PopulateColumns(dataSource As Object)
            If GridControl IsNot Nothing AndAlso GridControl.DataSource Is Nothing Then GridControl.DataSource = dataSource
            PopulateColumns()
        End Sub

        Private Function ItemAt(listIndex As Integer) As Object
            If _list Is Nothing OrElse listIndex < 0 OrElse listIndex >= _list.Count Then Return Nothing
            Return _list(listIndex)
        End Function

        Private Function ListIndexOf(rowHandle As Integer) As Integer
            If rowHandle < 0 OrElse rowHandle >= Order.Count Then Return -1
            Return Order(rowHandle)
        End Function

        Private Function GetListValue(listIndex As Integer, column As GridColumn) As Object
            Dim item = ItemAt(listIndex)
            If item Is Nothing OrElse column Is Nothing Then Return Nothing
            If column.IsUnbound Then
                Dim e As New CustomColumnDataEventArgs(column, listIndex, item, Nothing, True)
                RaiseEvent CustomUnboundColumnData(Me, e)
                Return e.Value
            End If
            Dim pd = FindProperty(column.FieldName)
            If pd Is Nothing Then Return Nothing
            Try
                Return pd.GetValue(item)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Sub SetListValue(listIndex As Integer, column As GridColumn, value As Object)
            Dim item = ItemAt(listIndex)
            If item Is Nothing OrElse column Is Nothing Then Return
            If column.IsUnbound Then
                RaiseEvent CustomUnboundColumnData(Me, New CustomColumnDataEventArgs(column, listIndex, item, value, False))
                Return
            End If
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then
                Dim dc = drv.Row.Table.Columns(column.FieldName)
                If dc Is Nothing Then Return
                drv.Row(dc) = If(IsNothingOrEmpty(value, dc.DataType), DBNull.Value, ConvertTo(value, dc.DataType))
                Return
            End If
            Dim pd = FindProperty(column.FieldName)
            If pd Is Nothing OrElse pd.IsReadOnly Then Return
            pd.SetValue(item, ConvertTo(value, pd.PropertyType))
            If _bindingList Is Nothing Then RefreshRowByListIndex(listIndex)
        End Sub

        Private Shared Function IsNothingOrEmpty(value As Object, type As Type) As Boolean
            If value Is Nothing OrElse value Is DBNull.Value Then Return True
            Return type IsNot GetType(String) AndAlso TypeOf value Is String AndAlso CStr(value) = ""
        End Function

        Private Shared Function ConvertTo(value As Object, type As Type) As Object
            If value Is Nothing OrElse value Is DBNull.Value Then Return If(type.IsValueType AndAlso Nullable.GetUnderlyingType(type) Is Nothing, Activator.CreateInstance(type), Nothing)
            Dim target = If(Nullable.GetUnderlyingType(type), type)
            If target.IsInstanceOfType(value) OrElse target Is GetType(Object) Then Return value
            Try
                If target Is GetType(TimeSpan) Then Return TimeSpan.Parse(value.ToString(), CultureInfo.CurrentCulture)
                If target.IsEnum Then Return [Enum].Parse(target, value.ToString())
                Return Convert.ChangeType(value, target, CultureInfo.CurrentCulture)
            Catch ex As Exception
                Dim tc = TypeDescriptor.GetConverter(target)
                If tc IsNot Nothing AndAlso tc.CanConvertFrom(value.GetType()) Then Return tc.ConvertFrom(value)
                Throw
            End Try
        End Function

        ' ---- row handles ----

        Public ReadOnly Property RowCount As Integer
            Get
                Return Order.Count
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return Order.Count
            End Get
        End Property

        ''' <summary>True for a data row and for a group row (handles -1, -2, ...).</summary>
        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return IsDataRow(rowHandle) OrElse GroupIndexOf(rowHandle) >= 0
        End Function

        Public Function IsDataRow(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < Order.Count
        End Function

        Public Function IsNewItemRow(rowHandle As Integer) As Boolean
            Return rowHandle = GridControl.NewItemRowHandle
        End Function

        Public Function GetDataSourceRowIndex(rowHandle As Integer) As Integer
            Return ListIndexOf(rowHandle)
        End Function

        Public Function GetRowHandle(dataSourceRowIndex As Integer) As Integer
            Dim h = Order.IndexOf(dataSourceRowIndex)
            Return If(h < 0, GridControl.InvalidRowHandle, h)
        End Function

        Public Function GetVisibleIndex(rowHandle As Integer) As Integer
            Return If(IsDataRow(rowHandle), rowHandle, -1)
        End Function

        Public Function GetVisibleRowHandle(rowVisibleIndex As Integer) As Integer
            Return If(IsDataRow(rowVisibleIndex), rowVisibleIndex, GridControl.InvalidRowHandle)
        End Function

        ''' <summary>The row object (a DataRowView for a DataTable source).</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            Return ItemAt(ListIndexOf(rowHandle))
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Return TryCast(GetRow(rowHandle), DataRowView)?.Row
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(FocusedRowHandle)
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(FocusedRowHandle)
        End Function

        Public Function GetListSourceRowCellValue(listSourceRowIndex As Integer, fieldName As String) As Object
            Return GetListValue(listSourceRowIndex, ColumnFor(fieldName))
        End Function

        Private Function ColumnFor(fieldName As String) As GridColumn
            Dim c = Columns.ColumnByFieldName(fieldName)
            If c Is Nothing Then c = New GridColumn With {.FieldName = fieldName}
            Return c
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Return GetListValue(ListIndexOf(rowHandle), ColumnFor(fieldName))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Return GetListValue(ListIndexOf(rowHandle), column)
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(FocusedRowHandle, fieldName)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Return GetRowCellDisplayText(rowHandle, ColumnFor(fieldName))
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            Return GetDisplayText(ListIndexOf(rowHandle), column, GetRowCellValue(rowHandle, column))
        End Function

        Public Function GetFocusedRowCellDisplayText(fieldName As String) As String
            Return GetRowCellDisplayText(FocusedRowHandle, fieldName)
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            SetRowCellValue(rowHandle, ColumnFor(fieldName), value)
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            Dim listIndex = ListIndexOf(rowHandle)
            If listIndex < 0 Then Return
            SetListValue(listIndex, column, value)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, column, value))
        End Sub

        Public Sub SetFocusedRowCellValue(fieldName As String, value As Object)
            SetRowCellValue(FocusedRowHandle, fieldName, value)
        End Sub

        Public Sub SetFocusedRowCellValue(column As GridColumn, value As Object)
            SetRowCellValue(FocusedRowHandle, column, value)
        End Sub

        ''' <summary>The text a cell shows: its value through the column's display format, then CustomColumnDisplayText.</summary>
        Friend Function GetDisplayText(listIndex As Integer, column As GridColumn, value As Object) As String
            Dim text As String
            If value Is Nothing OrElse value Is DBNull.Value Then
                text = ""
            ElseIf TypeOf value Is Byte() OrElse TypeOf value Is Image Then
                text = ""
            Else
                text = FormatValue(value, column?.DisplayFormat?.FormatString)
            End If
            Dim e As New CustomColumnDisplayTextEventArgs(column, value, text, listIndex)
            RaiseEvent CustomColumnDisplayText(Me, e)
            Return If(e.DisplayText, "")
        End Function

        Private Shared Function FormatValue(value As Object, format As String) As String
            If String.IsNullOrEmpty(format) OrElse Not TypeOf value Is IFormattable Then Return Convert.ToString(value, CultureInfo.CurrentCulture)
            Try
                If format.Contains("{0") Then Return String.Format(CultureInfo.CurrentCulture, format, value)
                If TypeOf value Is TimeSpan Then
                    format = format.Replace("[d:]", "").Replace("n", "f").Replace(":", "\:").Replace(".", "\.")
                End If
                Return CType(value, IFormattable).ToString(format, CultureInfo.CurrentCulture)
            Catch ex As FormatException
                Return Convert.ToString(value, CultureInfo.CurrentCulture)
            End Try
        End Function

        ' ---- focus and selection ----

        Public Property FocusedRowHandle As Integer
            Get
                Dim g = Grid
                If g Is Nothing OrElse g.CurrentCell Is Nothing Then
                    Return If(g Is Nothing AndAlso IsDataRow(_lastFocusedHandle), _lastFocusedHandle, GridControl.InvalidRowHandle)
                End If
                Return g.CurrentCell.RowIndex
            End Get
            Set(value As Integer)
                Dim g = Grid
                If g Is Nothing Then
                    _lastFocusedHandle = value
                    Return
                End If
                If Not IsDataRow(value) Then
                    Try
                        g.CurrentCell = Nothing
                    Catch ex As Exception
                    End Try
                    Return
                End If
                Dim colIndex = If(g.CurrentCell IsNot Nothing, g.CurrentCell.ColumnIndex, FirstVisibleGridColumn(g))
                If colIndex < 0 Then Return
                Dim locked = _selectionLock > 0
                BeginSelection()
                Try
                    g.CurrentCell = g.Rows(value).Cells(colIndex)
                    If Not locked Then g.ClearSelection()
                    g.Rows(value).Selected = True
                Catch ex As InvalidOperationException
                Finally
                    EndSelection()
                End Try
            End Set
        End Property

        Private Function FirstVisibleGridColumn(g As DataGridView) As Integer
            Dim c = g.Columns.Cast(Of DataGridViewColumn).Where(Function(x) x.Visible AndAlso x.Tag IsNot SelectorColumn).OrderBy(Function(x) x.DisplayIndex).FirstOrDefault()
            Return If(c Is Nothing, -1, c.Index)
        End Function

        Public Property FocusedColumn As GridColumn
            Get
                Dim g = Grid
                If g Is Nothing OrElse g.CurrentCell Is Nothing Then Return _lastFocusedColumn
                Return TryCast(g.Columns(g.CurrentCell.ColumnIndex).Tag, GridColumn)
            End Get
            Set(value As GridColumn)
                Dim g = Grid
                _lastFocusedColumn = value
                If g Is Nothing OrElse value Is Nothing Then Return
                Dim dc = g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Tag Is value)
                If dc Is Nothing Then Return
                Dim r = If(g.CurrentCell IsNot Nothing, g.CurrentCell.RowIndex, If(g.Rows.Count > 0, 0, -1))
                If r < 0 Then Return
                Try
                    g.CurrentCell = g.Rows(r).Cells(dc.Index)
                Catch ex As InvalidOperationException
                End Try
            End Set
        End Property

        Public ReadOnly Property FocusedValue As Object
            Get
                Return GetRowCellValue(FocusedRowHandle, FocusedColumn)
            End Get
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Function GetSelectedRows() As Integer()
            Dim g = Grid
            If g Is Nothing Then Return If(IsDataRow(_lastFocusedHandle), {_lastFocusedHandle}, New Integer() {})
            Dim rows = g.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).Where(Function(i) i >= 0).OrderBy(Function(i) i).ToArray()
            If rows.Length = 0 AndAlso Not OptionsSelection.MultiSelect AndAlso g.CurrentCell IsNot Nothing Then Return {g.CurrentCell.RowIndex}
            Return rows
        End Function

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return GetSelectedRows().Contains(rowHandle)
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            Dim g = Grid
            If g IsNot Nothing AndAlso IsDataRow(rowHandle) Then g.Rows(rowHandle).Selected = True
        End Sub

        Public Sub UnselectRow(rowHandle As Integer)
            Dim g = Grid
            If g IsNot Nothing AndAlso IsDataRow(rowHandle) Then g.Rows(rowHandle).Selected = False
        End Sub

        Public Sub SelectRange(startRowHandle As Integer, endRowHandle As Integer)
            BeginSelection()
            For h = Math.Min(startRowHandle, endRowHandle) To Math.Max(startRowHandle, endRowHandle)
                SelectRow(h)
            Next
            EndSelection()
        End Sub

        Public Sub ClearSelection()
            BeginSelection()
            Grid?.ClearSelection()
            EndSelection()
        End Sub

        Public Overridable Sub SelectAll()
            Dim g = Grid
            If g Is Nothing OrElse Not OptionsSelection.MultiSelect Then Return
            BeginSelection()
            g.SelectAll()
            EndSelection()
        End Sub

        Public Sub BeginSelection()
            _selectionLock += 1
        End Sub

        Public Sub EndSelection()
            If _selectionLock > 0 Then _selectionLock -= 1
            If _selectionLock = 0 AndAlso _selectionChangedWhileLocked Then
                _selectionChangedWhileLocked = False
                OnSelectionChanged()
            End If
        End Sub

        Public Sub MoveFirst()
            If RowCount > 0 Then FocusedRowHandle = 0
        End Sub
        Public Sub MoveLast()
            If RowCount > 0 Then FocusedRowHandle = RowCount - 1
        End Sub
        Public Sub MoveNext()
            If FocusedRowHandle + 1 < RowCount Then FocusedRowHandle += 1
        End Sub
        Public Sub MovePrev()
            If FocusedRowHandle > 0 Then FocusedRowHandle -= 1
        End Sub
        Public Sub MoveBy(delta As Integer)
            If RowCount > 0 Then FocusedRowHandle = Math.Max(0, Math.Min(RowCount - 1, FocusedRowHandle + delta))
        End Sub

        Public Property TopRowIndex As Integer
            Get
                Dim g = Grid
                Return If(g Is Nothing OrElse g.FirstDisplayedScrollingRowIndex < 0, 0, g.FirstDisplayedScrollingRowIndex)
            End Get
            Set(value As Integer)
                Dim g = Grid
                If g IsNot Nothing AndAlso IsDataRow(value) Then
                    Try
                        g.FirstDisplayedScrollingRowIndex = value
                    Catch ex As Exception
                    End Try
                End If
            End Set
        End Property

        Public Sub MakeRowVisible(rowHandle As Integer)
            Dim g = Grid
            If g Is Nothing OrElse Not IsDataRow(rowHandle) OrElse g.Rows(rowHandle).Displayed Then Return
            TopRowIndex = rowHandle
        End Sub

        ' ---- rows: add, delete, refresh ----

        Public Sub AddNewRow()
            If _bindingList Is Nothing OrElse Not _bindingList.AllowNew Then Return
            CloseEditor()
            Dim item = _bindingList.AddNew()
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then drv.EndEdit()
            TryCast(item, IEditableObject)?.EndEdit()
            RefreshData()
            Dim listIndex = _list.IndexOf(item)
            If drv IsNot Nothing Then listIndex = IndexOfDataRow(drv.Row)
            Dim h = Order.IndexOf(listIndex)
            If h >= 0 Then
                FocusedRowHandle = h
                RaiseEvent InitNewRow(Me, New DevExpress.XtraGrid.Views.Grid.InitNewRowEventArgs(h))
            End If
        End Sub

        Private Function IndexOfDataRow(row As DataRow) As Integer
            For i = 0 To _list.Count - 1
                Dim drv = TryCast(_list(i), DataRowView)
                If drv IsNot Nothing AndAlso drv.Row Is row Then Return i
            Next
            Return -1
        End Function

        Public Sub DeleteRow(rowHandle As Integer)
            DeleteItems({GetRow(rowHandle)})
        End Sub

        Public Sub DeleteSelectedRows()
            DeleteItems(GetSelectedRows().Select(Function(h) GetRow(h)).ToArray())
        End Sub

        Private Sub DeleteItems(items As Object())
            BeginUpdate()
            Try
                For Each item In items
                    If item Is Nothing Then Continue For
                    Dim drv = TryCast(item, DataRowView)
                    If drv IsNot Nothing Then
                        drv.Row.Delete()
                    ElseIf _list IsNot Nothing AndAlso Not _list.IsFixedSize AndAlso Not _list.IsReadOnly Then
                        _list.Remove(item)
                    End If
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        ''' <summary>Reads, sorts and shows all rows again, keeping the focused and selected rows where they still are.</summary>
        Public Overrides Sub RefreshData()
            If UpdateLock > 0 OrElse Initializing Then
                _pendingRefresh = True
                Return
            End If
            _pendingRefresh = False
            BuildOrder()
            Dim g = Grid
            If g Is Nothing Then Return
            Try
                FillGrid(g)
            Catch ex As InvalidOperationException
                ' The DataGridView refuses row changes inside some of its own events: show them right after.
                GridControl.BeginInvoke(New MethodInvoker(AddressOf RefreshData))
            End Try
        End Sub

        Public Sub RefreshRow(rowHandle As Integer)
            Dim g = Grid
            If g Is Nothing OrElse Not IsDataRow(rowHandle) OrElse rowHandle >= g.Rows.Count Then Return
            FillRow(g, rowHandle)
        End Sub

        Private Sub RefreshRowByListIndex(listIndex As Integer)
            Dim h = Order.IndexOf(listIndex)
            If h >= 0 Then RefreshRow(h)
        End Sub

        Public Sub RefreshRowCell(rowHandle As Integer, column As GridColumn)
            RefreshRow(rowHandle)
        End Sub

        Public Sub InvalidateRow(rowHandle As Integer)
            Dim g = Grid
            If g IsNot Nothing AndAlso IsDataRow(rowHandle) Then g.InvalidateRow(rowHandle)
        End Sub

        Public Sub InvalidateRows()
            Grid?.Invalidate()
        End Sub

        Public Overrides Sub LayoutChanged()
            _columnsDirty = True
            RefreshData()
        End Sub

        Public Overrides Sub EndUpdate()
            If UpdateLock > 0 Then UpdateLock -= 1
            If UpdateLock = 0 AndAlso Not Initializing Then RefreshData()
        End Sub

        Public Overrides Sub EndInit()
            Initializing = False
            If GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then LayoutChanged()
        End Sub

        Friend Sub ColumnsChanged()
            _columnsDirty = True
            If UpdateLock = 0 AndAlso Not Initializing Then RefreshData()
        End Sub

        Friend Sub ColumnChanged(column As GridColumn, layout As Boolean)
            If layout Then
                ColumnsChanged()
                Return
            End If
            Dim g = Grid
            If g Is Nothing OrElse _columnsDirty Then Return
            For Each dc As DataGridViewColumn In g.Columns
                If dc.Tag Is column Then ApplyColumn(dc, column)
            Next
        End Sub

        Friend Sub SetColumnSortOrder(column As GridColumn, order As ColumnSortOrder)
            SortInfo.SetSilently(column, order, True)
            column.SortIndex = SortInfo.Count - 1
            SortChanged()
        End Sub

        Friend Sub SortChanged()
            If UpdateLock = 0 AndAlso Not Initializing Then RefreshData() Else _pendingRefresh = True
            RaiseEvent EndSorting(Me, EventArgs.Empty)
        End Sub

        Public Sub ClearSorting()
            SortInfo.Clear()
        End Sub

        Public ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Cast(Of GridColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            End Get
        End Property

        ''' <summary>Shows a column at a place among the visible columns (hides it for a negative place) and renumbers them.</summary>
        Friend Sub PlaceColumn(column As GridColumn, index As Integer)
            Dim shown = VisibleColumns.Where(Function(c) c IsNot column).ToList()
            If index >= 0 Then shown.Insert(Math.Min(index, shown.Count), column) Else column.SetPlace(False, -1)
            For i = 0 To shown.Count - 1
                shown(i).SetPlace(True, i)
            Next
            ColumnsChanged()
        End Sub

        ' ---- sorting ----

        Private Sub BuildOrder()
            Dim n = If(_list Is Nothing, 0, _list.Count)
            Dim all = Enumerable.Range(0, n)
            If FindFilterText <> "" Then all = all.Where(AddressOf MatchesFind).ToList()
            ' Grouped columns sort first (so each group's rows are together), then the sort columns.
            Dim grouped = GroupedColumns()
            Dim sorts = grouped.Select(Function(c) New GridColumnSortInfo(c, If(c.SortOrder = ColumnSortOrder.None, ColumnSortOrder.Ascending, c.SortOrder))).ToList()
            sorts.AddRange(SortInfo.Cast(Of GridColumnSortInfo).Where(Function(s) s.Column IsNot Nothing AndAlso s.SortOrder <> ColumnSortOrder.None AndAlso Columns.Contains(s.Column) AndAlso Not grouped.Contains(s.Column)))
            If sorts.Count = 0 Then
                Order = all.ToList()
                BuildGroups(grouped)
                Return
            End If
            Dim cache As New Dictionary(Of GridColumn, Object())
            For Each s In sorts
                Dim values(n - 1) As Object
                For i = 0 To n - 1
                    Dim v = GetListValue(i, s.Column)
                    values(i) = If(s.Column.SortMode = ColumnSortMode.DisplayText, GetDisplayText(i, s.Column, v), v)
                Next
                cache(s.Column) = values
            Next
            Order = all.OrderBy(Function(i) i, Comparer(Of Integer).Create(
                Function(a, b)
                    For Each s In sorts
                        Dim r = CompareRows(s, cache(s.Column), a, b)
                        If r <> 0 Then Return r
                    Next
                    Return 0
                End Function)).ToList()
            BuildGroups(grouped)
        End Sub

        ' ---- groups: rows with the same value in the (first) grouped column; group row handles are -1, -2, … ----

        Friend GroupStarts As New List(Of Integer)
        Friend GroupKeys As New List(Of Object)

        Friend Function GroupedColumns() As List(Of GridColumn)
            Return Columns.Cast(Of GridColumn).Where(Function(c) c.GroupIndex >= 0).OrderBy(Function(c) c.GroupIndex).ToList()
        End Function

        Private Sub BuildGroups(grouped As List(Of GridColumn))
            GroupStarts.Clear()
            GroupKeys.Clear()
            If grouped.Count = 0 Then Return
            Dim last As Object = Nothing
            For h = 0 To Order.Count - 1
                Dim key = GetListValue(Order(h), grouped(0))
                If h = 0 OrElse Not Equals(key, last) Then
                    GroupStarts.Add(h)
                    GroupKeys.Add(key)
                    last = key
                End If
            Next
        End Sub

        Friend Function GroupIndexOf(groupRowHandle As Integer) As Integer
            Dim k = -groupRowHandle - 1
            Return If(groupRowHandle < 0 AndAlso k < GroupStarts.Count, k, -1)
        End Function

        Friend Function GroupSize(k As Integer) As Integer
            Return If(k + 1 < GroupStarts.Count, GroupStarts(k + 1), Order.Count) - GroupStarts(k)
        End Function

        Friend Function GroupOfRow(rowHandle As Integer) As Integer
            If Not IsDataRow(rowHandle) OrElse GroupStarts.Count = 0 Then Return -1
            Dim k = GroupStarts.BinarySearch(rowHandle)
            Return If(k >= 0, k, (Not k) - 1)
        End Function

        Private Function CompareRows(s As GridColumnSortInfo, values As Object(), a As Integer, b As Integer) As Integer
            Dim r As Integer
            Dim handled = False
            If s.Column.SortMode = ColumnSortMode.Custom Then
                Dim e As New CustomColumnSortEventArgs(s.Column, values(a), values(b), a, b, s.SortOrder)
                RaiseEvent CustomColumnSort(Me, e)
                handled = e.Handled
                r = e.Result
            End If
            If Not handled Then r = CompareValues(values(a), values(b))
            Return If(s.SortOrder = ColumnSortOrder.Descending, -r, r)
        End Function

        Private Shared Function CompareValues(x As Object, y As Object) As Integer
            Dim xNull = x Is Nothing OrElse x Is DBNull.Value
            Dim yNull = y Is Nothing OrElse y Is DBNull.Value
            If xNull OrElse yNull Then Return If(xNull, 0, 1) - If(yNull, 0, 1)
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return CType(x, IComparable).CompareTo(y)
            If IsNumeric(x) AndAlso IsNumeric(y) AndAlso Not TypeOf x Is String AndAlso Not TypeOf y Is String Then Return Convert.ToDouble(x).CompareTo(Convert.ToDouble(y))
            Return String.Compare(Convert.ToString(x), Convert.ToString(y), StringComparison.CurrentCultureIgnoreCase)
        End Function

        ' ---- the DataGridView ----

        ''' <summary>Called by the GridControl when this view becomes its main view.</summary>
        Friend Overridable Sub Attach(g As DataGridView)
            _columnsDirty = True
        End Sub

        Private Sub BuildGridColumns(g As DataGridView)
            g.Columns.Clear()
            Dim shown = VisibleColumns
            If ShowsSelector() Then shown.Insert(0, SelectorColumn)
            For Each c In shown
                Dim dc As DataGridViewColumn
                Dim t = c.ColumnType
                Dim t0 = If(Nullable.GetUnderlyingType(t), t)
                If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit OrElse (c.ColumnEdit Is Nothing AndAlso t0 Is GetType(Boolean)) Then
                    dc = New DataGridViewCheckBoxColumn With {.ThreeState = False}
                ElseIf GetType(Image).IsAssignableFrom(t0) Then
                    dc = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
                Else
                    dc = New DataGridViewTextBoxColumn
                End If
                dc.Tag = c
                dc.Name = c.FieldName
                dc.SortMode = DataGridViewColumnSortMode.Programmatic
                If t0 IsNot GetType(Object) AndAlso Not TypeOf dc Is DataGridViewImageColumn Then dc.ValueType = t0
                ApplyColumn(dc, c)
                g.Columns.Add(dc)
            Next
            _columnsDirty = False
        End Sub

        Friend Overridable Sub ApplyColumn(dc As DataGridViewColumn, c As GridColumn)
            dc.HeaderText = c.GetCaption()
            Dim minWidth = If(c.MinWidth > 0 AndAlso c.MinWidth < 65536, Math.Max(2, c.MinWidth), 5)
            dc.MinimumWidth = Math.Min(minWidth, Math.Max(c.Width, 2))
            dc.Width = Math.Max(c.Width, dc.MinimumWidth)
            dc.FillWeight = Math.Max(c.Width, 1)
            dc.Resizable = If(c.OptionsColumn.AllowSize AndAlso Not c.OptionsColumn.FixedWidth, DataGridViewTriState.True, DataGridViewTriState.False)
            dc.ReadOnly = True
            dc.ToolTipText = c.ToolTip
            Select Case c.AppearanceCell.TextOptions.HAlignment
                Case HorzAlignment.Center : dc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case HorzAlignment.Far : dc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case HorzAlignment.Near : dc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End Select
            Select Case c.AppearanceHeader.TextOptions.HAlignment
                Case HorzAlignment.Center : dc.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case HorzAlignment.Far : dc.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                Case HorzAlignment.Near : dc.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            End Select
            Dim s = c.SortOrder
            dc.HeaderCell.SortGlyphDirection = If(s = ColumnSortOrder.Ascending, SortOrder.Ascending, If(s = ColumnSortOrder.Descending, SortOrder.Descending, SortOrder.None))
        End Sub

        Friend Function IsColumnReadOnly(c As GridColumn) As Boolean
            Return OptionsBehavior.ReadOnly OrElse Not OptionsBehavior.Editable OrElse c.OptionsColumn.ReadOnly OrElse Not c.OptionsColumn.AllowEdit
        End Function

        Protected Overridable Sub ApplyViewOptions(g As DataGridView)
            g.MultiSelect = OptionsSelection.MultiSelect
            g.EditMode = DataGridViewEditMode.EditProgrammatically
        End Sub

        Private Sub FillGrid(g As DataGridView)
            Dim prevHandle = FocusedRowHandle
            Dim prevItem = GetRowBefore(prevHandle)
            Dim prevColumn = If(g.CurrentCell Is Nothing, Nothing, TryCast(g.Columns(g.CurrentCell.ColumnIndex).Tag, GridColumn))
            Dim prevSelected = New HashSet(Of Object)(GetSelectedRows().Select(Function(h) ItemKey(GetRowBefore(h))).Where(Function(o) o IsNot Nothing))
            If _editor IsNot Nothing AndAlso Not _posting Then CloseEditor()
            _filling = True
            Try
                ApplyViewOptions(g)
                g.Rows.Clear()
                Dim hasSelector = g.Columns.Count > 0 AndAlso g.Columns(0).Tag Is SelectorColumn
                If _columnsDirty OrElse hasSelector <> ShowsSelector() Then BuildGridColumns(g)
                For Each dc As DataGridViewColumn In g.Columns
                    ApplyColumn(dc, CType(dc.Tag, GridColumn))
                Next
                _pendingAppend = False
                If g.Columns.Count > 0 AndAlso Order.Count > 0 Then
                    g.Rows.AddRange(Enumerable.Range(0, Order.Count).Select(Function(h) NewGridRow(g, h)).ToArray())
                    For h = 0 To Order.Count - 1
                        RaiseEvent RowLoaded(Me, New RowEventArgs(h))
                    Next
                End If
                _shownItems = Order.Select(Function(i) ItemKey(ItemAt(i))).ToList()
                ' Keep focus on the same data row (or the same position) and the selection on the same rows.
                g.ClearSelection()
                Dim newHandle = -1
                If prevItem IsNot Nothing Then newHandle = _shownItems.IndexOf(prevItem)
                If newHandle < 0 AndAlso prevHandle >= 0 Then newHandle = Math.Min(prevHandle, Order.Count - 1)
                If newHandle < 0 AndAlso IsDataRow(_lastFocusedHandle) Then newHandle = _lastFocusedHandle
                If newHandle < 0 AndAlso Order.Count > 0 Then newHandle = 0
                Dim col = FirstVisibleGridColumn(g)
                Dim keep = g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(dc) prevColumn IsNot Nothing AndAlso dc.Tag Is prevColumn)
                If keep IsNot Nothing Then col = keep.Index
                If newHandle >= 0 AndAlso col >= 0 Then
                    g.CurrentCell = g.Rows(newHandle).Cells(col)
                Else
                    g.CurrentCell = Nothing
                End If
                g.ClearSelection()
                For h = 0 To _shownItems.Count - 1
                    If prevSelected.Contains(_shownItems(h)) Then g.Rows(h).Selected = True
                Next
                If newHandle >= 0 AndAlso g.SelectedRows.Count = 0 Then g.Rows(newHandle).Selected = True
            Finally
                _filling = False
            End Try
            SyncSelector(g)
            CheckFocusChanged()
            If Not _isDetail AndAlso GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then GridControl.UpdateDetail()
        End Sub

        Private _shownItems As New List(Of Object)

        ''' <summary>The item that was shown at this handle before the rows changed.</summary>
        Private Function GetRowBefore(h As Integer) As Object
            If h < 0 OrElse h >= _shownItems.Count Then Return Nothing
            Return _shownItems(h)
        End Function

        Private Shared Function ItemKey(item As Object) As Object
            Dim drv = TryCast(item, DataRowView)
            Return If(drv IsNot Nothing, drv.Row, item)
        End Function

        Private Function RowValues(g As DataGridView, h As Integer) As Object()
            Dim listIndex = Order(h)
            Dim values(g.Columns.Count - 1) As Object
            For i = 0 To g.Columns.Count - 1
                Dim c = CType(g.Columns(i).Tag, GridColumn)
                Dim v = If(c Is SelectorColumn, False, GetListValue(listIndex, c))
                If TypeOf g.Columns(i) Is DataGridViewCheckBoxColumn Then
                    v = If(v Is Nothing OrElse v Is DBNull.Value, False, CBool(v))
                ElseIf TypeOf g.Columns(i) Is DataGridViewImageColumn AndAlso Not TypeOf v Is Image Then
                    v = Nothing
                End If
                values(i) = v
            Next
            Return values
        End Function

        Private Sub FillRow(g As DataGridView, h As Integer)
            Dim values = RowValues(g, h)
            Dim wasFilling = _filling
            _filling = True
            Try
                For i = 0 To values.Length - 1
                    Dim cell = g.Rows(h).Cells(i)
                    If cell.IsInEditMode Then Continue For
                    If Not Equals(cell.Value, values(i)) Then cell.Value = values(i)
                Next
            Finally
                _filling = wasFilling
            End Try
            g.InvalidateRow(h)
        End Sub

        ''' <summary>Shows rows added to the end of the list; they are put in the grid together when the grid is next used.</summary>
        Private Sub AppendGridRow(h As Integer)
            If GridControl Is Nothing OrElse GridControl.MainView IsNot Me OrElse _columnsDirty Then
                RefreshData()
                Return
            End If
            _pendingAppend = True
            If Not _flushQueued AndAlso GridControl.IsHandleCreated Then
                _flushQueued = True
                GridControl.BeginInvoke(New MethodInvoker(Sub()
                                                              _flushQueued = False
                                                              Dim g = Grid
                                                          End Sub))
            End If
        End Sub

        Private Function NewGridRow(g As DataGridView, h As Integer) As DataGridViewRow
            Dim r As New DataGridViewRow
            r.CreateCells(g, RowValues(g, h))
            r.Height = g.RowTemplate.Height
            Return r
        End Function

        Private Sub FlushAppended(g As DataGridView)
            _pendingAppend = False
            Dim first = g.Rows.Count
            If first >= Order.Count OrElse g.Columns.Count = 0 Then Return
            _filling = True
            Try
                g.Rows.AddRange(Enumerable.Range(first, Order.Count - first).Select(Function(h) NewGridRow(g, h)).ToArray())
                For h = first To Order.Count - 1
                    _shownItems.Add(ItemKey(ItemAt(Order(h))))
                    RaiseEvent RowLoaded(Me, New RowEventArgs(h))
                Next
                If g.CurrentCell Is Nothing Then g.CurrentCell = g.Rows(0).Cells(FirstVisibleGridColumn(g))
            Catch ex As InvalidOperationException
                GridControl.BeginInvoke(New MethodInvoker(AddressOf RefreshData))
            Finally
                _filling = False
            End Try
            CheckFocusChanged()
        End Sub

        ' ---- DataGridView events, handed on as the view's events ----

        ''' <summary>Stops reporting focus/selection changes and returns the focused and selected rows, for RestoreFocusAndSelection.</summary>
        Friend Function KeepFocusAndSelection() As Integer()
            Dim kept = {_lastFocusedHandle}.Concat(GetSelectedRows()).ToArray()
            _filling = True
            Return kept
        End Function

        Friend Sub RestoreFocusAndSelection(kept As Integer())
            Dim g = Grid
            Try
                If g Is Nothing Then Return
                Dim col = FirstVisibleGridColumn(g)
                If IsDataRow(kept(0)) AndAlso col >= 0 AndAlso kept(0) < g.Rows.Count Then g.CurrentCell = g.Rows(kept(0)).Cells(col)
                g.ClearSelection()
                For Each h In kept.Skip(1)
                    If h >= 0 AndAlso h < g.Rows.Count Then g.Rows(h).Selected = True
                Next
            Catch ex As InvalidOperationException
            Finally
                _filling = False
            End Try
        End Sub

        Friend Sub OnGridCurrentCellChanged()
            If _filling Then Return
            CheckFocusChanged()
        End Sub

        Private Sub CheckFocusChanged()
            Dim g = Grid
            If g Is Nothing Then Return
            Dim h = If(g.CurrentCell Is Nothing, GridControl.InvalidRowHandle, g.CurrentCell.RowIndex)
            Dim col = If(g.CurrentCell Is Nothing, Nothing, TryCast(g.Columns(g.CurrentCell.ColumnIndex).Tag, GridColumn))
            If h <> _lastFocusedHandle Then
                Dim prev = _lastFocusedHandle
                _lastFocusedHandle = h
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, h))
                If Not _isDetail AndAlso GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then GridControl.UpdateDetail()
            End If
            If col IsNot Nothing AndAlso col IsNot _lastFocusedColumn Then
                Dim prevCol = _lastFocusedColumn
                _lastFocusedColumn = col
                RaiseEvent FocusedColumnChanged(Me, New FocusedColumnChangedEventArgs(prevCol, col))
            End If
        End Sub

        Friend Sub OnGridSelectionChanged()
            If _filling Then Return
            If _selectionLock > 0 Then
                _selectionChangedWhileLocked = True
                Return
            End If
            OnSelectionChanged()
        End Sub

        Private _lastSelection As String = ""

        ''' <summary>Raises SelectionChanged once for each change of the selected rows (the grid reports a click in several steps).</summary>
        Private Sub OnSelectionChanged()
            Dim now = String.Join(",", GetSelectedRows())
            If now = _lastSelection Then Return
            _lastSelection = now
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(CollectionChangeAction.Refresh, GridControl.InvalidRowHandle))
        End Sub

        Friend Sub OnGridCellFormatting(g As DataGridView, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= Order.Count Then Return
            Dim col = TryCast(g.Columns(e.ColumnIndex).Tag, GridColumn)
            If col Is Nothing Then Return
            If col Is SelectorColumn Then Return
            If TypeOf g.Columns(e.ColumnIndex) Is DataGridViewTextBoxColumn Then
                e.Value = GetDisplayText(Order(e.RowIndex), col, e.Value)
                e.FormattingApplied = True
            End If
            StyleCell(e.RowIndex, col, g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, e.CellStyle)
        End Sub

        Protected Overridable Sub StyleCell(rowHandle As Integer, column As GridColumn, value As Object, style As DataGridViewCellStyle)
        End Sub

        Friend Sub OnGridCellPainting(g As DataGridView, e As DataGridViewCellPaintingEventArgs)
            If CustomDrawCellEvent Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= Order.Count Then Return
            Dim col = TryCast(g.Columns(e.ColumnIndex).Tag, GridColumn)
            If col Is Nothing Then Return
            Dim value = g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Dim args As New RowCellCustomDrawEventArgs(e.Graphics, e.CellBounds, New AppearanceObject, e.RowIndex, col, value,
                                                       Convert.ToString(e.FormattedValue), Sub() e.Paint(e.ClipBounds, DataGridViewPaintParts.All))
            RaiseEvent CustomDrawCell(Me, args)
            If args.Handled OrElse args.DefaultDrawn Then e.Handled = True
        End Sub

        Friend Sub OnGridCellValueChanged(g As DataGridView, e As DataGridViewCellEventArgs)
            If _filling OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= Order.Count Then Return
            Dim col = TryCast(g.Columns(e.ColumnIndex).Tag, GridColumn)
            If col Is Nothing Then Return
            Dim value = g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(e.RowIndex, col, value))
            Try
                _filling = True
                SetListValue(Order(e.RowIndex), col, value)
            Catch ex As Exception
                _filling = False
                MessageBox.Show(ex.Message, "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FillRow(g, e.RowIndex)
                Return
            Finally
                _filling = False
            End Try
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(e.RowIndex, col, value))
            If e.RowIndex < g.Rows.Count Then FillRow(g, e.RowIndex)
        End Sub

        Friend Sub OnGridColumnHeaderClick(g As DataGridView, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Left OrElse e.ColumnIndex < 0 OrElse Not AllowSortByUser() Then Return
            Dim col = TryCast(g.Columns(e.ColumnIndex).Tag, GridColumn)
            If col Is Nothing OrElse col.OptionsColumn.AllowSort = DefaultBoolean.False Then Return
            Dim newOrder = If(col.SortOrder = ColumnSortOrder.Ascending, ColumnSortOrder.Descending, ColumnSortOrder.Ascending)
            SortInfo.SetSilently(col, newOrder, (Control.ModifierKeys And Keys.Shift) = Keys.Shift)
            SortChanged()
        End Sub

        Protected Overridable Function AllowSortByUser() As Boolean
            Return True
        End Function

        ' ---- editor: a repository item's editor placed over the cell ----

        Private _editor As DevExpress.XtraEditors.BaseEdit
        Private _editRow As Integer
        Private _editColumn As GridColumn
        Private _editOriginal As Object
        Private _defaultTextItem As RepositoryItem
        Private _posting As Boolean

        ''' <summary>The editor open in a cell (Nothing when none is open).</summary>
        Public ReadOnly Property ActiveEditor As DevExpress.XtraEditors.BaseEdit
            Get
                Return _editor
            End Get
        End Property

        Public ReadOnly Property IsEditing As Boolean
            Get
                Return _editor IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property EditingValue As Object
            Get
                Return _editor?.EditValue
            End Get
        End Property

        Friend Function IsCheckColumn(c As GridColumn) As Boolean
            Dim t = If(Nullable.GetUnderlyingType(c.ColumnType), c.ColumnType)
            Return TypeOf c.ColumnEdit Is RepositoryItemCheckEdit OrElse (c.ColumnEdit Is Nothing AndAlso t Is GetType(Boolean))
        End Function

        ''' <summary>Opens the focused cell's editor (its column's repository item, else a text editor).</summary>
        Public Sub ShowEditor()
            ShowEditorCore(Nothing)
        End Sub

        Friend Sub ShowEditorCore(typed As String)
            Dim g = Grid
            If g Is Nothing OrElse g.CurrentCell Is Nothing OrElse _editor IsNot Nothing Then Return
            Dim h = g.CurrentCell.RowIndex
            Dim c = TryCast(g.Columns(g.CurrentCell.ColumnIndex).Tag, GridColumn)
            If c Is Nothing OrElse Not IsDataRow(h) OrElse IsColumnReadOnly(c) OrElse IsCheckColumn(c) Then Return
            Dim ce As New CancelEventArgs
            RaiseEvent ShowingEditor(Me, ce)
            If ce.Cancel Then Return
            If c.ColumnEdit Is Nothing AndAlso _defaultTextItem Is Nothing Then _defaultTextItem = New RepositoryItemTextEdit
            Dim ed = If(c.ColumnEdit, _defaultTextItem).CreateInplaceEditor()
            _editRow = h
            _editColumn = c
            _editOriginal = GetListValue(Order(h), c)
            ed.EditValue = If(_editOriginal Is DBNull.Value, Nothing, _editOriginal)
            ed.IsModified = False
            ed.Bounds = g.GetCellDisplayRectangle(g.CurrentCell.ColumnIndex, h, False)
            ed.Font = g.DefaultCellStyle.Font
            _editor = ed
            g.Controls.Add(ed)
            ed.BringToFront()
            AddHandler ed.KeyDown, AddressOf Editor_KeyDown
            AddHandler ed.KeyPress, AddressOf Editor_KeyPress
            Dim inner = If(ed.Controls.Count > 0, ed.Controls(0), CType(ed, Control))
            AddHandler inner.LostFocus, AddressOf Editor_LostFocus
            inner.Focus()
            Dim tb = TryCast(inner, TextBoxBase)
            If typed IsNot Nothing AndAlso tb IsNot Nothing Then
                tb.Text = typed
                tb.SelectionStart = tb.TextLength
            ElseIf tb IsNot Nothing Then
                tb.SelectAll()
            End If
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            GridControl?.EditorKeyDowned(e)
            If e.Handled Then Return
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.Handled = True
                    CloseEditor()
                    Grid?.Focus()
                Case Keys.Escape
                    e.Handled = True
                    HideEditor()
                    Grid?.Focus()
            End Select
        End Sub

        Private Sub Editor_KeyPress(sender As Object, e As KeyPressEventArgs)
            GridControl?.EditorKeyPressed(Me, e)
            If e.KeyChar = ChrW(13) OrElse e.KeyChar = ChrW(27) OrElse e.KeyChar = ChrW(9) Then e.Handled = True
        End Sub

        Private Sub Editor_LostFocus(sender As Object, e As EventArgs)
            ' A drop-down of the editor takes the focus for a moment: close only when the focus has gone elsewhere.
            Dim ed = _editor
            If ed Is Nothing OrElse GridControl Is Nothing Then Return
            GridControl.BeginInvoke(New MethodInvoker(Sub()
                                                          If _editor Is ed AndAlso Not ed.ContainsFocus AndAlso Form.ActiveForm Is ed.FindForm() Then CloseEditor()
                                                      End Sub))
        End Sub

        ''' <summary>Writes the editor's value to the cell, keeping the editor open.</summary>
        Public Function PostEditor() As Boolean
            If _editor Is Nothing OrElse _posting Then Return True
            Dim value = _editor.EditValue
            If Equals(value, _editOriginal) OrElse (value Is Nothing AndAlso _editOriginal Is DBNull.Value) Then Return True
            If Not IsDataRow(_editRow) Then Return False
            Dim listIndex = Order(_editRow)
            _posting = True
            Try
                RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(_editRow, _editColumn, value))
                Try
                    SetListValue(listIndex, _editColumn, value)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End Try
                _editOriginal = value
                ' The row may have moved when the rows are sorted by the edited column.
                Dim h = Order.IndexOf(listIndex)
                RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(h, _editColumn, value))
                RefreshRow(h)
            Finally
                _posting = False
            End Try
            Return True
        End Function

        ''' <summary>Writes the editor's value to the cell and closes the editor.</summary>
        Public Sub CloseEditor()
            If _editor Is Nothing OrElse _posting Then Return
            PostEditor()
            HideEditor()
        End Sub

        ''' <summary>Closes the editor without writing its value.</summary>
        Public Sub HideEditor()
            Dim ed = _editor
            If ed Is Nothing OrElse _posting Then Return
            _editor = Nothing
            RemoveHandler ed.KeyDown, AddressOf Editor_KeyDown
            RemoveHandler ed.KeyPress, AddressOf Editor_KeyPress
            ed.Parent?.Controls.Remove(ed)
            ed.Dispose()
            RaiseEvent HiddenEditor(Me, EventArgs.Empty)
        End Sub

        Public Function UpdateCurrentRow() As Boolean
            CloseEditor()
            Return True
        End Function

        Public Function ValidateEditor() As Boolean
            Return PostEditor()
        End Function

        ''' <summary>A click on a check box cell flips its value.</summary>
        Friend Sub ToggleCheck(rowHandle As Integer, column As GridColumn)
            If Not IsDataRow(rowHandle) OrElse column Is Nothing OrElse IsColumnReadOnly(column) Then Return
            Dim ce As New CancelEventArgs
            RaiseEvent ShowingEditor(Me, ce)
            If ce.Cancel Then Return
            Dim v = GetListValue(Order(rowHandle), column)
            Dim newValue = Not (v IsNot Nothing AndAlso v IsNot DBNull.Value AndAlso CBool(v))
            RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(rowHandle, column, newValue))
            SetListValue(Order(rowHandle), column, newValue)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, column, newValue))
            RefreshRow(rowHandle)
        End Sub

        ' ---- export ----

        Friend Overrides Function GetExportTable() As List(Of String())
            Dim cols = VisibleColumns
            Dim table As New List(Of String()) From {cols.Select(Function(c) c.GetCaption()).ToArray()}
            For h = 0 To Order.Count - 1
                Dim listIndex = Order(h)
                table.Add(cols.Select(Function(c) GetDisplayText(listIndex, c, GetListValue(listIndex, c))).ToArray())
            Next
            Return table
        End Function

        Public Overrides Sub SaveLayoutToXml(xmlFile As String)
            Dim doc = New XElement("GridLayout",
                Columns.Cast(Of GridColumn).Select(Function(c) New XElement("Column",
                    New XAttribute("FieldName", c.FieldName), New XAttribute("VisibleIndex", c.VisibleIndex),
                    New XAttribute("Width", c.Width), New XAttribute("SortOrder", CInt(c.SortOrder)))))
            doc.Save(xmlFile)
        End Sub

        Public Overrides Sub RestoreLayoutFromXml(xmlFile As String)
            If Not File.Exists(xmlFile) Then Return
            BeginUpdate()
            Try
                For Each x In XElement.Load(xmlFile).Elements("Column")
                    Dim c = Columns.ColumnByFieldName(CStr(x.Attribute("FieldName")))
                    If c Is Nothing Then Continue For
                    c.VisibleIndex = CInt(x.Attribute("VisibleIndex"))
                    c.Width = CInt(x.Attribute("Width"))
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        ''' <summary>Sets the width of a column to fit its caption and the text of its cells.</summary>
        Friend Sub BestFitColumn(c As GridColumn)
            c.Width = CalcColumnBestWidth(c)
        End Sub

        Public Function CalcColumnBestWidth(c As GridColumn) As Integer
            Dim font = If(GridControl?.Font, Control.DefaultFont)
            Dim w = TextRenderer.MeasureText(c.GetCaption(), font).Width + 24
            For h = 0 To Math.Min(Order.Count, 1000) - 1
                Dim text = GetDisplayText(Order(h), c, GetListValue(Order(h), c))
                w = Math.Max(w, TextRenderer.MeasureText(text, font).Width + 12)
            Next
            Return w
        End Function
    End Class
End Namespace
