Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTagMultiEdit
    Inherits XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTagMultiEdit))
        btnSave = New SimpleButton()
        btnCancel = New SimpleButton()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        UctrlDropdownTextbox1 = New uctrlDropdownTextboxWithLabel()
        SuspendLayout()
        '
        'btnSave
        '
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Point(346, 207)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(75, 23)
        btnSave.TabIndex = 8
        btnSave.Text = "Save"
        '
        'btnCancel
        '
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(427, 207)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 7
        btnCancel.Text = "Cancel"
        '
        'XtraScrollableControl1
        '
        XtraScrollableControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        XtraScrollableControl1.Location = New Point(3, 3)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New Size(508, 189)
        XtraScrollableControl1.TabIndex = 9
        '
        'UctrlDropdownTextbox1
        '
        UctrlDropdownTextbox1.FieldName = Nothing
        UctrlDropdownTextbox1.Location = New Point(10, 12)
        UctrlDropdownTextbox1.Name = "UctrlDropdownTextbox1"
        UctrlDropdownTextbox1.NumericOnly = False
        UctrlDropdownTextbox1.Size = New Size(492, 30)
        UctrlDropdownTextbox1.TabIndex = 0
        UctrlDropdownTextbox1.Value = ""
        UctrlDropdownTextbox1.ValueList = Nothing
        UctrlDropdownTextbox1.Visible = False
        '
        'frmTagMultiEdit
        '
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(514, 242)
        Controls.Add(btnCancel)
        Controls.Add(UctrlDropdownTextbox1)
        Controls.Add(XtraScrollableControl1)
        Controls.Add(btnSave)
        IconOptions.Icon = CType(resources.GetObject("frmTagMultiEdit.IconOptions.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(450, 271)
        Name = "frmTagMultiEdit"
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.CenterParent
        Text = "Bulk Edit"
        ResumeLayout(False)
    End Sub

    Friend WithEvents btnSave As SimpleButton
    Friend WithEvents btnCancel As SimpleButton
    Friend WithEvents XtraScrollableControl1 As XtraScrollableControl
    Friend WithEvents UctrlDropdownTextbox1 As uctrlDropdownTextboxWithLabel
End Class
