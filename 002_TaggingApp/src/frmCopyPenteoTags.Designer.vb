<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCopyPenteoTags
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmCopyPenteoTags))
        btnAddSubFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        btnStop = New DevExpress.XtraEditors.SimpleButton()
        btnClear = New DevExpress.XtraEditors.SimpleButton()
        btnConvert = New DevExpress.XtraEditors.SimpleButton()
        btnRemove = New DevExpress.XtraEditors.SimpleButton()
        btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        Label1 = New DevExpress.XtraEditors.LabelControl()
        LabelProgress = New DevExpress.XtraEditors.LabelControl()
        XtraFolderBrowserDialog2 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Bar2 = New DevExpress.XtraBars.Bar()
        bBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        bbtnEditSelectedTags = New DevExpress.XtraBars.BarButtonItem()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        PopupMenu1 = New DevExpress.XtraBars.PopupMenu(components)
        BarMenu = New DevExpress.XtraBars.BarSubItem()
        barCopySourceAlbumFolders = New DevExpress.XtraBars.BarButtonItem()
        barPreferences = New DevExpress.XtraBars.BarButtonItem()
        lblTop = New DevExpress.XtraEditors.LabelControl()
        chkDeleteStereoInputFiles = New DevExpress.XtraEditors.CheckEdit()
        txtDestination = New DevExpress.XtraEditors.TextEdit()
        btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        lblDestination = New DevExpress.XtraEditors.LabelControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        btnChannelVolume = New DevExpress.XtraEditors.SimpleButton()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkDeleteStereoInputFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnAddSubFolderFiles
        ' 
        btnAddSubFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddSubFolderFiles.Location = New Point(924, 48)
        btnAddSubFolderFiles.Name = "btnAddSubFolderFiles"
        btnAddSubFolderFiles.Size = New Size(94, 23)
        btnAddSubFolderFiles.TabIndex = 43
        btnAddSubFolderFiles.Text = "Add Sub Folders"
        ' 
        ' btnStop
        ' 
        btnStop.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStop.Enabled = False
        btnStop.Location = New Point(824, 453)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(94, 23)
        btnStop.TabIndex = 42
        btnStop.Text = "Stop"
        ' 
        ' btnClear
        ' 
        btnClear.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClear.Enabled = False
        btnClear.Location = New Point(924, 193)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(94, 23)
        btnClear.TabIndex = 41
        btnClear.Text = "Clear List"
        ' 
        ' btnConvert
        ' 
        btnConvert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvert.Enabled = False
        btnConvert.Location = New Point(924, 453)
        btnConvert.Name = "btnConvert"
        btnConvert.Size = New Size(94, 23)
        btnConvert.TabIndex = 40
        btnConvert.Text = "Process Files"
        ' 
        ' btnRemove
        ' 
        btnRemove.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRemove.Enabled = False
        btnRemove.Location = New Point(924, 164)
        btnRemove.Name = "btnRemove"
        btnRemove.Size = New Size(94, 23)
        btnRemove.TabIndex = 39
        btnRemove.Text = "Remove"
        ' 
        ' btnAddFolderFiles
        ' 
        btnAddFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFolderFiles.Location = New Point(924, 77)
        btnAddFolderFiles.Name = "btnAddFolderFiles"
        btnAddFolderFiles.Size = New Size(94, 23)
        btnAddFolderFiles.TabIndex = 37
        btnAddFolderFiles.Text = "Add Folder"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        GridControl1.Location = New Point(12, 48)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(897, 391)
        GridControl1.TabIndex = 54
        GridControl1.UseDirectXPaint = DevExpress.Utils.DefaultBoolean.False
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsBehavior.EditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.Inplace
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(12, 445)
        Label1.Name = "Label1"
        Label1.Size = New Size(69, 13)
        Label1.TabIndex = 55
        Label1.Text = "Status: Ready"
        ' 
        ' LabelProgress
        ' 
        LabelProgress.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LabelProgress.Location = New Point(12, 464)
        LabelProgress.Name = "LabelProgress"
        LabelProgress.Size = New Size(96, 13)
        LabelProgress.TabIndex = 61
        LabelProgress.Text = "Sub Folder Progress"
        ' 
        ' XtraFolderBrowserDialog2
        ' 
        XtraFolderBrowserDialog2.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog2.SelectedPath = "XtraFolderBrowserDialog2"
        XtraFolderBrowserDialog2.StartPosition = FormStartPosition.CenterParent
        ' 
        ' BarManager1
        ' 
        BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Bar2})
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {BarButtonItem1, BarMenu, barCopySourceAlbumFolders, barPreferences, bbtnEditSelectedTags, bBtnPreferences})
        BarManager1.MainMenu = Bar2
        BarManager1.MaxItemId = 6
        ' 
        ' Bar2
        ' 
        Bar2.BarName = "Main menu"
        Bar2.DockCol = 0
        Bar2.DockRow = 0
        Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(bBtnPreferences), New DevExpress.XtraBars.LinkPersistInfo(bbtnEditSelectedTags)})
        Bar2.OptionsBar.AllowQuickCustomization = False
        Bar2.OptionsBar.DrawDragBorder = False
        Bar2.OptionsBar.UseWholeRow = True
        Bar2.Text = "Main menu"
        ' 
        ' bBtnPreferences
        ' 
        bBtnPreferences.Caption = "Preferences"
        bBtnPreferences.Id = 4
        bBtnPreferences.ItemAppearance.Normal.Font = New Font("Tahoma", 9F, FontStyle.Regular, GraphicsUnit.Point)
        bBtnPreferences.ItemAppearance.Normal.Options.UseFont = True
        bBtnPreferences.Name = "bBtnPreferences"
        ' 
        ' bbtnEditSelectedTags
        ' 
        bbtnEditSelectedTags.Caption = "Edit Selected Tags"
        bbtnEditSelectedTags.Id = 5
        bbtnEditSelectedTags.ItemAppearance.Normal.Font = New Font("Tahoma", 9F, FontStyle.Regular, GraphicsUnit.Point)
        bbtnEditSelectedTags.ItemAppearance.Normal.Options.UseFont = True
        bbtnEditSelectedTags.Name = "bbtnEditSelectedTags"
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(1030, 21)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 488)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(1030, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 21)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 467)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(1030, 21)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 467)
        ' 
        ' BarButtonItem1
        ' 
        BarButtonItem1.ActAsDropDown = True
        BarButtonItem1.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        BarButtonItem1.Caption = "Preferences"
        BarButtonItem1.DropDownControl = PopupMenu1
        BarButtonItem1.Id = 0
        BarButtonItem1.Name = "BarButtonItem1"
        ' 
        ' PopupMenu1
        ' 
        PopupMenu1.Manager = BarManager1
        PopupMenu1.Name = "PopupMenu1"
        ' 
        ' BarMenu
        ' 
        BarMenu.Caption = "Menu"
        BarMenu.Id = 1
        BarMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(barCopySourceAlbumFolders), New DevExpress.XtraBars.LinkPersistInfo(barPreferences)})
        BarMenu.Name = "BarMenu"
        ' 
        ' barCopySourceAlbumFolders
        ' 
        barCopySourceAlbumFolders.Caption = "Copy Source Album Folders"
        barCopySourceAlbumFolders.Id = 2
        barCopySourceAlbumFolders.Name = "barCopySourceAlbumFolders"
        barCopySourceAlbumFolders.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        ' 
        ' barPreferences
        ' 
        barPreferences.Caption = "Preferences"
        barPreferences.Id = 3
        barPreferences.Name = "barPreferences"
        ' 
        ' lblTop
        ' 
        lblTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblTop.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic, GraphicsUnit.Point)
        lblTop.Appearance.Options.UseFont = True
        lblTop.Appearance.Options.UseTextOptions = True
        lblTop.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        lblTop.Location = New Point(94, 30)
        lblTop.Name = "lblTop"
        lblTop.Size = New Size(235, 13)
        lblTop.TabIndex = 66
        lblTop.Text = "Folders with File pair Errors will not be processed"
        ' 
        ' chkDeleteStereoInputFiles
        ' 
        chkDeleteStereoInputFiles.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        chkDeleteStereoInputFiles.Enabled = False
        chkDeleteStereoInputFiles.Location = New Point(671, 455)
        chkDeleteStereoInputFiles.MenuManager = BarManager1
        chkDeleteStereoInputFiles.Name = "chkDeleteStereoInputFiles"
        chkDeleteStereoInputFiles.Properties.Caption = "Delete all Stereo files"
        chkDeleteStereoInputFiles.Size = New Size(133, 18)
        chkDeleteStereoInputFiles.TabIndex = 71
        ' 
        ' txtDestination
        ' 
        txtDestination.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        txtDestination.Location = New Point(128, 454)
        txtDestination.Name = "txtDestination"
        txtDestination.Size = New Size(389, 20)
        txtDestination.TabIndex = 76
        txtDestination.Visible = False
        ' 
        ' btnBrowse
        ' 
        btnBrowse.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnBrowse.Location = New Point(523, 452)
        btnBrowse.Name = "btnBrowse"
        btnBrowse.Size = New Size(77, 24)
        btnBrowse.TabIndex = 78
        btnBrowse.Text = "Browse"
        btnBrowse.Visible = False
        ' 
        ' lblDestination
        ' 
        lblDestination.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lblDestination.Location = New Point(11, 457)
        lblDestination.Name = "lblDestination"
        lblDestination.Size = New Size(91, 13)
        lblDestination.TabIndex = 77
        lblDestination.Text = "Destination Folder:"
        lblDestination.Visible = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        LabelControl1.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic, GraphicsUnit.Point)
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Appearance.Options.UseTextOptions = True
        LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        LabelControl1.Location = New Point(472, 30)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(437, 13)
        LabelControl1.TabIndex = 83
        LabelControl1.Text = "Double-click on Folder Name column to Open. Double-click on Artwork columns to View/Add."
        ' 
        ' btnRefresh
        ' 
        btnRefresh.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRefresh.Enabled = False
        btnRefresh.Location = New Point(924, 106)
        btnRefresh.Name = "btnRefresh"
        btnRefresh.Size = New Size(94, 23)
        btnRefresh.TabIndex = 88
        btnRefresh.Text = "Refresh"
        ' 
        ' btnChannelVolume
        ' 
        btnChannelVolume.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnChannelVolume.Enabled = False
        btnChannelVolume.Location = New Point(924, 251)
        btnChannelVolume.Name = "btnChannelVolume"
        btnChannelVolume.Size = New Size(94, 23)
        btnChannelVolume.TabIndex = 93
        btnChannelVolume.Text = "Channel Volume"
        ' 
        ' frmCopyPenteoTags
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1030, 488)
        Controls.Add(btnChannelVolume)
        Controls.Add(btnRefresh)
        Controls.Add(LabelControl1)
        Controls.Add(txtDestination)
        Controls.Add(btnBrowse)
        Controls.Add(lblDestination)
        Controls.Add(chkDeleteStereoInputFiles)
        Controls.Add(lblTop)
        Controls.Add(LabelProgress)
        Controls.Add(Label1)
        Controls.Add(GridControl1)
        Controls.Add(btnAddSubFolderFiles)
        Controls.Add(btnStop)
        Controls.Add(btnClear)
        Controls.Add(btnConvert)
        Controls.Add(btnRemove)
        Controls.Add(btnAddFolderFiles)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmCopyPenteoTags.IconOptions.Icon"), Icon)
        MinimumSize = New Size(960, 510)
        Name = "frmCopyPenteoTags"
        SizeGripStyle = Windows.Forms.SizeGripStyle.Show
        Text = "Update Penteo Upmixed files"
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).EndInit()
        CType(chkDeleteStereoInputFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDestination.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnAddSubFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelProgress As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraFolderBrowserDialog2 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents lblTop As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkDeleteStereoInputFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barCopySourceAlbumFolders As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barPreferences As DevExpress.XtraBars.BarButtonItem
    Private WithEvents txtDestination As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Private WithEvents lblDestination As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnChannelVolume As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbtnEditSelectedTags As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bBtnPreferences As DevExpress.XtraBars.BarButtonItem
End Class
