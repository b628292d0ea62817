<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNFOTagEditor
    Inherits DevExpress.XtraEditors.XtraForm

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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmNFOTagEditor))
        ToolbarFormManager1 = New DevExpress.XtraBars.ToolbarForm.ToolbarFormManager(components)
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        UctrlXMLtag1 = New uctrlXMLtag()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        btnSave = New DevExpress.XtraEditors.SimpleButton()
        GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        CType(ToolbarFormManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl2, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl2.SuspendLayout()
        SuspendLayout()
        ' 
        ' ToolbarFormManager1
        ' 
        ToolbarFormManager1.DockControls.Add(barDockControlTop)
        ToolbarFormManager1.DockControls.Add(barDockControlBottom)
        ToolbarFormManager1.DockControls.Add(barDockControlLeft)
        ToolbarFormManager1.DockControls.Add(barDockControlRight)
        ToolbarFormManager1.Form = Me
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = ToolbarFormManager1
        barDockControlTop.Size = New Size(427, 0)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 118)
        barDockControlBottom.Manager = ToolbarFormManager1
        barDockControlBottom.Size = New Size(427, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 0)
        barDockControlLeft.Manager = ToolbarFormManager1
        barDockControlLeft.Size = New Size(0, 118)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(427, 0)
        barDockControlRight.Manager = ToolbarFormManager1
        barDockControlRight.Size = New Size(0, 118)
        ' 
        ' UctrlXMLtag1
        ' 
        UctrlXMLtag1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        UctrlXMLtag1.AutoSizeMode = AutoSizeMode.GrowAndShrink
        UctrlXMLtag1.Location = New Point(12, 36)
        UctrlXMLtag1.MinimumSize = New Size(100, 24)
        UctrlXMLtag1.Name = "UctrlXMLtag1"
        UctrlXMLtag1.Size = New Size(409, 24)
        UctrlXMLtag1.TabIndex = 0
        UctrlXMLtag1.TagName = ""
        UctrlXMLtag1.TagValue = ""
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(337, 86)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(78, 23)
        btnCancel.TabIndex = 63
        btnCancel.Text = "Close"
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Point(256, 86)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(75, 23)
        btnSave.TabIndex = 62
        btnSave.Text = "Save"
        ' 
        ' GroupControl2
        ' 
        GroupControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl2.AutoSizeMode = AutoSizeMode.GrowAndShrink
        GroupControl2.Controls.Add(UctrlXMLtag1)
        GroupControl2.Location = New Point(0, 0)
        GroupControl2.Name = "GroupControl2"
        GroupControl2.Size = New Size(424, 80)
        GroupControl2.TabIndex = 5
        GroupControl2.Text = "Edit Tag:"
        ' 
        ' frmNFOTagEditor
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        ClientSize = New Size(427, 118)
        ControlBox = False
        Controls.Add(btnCancel)
        Controls.Add(btnSave)
        Controls.Add(GroupControl2)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmNFOTagEditor.IconOptions.Icon"), System.Drawing.Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmNFOTagEditor"
        SizeGripStyle = SizeGripStyle.Show
        StartPosition = FormStartPosition.Manual
        Text = "Tag Editor"
        CType(ToolbarFormManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl2, ComponentModel.ISupportInitialize).EndInit()
        GroupControl2.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents ToolbarFormManager1 As DevExpress.XtraBars.ToolbarForm.ToolbarFormManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents UctrlXMLtag1 As uctrlXMLtag
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
End Class
