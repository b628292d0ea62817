<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSelectUserDefChannelMapping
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectUserDefChannelMapping))
        btnSelect = New DevExpress.XtraEditors.SimpleButton()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        lbxArtists = New DevExpress.XtraEditors.ListBoxControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        btnDelete = New DevExpress.XtraEditors.SimpleButton()
        CType(lbxArtists, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnSelect
        ' 
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSelect.Location = New Point(341, 214)
        btnSelect.Name = "btnSelect"
        btnSelect.Size = New Size(75, 23)
        btnSelect.TabIndex = 6
        btnSelect.Text = "Select"
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(422, 214)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 5
        btnCancel.Text = "Cancel"
        ' 
        ' lbxArtists
        ' 
        lbxArtists.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lbxArtists.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbxArtists.Appearance.Options.UseFont = True
        lbxArtists.ItemAutoHeight = True
        lbxArtists.ItemHeight = 30
        lbxArtists.Location = New Point(12, 20)
        lbxArtists.Name = "lbxArtists"
        lbxArtists.Size = New Size(485, 188)
        lbxArtists.TabIndex = 44
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl1.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic)
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(136, 3)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(212, 13)
        LabelControl1.TabIndex = 45
        LabelControl1.Text = "Double-Click to Select Mapping Definition file"
        ' 
        ' btnDelete
        ' 
        btnDelete.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnDelete.Enabled = False
        btnDelete.Location = New Point(12, 214)
        btnDelete.Name = "btnDelete"
        btnDelete.Size = New Size(98, 23)
        btnDelete.TabIndex = 46
        btnDelete.Text = "Delete Selected"
        ' 
        ' frmSelectUserDefChannelMapping
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(507, 249)
        ControlBox = False
        Controls.Add(btnDelete)
        Controls.Add(LabelControl1)
        Controls.Add(lbxArtists)
        Controls.Add(btnSelect)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmSelectUserDefChannelMapping.IconOptions.Icon"), Icon)
        Name = "frmSelectUserDefChannelMapping"
        StartPosition = FormStartPosition.CenterParent
        Text = "Select User Defined Channel Mapping"
        CType(lbxArtists, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbxArtists As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
End Class
