Imports DevExpress.Utils.Behaviors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectAudioStream
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim GridLevelNode2 As GridLevelNode = New GridLevelNode()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmSelectAudioStream))
        btnSelect = New DevExpress.XtraEditors.SimpleButton()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        lblInfo = New DevExpress.XtraEditors.LabelControl()
        lblDefaultAudioStream = New DevExpress.XtraEditors.LabelControl()
        lblDefaultStream = New DevExpress.XtraEditors.LabelControl()
        BehaviorManager1 = New BehaviorManager(components)
        btnUseAll = New DevExpress.XtraEditors.SimpleButton()
        chkCreateCUE = New DevExpress.XtraEditors.CheckEdit()
        chkIncludeVideo = New DevExpress.XtraEditors.CheckEdit()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(BehaviorManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkCreateCUE.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkIncludeVideo.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnSelect
        ' 
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSelect.Location = New Drawing.Point(482, 220)
        btnSelect.Name = "btnSelect"
        btnSelect.Size = New Drawing.Size(75, 23)
        btnSelect.TabIndex = 4
        btnSelect.Text = "Select"
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Drawing.Point(563, 220)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Drawing.Size(75, 23)
        btnCancel.TabIndex = 3
        btnCancel.Text = "Cancel"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Drawing.Font("Consolas", 9F)
        GridLevelNode2.RelationName = "Level1"
        GridControl1.LevelTree.Nodes.AddRange(New GridLevelNode() {GridLevelNode2})
        GridControl1.Location = New Drawing.Point(6, 21)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Drawing.Size(632, 193)
        GridControl1.TabIndex = 41
        GridControl1.ViewCollection.AddRange(New BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Drawing.Font("Consolas", 8.25F)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsCustomization.AllowSort = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl1.Appearance.Font = New Drawing.Font("Tahoma", 8.25F, Drawing.FontStyle.Italic)
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Drawing.Point(253, 5)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Drawing.Size(125, 13)
        LabelControl1.TabIndex = 42
        LabelControl1.Text = "Double-Click to Select one"
        ' 
        ' lblInfo
        ' 
        lblInfo.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lblInfo.Appearance.Font = New Drawing.Font("Consolas", 8.25F)
        lblInfo.Appearance.Options.UseFont = True
        lblInfo.Location = New Drawing.Point(6, 226)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New Drawing.Size(42, 13)
        lblInfo.TabIndex = 43
        lblInfo.Text = "lblInfo"
        ' 
        ' lblDefaultAudioStream
        ' 
        lblDefaultAudioStream.Appearance.Font = New Drawing.Font("Consolas", 8.25F)
        lblDefaultAudioStream.Appearance.Options.UseFont = True
        lblDefaultAudioStream.Location = New Drawing.Point(6, 6)
        lblDefaultAudioStream.Name = "lblDefaultAudioStream"
        lblDefaultAudioStream.Size = New Drawing.Size(192, 13)
        lblDefaultAudioStream.TabIndex = 44
        lblDefaultAudioStream.Text = "Select New Default Audio Stream:"
        lblDefaultAudioStream.Visible = False
        ' 
        ' lblDefaultStream
        ' 
        lblDefaultStream.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblDefaultStream.Appearance.Font = New Drawing.Font("Tahoma", 8.25F, Drawing.FontStyle.Italic)
        lblDefaultStream.Appearance.Options.UseFont = True
        lblDefaultStream.Location = New Drawing.Point(491, 5)
        lblDefaultStream.Name = "lblDefaultStream"
        lblDefaultStream.Size = New Drawing.Size(130, 13)
        lblDefaultStream.TabIndex = 45
        lblDefaultStream.Text = "Default Stream Highlighted"
        lblDefaultStream.Visible = False
        ' 
        ' btnUseAll
        ' 
        btnUseAll.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnUseAll.Location = New Drawing.Point(331, 220)
        btnUseAll.Name = "btnUseAll"
        btnUseAll.Size = New Drawing.Size(145, 23)
        btnUseAll.TabIndex = 46
        btnUseAll.Text = "Use All in Single Media file"
        btnUseAll.Visible = False
        ' 
        ' chkCreateCUE
        ' 
        chkCreateCUE.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        chkCreateCUE.Location = New Drawing.Point(204, 222)
        chkCreateCUE.Name = "chkCreateCUE"
        chkCreateCUE.Properties.Caption = "Create a CUE file"
        chkCreateCUE.Size = New Drawing.Size(121, 20)
        chkCreateCUE.TabIndex = 47
        chkCreateCUE.Visible = False
        ' 
        ' chkIncludeVideo
        ' 
        chkIncludeVideo.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        chkIncludeVideo.Location = New Drawing.Point(31, 222)
        chkIncludeVideo.Name = "chkIncludeVideo"
        chkIncludeVideo.Properties.Caption = "Include Video (Save as MKV)"
        chkIncludeVideo.Size = New Drawing.Size(167, 20)
        chkIncludeVideo.TabIndex = 48
        chkIncludeVideo.Visible = False
        ' 
        ' frmSelectAudioStream
        ' 
        AutoScaleDimensions = New Drawing.SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Drawing.Size(648, 254)
        ControlBox = False
        Controls.Add(chkIncludeVideo)
        Controls.Add(chkCreateCUE)
        Controls.Add(btnUseAll)
        Controls.Add(lblDefaultStream)
        Controls.Add(lblDefaultAudioStream)
        Controls.Add(lblInfo)
        Controls.Add(LabelControl1)
        Controls.Add(GridControl1)
        Controls.Add(btnSelect)
        Controls.Add(btnCancel)
        DoubleBuffered = True
        FormBorderStyle = FormBorderStyle.FixedDialog
        IconOptions.Icon = CType(resources.GetObject("frmSelectAudioStream.IconOptions.Icon"), Drawing.Icon)
        MaximumSize = New Drawing.Size(800, 398)
        MinimumSize = New Drawing.Size(650, 280)
        Name = "frmSelectAudioStream"
        StartPosition = FormStartPosition.CenterParent
        Text = "Select Audio Stream"
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(BehaviorManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(chkCreateCUE.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkIncludeVideo.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As GridControl
    Friend WithEvents GridView1 As GridView
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDefaultAudioStream As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDefaultStream As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BehaviorManager1 As BehaviorManager
    Friend WithEvents btnUseAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkCreateCUE As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkIncludeVideo As DevExpress.XtraEditors.CheckEdit
End Class
