Partial Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConvertMKVtoFLAC))
        btnPaste = New DevExpress.XtraEditors.SimpleButton()
        btnRename = New DevExpress.XtraEditors.SimpleButton()
        ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Bar2 = New DevExpress.XtraBars.Bar()
        BaBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        bbGetTracksFromMusicBrainz = New DevExpress.XtraBars.BarButtonItem()
        bbtnEditSelctedTags = New DevExpress.XtraBars.BarButtonItem()
        bbFindReplace = New DevExpress.XtraBars.BarButtonItem()
        bbtnRemoveTrack = New DevExpress.XtraBars.BarButtonItem()
        bbtnClearList = New DevExpress.XtraBars.BarButtonItem()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        barBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        barBtnAbout = New DevExpress.XtraBars.BarButtonItem()
        BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        SkinBarSubItem1 = New DevExpress.XtraBars.SkinBarSubItem()
        BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        btnCheckForUpdate = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        btnStop = New DevExpress.XtraEditors.SimpleButton()
        XtraOpenMKVFile = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        btnSaveCue = New DevExpress.XtraEditors.SimpleButton()
        btnPlay = New DevExpress.XtraEditors.SimpleButton()
        PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        btnGetArtwork = New DevExpress.XtraEditors.SimpleButton()
        SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        cboOutputFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        btnOpenMKVFile = New DevExpress.XtraEditors.SimpleButton()
        lblAudioStream = New DevExpress.XtraEditors.LabelControl()
        lblStatus = New DevExpress.XtraEditors.LabelControl()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        UcntrlTagEditor1 = New ucntrlTagEditor()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        btnReplayGain = New DevExpress.XtraEditors.SimpleButton()
        MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureEdit1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerControl1.Panel1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerControl1.Panel1.SuspendLayout()
        CType(SplitContainerControl1.Panel2, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerControl1.Panel2.SuspendLayout()
        SplitContainerControl1.SuspendLayout()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).BeginInit()
        XtraScrollableControl1.SuspendLayout()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnPaste
        ' 
        btnPaste.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnPaste.Location = New Point(12, 725)
        btnPaste.Name = "btnPaste"
        btnPaste.Size = New Size(185, 23)
        btnPaste.TabIndex = 30
        btnPaste.Text = "Paste Track Titles list from clipboard"
        ' 
        ' btnRename
        ' 
        btnRename.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnRename.Location = New Point(790, 725)
        btnRename.Name = "btnRename"
        btnRename.Size = New Size(93, 23)
        btnRename.TabIndex = 28
        btnRename.Text = "Tag && Rename"
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBar1.Location = New Point(12, 711)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(871, 8)
        ProgressBar1.TabIndex = 33
        ProgressBar1.Visible = False
        ' 
        ' BarManager1
        ' 
        BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Bar2})
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {barBtnPreferences, barBtnAbout, BarSubItem1, SkinBarSubItem1, BarSubItem2, BarButtonItem1, BarButtonItem2, BarButtonItem3, BarButtonItem4, BarButtonItem5, BarButtonItem6, BarButtonItem7, BarButtonItem8, BarButtonItem9, btnCheckForUpdate, BarButtonItem10, BaBtnPreferences, bbtnEditSelctedTags, bbtnRemoveTrack, bbtnClearList, bbGetTracksFromMusicBrainz, bbFindReplace})
        BarManager1.MainMenu = Bar2
        BarManager1.MaxItemId = 22
        ' 
        ' Bar2
        ' 
        Bar2.BarName = "Main menu"
        Bar2.DockCol = 0
        Bar2.DockRow = 0
        Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BaBtnPreferences), New DevExpress.XtraBars.LinkPersistInfo(bbGetTracksFromMusicBrainz), New DevExpress.XtraBars.LinkPersistInfo(bbtnEditSelctedTags), New DevExpress.XtraBars.LinkPersistInfo(bbFindReplace), New DevExpress.XtraBars.LinkPersistInfo(bbtnRemoveTrack), New DevExpress.XtraBars.LinkPersistInfo(bbtnClearList, True)})
        Bar2.OptionsBar.AllowQuickCustomization = False
        Bar2.OptionsBar.DrawDragBorder = False
        Bar2.OptionsBar.UseWholeRow = True
        Bar2.Text = "Main menu"
        ' 
        ' BaBtnPreferences
        ' 
        BaBtnPreferences.Caption = "Preferences"
        BaBtnPreferences.Id = 16
        BaBtnPreferences.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        BaBtnPreferences.ItemAppearance.Normal.Options.UseFont = True
        BaBtnPreferences.Name = "BaBtnPreferences"
        ' 
        ' bbGetTracksFromMusicBrainz
        ' 
        bbGetTracksFromMusicBrainz.Caption = "Get Tags from Musicbrainz"
        bbGetTracksFromMusicBrainz.Id = 20
        bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Options.UseFont = True
        bbGetTracksFromMusicBrainz.Name = "bbGetTracksFromMusicBrainz"
        bbGetTracksFromMusicBrainz.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        ' 
        ' bbtnEditSelctedTags
        ' 
        bbtnEditSelctedTags.Caption = "Edit Selected Tags"
        bbtnEditSelctedTags.Id = 17
        bbtnEditSelctedTags.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnEditSelctedTags.ItemAppearance.Normal.Options.UseFont = True
        bbtnEditSelctedTags.Name = "bbtnEditSelctedTags"
        ' 
        ' bbFindReplace
        ' 
        bbFindReplace.Caption = "Find && Replace"
        bbFindReplace.Id = 21
        bbFindReplace.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbFindReplace.ItemAppearance.Normal.Options.UseFont = True
        bbFindReplace.Name = "bbFindReplace"
        ' 
        ' bbtnRemoveTrack
        ' 
        bbtnRemoveTrack.Caption = "Remove Track"
        bbtnRemoveTrack.Id = 18
        bbtnRemoveTrack.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnRemoveTrack.ItemAppearance.Normal.Options.UseFont = True
        bbtnRemoveTrack.Name = "bbtnRemoveTrack"
        ' 
        ' bbtnClearList
        ' 
        bbtnClearList.Caption = "Clear List"
        bbtnClearList.Id = 19
        bbtnClearList.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnClearList.ItemAppearance.Normal.Options.UseFont = True
        bbtnClearList.Name = "bbtnClearList"
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(1237, 36)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 759)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(1237, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 36)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 723)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(1237, 36)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 723)
        ' 
        ' barBtnPreferences
        ' 
        barBtnPreferences.Caption = "Preferences"
        barBtnPreferences.Id = 0
        barBtnPreferences.Name = "barBtnPreferences"
        ' 
        ' barBtnAbout
        ' 
        barBtnAbout.Caption = "About"
        barBtnAbout.Id = 1
        barBtnAbout.Name = "barBtnAbout"
        ' 
        ' BarSubItem1
        ' 
        BarSubItem1.Caption = "Preferences"
        BarSubItem1.Id = 2
        BarSubItem1.Name = "BarSubItem1"
        ' 
        ' SkinBarSubItem1
        ' 
        SkinBarSubItem1.Caption = "Skin Colors"
        SkinBarSubItem1.Id = 3
        SkinBarSubItem1.Name = "SkinBarSubItem1"
        ' 
        ' BarSubItem2
        ' 
        BarSubItem2.Caption = "Skin Colours"
        BarSubItem2.Id = 4
        BarSubItem2.Name = "BarSubItem2"
        ' 
        ' BarButtonItem1
        ' 
        BarButtonItem1.Caption = "Office 2016 Black"
        BarButtonItem1.Id = 5
        BarButtonItem1.Name = "BarButtonItem1"
        ' 
        ' BarButtonItem2
        ' 
        BarButtonItem2.Caption = "Office 2016 Colorful"
        BarButtonItem2.Id = 6
        BarButtonItem2.Name = "BarButtonItem2"
        ' 
        ' BarButtonItem3
        ' 
        BarButtonItem3.Caption = "Office 2016 Dark"
        BarButtonItem3.Id = 7
        BarButtonItem3.Name = "BarButtonItem3"
        ' 
        ' BarButtonItem4
        ' 
        BarButtonItem4.Caption = "Windows Light"
        BarButtonItem4.Id = 8
        BarButtonItem4.Name = "BarButtonItem4"
        ' 
        ' BarButtonItem5
        ' 
        BarButtonItem5.Caption = "Windows Dark"
        BarButtonItem5.Id = 9
        BarButtonItem5.Name = "BarButtonItem5"
        ' 
        ' BarButtonItem6
        ' 
        BarButtonItem6.Caption = "Office 2019 Dark Style"
        BarButtonItem6.Id = 10
        BarButtonItem6.Name = "BarButtonItem6"
        ' 
        ' BarButtonItem7
        ' 
        BarButtonItem7.Caption = "Office 2019 Black"
        BarButtonItem7.Id = 11
        BarButtonItem7.Name = "BarButtonItem7"
        ' 
        ' BarButtonItem8
        ' 
        BarButtonItem8.Caption = "Sharp Plus"
        BarButtonItem8.Id = 12
        BarButtonItem8.Name = "BarButtonItem8"
        ' 
        ' BarButtonItem9
        ' 
        BarButtonItem9.Caption = "Blueprint"
        BarButtonItem9.Id = 13
        BarButtonItem9.Name = "BarButtonItem9"
        ' 
        ' btnCheckForUpdate
        ' 
        btnCheckForUpdate.Caption = "Check For Updates"
        btnCheckForUpdate.Id = 14
        btnCheckForUpdate.Name = "btnCheckForUpdate"
        ' 
        ' BarButtonItem10
        ' 
        BarButtonItem10.Caption = "BarButtonItem10"
        BarButtonItem10.Id = 15
        BarButtonItem10.Name = "BarButtonItem10"
        ' 
        ' btnStop
        ' 
        btnStop.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStop.Enabled = False
        btnStop.Location = New Point(502, 724)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(99, 23)
        btnStop.TabIndex = 47
        btnStop.Text = "Stop Processing"
        ' 
        ' XtraOpenMKVFile
        ' 
        XtraOpenMKVFile.FileName = Nothing
        XtraOpenMKVFile.StartPosition = FormStartPosition.CenterParent
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' btnSaveCue
        ' 
        btnSaveCue.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSaveCue.Location = New Point(709, 724)
        btnSaveCue.Name = "btnSaveCue"
        btnSaveCue.Size = New Size(75, 23)
        btnSaveCue.TabIndex = 66
        btnSaveCue.Text = "Save Cue"
        ' 
        ' btnPlay
        ' 
        btnPlay.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnPlay.Enabled = False
        btnPlay.Location = New Point(203, 725)
        btnPlay.Name = "btnPlay"
        btnPlay.Size = New Size(76, 23)
        btnPlay.TabIndex = 78
        btnPlay.Text = "Play"
        ' 
        ' PictureEdit1
        ' 
        PictureEdit1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        PictureEdit1.Location = New Point(297, 725)
        PictureEdit1.MenuManager = BarManager1
        PictureEdit1.Name = "PictureEdit1"
        PictureEdit1.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        PictureEdit1.Size = New Size(45, 30)
        PictureEdit1.TabIndex = 128
        PictureEdit1.Visible = False
        ' 
        ' btnGetArtwork
        ' 
        btnGetArtwork.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnGetArtwork.Enabled = False
        btnGetArtwork.Location = New Point(1106, 25)
        btnGetArtwork.Name = "btnGetArtwork"
        btnGetArtwork.Size = New Size(109, 23)
        btnGetArtwork.TabIndex = 134
        btnGetArtwork.Text = "Get Album Artwork"
        ' 
        ' SplitContainerControl1
        ' 
        SplitContainerControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainerControl1.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        SplitContainerControl1.Location = New Point(0, 25)
        SplitContainerControl1.Name = "SplitContainerControl1"
        ' 
        ' SplitContainerControl1.Panel1
        ' 
        SplitContainerControl1.Panel1.Controls.Add(GridControl1)
        SplitContainerControl1.Panel1.Controls.Add(cboOutputFormat)
        SplitContainerControl1.Panel1.Controls.Add(LabelControl2)
        SplitContainerControl1.Panel1.Controls.Add(btnOpenMKVFile)
        SplitContainerControl1.Panel1.Controls.Add(lblAudioStream)
        SplitContainerControl1.Panel1.Controls.Add(lblStatus)
        SplitContainerControl1.Panel1.Text = "Panel1"
        ' 
        ' SplitContainerControl1.Panel2
        ' 
        SplitContainerControl1.Panel2.Controls.Add(XtraScrollableControl1)
        SplitContainerControl1.Panel2.Controls.Add(LabelControl1)
        SplitContainerControl1.Panel2.Text = "Panel2"
        SplitContainerControl1.ShowSplitGlyph = DevExpress.Utils.DefaultBoolean.True
        SplitContainerControl1.Size = New Size(1237, 667)
        SplitContainerControl1.SplitterPosition = 342
        SplitContainerControl1.TabIndex = 139
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 9F)
        GridControl1.Location = New Point(9, 42)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(834, 626)
        GridControl1.TabIndex = 79
        GridControl1.UseDirectXPaint = DevExpress.Utils.DefaultBoolean.[False]
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.GroupRow.Font = New Font("Consolas", 9F)
        GridView1.Appearance.GroupRow.Options.UseFont = True
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsCustomization.AllowSort = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' cboOutputFormat
        ' 
        cboOutputFormat.Location = New Point(203, 10)
        cboOutputFormat.Name = "cboOutputFormat"
        cboOutputFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFormat.Properties.DropDownRows = 9
        cboOutputFormat.Properties.Items.AddRange(New Object() {"FLAC", "WAV", "Native", "M4A", "MKA", "MKV", "MP4", "MLP", "MLP no split"})
        cboOutputFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboOutputFormat.Size = New Size(76, 28)
        cboOutputFormat.TabIndex = 78
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(159, 13)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(38, 13)
        LabelControl2.TabIndex = 77
        LabelControl2.Text = "Output:"
        ' 
        ' btnOpenMKVFile
        ' 
        btnOpenMKVFile.Location = New Point(12, 8)
        btnOpenMKVFile.Name = "btnOpenMKVFile"
        btnOpenMKVFile.Size = New Size(133, 23)
        btnOpenMKVFile.TabIndex = 74
        btnOpenMKVFile.Text = "Open MKV/MKA/M4A File"
        ' 
        ' lblAudioStream
        ' 
        lblAudioStream.Location = New Point(286, 13)
        lblAudioStream.Name = "lblAudioStream"
        lblAudioStream.Size = New Size(68, 13)
        lblAudioStream.TabIndex = 76
        lblAudioStream.Text = "Audio Stream:"
        ' 
        ' lblStatus
        ' 
        lblStatus.Location = New Point(635, 13)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(35, 13)
        lblStatus.TabIndex = 75
        lblStatus.Text = "Status:"
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        XtraScrollableControl1.Controls.Add(UcntrlTagEditor1)
        XtraScrollableControl1.Location = New Point(0, 0)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New Size(342, 668)
        XtraScrollableControl1.TabIndex = 136
        ' 
        ' UcntrlTagEditor1
        ' 
        UcntrlTagEditor1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        UcntrlTagEditor1.AutoSizeMode = AutoSizeMode.GrowAndShrink
        UcntrlTagEditor1.Location = New Point(0, 42)
        UcntrlTagEditor1.Margin = New Padding(4)
        UcntrlTagEditor1.Name = "UcntrlTagEditor1"
        UcntrlTagEditor1.Size = New Size(342, 625)
        UcntrlTagEditor1.TabIndex = 134
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        LabelControl1.Appearance.BackColor = Color.Transparent
        LabelControl1.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        LabelControl1.Appearance.Options.UseBackColor = True
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(11, 13)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(60, 13)
        LabelControl1.TabIndex = 135
        LabelControl1.Text = "Tag Editor:"
        ' 
        ' btnReplayGain
        ' 
        btnReplayGain.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnReplayGain.Enabled = False
        btnReplayGain.Location = New Point(607, 724)
        btnReplayGain.Name = "btnReplayGain"
        btnReplayGain.Size = New Size(96, 23)
        btnReplayGain.TabIndex = 144
        btnReplayGain.Text = "Apply ReplayGain"
        ' 
        ' MarqueeProgressBarControl1
        ' 
        MarqueeProgressBarControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        MarqueeProgressBarControl1.EditValue = ""
        MarqueeProgressBarControl1.Location = New Point(12, 699)
        MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        MarqueeProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        MarqueeProgressBarControl1.Properties.ShowTitle = True
        MarqueeProgressBarControl1.Size = New Size(871, 10)
        MarqueeProgressBarControl1.TabIndex = 149
        MarqueeProgressBarControl1.Visible = False
        ' 
        ' frmConvertMKVtoFLAC
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1237, 759)
        Controls.Add(MarqueeProgressBarControl1)
        Controls.Add(btnReplayGain)
        Controls.Add(btnGetArtwork)
        Controls.Add(SplitContainerControl1)
        Controls.Add(PictureEdit1)
        Controls.Add(btnPlay)
        Controls.Add(btnSaveCue)
        Controls.Add(btnStop)
        Controls.Add(btnPaste)
        Controls.Add(btnRename)
        Controls.Add(ProgressBar1)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmConvertMKVtoFLAC.IconOptions.Icon"), Icon)
        MinimumSize = New Size(898, 350)
        Name = "frmConvertMKVtoFLAC"
        SizeGripStyle = SizeGripStyle.Show
        Text = "Split MKV/MKA into chapters and Create Audio files. Convert M4A files."
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureEdit1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(SplitContainerControl1.Panel1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.Panel1.ResumeLayout(False)
        SplitContainerControl1.Panel1.PerformLayout()
        CType(SplitContainerControl1.Panel2, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.Panel2.ResumeLayout(False)
        SplitContainerControl1.Panel2.PerformLayout()
        CType(SplitContainerControl1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerControl1.ResumeLayout(False)
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(cboOutputFormat.Properties, ComponentModel.ISupportInitialize).EndInit()
        XtraScrollableControl1.ResumeLayout(False)
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
