' One row pairs a tag name, kept only in a field, with its value in the txtTagValue memo editor.
' Each time the value text changes, the handler recomputes the memo's auto height.
Imports DevExpress.XtraEditors
Public Class uctrlXMLtag
    Private _TagName As String = ""
    Private _Height As Integer = Me.Height
    Public Property TagValue() As String
        Get
            Return txtTagValue.Text
        End Get
        Set(ByVal value As String)
            txtTagValue.Text = value
            txtTagValue.Invalidate()
        End Set
    End Property
    Public Property TagName() As String
        Get
            Return _TagName
        End Get
        Set(ByVal value As String)
            _TagName = value
        End Set
    End Property

    Private Sub memoEdit1_TextChanged(sender As Object, e As EventArgs) Handles txtTagValue.TextChanged
        Dim vMemoEdit = TryCast(sender, MemoEdit)

        vMemoEdit.GetViewInfo()
        Dim areaH As Integer = vMemoEdit.CalcAutoHeight()

        ' The scrollbar appears only when the text needs more room than the editor has, for
        ' example 60 pixels of text in a 40-pixel editor.
        vMemoEdit.Properties.ScrollBars = If(areaH > vMemoEdit.Height, ScrollBars.Vertical, ScrollBars.None)
    End Sub
    Private Sub uctrlXMLtag_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
