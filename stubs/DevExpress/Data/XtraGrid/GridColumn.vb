' Stand-in for the DevExpress WinForms controls (not served by any registry): grid columns, kept as plain
' settings that GridView turns into DataGridView columns. Only the members 002_TaggingApp and 004_PriraVan use.
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid
    Public Enum ColumnSortMode
        [Default]
        Value
        DisplayText
        Custom
    End Enum
End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Enum FilterPopupMode
        [Default]
        List
        CheckedList
        [Date]
        DateSmart
        DateAlt
        Excel
    End Enum

    Public Enum ColumnFilterPopupMode
        [Default]
        Classic
        Excel
    End Enum

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowFocus As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowGroup As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowMove As Boolean = True
        Public Property FixedWidth As Boolean
        Public Property ShowCaption As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property AllowShowHide As Boolean = True
        Public Property TabStop As Boolean = True
    End Class

    Public Class OptionsColumnFilter
        Public Property FilterPopupMode As FilterPopupMode = FilterPopupMode.Default
        Public Property AllowFilter As Boolean = True
        Public Property AllowAutoFilter As Boolean = True
    End Class

    ''' <summary>One column of a grid view: the field it shows and how.</summary>
    Public Class GridColumn
        Inherits Component

        Private _visible As Boolean = False
        Private _visibleIndex As Integer = -1
        Private _caption As String = ""
        Private _fieldName As String = ""
        Private _width As Integer = 75
        Private _sortOrder As ColumnSortOrder = ColumnSortOrder.None
        Friend View As ColumnView

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, "")
                Changed(True)
            End Set
        End Property
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                Changed(False)
            End Set
        End Property
        ''' <summary>The caption shown in the header: Caption, or the field name split into words when there is none.</summary>
        Public Function GetCaption() As String
            If _caption <> "" Then Return _caption
            Return System.Text.RegularExpressions.Regex.Replace(_fieldName, "(?<=[a-z])(?=[A-Z])", " ")
        End Function
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                If View Is Nothing Then
                    _visible = value
                    If Not value Then _visibleIndex = -1
                    Return
                End If
                View.PlaceColumn(Me, If(value, Integer.MaxValue, -1))
            End Set
        End Property
        ''' <summary>The column's place among the visible columns (-1 when hidden); setting it moves the others along.</summary>
        Public Property VisibleIndex As Integer
            Get
                Return If(_visible, _visibleIndex, -1)
            End Get
            Set(value As Integer)
                If View Is Nothing Then
                    _visibleIndex = value
                    _visible = value >= 0
                    Return
                End If
                View.PlaceColumn(Me, value)
            End Set
        End Property

        Friend Sub SetPlace(visible As Boolean, index As Integer)
            _visible = visible
            _visibleIndex = If(visible, index, -1)
        End Sub

        Friend ReadOnly Property RequestedIndex As Integer
            Get
                Return If(_visibleIndex < 0, Integer.MaxValue, _visibleIndex)
            End Get
        End Property
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Changed(False)
            End Set
        End Property
        Public Property MinWidth As Integer = 20
        Public Property MaxWidth As Integer
        Public Property SortOrder As ColumnSortOrder
            Get
                If View Is Nothing Then Return _sortOrder
                For Each s As GridColumnSortInfo In View.SortInfo
                    If s.Column Is Me Then Return s.SortOrder
                Next
                Return ColumnSortOrder.None
            End Get
            Set(value As ColumnSortOrder)
                _sortOrder = value
                If View IsNot Nothing Then View.SetColumnSortOrder(Me, value)
            End Set
        End Property
        Public Property SortIndex As Integer = -1
        Public Property SortMode As ColumnSortMode = ColumnSortMode.Default
        Private _groupIndex As Integer = -1
        ''' <summary>The column's place among the grouped columns (-1: not grouped); rows are kept together by its value.</summary>
        Public Property GroupIndex As Integer
            Get
                Return _groupIndex
            End Get
            Set(value As Integer)
                If _groupIndex = value Then Return
                _groupIndex = value
                View?.SortChanged()
            End Set
        End Property
        Public Property UnboundDataType As Type
        Public Property UnboundExpression As String = ""
        Public Property ToolTip As String = ""
        Public Property ColumnEdit As RepositoryItem
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public Property [ReadOnly] As Boolean
            Get
                Return OptionsColumn.ReadOnly
            End Get
            Set(value As Boolean)
                OptionsColumn.ReadOnly = value
            End Set
        End Property
        ''' <summary>The type of the column's values (from the data source, or the unbound type).</summary>
        Public ReadOnly Property ColumnType As Type
            Get
                If UnboundDataType IsNot Nothing Then Return UnboundDataType
                If View IsNot Nothing Then
                    Dim pd = View.FindProperty(_fieldName)
                    If pd IsNot Nothing Then Return pd.PropertyType
                End If
                Return GetType(Object)
            End Get
        End Property
        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(View Is Nothing, -1, View.Columns.IndexOf(Me))
            End Get
        End Property
        Friend ReadOnly Property InitialSortOrder As ColumnSortOrder
            Get
                Return _sortOrder
            End Get
        End Property

        Friend ReadOnly Property IsUnbound As Boolean
            Get
                Return UnboundDataType IsNot Nothing AndAlso UnboundDataType IsNot GetType(Void)
            End Get
        End Property

        Public Sub New()
        End Sub

        Friend Sub SetWidthSilently(value As Integer)
            _width = value
        End Sub

        ''' <summary>Groups the view by this column (kept as the group index; rows are not grouped on screen).</summary>
        Public Sub Group()
            GroupIndex = 0
        End Sub

        Public Sub UnGroup()
            GroupIndex = -1
        End Sub

        Public Sub BestFit()
            If View IsNot Nothing Then View.BestFitColumn(Me)
        End Sub

        Private Sub Changed(layout As Boolean)
            If View IsNot Nothing Then View.ColumnChanged(Me, layout)
        End Sub

        Public Overrides Function ToString() As String
            Return GetCaption
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits CollectionBase
        Implements IEnumerable(Of GridColumn)

        Private ReadOnly _view As ColumnView

        Public Sub New(view As ColumnView)
            _view = view
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As GridColumn
            Get
                Return CType(List(index), GridColumn)
            End Get
        End Property

        ''' <summary>The column bound to this field (or, failing that, named so); Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            For Each c As GridColumn In List
                If String.Equals(c.FieldName, fieldName, StringComparison.Ordinal) Then Return c
            Next
            For Each c As GridColumn In List
                If String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        Public Function ColumnByName(name As String) As GridColumn
            For Each c As GridColumn In List
                If c.Name = name Then Return c
            Next
            Return Nothing
        End Function

        Public Function Add() As GridColumn
            Dim c As New GridColumn
            Add(c)
            Return c
        End Function

        Public Sub Add(column As GridColumn)
            List.Add(column)
        End Sub

        Public Function AddField(fieldName As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName}
            Add(c)
            Return c
        End Function

        Public Function AddVisible(fieldName As String) As GridColumn
            Return AddVisible(fieldName, fieldName)
        End Function

        Public Function AddVisible(fieldName As String, caption As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName, .Caption = caption}
            Add(c)
            c.Visible = True
            Return c
        End Function

        Public Sub AddRange(columns As GridColumn())
            _view?.BeginUpdate()
            For Each c In columns
                Add(c)
            Next
            _view?.EndUpdate()
        End Sub

        Public Sub Remove(column As GridColumn)
            If List.Contains(column) Then List.Remove(column)
        End Sub

        Public Function Contains(column As GridColumn) As Boolean
            Return List.Contains(column)
        End Function

        Public Function IndexOf(column As GridColumn) As Integer
            Return List.IndexOf(column)
        End Function

        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            Dim c = CType(value, GridColumn)
            c.View = _view
            If _view Is Nothing Then Return
            If c.Visible Then _view.PlaceColumn(c, c.RequestedIndex)
            If c.InitialSortOrder <> ColumnSortOrder.None Then _view.SetColumnSortOrder(c, c.InitialSortOrder)
            _view.ColumnsChanged()
        End Sub

        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            CType(value, GridColumn).View = Nothing
            _view?.ColumnsChanged()
        End Sub

        Protected Overrides Sub OnClearComplete()
            _view?.ColumnsChanged()
        End Sub

        Private Function GetTypedEnumerator() As IEnumerator(Of GridColumn) Implements IEnumerable(Of GridColumn).GetEnumerator
            Return InnerList.Cast(Of GridColumn).ToList().GetEnumerator()
        End Function
    End Class

    Public Class GridColumnSortInfo
        Public Property Column As GridColumn
        Public Property SortOrder As ColumnSortOrder

        Public Sub New(column As GridColumn, sortOrder As ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
    End Class

    ''' <summary>The view's sort columns, in order; changing it sorts the rows again.</summary>
    Public Class GridColumnSortInfoCollection
        Inherits CollectionBase

        Private ReadOnly _view As ColumnView
        Private _loading As Boolean

        Public Sub New(view As ColumnView)
            _view = view
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As GridColumnSortInfo
            Get
                Return CType(List(index), GridColumnSortInfo)
            End Get
        End Property

        Public Sub Add(info As GridColumnSortInfo)
            List.Add(info)
        End Sub

        Public Function Add(column As GridColumn, order As ColumnSortOrder) As GridColumnSortInfo
            Dim i As New GridColumnSortInfo(column, order)
            List.Add(i)
            Return i
        End Function

        Public Sub AddRange(infos As GridColumnSortInfo())
            _loading = True
            For Each i In infos
                List.Add(i)
            Next
            _loading = False
            Changed()
        End Sub

        Public Sub ClearAndAddRange(infos As GridColumnSortInfo())
            _loading = True
            List.Clear()
            _loading = False
            AddRange(infos)
        End Sub

        Friend Sub SetSilently(column As GridColumn, order As ColumnSortOrder, keepOthers As Boolean)
            _loading = True
            For i = List.Count - 1 To 0 Step -1
                If Not keepOthers OrElse Item(i).Column Is column Then List.RemoveAt(i)
            Next
            If order <> ColumnSortOrder.None Then List.Add(New GridColumnSortInfo(column, order))
            _loading = False
        End Sub

        Private Sub Changed()
            If _loading OrElse _view Is Nothing Then Return
            For Each c As GridColumn In _view.Columns
                Dim found = List.Cast(Of GridColumnSortInfo).FirstOrDefault(Function(s) s.Column Is c)
                c.SortIndex = If(found Is Nothing, -1, List.IndexOf(found))
            Next
            _view.SortChanged()
        End Sub

        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            Changed()
        End Sub

        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            Changed()
        End Sub

        Protected Overrides Sub OnClearComplete()
            Changed()
        End Sub
    End Class
End Namespace
