<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGridFindAndReplace
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnFind = New DevExpress.XtraEditors.SimpleButton()
        btnReplaceAll = New DevExpress.XtraEditors.SimpleButton()
        btnReplace = New DevExpress.XtraEditors.SimpleButton()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        cboFindText = New DevExpress.XtraEditors.ComboBoxEdit()
        cboReplaceWith = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        cboMatch = New DevExpress.XtraEditors.ComboBoxEdit()
        chkMatchCase = New DevExpress.XtraEditors.CheckEdit()
        cboSearchIn = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        CType(cboFindText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(cboReplaceWith.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(cboMatch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(chkMatchCase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(cboSearchIn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        btnClose.Location = New System.Drawing.Point(385, 39)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(75, 23)
        btnClose.TabIndex = 9
        btnClose.Text = "Close"
        ' 
        ' btnFind
        ' 
        btnFind.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        btnFind.Location = New System.Drawing.Point(385, 85)
        btnFind.Name = "btnFind"
        btnFind.Size = New System.Drawing.Size(75, 23)
        btnFind.TabIndex = 10
        btnFind.Text = "Find Next"
        ' 
        ' btnReplaceAll
        ' 
        btnReplaceAll.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        btnReplaceAll.Location = New System.Drawing.Point(385, 10)
        btnReplaceAll.Name = "btnReplaceAll"
        btnReplaceAll.Size = New System.Drawing.Size(75, 23)
        btnReplaceAll.TabIndex = 11
        btnReplaceAll.Text = "Replace All"
        ' 
        ' btnReplace
        ' 
        btnReplace.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        btnReplace.Location = New System.Drawing.Point(385, 113)
        btnReplace.Name = "btnReplace"
        btnReplace.Size = New System.Drawing.Size(75, 23)
        btnReplace.TabIndex = 12
        btnReplace.Text = "Replace"
        btnReplace.Visible = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New System.Drawing.Point(12, 15)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New System.Drawing.Size(53, 13)
        LabelControl1.TabIndex = 13
        LabelControl1.Text = "Find What:"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New System.Drawing.Point(12, 44)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New System.Drawing.Size(67, 13)
        LabelControl2.TabIndex = 14
        LabelControl2.Text = "Replace With:"
        ' 
        ' cboFindText
        ' 
        cboFindText.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        cboFindText.Location = New System.Drawing.Point(99, 12)
        cboFindText.Name = "cboFindText"
        cboFindText.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboFindText.Size = New System.Drawing.Size(265, 20)
        cboFindText.TabIndex = 15
        ' 
        ' cboReplaceWith
        ' 
        cboReplaceWith.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        cboReplaceWith.Location = New System.Drawing.Point(99, 41)
        cboReplaceWith.Name = "cboReplaceWith"
        cboReplaceWith.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboReplaceWith.Size = New System.Drawing.Size(265, 20)
        cboReplaceWith.TabIndex = 16
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Location = New System.Drawing.Point(12, 95)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New System.Drawing.Size(33, 13)
        LabelControl3.TabIndex = 17
        LabelControl3.Text = "Match:"
        ' 
        ' cboMatch
        ' 
        cboMatch.Enabled = False
        cboMatch.Location = New System.Drawing.Point(99, 92)
        cboMatch.Name = "cboMatch"
        cboMatch.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboMatch.Properties.DropDownRows = 4
        cboMatch.Properties.Items.AddRange(New Object() {"Any Part of Field", "Whole Field", "Starts With", "Ends With"})
        cboMatch.Size = New System.Drawing.Size(108, 20)
        cboMatch.TabIndex = 18
        ' 
        ' chkMatchCase
        ' 
        chkMatchCase.Enabled = False
        chkMatchCase.Location = New System.Drawing.Point(99, 118)
        chkMatchCase.Name = "chkMatchCase"
        chkMatchCase.Properties.Caption = " Match Case"
        chkMatchCase.Size = New System.Drawing.Size(108, 18)
        chkMatchCase.TabIndex = 19
        ' 
        ' cboSearchIn
        ' 
        cboSearchIn.Enabled = False
        cboSearchIn.Location = New System.Drawing.Point(99, 67)
        cboSearchIn.Name = "cboSearchIn"
        cboSearchIn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboSearchIn.Properties.DropDownRows = 2
        cboSearchIn.Properties.Items.AddRange(New Object() {"All Columns", "Current Column"})
        cboSearchIn.Size = New System.Drawing.Size(108, 20)
        cboSearchIn.TabIndex = 20
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Location = New System.Drawing.Point(12, 70)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New System.Drawing.Size(50, 13)
        LabelControl4.TabIndex = 21
        LabelControl4.Text = "Seacrh In:"
        ' 
        ' frmGridFindAndReplace
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(472, 162)
        Controls.Add(LabelControl4)
        Controls.Add(cboSearchIn)
        Controls.Add(chkMatchCase)
        Controls.Add(cboMatch)
        Controls.Add(LabelControl3)
        Controls.Add(cboReplaceWith)
        Controls.Add(cboFindText)
        Controls.Add(LabelControl2)
        Controls.Add(LabelControl1)
        Controls.Add(btnReplaceAll)
        Controls.Add(btnReplace)
        Controls.Add(btnClose)
        Controls.Add(btnFind)
        IconOptions.ShowIcon = False
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmGridFindAndReplace"
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Find and Replace"
        TopMost = True
        CType(cboFindText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(cboReplaceWith.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(cboMatch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(chkMatchCase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(cboSearchIn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFind As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReplaceAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReplace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboFindText As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboReplaceWith As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboMatch As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkMatchCase As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboSearchIn As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
End Class
