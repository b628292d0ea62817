<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExtractAudioPrefs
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.chkUseAlbumtNameInFolderName = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSubFolderDefinition = New DevExpress.XtraEditors.TextEdit()
        Me.chkUseUserDefinedRootFolder = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUseSourceRootFolder = New DevExpress.XtraEditors.CheckEdit()
        Me.lblOutputSubFolder = New DevExpress.XtraEditors.LabelControl()
        Me.txtOutputRootFolder = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.chkUseSourceFilesFolderName = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUseYearNameInFolderName = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUseArtistNameInFolderName = New DevExpress.XtraEditors.CheckEdit()
        Me.lblSubFolderNameExample = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.chkUseAlbumtNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSubFolderDefinition.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseUserDefinedRootFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseSourceRootFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOutputRootFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseSourceFilesFolderName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseYearNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseArtistNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl3
        '
        Me.GroupControl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl3.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GroupControl3.AppearanceCaption.Options.UseFont = True
        Me.GroupControl3.Controls.Add(Me.LabelControl3)
        Me.GroupControl3.Controls.Add(Me.chkUseAlbumtNameInFolderName)
        Me.GroupControl3.Controls.Add(Me.LabelControl2)
        Me.GroupControl3.Controls.Add(Me.txtSubFolderDefinition)
        Me.GroupControl3.Controls.Add(Me.chkUseUserDefinedRootFolder)
        Me.GroupControl3.Controls.Add(Me.chkUseSourceRootFolder)
        Me.GroupControl3.Controls.Add(Me.lblOutputSubFolder)
        Me.GroupControl3.Controls.Add(Me.txtOutputRootFolder)
        Me.GroupControl3.Controls.Add(Me.btnBrowse)
        Me.GroupControl3.Controls.Add(Me.LabelControl1)
        Me.GroupControl3.Controls.Add(Me.LabelControl7)
        Me.GroupControl3.Controls.Add(Me.LabelControl5)
        Me.GroupControl3.Controls.Add(Me.chkUseSourceFilesFolderName)
        Me.GroupControl3.Controls.Add(Me.chkUseYearNameInFolderName)
        Me.GroupControl3.Controls.Add(Me.chkUseArtistNameInFolderName)
        Me.GroupControl3.Controls.Add(Me.lblSubFolderNameExample)
        Me.GroupControl3.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(565, 340)
        Me.GroupControl3.TabIndex = 81
        Me.GroupControl3.Text = "Output Folder Naming Options"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(28, 161)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(493, 13)
        Me.LabelControl3.TabIndex = 98
        Me.LabelControl3.Text = "NOTE: The Audio Streams Codec/Channels is always added as a suffix:  (Atmos ), (5" & _
    ".1) or (Stereo) etc"
        '
        'chkUseAlbumtNameInFolderName
        '
        Me.chkUseAlbumtNameInFolderName.Location = New System.Drawing.Point(27, 207)
        Me.chkUseAlbumtNameInFolderName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseAlbumtNameInFolderName.Name = "chkUseAlbumtNameInFolderName"
        Me.chkUseAlbumtNameInFolderName.Properties.Caption = "Use Album Name in folder names"
        Me.chkUseAlbumtNameInFolderName.Size = New System.Drawing.Size(210, 20)
        Me.chkUseAlbumtNameInFolderName.TabIndex = 97
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(28, 282)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl2.TabIndex = 96
        Me.LabelControl2.Text = "Definition:"
        '
        'txtSubFolderDefinition
        '
        Me.txtSubFolderDefinition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubFolderDefinition.Location = New System.Drawing.Point(99, 278)
        Me.txtSubFolderDefinition.Name = "txtSubFolderDefinition"
        Me.txtSubFolderDefinition.Size = New System.Drawing.Size(390, 20)
        Me.txtSubFolderDefinition.TabIndex = 95
        '
        'chkUseUserDefinedRootFolder
        '
        Me.chkUseUserDefinedRootFolder.Location = New System.Drawing.Point(27, 77)
        Me.chkUseUserDefinedRootFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseUserDefinedRootFolder.Name = "chkUseUserDefinedRootFolder"
        Me.chkUseUserDefinedRootFolder.Properties.Caption = "User-Defined folder"
        Me.chkUseUserDefinedRootFolder.Size = New System.Drawing.Size(319, 20)
        Me.chkUseUserDefinedRootFolder.TabIndex = 94
        '
        'chkUseSourceRootFolder
        '
        Me.chkUseSourceRootFolder.Location = New System.Drawing.Point(27, 53)
        Me.chkUseSourceRootFolder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseSourceRootFolder.Name = "chkUseSourceRootFolder"
        Me.chkUseSourceRootFolder.Properties.Caption = "Source file's folder"
        Me.chkUseSourceRootFolder.Size = New System.Drawing.Size(278, 20)
        Me.chkUseSourceRootFolder.TabIndex = 93
        '
        'lblOutputSubFolder
        '
        Me.lblOutputSubFolder.Location = New System.Drawing.Point(50, 105)
        Me.lblOutputSubFolder.Name = "lblOutputSubFolder"
        Me.lblOutputSubFolder.Size = New System.Drawing.Size(71, 13)
        Me.lblOutputSubFolder.TabIndex = 92
        Me.lblOutputSubFolder.Text = "Output Folder:"
        '
        'txtOutputRootFolder
        '
        Me.txtOutputRootFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutputRootFolder.Location = New System.Drawing.Point(127, 102)
        Me.txtOutputRootFolder.Name = "txtOutputRootFolder"
        Me.txtOutputRootFolder.Size = New System.Drawing.Size(362, 20)
        Me.txtOutputRootFolder.TabIndex = 90
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(495, 101)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(55, 23)
        Me.btnBrowse.TabIndex = 91
        Me.btnBrowse.Text = "Browse"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(17, 35)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(106, 13)
        Me.LabelControl1.TabIndex = 88
        Me.LabelControl1.Text = "Root Folder to use:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Appearance.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LabelControl7.Appearance.Options.UseFont = True
        Me.LabelControl7.Location = New System.Drawing.Point(15, 140)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(109, 13)
        Me.LabelControl7.TabIndex = 83
        Me.LabelControl7.Text = "Sub-Folder Naming:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(99, 306)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(93, 13)
        Me.LabelControl5.TabIndex = 80
        Me.LabelControl5.Text = "Example File Name:"
        '
        'chkUseSourceFilesFolderName
        '
        Me.chkUseSourceFilesFolderName.Location = New System.Drawing.Point(27, 253)
        Me.chkUseSourceFilesFolderName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseSourceFilesFolderName.Name = "chkUseSourceFilesFolderName"
        Me.chkUseSourceFilesFolderName.Properties.Caption = "Use the Source file's Folder name"
        Me.chkUseSourceFilesFolderName.Size = New System.Drawing.Size(210, 20)
        Me.chkUseSourceFilesFolderName.TabIndex = 79
        '
        'chkUseYearNameInFolderName
        '
        Me.chkUseYearNameInFolderName.Location = New System.Drawing.Point(27, 229)
        Me.chkUseYearNameInFolderName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseYearNameInFolderName.Name = "chkUseYearNameInFolderName"
        Me.chkUseYearNameInFolderName.Properties.Caption = "Use Year in folder name"
        Me.chkUseYearNameInFolderName.Size = New System.Drawing.Size(210, 20)
        Me.chkUseYearNameInFolderName.TabIndex = 78
        '
        'chkUseArtistNameInFolderName
        '
        Me.chkUseArtistNameInFolderName.Location = New System.Drawing.Point(27, 184)
        Me.chkUseArtistNameInFolderName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUseArtistNameInFolderName.Name = "chkUseArtistNameInFolderName"
        Me.chkUseArtistNameInFolderName.Properties.Caption = "Use Artist Name in folder names"
        Me.chkUseArtistNameInFolderName.Size = New System.Drawing.Size(210, 20)
        Me.chkUseArtistNameInFolderName.TabIndex = 76
        '
        'lblSubFolderNameExample
        '
        Me.lblSubFolderNameExample.Appearance.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubFolderNameExample.Appearance.Options.UseFont = True
        Me.lblSubFolderNameExample.Location = New System.Drawing.Point(198, 305)
        Me.lblSubFolderNameExample.Name = "lblSubFolderNameExample"
        Me.lblSubFolderNameExample.Size = New System.Drawing.Size(231, 15)
        Me.lblSubFolderNameExample.TabIndex = 77
        Me.lblSubFolderNameExample.Text = "Artist Name - Album Title (Atmos)"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(497, 679)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 83
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(411, 679)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 24)
        Me.btnSave.TabIndex = 82
        Me.btnSave.Text = "Save"
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.Controls.Add(Me.GridControl1)
        Me.GroupControl1.Controls.Add(Me.LabelControl4)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 358)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(565, 310)
        Me.GroupControl1.TabIndex = 84
        Me.GroupControl1.Text = "Default Audio Extract Type"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!)
        GridLevelNode1.RelationName = "Level1"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(5, 44)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(555, 261)
        Me.GridControl1.TabIndex = 82
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(17, 25)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(271, 13)
        Me.LabelControl4.TabIndex = 81
        Me.LabelControl4.Text = "Select an Extraction Type for each Codec/Channel type:"
        '
        'frmExtractAudioPrefs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 715)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupControl3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmExtractAudioPrefs"
        Me.Text = "Audio Extraction Preferences"
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.chkUseAlbumtNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSubFolderDefinition.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseUserDefinedRootFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseSourceRootFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOutputRootFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseSourceFilesFolderName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseYearNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseArtistNameInFolderName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkUseSourceFilesFolderName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUseYearNameInFolderName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUseArtistNameInFolderName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblSubFolderNameExample As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblOutputSubFolder As DevExpress.XtraEditors.LabelControl
    Private WithEvents txtOutputRootFolder As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkUseUserDefinedRootFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUseSourceRootFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Private WithEvents txtSubFolderDefinition As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkUseAlbumtNameInFolderName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
