<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannelSplitMerge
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChannelSplitMerge))
        Me.TabPane1 = New DevExpress.XtraBars.Navigation.TabPane()
        Me.TabNavPageSplit = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.lblSplitStatus = New DevExpress.XtraEditors.LabelControl()
        Me.ProgressBarSplit = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.chkSplitUseSourceFolder = New DevExpress.XtraEditors.CheckEdit()
        Me.txtSplitOutputFolder = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowseSplitFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TabNavPageMerge = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.ProgressBarMerge = New DevExpress.XtraEditors.ProgressBarControl()
        Me.XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.UctrlFileMergeList2 = New TaggingApp.uctrlFileMergeList()
        Me.lblChannelLayout = New DevExpress.XtraEditors.LabelControl()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.btnProcess = New DevExpress.XtraEditors.SimpleButton()
        Me.lblMode = New DevExpress.XtraEditors.LabelControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarMenu = New DevExpress.XtraBars.BarSubItem()
        Me.barCopySourceAlbumFolders = New DevExpress.XtraBars.BarButtonItem()
        Me.barPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.BarCheckItem1 = New DevExpress.XtraBars.BarCheckItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.chkMergePrefixOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.UctrlChannelsSplit = New TaggingApp.uctrlChannels()
        Me.cboMergeChannelLayouts = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.TabPane1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPane1.SuspendLayout()
        Me.TabNavPageSplit.SuspendLayout()
        CType(Me.ProgressBarSplit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSplitUseSourceFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSplitOutputFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabNavPageMerge.SuspendLayout()
        CType(Me.ProgressBarMerge.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraScrollableControl1.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMergePrefixOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMergeChannelLayouts.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabPane1
        '
        Me.TabPane1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabPane1.Controls.Add(Me.TabNavPageSplit)
        Me.TabPane1.Controls.Add(Me.TabNavPageMerge)
        Me.TabPane1.Location = New System.Drawing.Point(12, 26)
        Me.TabPane1.Name = "TabPane1"
        Me.TabPane1.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.TabNavPageSplit, Me.TabNavPageMerge})
        Me.TabPane1.RegularSize = New System.Drawing.Size(693, 569)
        Me.TabPane1.SelectedPage = Me.TabNavPageMerge
        Me.TabPane1.ShowToolTips = DevExpress.Utils.DefaultBoolean.[False]
        Me.TabPane1.Size = New System.Drawing.Size(693, 569)
        Me.TabPane1.TabIndex = 0
        Me.TabPane1.TransitionType = DevExpress.Utils.Animation.Transitions.Fade
        '
        'TabNavPageSplit
        '
        Me.TabNavPageSplit.Caption = "Split into Mono files"
        Me.TabNavPageSplit.Controls.Add(Me.lblSplitStatus)
        Me.TabNavPageSplit.Controls.Add(Me.ProgressBarSplit)
        Me.TabNavPageSplit.Controls.Add(Me.LabelControl1)
        Me.TabNavPageSplit.Controls.Add(Me.chkSplitUseSourceFolder)
        Me.TabNavPageSplit.Controls.Add(Me.txtSplitOutputFolder)
        Me.TabNavPageSplit.Controls.Add(Me.btnBrowseSplitFolder)
        Me.TabNavPageSplit.Controls.Add(Me.GridControl1)
        Me.TabNavPageSplit.ImageOptions.Image = CType(resources.GetObject("TabNavPageSplit.ImageOptions.Image"), System.Drawing.Image)
        Me.TabNavPageSplit.ItemShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        Me.TabNavPageSplit.Name = "TabNavPageSplit"
        Me.TabNavPageSplit.Properties.ShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        Me.TabNavPageSplit.Size = New System.Drawing.Size(693, 523)
        '
        'lblSplitStatus
        '
        Me.lblSplitStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSplitStatus.Location = New System.Drawing.Point(3, 496)
        Me.lblSplitStatus.Name = "lblSplitStatus"
        Me.lblSplitStatus.Size = New System.Drawing.Size(31, 13)
        Me.lblSplitStatus.TabIndex = 72
        Me.lblSplitStatus.Text = "Status"
        '
        'ProgressBarSplit
        '
        Me.ProgressBarSplit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarSplit.Location = New System.Drawing.Point(187, 500)
        Me.ProgressBarSplit.Name = "ProgressBarSplit"
        Me.ProgressBarSplit.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.ProgressBarSplit.Properties.ShowTitle = True
        Me.ProgressBarSplit.Size = New System.Drawing.Size(422, 13)
        Me.ProgressBarSplit.TabIndex = 88
        Me.ProgressBarSplit.Visible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Location = New System.Drawing.Point(3, 476)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl1.TabIndex = 71
        Me.LabelControl1.Text = "Output Folder:"
        '
        'chkSplitUseSourceFolder
        '
        Me.chkSplitUseSourceFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSplitUseSourceFolder.Location = New System.Drawing.Point(93, 476)
        Me.chkSplitUseSourceFolder.Name = "chkSplitUseSourceFolder"
        Me.chkSplitUseSourceFolder.Properties.Caption = "Source Folder"
        Me.chkSplitUseSourceFolder.Size = New System.Drawing.Size(88, 20)
        Me.chkSplitUseSourceFolder.TabIndex = 58
        '
        'txtSplitOutputFolder
        '
        Me.txtSplitOutputFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSplitOutputFolder.Location = New System.Drawing.Point(187, 474)
        Me.txtSplitOutputFolder.Name = "txtSplitOutputFolder"
        Me.txtSplitOutputFolder.Size = New System.Drawing.Size(422, 22)
        Me.txtSplitOutputFolder.TabIndex = 55
        '
        'btnBrowseSplitFolder
        '
        Me.btnBrowseSplitFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseSplitFolder.Location = New System.Drawing.Point(615, 472)
        Me.btnBrowseSplitFolder.Name = "btnBrowseSplitFolder"
        Me.btnBrowseSplitFolder.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseSplitFolder.TabIndex = 57
        Me.btnBrowseSplitFolder.Text = "Browse"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(693, 467)
        Me.GridControl1.TabIndex = 54
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'TabNavPageMerge
        '
        Me.TabNavPageMerge.Caption = "Merge Mono files to MCH file"
        Me.TabNavPageMerge.Controls.Add(Me.ProgressBarMerge)
        Me.TabNavPageMerge.Controls.Add(Me.XtraScrollableControl1)
        Me.TabNavPageMerge.ImageOptions.Image = CType(resources.GetObject("TabNavPageMerge.ImageOptions.Image"), System.Drawing.Image)
        Me.TabNavPageMerge.ItemShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        Me.TabNavPageMerge.Name = "TabNavPageMerge"
        Me.TabNavPageMerge.Properties.AppearanceCaption.Options.UseImage = True
        Me.TabNavPageMerge.Properties.AppearanceCaption.Options.UseTextOptions = True
        Me.TabNavPageMerge.Properties.ShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        Me.TabNavPageMerge.Size = New System.Drawing.Size(693, 518)
        '
        'ProgressBarMerge
        '
        Me.ProgressBarMerge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarMerge.Location = New System.Drawing.Point(0, 505)
        Me.ProgressBarMerge.Name = "ProgressBarMerge"
        Me.ProgressBarMerge.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.ProgressBarMerge.Properties.ShowTitle = True
        Me.ProgressBarMerge.Size = New System.Drawing.Size(687, 10)
        Me.ProgressBarMerge.TabIndex = 89
        Me.ProgressBarMerge.Visible = False
        '
        'XtraScrollableControl1
        '
        Me.XtraScrollableControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraScrollableControl1.Controls.Add(Me.UctrlFileMergeList2)
        Me.XtraScrollableControl1.Location = New System.Drawing.Point(3, 0)
        Me.XtraScrollableControl1.Name = "XtraScrollableControl1"
        Me.XtraScrollableControl1.Size = New System.Drawing.Size(687, 502)
        Me.XtraScrollableControl1.TabIndex = 0
        '
        'UctrlFileMergeList2
        '
        Me.UctrlFileMergeList2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UctrlFileMergeList2.FileName = ""
        Me.UctrlFileMergeList2.FolderName = Nothing
        Me.UctrlFileMergeList2.Location = New System.Drawing.Point(3, 3)
        Me.UctrlFileMergeList2.Margin = New System.Windows.Forms.Padding(4)
        Me.UctrlFileMergeList2.Name = "UctrlFileMergeList2"
        Me.UctrlFileMergeList2.Size = New System.Drawing.Size(680, 98)
        Me.UctrlFileMergeList2.TabIndex = 0
        Me.UctrlFileMergeList2.Visible = False
        '
        'lblChannelLayout
        '
        Me.lblChannelLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChannelLayout.Location = New System.Drawing.Point(434, 610)
        Me.lblChannelLayout.Name = "lblChannelLayout"
        Me.lblChannelLayout.Size = New System.Drawing.Size(79, 13)
        Me.lblChannelLayout.TabIndex = 4
        Me.lblChannelLayout.Tag = "tt"
        Me.lblChannelLayout.Text = "Channel Layout:"
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFiles.Location = New System.Drawing.Point(723, 109)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(80, 23)
        Me.btnAddFiles.TabIndex = 64
        Me.btnAddFiles.Text = "Add Files"
        '
        'btnAddFolderFiles
        '
        Me.btnAddFolderFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolderFiles.Location = New System.Drawing.Point(723, 80)
        Me.btnAddFolderFiles.Name = "btnAddFolderFiles"
        Me.btnAddFolderFiles.Size = New System.Drawing.Size(80, 23)
        Me.btnAddFolderFiles.TabIndex = 63
        Me.btnAddFolderFiles.Text = "Add Folder"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Enabled = False
        Me.btnClear.Location = New System.Drawing.Point(723, 191)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(80, 23)
        Me.btnClear.TabIndex = 66
        Me.btnClear.Text = "Clear List"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(723, 162)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(80, 23)
        Me.btnRemove.TabIndex = 65
        Me.btnRemove.Text = "Remove"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'XtraAddFilesDialog
        '
        Me.XtraAddFilesDialog.FileName = Nothing
        Me.XtraAddFilesDialog.Multiselect = True
        Me.XtraAddFilesDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'btnProcess
        '
        Me.btnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProcess.Location = New System.Drawing.Point(723, 584)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(80, 23)
        Me.btnProcess.TabIndex = 73
        Me.btnProcess.Text = "Process"
        '
        'lblMode
        '
        Me.lblMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMode.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMode.Appearance.Options.UseFont = True
        Me.lblMode.Appearance.Options.UseTextOptions = True
        Me.lblMode.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblMode.AutoEllipsis = True
        Me.lblMode.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblMode.Location = New System.Drawing.Point(716, 61)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(94, 13)
        Me.lblMode.TabIndex = 98
        Me.lblMode.Text = "Mode"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.BarMenu, Me.barCopySourceAlbumFolders, Me.barPreferences, Me.BarCheckItem1})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 5
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarMenu)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'BarMenu
        '
        Me.BarMenu.Caption = "Preferences"
        Me.BarMenu.Id = 1
        Me.BarMenu.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarMenu.ItemAppearance.Normal.Options.UseFont = True
        Me.BarMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barCopySourceAlbumFolders), New DevExpress.XtraBars.LinkPersistInfo(Me.barPreferences), New DevExpress.XtraBars.LinkPersistInfo(Me.BarCheckItem1)})
        Me.BarMenu.Name = "BarMenu"
        Me.BarMenu.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'barCopySourceAlbumFolders
        '
        Me.barCopySourceAlbumFolders.Caption = "Copy Source Album Folders"
        Me.barCopySourceAlbumFolders.Id = 2
        Me.barCopySourceAlbumFolders.Name = "barCopySourceAlbumFolders"
        Me.barCopySourceAlbumFolders.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'barPreferences
        '
        Me.barPreferences.Caption = "Preferences"
        Me.barPreferences.Id = 3
        Me.barPreferences.Name = "barPreferences"
        '
        'BarCheckItem1
        '
        Me.BarCheckItem1.Caption = "Rename Side Channels to Rears"
        Me.BarCheckItem1.Id = 4
        Me.BarCheckItem1.Name = "BarCheckItem1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(822, 30)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 635)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(822, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 30)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 605)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(822, 30)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 605)
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.ActAsDropDown = True
        Me.BarButtonItem1.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.BarButtonItem1.Caption = "Preferences"
        Me.BarButtonItem1.DropDownControl = Me.PopupMenu1
        Me.BarButtonItem1.Id = 0
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Manager = Me.BarManager1
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'chkMergePrefixOnly
        '
        Me.chkMergePrefixOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMergePrefixOnly.Location = New System.Drawing.Point(723, 138)
        Me.chkMergePrefixOnly.MenuManager = Me.BarManager1
        Me.chkMergePrefixOnly.Name = "chkMergePrefixOnly"
        Me.chkMergePrefixOnly.Properties.Caption = "File Prefix Only"
        Me.chkMergePrefixOnly.Size = New System.Drawing.Size(99, 20)
        Me.chkMergePrefixOnly.TabIndex = 103
        '
        'UctrlChannelsSplit
        '
        Me.UctrlChannelsSplit.AllChannels = False
        Me.UctrlChannelsSplit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UctrlChannelsSplit.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.UctrlChannelsSplit.BL = False
        Me.UctrlChannelsSplit.BR = False
        Me.UctrlChannelsSplit.C = False
        Me.UctrlChannelsSplit.FL = False
        Me.UctrlChannelsSplit.FR = False
        Me.UctrlChannelsSplit.LFE = False
        Me.UctrlChannelsSplit.Location = New System.Drawing.Point(717, 438)
        Me.UctrlChannelsSplit.Margin = New System.Windows.Forms.Padding(4)
        Me.UctrlChannelsSplit.Name = "UctrlChannelsSplit"
        Me.UctrlChannelsSplit.Size = New System.Drawing.Size(94, 126)
        Me.UctrlChannelsSplit.SL = False
        Me.UctrlChannelsSplit.SR = False
        Me.UctrlChannelsSplit.TabIndex = 108
        '
        'cboMergeChannelLayouts
        '
        Me.cboMergeChannelLayouts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboMergeChannelLayouts.Location = New System.Drawing.Point(519, 603)
        Me.cboMergeChannelLayouts.Name = "cboMergeChannelLayouts"
        Me.cboMergeChannelLayouts.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboMergeChannelLayouts.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboMergeChannelLayouts.Size = New System.Drawing.Size(170, 22)
        Me.cboMergeChannelLayouts.TabIndex = 5
        '
        'frmChannelSplitMerge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(822, 635)
        Me.Controls.Add(Me.UctrlChannelsSplit)
        Me.Controls.Add(Me.lblChannelLayout)
        Me.Controls.Add(Me.cboMergeChannelLayouts)
        Me.Controls.Add(Me.chkMergePrefixOnly)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnAddFolderFiles)
        Me.Controls.Add(Me.TabPane1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmChannelSplitMerge.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(815, 374)
        Me.Name = "frmChannelSplitMerge"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Audio Channel Exraction and Merging"
        CType(Me.TabPane1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPane1.ResumeLayout(False)
        Me.TabNavPageSplit.ResumeLayout(False)
        Me.TabNavPageSplit.PerformLayout()
        CType(Me.ProgressBarSplit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSplitUseSourceFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSplitOutputFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabNavPageMerge.ResumeLayout(False)
        CType(Me.ProgressBarMerge.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraScrollableControl1.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMergePrefixOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMergeChannelLayouts.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabPane1 As DevExpress.XtraBars.Navigation.TabPane
    Friend WithEvents TabNavPageSplit As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TabNavPageMerge As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkSplitUseSourceFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents txtSplitOutputFolder As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowseSplitFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSplitStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnProcess As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ProgressBarSplit As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents lblChannelLayout As DevExpress.XtraEditors.LabelControl
    Friend WithEvents UctrlFileMergeList1 As TaggingApp.uctrlFileMergeList
    Friend WithEvents UctrlChannelsSplit As TaggingApp.uctrlChannels
    Friend WithEvents ProgressBarMerge As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblMode As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents BarMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barCopySourceAlbumFolders As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarCheckItem1 As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkMergePrefixOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents UctrlFileMergeList2 As TaggingApp.uctrlFileMergeList
    Friend WithEvents UctrlChannels1 As TaggingApp.uctrlChannels
    Friend WithEvents cboMergeChannelLayouts As DevExpress.XtraEditors.ComboBoxEdit
End Class
