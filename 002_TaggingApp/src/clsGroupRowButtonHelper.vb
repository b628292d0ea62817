Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

''' <summary>
''' Draws a button with the given caption at the right end of every group row of a grid grouped by
''' pColumn (the grid's only grouping), and raises GroupRowSelectButtonClicked with the group row's handle when it is clicked.
''' </summary>
Public Class clsGroupRowButtonHelper
    Public Event GroupRowSelectButtonClicked(pGroupRowHandle As Integer)

    Private WithEvents _View As GridView
    Private ReadOnly _Column As GridColumn
    Private ReadOnly _Caption As String
    Private ReadOnly _Scale As Double
    ''' <summary>Where the button of each group row was last drawn, by row handle.</summary>
    Private ReadOnly _ButtonBounds As New Dictionary(Of Integer, Rectangle)

    Public Sub New(pView As GridView, pColumn As GridColumn, pCaption As String, pScale As Double)
        _View = pView
        _Column = pColumn
        _Caption = pCaption
        _Scale = If(pScale <= 0, 1.0, pScale)
        _View.Invalidate()
    End Sub

    Private Sub _View_CustomDrawGroupRow(sender As Object, e As RowObjectCustomDrawEventArgs) Handles _View.CustomDrawGroupRow
        e.DefaultDraw()
        Dim lWidth As Integer = CInt(100 * _Scale)
        Dim lButton As New Rectangle(e.Bounds.Right - lWidth - 4, e.Bounds.Top + 2, lWidth, Math.Max(1, e.Bounds.Height - 4))
        _ButtonBounds(e.RowHandle) = lButton
        ButtonRenderer.DrawButton(e.Graphics, lButton, _Caption, SystemFonts.DefaultFont, False, VisualStyles.PushButtonState.Normal)
        e.Handled = True
    End Sub

    Private Sub _View_MouseDown(sender As Object, e As MouseEventArgs) Handles _View.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim lHit As GridHitInfo = _View.CalcHitInfo(e.Location)
        If Not lHit.InGroupRow Then Exit Sub
        Dim lButton As Rectangle
        If _ButtonBounds.TryGetValue(lHit.RowHandle, lButton) AndAlso lButton.Contains(e.Location) Then
            RaiseEvent GroupRowSelectButtonClicked(lHit.RowHandle)
        End If
    End Sub
End Class
