' Builds one editable value control per selected grid column and lets the user confirm or cancel
' edits to the selected rows. A caller sets FieldsToHide and NumericFields first, because
' LoadGridFields reads them while it creates the controls. LoadGridFields fills each control with
' the distinct values found in the selected rows and sizes the form to fit. After Save closes the
' dialog with OK, the caller reads the controls through UpdatableFieldsList.
Imports System.ComponentModel
Imports DevExpress.Data.ODataLinq.Helpers
Imports DevExpress.Utils.CodedUISupport
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports MMHDatabase
Imports VelsaVo
Imports VelsaVo.bit32
Public Class frmTagMultiEdit

    ''' <summary>
    ''' Starts empty and grows by one per added control, so Length is both the next index and the
    ''' control count.
    ''' </summary>
    Private mDropDownTextBoxControls() As uctrlDropdownTextboxWithLabel = {}
    Private _FieldsToHide As New List(Of String)
    Private _NumericFields As New List(Of String)

    WriteOnly Property FormTitle As String
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    WriteOnly Property FieldsToHide As List(Of String)
        Set(value As List(Of String))
            _FieldsToHide = value
        End Set
    End Property

    WriteOnly Property NumericFields As List(Of String)
        Set(value As List(Of String))
            _NumericFields = value
        End Set
    End Property

    ''' <summary>
    ''' Gives a new list built from the array, so adding or removing list items leaves the form's
    ''' array unchanged.
    ''' </summary>
    ReadOnly Property UpdatableFieldsList As List(Of uctrlDropdownTextboxWithLabel)
        Get
            Return mDropDownTextBoxControls.ToList
        End Get
    End Property


    Sub LoadGridFields(pGridView1 As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim valueList As List(Of String)
        Try

            Dim gridView1 As GridView = pGridView1


            ' Only these selected row handles are read, so each control reflects just the rows
            ' being edited.
            Dim icurrentRowIndex As List(Of Integer) = gridView1.GetSelectedRows.ToList

            For Each dCol As DevExpress.XtraGrid.Columns.GridColumn In gridView1.Columns

                Dim FieldName As String = dCol.FieldName
                ' A column gets a control only if it is not listed in FieldsToHide and is not
                ' read-only.
                If Not (_FieldsToHide.Contains(FieldName) Or dCol.ReadOnly) Then
                    Dim newDropDownTextBox As uctrlDropdownTextboxWithLabel = AddNewDropDownTextBoxControl()
                    newDropDownTextBox.FieldName = FieldName
                    If gUsePropercaseTags = True And Not FieldName.StartsWith("MUSICBRAINZ") Then
                        ' Distinct keeps one entry per value; three selected rows holding Rock,
                        ' Rock and Pop give two entries.
                        valueList = icurrentRowIndex.Select(Function(x) gridView1.GetRowCellValue(x, dCol.FieldName).ToString.ToProper).Distinct().ToList
                    Else
                        valueList = icurrentRowIndex.Select(Function(x) gridView1.GetRowCellValue(x, dCol.FieldName).ToString).Distinct().ToList
                    End If
                    If valueList IsNot Nothing Then
                        newDropDownTextBox.ValueList = valueList
                    Else
                        newDropDownTextBox.Value = ""
                    End If
                    ' For numeric fields a stored 0 is shown as blank, and null input is allowed
                    ' so the box can be left empty.
                    If _NumericFields.Contains(FieldName) Then
                        newDropDownTextBox.NumericOnly = True
                        DirectCast(newDropDownTextBox.cboText.Properties, RepositoryItemTextEdit).AllowNullInput = True
                        If newDropDownTextBox.Value = "0" Then newDropDownTextBox.Value = ""
                        If (newDropDownTextBox.Value & "") = "" Then newDropDownTextBox.Value = ""
                    End If
                End If
            Next

            ' Allows 30 pixels per control plus 90, capped at 485. For example, 5 controls give
            ' 240, while 14 would give 510 and are capped, so the scrollable panel takes the
            ' overflow.
            If mDropDownTextBoxControls.Length * 30 + 90 < 485 Then
                Me.Height = mDropDownTextBoxControls.Length * 30 + 90
            Else
                Me.Height = 485
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in LoadGridFields: " & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Function AddNewDropDownTextBoxControl() As uctrlDropdownTextboxWithLabel
        Dim intIndex As Integer = mDropDownTextBoxControls.Length

        ' Preserve keeps the controls already created while adding one slot at the end.
        ReDim Preserve mDropDownTextBoxControls(intIndex)

        mDropDownTextBoxControls(intIndex) = New uctrlDropdownTextboxWithLabel()

        With mDropDownTextBoxControls(intIndex)
            .Name = "ddTextBox" & intIndex.ToString
            .Parent = XtraScrollableControl1
            ' The width is copied from the designer's template control, so every row lines up with
            ' it.
            .Width = UctrlDropdownTextbox1.Width
            If mDropDownTextBoxControls.Length < 2 Then
                .Left = 0
                .Top = 1
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Else
                .Left = 0
                ' Each control after the first is stacked directly under the previous one, using
                ' the first control's height as the row step.
                .Top = mDropDownTextBoxControls(intIndex - 1).Top + mDropDownTextBoxControls(0).Height
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            End If
            ' The Tag stores the control's array index.
            .Tag = intIndex
            .Visible = True
        End With

        Return mDropDownTextBoxControls(intIndex)
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The OK result tells the caller to apply the edited values, while Cancel leaves them
        ' unused.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
