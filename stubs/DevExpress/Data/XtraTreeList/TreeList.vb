' Stand-in for the DevExpress WinForms controls (not served by any registry): the tree list, a TreeView whose
' nodes carry one value per column (the first column's value is the node's text). Only the members
' 002_TaggingApp and 004_PriraVan use.
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList.Columns

    Public Class TreeListOptionsColumn
        Public Property [ReadOnly] As Boolean
        Public Property AllowEdit As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class TreeListColumn
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property Name As String = ""
        Public Property VisibleIndex As Integer = -1
        Public Property Visible As Boolean = True
        Public Property Width As Integer = 100
        Public ReadOnly Property OptionsColumn As New TreeListOptionsColumn
        Public Property AbsoluteIndex As Integer
    End Class

    Public Class TreeListColumnCollection
        Inherits List(Of TreeListColumn)

        Public Overloads Function Add() As TreeListColumn
            Dim c As New TreeListColumn With {.AbsoluteIndex = Count}
            MyBase.Add(c)
            Return c
        End Function

        Default Public Overloads ReadOnly Property Item(fieldName As String) As TreeListColumn
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes

    ''' <summary>A node: a tree view node holding a value for each column.</summary>
    Public Class TreeListNode
        Inherits TreeNode

        Friend Sub New(values As Object())
            MyBase.New(If(values IsNot Nothing AndAlso values.Length > 0, Convert.ToString(values(0)), ""))
            Me.Values = If(values, New Object() {})
        End Sub

        Public ReadOnly Property Values As Object()

        Public Function GetValue(columnIndex As Integer) As Object
            Return If(columnIndex >= 0 AndAlso columnIndex < Values.Length, Values(columnIndex), Nothing)
        End Function

        Public Function GetDisplayText(columnIndex As Integer) As String
            Return Convert.ToString(GetValue(columnIndex))
        End Function

        Public ReadOnly Property ParentNode As TreeListNode
            Get
                Return TryCast(Parent, TreeListNode)
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraTreeList

    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class TreeListOptionsView
        Public Property ShowIndicator As Boolean = True
        Public Property ShowColumns As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property ShowRoot As Boolean = True
    End Class

    Public Class TreeListHitInfo
        Public Property Node As TreeListNode
        Public Property Column As TreeListColumn
    End Class

    ''' <summary>The tree list: nodes appended with their column values, shown by a TreeView.</summary>
    Public Class TreeList
        Inherits TreeView
        Implements ISupportInitialize

        Public Sub New()
            HideSelection = False
            FullRowSelect = True
        End Sub

        Public ReadOnly Property Columns As New TreeListColumnCollection
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsView As New TreeListOptionsView

        ''' <summary>Raised on a double click, with where it happened.</summary>
        Public Shadows Event DoubleClick As MouseEventHandler

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub BeginUnboundLoad()
            BeginUpdate()
        End Sub

        Public Sub EndUnboundLoad()
            EndUpdate()
        End Sub

        ''' <summary>Adds a node with the given column values under a parent (at the root when the parent is Nothing).</summary>
        Public Function AppendNode(nodeData As Object, parentNode As TreeListNode) As TreeListNode
            Dim values = If(TryCast(nodeData, Object()), New Object() {nodeData})
            Dim node As New TreeListNode(values)
            If parentNode Is Nothing Then Nodes.Add(node) Else parentNode.Nodes.Add(node)
            Return node
        End Function

        Public Property FocusedNode As TreeListNode
            Get
                Return TryCast(SelectedNode, TreeListNode)
            End Get
            Set(value As TreeListNode)
                SelectedNode = value
            End Set
        End Property

        ''' <summary>The selected nodes (the selected node, or none).</summary>
        Public ReadOnly Property Selection As List(Of TreeListNode)
            Get
                Dim n = TryCast(SelectedNode, TreeListNode)
                Return If(n Is Nothing, New List(Of TreeListNode), New List(Of TreeListNode) From {n})
            End Get
        End Property

        Public Function CalcHitInfo(pt As Point) As TreeListHitInfo
            Dim ht = HitTest(pt)
            Dim onNode = ht.Node IsNot Nothing AndAlso (ht.Location And (TreeViewHitTestLocations.Label Or TreeViewHitTestLocations.Image Or TreeViewHitTestLocations.RightOfLabel)) <> 0
            Return New TreeListHitInfo With {.Node = If(onNode, TryCast(ht.Node, TreeListNode), Nothing), .Column = Columns.FirstOrDefault()}
        End Function

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            RaiseEvent DoubleClick(Me, e)
        End Sub

        Public Sub ExpandAllNodes()
            ExpandAll()
        End Sub
    End Class
End Namespace
