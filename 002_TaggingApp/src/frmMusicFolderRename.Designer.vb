<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMusicFolderRename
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMusicFolderRename))
        Me.tbSource = New DevExpress.XtraEditors.TextEdit()
        Me.Label6 = New DevExpress.XtraEditors.LabelControl()
        Me.btnSourceBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRename = New DevExpress.XtraEditors.SimpleButton()
        Me.btnScan = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New DevExpress.XtraEditors.LabelControl()
        Me.Label2 = New DevExpress.XtraEditors.LabelControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.rbtnRenameAlbumFolderWithArtist = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnSplitFolderToArtistAlbum = New DevExpress.XtraEditors.CheckEdit()
        Me.lblDestination = New DevExpress.XtraEditors.LabelControl()
        Me.txtDestination = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowseDEstination = New DevExpress.XtraEditors.SimpleButton()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        CType(Me.tbSource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnRenameAlbumFolderWithArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnSplitFolderToArtistAlbum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbSource
        '
        Me.tbSource.Location = New System.Drawing.Point(106, 8)
        Me.tbSource.Name = "tbSource"
        Me.tbSource.Size = New System.Drawing.Size(467, 20)
        Me.tbSource.TabIndex = 52
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Source Directory:"
        '
        'btnSourceBrowse
        '
        Me.btnSourceBrowse.Location = New System.Drawing.Point(579, 6)
        Me.btnSourceBrowse.Name = "btnSourceBrowse"
        Me.btnSourceBrowse.Size = New System.Drawing.Size(74, 23)
        Me.btnSourceBrowse.TabIndex = 51
        Me.btnSourceBrowse.Text = "Browse"
        '
        'btnRename
        '
        Me.btnRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRename.Location = New System.Drawing.Point(681, 401)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(101, 23)
        Me.btnRename.TabIndex = 54
        Me.btnRename.Text = "Rename Folders"
        '
        'btnScan
        '
        Me.btnScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScan.Location = New System.Drawing.Point(708, 79)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(74, 23)
        Me.btnScan.TabIndex = 56
        Me.btnScan.Text = "Scan"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 401)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(426, 13)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Split a Music Folder named in format: 'ARTIST - ALBUM NAME' containing music medi" &
    "a into"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(12, 416)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(439, 13)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "separate new 'ARTIST\ALBUM NAME' folders (moving music media files to new Album fol" &
    "der)"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridControl1.Location = New System.Drawing.Point(12, 122)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(770, 273)
        Me.GridControl1.TabIndex = 59
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.SelectedPath = "XtraFolderBrowserDialog1"
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        '
        'rbtnRenameAlbumFolderWithArtist
        '
        Me.rbtnRenameAlbumFolderWithArtist.Location = New System.Drawing.Point(106, 59)
        Me.rbtnRenameAlbumFolderWithArtist.Name = "rbtnRenameAlbumFolderWithArtist"
        Me.rbtnRenameAlbumFolderWithArtist.Properties.Caption = "Move ARTIST \ ALBUM folders to new ARTIST - ALBUM folders"
        Me.rbtnRenameAlbumFolderWithArtist.Size = New System.Drawing.Size(375, 19)
        Me.rbtnRenameAlbumFolderWithArtist.TabIndex = 126
        '
        'rbtnSplitFolderToArtistAlbum
        '
        Me.rbtnSplitFolderToArtistAlbum.Location = New System.Drawing.Point(106, 34)
        Me.rbtnSplitFolderToArtistAlbum.Name = "rbtnSplitFolderToArtistAlbum"
        Me.rbtnSplitFolderToArtistAlbum.Properties.Caption = "Split folders named ARTIST - ALBUM into new ARTIST \ ALBUM folders"
        Me.rbtnSplitFolderToArtistAlbum.Size = New System.Drawing.Size(382, 19)
        Me.rbtnSplitFolderToArtistAlbum.TabIndex = 125
        '
        'lblDestination
        '
        Me.lblDestination.Location = New System.Drawing.Point(121, 84)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.Size = New System.Drawing.Size(105, 13)
        Me.lblDestination.TabIndex = 127
        Me.lblDestination.Text = "Destination Directory:"
        '
        'txtDestination
        '
        Me.txtDestination.Location = New System.Drawing.Point(232, 81)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(341, 20)
        Me.txtDestination.TabIndex = 128
        '
        'btnBrowseDEstination
        '
        Me.btnBrowseDEstination.Location = New System.Drawing.Point(579, 79)
        Me.btnBrowseDEstination.Name = "btnBrowseDEstination"
        Me.btnBrowseDEstination.Size = New System.Drawing.Size(74, 23)
        Me.btnBrowseDEstination.TabIndex = 129
        Me.btnBrowseDEstination.Text = "Browse"
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarControl1.Location = New System.Drawing.Point(12, 108)
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Properties.ShowTitle = True
        Me.ProgressBarControl1.Size = New System.Drawing.Size(770, 14)
        Me.ProgressBarControl1.TabIndex = 130
        Me.ProgressBarControl1.Visible = False
        '
        'frmMusicFolderRename
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 436)
        Me.Controls.Add(Me.ProgressBarControl1)
        Me.Controls.Add(Me.btnBrowseDEstination)
        Me.Controls.Add(Me.txtDestination)
        Me.Controls.Add(Me.lblDestination)
        Me.Controls.Add(Me.rbtnRenameAlbumFolderWithArtist)
        Me.Controls.Add(Me.rbtnSplitFolderToArtistAlbum)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.btnRename)
        Me.Controls.Add(Me.tbSource)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnSourceBrowse)
        Me.IconOptions.Icon = CType(resources.GetObject("frmMusicFolderRename.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(693, 448)
        Me.Name = "frmMusicFolderRename"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Music Folder Renaming"
        CType(Me.tbSource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnRenameAlbumFolderWithArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnSplitFolderToArtistAlbum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents tbSource As DevExpress.XtraEditors.TextEdit
    Private WithEvents Label6 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnSourceBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRename As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnScan As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents rbtnRenameAlbumFolderWithArtist As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnSplitFolderToArtistAlbum As DevExpress.XtraEditors.CheckEdit
    Private WithEvents lblDestination As DevExpress.XtraEditors.LabelControl
    Private WithEvents txtDestination As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowseDEstination As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
End Class
