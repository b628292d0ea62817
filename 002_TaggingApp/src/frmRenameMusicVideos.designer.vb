Imports DevExpress.XtraBars

Partial Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRenameMusicVideos))
        btnRemove = New DevExpress.XtraEditors.SimpleButton()
        btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        btnRename = New DevExpress.XtraEditors.SimpleButton()
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Bar2 = New DevExpress.XtraBars.Bar()
        barBtnReNumberFiles = New DevExpress.XtraBars.BarButtonItem()
        bbtnDiscNoPrefix = New DevExpress.XtraBars.BarButtonItem()
        beditDiscNumber = New DevExpress.XtraBars.BarEditItem()
        RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        bbGetTracksFromMusicBrainz = New DevExpress.XtraBars.BarButtonItem()
        bbtnEditSelctedTags = New DevExpress.XtraBars.BarButtonItem()
        bbFindReplace = New DevExpress.XtraBars.BarButtonItem()
        bbCopyTitleTagToNewName = New DevExpress.XtraBars.BarButtonItem()
        bbtnGetInfofromFileName = New DevExpress.XtraBars.BarButtonItem()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        barBtnSplitMKVFile = New DevExpress.XtraBars.BarButtonItem()
        BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        bbPreferences = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        PanelControlTagRenameMode = New DevExpress.XtraEditors.PanelControl()
        chkUseArtistInFileName = New DevExpress.XtraEditors.CheckEdit()
        btnAddSubFoldersFiles = New DevExpress.XtraEditors.SimpleButton()
        btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        btnClear = New DevExpress.XtraEditors.SimpleButton()
        PanelControlSplitMode = New DevExpress.XtraEditors.PanelControl()
        btnSplitMKVFile = New DevExpress.XtraEditors.SimpleButton()
        lblOutput = New DevExpress.XtraEditors.LabelControl()
        cboOutputFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        UcntrlTagEditor1 = New ucntrlTagEditor()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        XtraOpenMKVFile = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        XtraOpenMKVMergeExeDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        btnTag = New DevExpress.XtraEditors.SimpleButton()
        btnPaste = New DevExpress.XtraEditors.SimpleButton()
        btnSaveCue = New DevExpress.XtraEditors.SimpleButton()
        cboRenameMode = New DevExpress.XtraEditors.ComboBoxEdit()
        lblRenameMode = New DevExpress.XtraEditors.LabelControl()
        chkJRiverXMLFiles = New DevExpress.XtraEditors.CheckEdit()
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        btnCancelProcessing = New DevExpress.XtraEditors.SimpleButton()
        ProgressBarControl2 = New DevExpress.XtraEditors.ProgressBarControl()
        btnPlay = New DevExpress.XtraEditors.SimpleButton()
        PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        btnTagAndRename = New DevExpress.XtraEditors.SimpleButton()
        btnExportToPDF = New DevExpress.XtraEditors.SimpleButton()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemSpinEdit1, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerControl1.Panel1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerControl1.Panel1.SuspendLayout()
        CType(SplitContainerControl1.Panel2, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerControl1.Panel2.SuspendLayout()
        SplitContainerControl1.SuspendLayout()
        CType(PanelControlTagRenameMode, ComponentModel.ISupportInitialize).BeginInit()
        PanelControlTagRenameMode.SuspendLayout()
        CType(chkUseArtistInFileName.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(PanelControlSplitMode, ComponentModel.ISupportInitialize).BeginInit()
        PanelControlSplitMode.SuspendLayout()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        XtraScrollableControl1.SuspendLayout()
        CType(cboRenameMode.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkJRiverXMLFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBarControl2.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureEdit1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnRemove
        ' 
        btnRemove.Location = New Point(277, 3)
        btnRemove.Name = "btnRemove"
        btnRemove.Size = New Size(80, 23)
        btnRemove.TabIndex = 9
        btnRemove.Text = "Remove"
        ' 
        ' btnAddFolderFiles
        ' 
        btnAddFolderFiles.Appearance.Options.UseTextOptions = True
        btnAddFolderFiles.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        btnAddFolderFiles.Location = New Point(105, 3)
        btnAddFolderFiles.Name = "btnAddFolderFiles"
        btnAddFolderFiles.Size = New Size(80, 23)
        btnAddFolderFiles.TabIndex = 7
        btnAddFolderFiles.Text = "Add Folder"
        ' 
        ' btnRename
        ' 
        btnRename.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnRename.Location = New Point(885, 719)
        btnRename.Name = "btnRename"
        btnRename.Size = New Size(78, 23)
        btnRename.TabIndex = 13
        btnRename.Text = "Rename Only"
        ' 
        ' BarManager1
        ' 
        BarManager1.Bars.AddRange(New Bar() {Bar2})
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New BarItem() {barBtnSplitMKVFile, barBtnReNumberFiles, beditDiscNumber, BarStaticItem1, bbGetTracksFromMusicBrainz, BarButtonItem1, bbCopyTitleTagToNewName, bbPreferences, BarButtonItem2, bbtnDiscNoPrefix, BarButtonItem3, bbtnEditSelctedTags, bbFindReplace, bbtnGetInfofromFileName})
        BarManager1.MainMenu = Bar2
        BarManager1.MaxItemId = 14
        BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {RepositoryItemSpinEdit1})
        ' 
        ' Bar2
        ' 
        Bar2.BarName = "Main menu"
        Bar2.DockCol = 0
        Bar2.DockRow = 0
        Bar2.DockStyle = BarDockStyle.Top
        Bar2.LinksPersistInfo.AddRange(New LinkPersistInfo() {New LinkPersistInfo(barBtnReNumberFiles), New LinkPersistInfo(bbtnDiscNoPrefix), New LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, beditDiscNumber, "", False, True, True, 31), New LinkPersistInfo(bbGetTracksFromMusicBrainz), New LinkPersistInfo(bbtnEditSelctedTags), New LinkPersistInfo(bbFindReplace), New LinkPersistInfo(bbCopyTitleTagToNewName), New LinkPersistInfo(bbtnGetInfofromFileName)})
        Bar2.OptionsBar.AllowQuickCustomization = False
        Bar2.OptionsBar.DrawDragBorder = False
        Bar2.Text = "Main menu"
        ' 
        ' barBtnReNumberFiles
        ' 
        barBtnReNumberFiles.Caption = "Re-Number Tracks"
        barBtnReNumberFiles.Id = 1
        barBtnReNumberFiles.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        barBtnReNumberFiles.ItemAppearance.Normal.Options.UseFont = True
        barBtnReNumberFiles.Name = "barBtnReNumberFiles"
        ' 
        ' bbtnDiscNoPrefix
        ' 
        bbtnDiscNoPrefix.Caption = "Disc Number Prefix"
        bbtnDiscNoPrefix.Id = 9
        bbtnDiscNoPrefix.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnDiscNoPrefix.ItemAppearance.Normal.Options.UseFont = True
        bbtnDiscNoPrefix.Name = "bbtnDiscNoPrefix"
        ' 
        ' beditDiscNumber
        ' 
        beditDiscNumber.Caption = "Disc Prefix"
        beditDiscNumber.CaptionAlignment = DevExpress.Utils.HorzAlignment.Near
        beditDiscNumber.Edit = RepositoryItemSpinEdit1
        beditDiscNumber.Id = 2
        beditDiscNumber.Name = "beditDiscNumber"
        ToolTipTitleItem1.Text = "Prefix File Names with Disc Number"
        SuperToolTip2.Items.Add(ToolTipTitleItem1)
        beditDiscNumber.SuperTip = SuperToolTip2
        ' 
        ' RepositoryItemSpinEdit1
        ' 
        RepositoryItemSpinEdit1.AutoHeight = False
        RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        RepositoryItemSpinEdit1.IsFloatValue = False
        RepositoryItemSpinEdit1.Mask.EditMask = "N00"
        RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        ' 
        ' bbGetTracksFromMusicBrainz
        ' 
        bbGetTracksFromMusicBrainz.Caption = "Get Tags from Musicbrainz"
        bbGetTracksFromMusicBrainz.Id = 4
        bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Options.UseFont = True
        bbGetTracksFromMusicBrainz.Name = "bbGetTracksFromMusicBrainz"
        bbGetTracksFromMusicBrainz.Visibility = BarItemVisibility.Never
        ' 
        ' bbtnEditSelctedTags
        ' 
        bbtnEditSelctedTags.Caption = "Edit Selected Tags"
        bbtnEditSelctedTags.Id = 11
        bbtnEditSelctedTags.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnEditSelctedTags.ItemAppearance.Normal.Options.UseFont = True
        bbtnEditSelctedTags.Name = "bbtnEditSelctedTags"
        bbtnEditSelctedTags.Visibility = BarItemVisibility.Never
        ' 
        ' bbFindReplace
        ' 
        bbFindReplace.Caption = "Find && Replace"
        bbFindReplace.Id = 12
        bbFindReplace.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbFindReplace.ItemAppearance.Normal.Options.UseFont = True
        bbFindReplace.Name = "bbFindReplace"
        ' 
        ' bbCopyTitleTagToNewName
        ' 
        bbCopyTitleTagToNewName.Caption = "Copy Title Tag to New Name"
        bbCopyTitleTagToNewName.Id = 6
        bbCopyTitleTagToNewName.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbCopyTitleTagToNewName.ItemAppearance.Normal.Options.UseFont = True
        bbCopyTitleTagToNewName.Name = "bbCopyTitleTagToNewName"
        ' 
        ' bbtnGetInfofromFileName
        ' 
        bbtnGetInfofromFileName.Caption = "Get Title from Filename"
        bbtnGetInfofromFileName.Id = 13
        bbtnGetInfofromFileName.ItemAppearance.Normal.Font = New Font("Tahoma", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        bbtnGetInfofromFileName.ItemAppearance.Normal.Options.UseFont = True
        bbtnGetInfofromFileName.Name = "bbtnGetInfofromFileName"
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(1065, 37)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 754)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(1065, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 37)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 717)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(1065, 37)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 717)
        ' 
        ' barBtnSplitMKVFile
        ' 
        barBtnSplitMKVFile.Caption = "Split MKV File"
        barBtnSplitMKVFile.Id = 0
        barBtnSplitMKVFile.Name = "barBtnSplitMKVFile"
        ' 
        ' BarStaticItem1
        ' 
        BarStaticItem1.AllowRightClickInMenu = False
        BarStaticItem1.Caption = "   Disc Number Prefix"
        BarStaticItem1.Id = 3
        BarStaticItem1.Name = "BarStaticItem1"
        ' 
        ' BarButtonItem1
        ' 
        BarButtonItem1.Caption = "BarButtonItem1"
        BarButtonItem1.Id = 5
        BarButtonItem1.Name = "BarButtonItem1"
        ' 
        ' bbPreferences
        ' 
        bbPreferences.Caption = "Preferences"
        bbPreferences.Id = 7
        bbPreferences.Name = "bbPreferences"
        ' 
        ' BarButtonItem2
        ' 
        BarButtonItem2.Caption = "Disc Number Prefix"
        BarButtonItem2.Id = 8
        BarButtonItem2.Name = "BarButtonItem2"
        ' 
        ' BarButtonItem3
        ' 
        BarButtonItem3.Caption = "Audio Streams"
        BarButtonItem3.Id = 10
        BarButtonItem3.Name = "BarButtonItem3"
        ' 
        ' SplitContainerControl1
        ' 
        SplitContainerControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainerControl1.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        SplitContainerControl1.Location = New Point(0, 24)
        SplitContainerControl1.Name = "SplitContainerControl1"
        ' 
        ' SplitContainerControl1.Panel1
        ' 
        SplitContainerControl1.Panel1.Controls.Add(PanelControlTagRenameMode)
        SplitContainerControl1.Panel1.Controls.Add(PanelControlSplitMode)
        SplitContainerControl1.Panel1.Controls.Add(GridControl1)
        SplitContainerControl1.Panel1.Text = "Panel1"
        ' 
        ' SplitContainerControl1.Panel2
        ' 
        SplitContainerControl1.Panel2.AutoScroll = True
        SplitContainerControl1.Panel2.Controls.Add(XtraScrollableControl1)
        SplitContainerControl1.Panel2.Controls.Add(LabelControl1)
        SplitContainerControl1.Panel2.Text = "Panel2"
        SplitContainerControl1.ShowSplitGlyph = DevExpress.Utils.DefaultBoolean.[True]
        SplitContainerControl1.Size = New Size(1065, 670)
        SplitContainerControl1.SplitterPosition = 361
        SplitContainerControl1.TabIndex = 139
        ' 
        ' PanelControlTagRenameMode
        ' 
        PanelControlTagRenameMode.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        PanelControlTagRenameMode.Controls.Add(chkUseArtistInFileName)
        PanelControlTagRenameMode.Controls.Add(btnAddSubFoldersFiles)
        PanelControlTagRenameMode.Controls.Add(btnAddFolderFiles)
        PanelControlTagRenameMode.Controls.Add(btnAddFiles)
        PanelControlTagRenameMode.Controls.Add(btnRemove)
        PanelControlTagRenameMode.Controls.Add(btnClear)
        PanelControlTagRenameMode.Location = New Point(3, 3)
        PanelControlTagRenameMode.Name = "PanelControlTagRenameMode"
        PanelControlTagRenameMode.Size = New Size(672, 31)
        PanelControlTagRenameMode.TabIndex = 1
        ' 
        ' chkUseArtistInFileName
        ' 
        chkUseArtistInFileName.Location = New Point(449, 6)
        chkUseArtistInFileName.Margin = New Padding(3, 2, 3, 2)
        chkUseArtistInFileName.Name = "chkUseArtistInFileName"
        chkUseArtistInFileName.Properties.Caption = "Use Artist Name in File Name"
        chkUseArtistInFileName.Size = New Size(189, 22)
        chkUseArtistInFileName.TabIndex = 77
        ' 
        ' btnAddSubFoldersFiles
        ' 
        btnAddSubFoldersFiles.Appearance.Options.UseTextOptions = True
        btnAddSubFoldersFiles.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        btnAddSubFoldersFiles.Location = New Point(10, 3)
        btnAddSubFoldersFiles.Name = "btnAddSubFoldersFiles"
        btnAddSubFoldersFiles.Size = New Size(89, 23)
        btnAddSubFoldersFiles.TabIndex = 6
        btnAddSubFoldersFiles.Text = "Add Sub Folders"
        ' 
        ' btnAddFiles
        ' 
        btnAddFiles.Location = New Point(191, 3)
        btnAddFiles.Name = "btnAddFiles"
        btnAddFiles.Size = New Size(80, 23)
        btnAddFiles.TabIndex = 8
        btnAddFiles.Text = "Add Files"
        ' 
        ' btnClear
        ' 
        btnClear.Enabled = False
        btnClear.Location = New Point(363, 3)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(80, 23)
        btnClear.TabIndex = 10
        btnClear.Text = "Clear List"
        ' 
        ' PanelControlSplitMode
        ' 
        PanelControlSplitMode.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        PanelControlSplitMode.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        PanelControlSplitMode.Controls.Add(btnSplitMKVFile)
        PanelControlSplitMode.Controls.Add(lblOutput)
        PanelControlSplitMode.Controls.Add(cboOutputFormat)
        PanelControlSplitMode.Controls.Add(ProgressBarControl1)
        PanelControlSplitMode.Location = New Point(3, 3)
        PanelControlSplitMode.Name = "PanelControlSplitMode"
        PanelControlSplitMode.Size = New Size(609, 31)
        PanelControlSplitMode.TabIndex = 0
        ' 
        ' btnSplitMKVFile
        ' 
        btnSplitMKVFile.Location = New Point(4, 3)
        btnSplitMKVFile.Name = "btnSplitMKVFile"
        btnSplitMKVFile.Size = New Size(94, 23)
        btnSplitMKVFile.TabIndex = 0
        btnSplitMKVFile.Text = "Split MKV File"
        ' 
        ' lblOutput
        ' 
        lblOutput.Location = New Point(111, 9)
        lblOutput.Name = "lblOutput"
        lblOutput.Size = New Size(38, 13)
        lblOutput.TabIndex = 111
        lblOutput.Text = "Output:"
        lblOutput.Visible = False
        ' 
        ' cboOutputFormat
        ' 
        cboOutputFormat.Location = New Point(155, 6)
        cboOutputFormat.Name = "cboOutputFormat"
        cboOutputFormat.Properties.Appearance.Options.UseFont = True
        cboOutputFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFormat.Properties.Items.AddRange(New Object() {"MKV", "MP4"})
        cboOutputFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboOutputFormat.Size = New Size(58, 28)
        cboOutputFormat.TabIndex = 112
        cboOutputFormat.Visible = False
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBarControl1.Location = New Point(221, 8)
        ProgressBarControl1.MenuManager = BarManager1
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New Size(381, 15)
        ProgressBarControl1.TabIndex = 59
        ProgressBarControl1.Visible = False
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 9F)
        GridControl1.Location = New Point(7, 37)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(681, 633)
        GridControl1.TabIndex = 39
        GridControl1.UseDirectXPaint = DevExpress.Utils.DefaultBoolean.[True]
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ColumnAutoWidth = False
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        XtraScrollableControl1.Controls.Add(UcntrlTagEditor1)
        XtraScrollableControl1.Location = New Point(0, 0)
        XtraScrollableControl1.Margin = New Padding(0)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New Size(361, 668)
        XtraScrollableControl1.TabIndex = 133
        ' 
        ' UcntrlTagEditor1
        ' 
        UcntrlTagEditor1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        UcntrlTagEditor1.AutoSizeMode = AutoSizeMode.GrowAndShrink
        UcntrlTagEditor1.Location = New Point(0, 37)
        UcntrlTagEditor1.Margin = New Padding(2, 2, 0, 2)
        UcntrlTagEditor1.Name = "UcntrlTagEditor1"
        UcntrlTagEditor1.Size = New Size(348, 621)
        UcntrlTagEditor1.TabIndex = 122
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Appearance.BackColor = Color.Transparent
        LabelControl1.Appearance.Font = New Font("Tahoma", 9F)
        LabelControl1.Appearance.Options.UseBackColor = True
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(4, 15)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(61, 14)
        LabelControl1.TabIndex = 132
        LabelControl1.Text = "Tag Editor:"
        ' 
        ' XtraOpenMKVFile
        ' 
        XtraOpenMKVFile.FileName = Nothing
        XtraOpenMKVFile.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraOpenMKVMergeExeDialog
        ' 
        XtraOpenMKVMergeExeDialog.FileName = "mkvmerge.exe"
        XtraOpenMKVMergeExeDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' btnTag
        ' 
        btnTag.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnTag.Location = New Point(801, 719)
        btnTag.Name = "btnTag"
        btnTag.Size = New Size(78, 23)
        btnTag.TabIndex = 14
        btnTag.Text = "Tag Only"
        btnTag.Visible = False
        ' 
        ' btnPaste
        ' 
        btnPaste.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnPaste.Location = New Point(8, 719)
        btnPaste.Name = "btnPaste"
        btnPaste.Size = New Size(189, 23)
        btnPaste.TabIndex = 54
        btnPaste.Text = "Paste Track Titles list from clipboard"
        ' 
        ' btnSaveCue
        ' 
        btnSaveCue.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSaveCue.Location = New Point(714, 719)
        btnSaveCue.Name = "btnSaveCue"
        btnSaveCue.Size = New Size(75, 23)
        btnSaveCue.TabIndex = 15
        btnSaveCue.Text = "Save Cue"
        ' 
        ' cboRenameMode
        ' 
        cboRenameMode.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cboRenameMode.Location = New Point(983, 2)
        cboRenameMode.MenuManager = BarManager1
        cboRenameMode.Name = "cboRenameMode"
        cboRenameMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboRenameMode.Properties.Items.AddRange(New Object() {"Audio", "Video"})
        cboRenameMode.Size = New Size(75, 28)
        cboRenameMode.TabIndex = 75
        cboRenameMode.Visible = False
        ' 
        ' lblRenameMode
        ' 
        lblRenameMode.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblRenameMode.Appearance.BackColor = Color.Transparent
        lblRenameMode.Appearance.Options.UseBackColor = True
        lblRenameMode.Location = New Point(906, 5)
        lblRenameMode.Name = "lblRenameMode"
        lblRenameMode.Size = New Size(72, 13)
        lblRenameMode.TabIndex = 76
        lblRenameMode.Text = "Rename Mode:"
        lblRenameMode.Visible = False
        ' 
        ' chkJRiverXMLFiles
        ' 
        chkJRiverXMLFiles.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        chkJRiverXMLFiles.Location = New Point(303, 722)
        chkJRiverXMLFiles.MenuManager = BarManager1
        chkJRiverXMLFiles.Name = "chkJRiverXMLFiles"
        chkJRiverXMLFiles.Properties.Caption = "Create/Update JRiver XML tagging files for MKVs"
        chkJRiverXMLFiles.Size = New Size(259, 22)
        chkJRiverXMLFiles.TabIndex = 86
        chkJRiverXMLFiles.Visible = False
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' btnCancelProcessing
        ' 
        btnCancelProcessing.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnCancelProcessing.DialogResult = DialogResult.Cancel
        btnCancelProcessing.Location = New Point(203, 719)
        btnCancelProcessing.Name = "btnCancelProcessing"
        btnCancelProcessing.Size = New Size(94, 23)
        btnCancelProcessing.TabIndex = 96
        btnCancelProcessing.Text = "Cancel Processing"
        btnCancelProcessing.Visible = False
        ' 
        ' ProgressBarControl2
        ' 
        ProgressBarControl2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBarControl2.Location = New Point(12, 698)
        ProgressBarControl2.MenuManager = BarManager1
        ProgressBarControl2.Name = "ProgressBarControl2"
        ProgressBarControl2.Properties.ShowTitle = True
        ProgressBarControl2.Size = New Size(676, 15)
        ProgressBarControl2.TabIndex = 101
        ProgressBarControl2.Visible = False
        ' 
        ' btnPlay
        ' 
        btnPlay.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnPlay.Enabled = False
        btnPlay.Location = New Point(531, 719)
        btnPlay.Name = "btnPlay"
        btnPlay.Size = New Size(89, 23)
        btnPlay.TabIndex = 11
        btnPlay.Text = "Play"
        ' 
        ' PictureEdit1
        ' 
        PictureEdit1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        PictureEdit1.Location = New Point(984, 642)
        PictureEdit1.MenuManager = BarManager1
        PictureEdit1.Name = "PictureEdit1"
        PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        PictureEdit1.Size = New Size(45, 30)
        PictureEdit1.TabIndex = 127
        PictureEdit1.Visible = False
        ' 
        ' btnTagAndRename
        ' 
        btnTagAndRename.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnTagAndRename.Location = New Point(969, 719)
        btnTagAndRename.Name = "btnTagAndRename"
        btnTagAndRename.Size = New Size(89, 23)
        btnTagAndRename.TabIndex = 12
        btnTagAndRename.Text = "Tag && Rename"
        ' 
        ' btnExportToPDF
        ' 
        btnExportToPDF.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnExportToPDF.Location = New Point(626, 719)
        btnExportToPDF.Name = "btnExportToPDF"
        btnExportToPDF.Size = New Size(81, 24)
        btnExportToPDF.TabIndex = 137
        btnExportToPDF.Text = "Export/Print"
        ' 
        ' frmRenameMusicVideos
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1065, 754)
        Controls.Add(SplitContainerControl1)
        Controls.Add(btnExportToPDF)
        Controls.Add(btnTagAndRename)
        Controls.Add(PictureEdit1)
        Controls.Add(btnPlay)
        Controls.Add(ProgressBarControl2)
        Controls.Add(btnCancelProcessing)
        Controls.Add(chkJRiverXMLFiles)
        Controls.Add(lblRenameMode)
        Controls.Add(cboRenameMode)
        Controls.Add(btnSaveCue)
        Controls.Add(btnPaste)
        Controls.Add(btnTag)
        Controls.Add(btnRename)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        DoubleBuffered = True
        IconOptions.Icon = CType(resources.GetObject("frmRenameMusicVideos.IconOptions.Icon"), Icon)
        MinimumSize = New Size(970, 578)
        Name = "frmRenameMusicVideos"
        SizeGripStyle = SizeGripStyle.Show
        Text = "Rename Video Files (from Clipboard or Manual Edit)"
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemSpinEdit1, ComponentModel.ISupportInitialize).EndInit()
        CType(SplitContainerControl1.Panel1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.Panel1.ResumeLayout(False)
        CType(SplitContainerControl1.Panel2, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.Panel2.ResumeLayout(False)
        SplitContainerControl1.Panel2.PerformLayout()
        CType(SplitContainerControl1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.ResumeLayout(False)
        CType(PanelControlTagRenameMode, ComponentModel.ISupportInitialize).EndInit()
        PanelControlTagRenameMode.ResumeLayout(False)
        CType(chkUseArtistInFileName.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(PanelControlSplitMode, ComponentModel.ISupportInitialize).EndInit()
        PanelControlSplitMode.ResumeLayout(False)
        PanelControlSplitMode.PerformLayout()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        XtraScrollableControl1.ResumeLayout(False)
        CType(cboRenameMode.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkJRiverXMLFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBarControl2.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureEdit1.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
