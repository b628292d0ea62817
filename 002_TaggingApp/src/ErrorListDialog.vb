' Shows a list of error strings as numbered lines in a memo that fills a control of at most 400 by
' 200.
Imports DevExpress.XtraEditors

Public Class ErrorListDialog
    Inherits XtraUserControl

    Public Sub New(pErrorList As List(Of String))
        Dim memo As MemoEdit
        memo = New MemoEdit()
        memo.Dock = DockStyle.Fill
        Controls.Add(memo)

        MaximumSize = New Size(400, 200)
        Me.Height = 200
        Me.Width = 400
        Me.Dock = DockStyle.Top

        ' Numbering starts at 1, so the list ("a", "b") gives "1: a" and "2: b"; an empty list
        ' leaves the memo blank.
        Dim i = 1
        For Each str As String In pErrorList
            memo.Text += i.ToString + ": " + str + vbCrLf
            i += 1
        Next
    End Sub
End Class
