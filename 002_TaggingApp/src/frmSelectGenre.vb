' Builds a two-level genre tree from the strings in the lbxGenres list box and lets the user pick
' one entry. Double-clicking a node or pressing Select stores that node's text and closes the
' form, and Cancel stores an empty string. Callers read the stored value through SelectedGenre
' after the form closes.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Public Class frmSelectGenre

    Private mSelectedGenre As String

    Public ReadOnly Property SelectedGenre As String
        Get
            Return mSelectedGenre
        End Get
    End Property

    Private Sub frmSelectGenre_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Dim col As TreeListColumn = Me.TreeList1.Columns.Add
        col.Caption = "Genre"
        col.VisibleIndex = 0
        col.OptionsColumn.ReadOnly = True
        Me.TreeList1.BeginUnboundLoad()

        Dim rootNode As TreeListNode = Nothing
        Dim catNode As TreeListNode = Nothing
        ' Entries starting with "-" open a new root category. For example, "-Rock" followed by
        ' "Punk" gives a root node Rock with Punk as its child.
        For i As Integer = 0 To Me.lbxGenres.Items.Count - 1
            Dim Genre As String = Me.lbxGenres.Items.Item(i).ToString

            If Genre.StartsWith("-") Then
                catNode = Me.TreeList1.AppendNode(New Object() {Genre.Substring(1)}, rootNode)
            Else
                ' Entries that come before any "-" entry have a catNode of Nothing, so they are
                ' added at root level.
                Me.TreeList1.AppendNode(New Object() {Genre}, catNode)
            End If
        Next
        Me.TreeList1.EndUnboundLoad()
        Me.TreeList1.Invalidate()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        If Me.TreeList1.Selection Is Nothing OrElse Me.TreeList1.Selection.Count = 0 Then
            XtraMessageBox.Show("Nothing Selected")
            Exit Sub
        End If

        ' Category nodes can also be chosen. Only the first column of the first selected node is
        ' used.
        mSelectedGenre = Me.TreeList1.Selection(0).GetDisplayText(0)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mSelectedGenre = ""
        Me.Close()
    End Sub

    Private Sub TreeList1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TreeList1.DoubleClick
        Dim Info As DevExpress.XtraTreeList.TreeListHitInfo
        ' Converts the current cursor position to tree coordinates. A double-click on empty space
        ' finds no node and leaves the form open.
        Info = (TryCast(sender, DevExpress.XtraTreeList.TreeList)).CalcHitInfo((TryCast(sender, DevExpress.XtraTreeList.TreeList)).PointToClient(Control.MousePosition))
        If Not Info.Node Is Nothing Then
            mSelectedGenre = Info.Node.GetDisplayText(0)
            Me.Close()
        End If
    End Sub
End Class
