Partial Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMediaFileChapterEditor))
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemoveSelected = New DevExpress.XtraEditors.SimpleButton()
        Me.nudNoOfChapters = New DevExpress.XtraEditors.SpinEdit()
        Me.btnAddNoOfChapters = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPaste = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOpenMKVFile = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraOpenMKVMergeExeDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.XtraOpenMKVFile = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.btnSaveCue = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveChapterFile = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMusicBrainzTagging = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSetAudioStream = New DevExpress.XtraEditors.SimpleButton()
        Me.lblAudioStream = New DevExpress.XtraEditors.LabelControl()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.RepositoryItemTimeSpanEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTimeSpanEdit()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.btnGetChaptersFromCue = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnEditTags = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.btnInsertChapter = New DevExpress.XtraEditors.SimpleButton()
        Me.btnGetChaptersFromMBZ = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveAsMKA = New DevExpress.XtraEditors.SimpleButton()
        Me.lblProcessInfo = New System.Windows.Forms.Label()
        Me.btnExtractAudio = New DevExpress.XtraEditors.SimpleButton()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.bbtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        CType(Me.nudNoOfChapters.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTimeSpanEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(635, 561)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 23)
        Me.btnSave.TabIndex = 24
        Me.btnSave.Text = "Save"
        '
        'btnRemoveSelected
        '
        Me.btnRemoveSelected.Location = New System.Drawing.Point(14, 225)
        Me.btnRemoveSelected.Name = "btnRemoveSelected"
        Me.btnRemoveSelected.Size = New System.Drawing.Size(76, 23)
        Me.btnRemoveSelected.TabIndex = 26
        Me.btnRemoveSelected.Text = "Remove"
        Me.btnRemoveSelected.ToolTip = "Remove Selected Chapters"
        '
        'nudNoOfChapters
        '
        Me.nudNoOfChapters.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoOfChapters.Location = New System.Drawing.Point(47, 152)
        Me.nudNoOfChapters.Name = "nudNoOfChapters"
        Me.nudNoOfChapters.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.nudNoOfChapters.Properties.IsFloatValue = False
        Me.nudNoOfChapters.Properties.MaskSettings.Set("mask", "N00")
        Me.nudNoOfChapters.Size = New System.Drawing.Size(41, 20)
        Me.nudNoOfChapters.TabIndex = 30
        '
        'btnAddNoOfChapters
        '
        Me.btnAddNoOfChapters.Location = New System.Drawing.Point(14, 123)
        Me.btnAddNoOfChapters.Name = "btnAddNoOfChapters"
        Me.btnAddNoOfChapters.Size = New System.Drawing.Size(76, 23)
        Me.btnAddNoOfChapters.TabIndex = 31
        Me.btnAddNoOfChapters.Text = "Add"
        Me.btnAddNoOfChapters.ToolTip = "Add chapter(s) starting at last"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(714, 561)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 23)
        Me.btnExit.TabIndex = 32
        Me.btnExit.Text = "Exit"
        '
        'btnPaste
        '
        Me.btnPaste.Enabled = False
        Me.btnPaste.Location = New System.Drawing.Point(14, 93)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(76, 23)
        Me.btnPaste.TabIndex = 33
        Me.btnPaste.Text = "Paste"
        Me.btnPaste.ToolTip = "Paste Chapters from clipboard"
        '
        'btnOpenMKVFile
        '
        Me.btnOpenMKVFile.Location = New System.Drawing.Point(11, 37)
        Me.btnOpenMKVFile.Name = "btnOpenMKVFile"
        Me.btnOpenMKVFile.Size = New System.Drawing.Size(97, 23)
        Me.btnOpenMKVFile.TabIndex = 0
        Me.btnOpenMKVFile.Text = "Open Media File"
        '
        'XtraOpenMKVMergeExeDialog
        '
        Me.XtraOpenMKVMergeExeDialog.FileName = "mkvmerge.exe"
        '
        'btnSaveCue
        '
        Me.btnSaveCue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveCue.Location = New System.Drawing.Point(451, 561)
        Me.btnSaveCue.Name = "btnSaveCue"
        Me.btnSaveCue.Size = New System.Drawing.Size(86, 23)
        Me.btnSaveCue.TabIndex = 66
        Me.btnSaveCue.Text = "Save Cue"
        '
        'btnSaveChapterFile
        '
        Me.btnSaveChapterFile.Enabled = False
        Me.btnSaveChapterFile.Location = New System.Drawing.Point(5, 343)
        Me.btnSaveChapterFile.Name = "btnSaveChapterFile"
        Me.btnSaveChapterFile.Size = New System.Drawing.Size(93, 23)
        Me.btnSaveChapterFile.TabIndex = 67
        Me.btnSaveChapterFile.Text = "Export Chapters"
        '
        'btnMusicBrainzTagging
        '
        Me.btnMusicBrainzTagging.Location = New System.Drawing.Point(114, 37)
        Me.btnMusicBrainzTagging.Name = "btnMusicBrainzTagging"
        Me.btnMusicBrainzTagging.Size = New System.Drawing.Size(151, 23)
        Me.btnMusicBrainzTagging.TabIndex = 68
        Me.btnMusicBrainzTagging.Text = "Get Tags from Musicbrainz"
        '
        'btnSetAudioStream
        '
        Me.btnSetAudioStream.Enabled = False
        Me.btnSetAudioStream.Location = New System.Drawing.Point(367, 37)
        Me.btnSetAudioStream.Name = "btnSetAudioStream"
        Me.btnSetAudioStream.Size = New System.Drawing.Size(138, 23)
        Me.btnSetAudioStream.TabIndex = 69
        Me.btnSetAudioStream.Text = "Set Default Audio Stream"
        '
        'lblAudioStream
        '
        Me.lblAudioStream.Enabled = False
        Me.lblAudioStream.Location = New System.Drawing.Point(511, 42)
        Me.lblAudioStream.Name = "lblAudioStream"
        Me.lblAudioStream.Size = New System.Drawing.Size(106, 13)
        Me.lblAudioStream.TabIndex = 70
        Me.lblAudioStream.Text = "Default Audio Stream:"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(13, 554)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(292, 15)
        Me.MarqueeProgressBarControl1.TabIndex = 71
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarControl1.Location = New System.Drawing.Point(11, 552)
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Properties.ShowTitle = True
        Me.ProgressBarControl1.Size = New System.Drawing.Size(294, 15)
        Me.ProgressBarControl1.TabIndex = 72
        Me.ProgressBarControl1.Visible = False
        '
        'RepositoryItemTimeSpanEdit1
        '
        Me.RepositoryItemTimeSpanEdit1.AllowEditDays = False
        Me.RepositoryItemTimeSpanEdit1.AllowEditMilliseconds = True
        Me.RepositoryItemTimeSpanEdit1.AutoHeight = False
        Me.RepositoryItemTimeSpanEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemTimeSpanEdit1.DisplayFormat.FormatString = "[d:]hh:mm:ss.nnnnnn"
        Me.RepositoryItemTimeSpanEdit1.EditFormat.FormatString = "hh:mm:ss.nnnnnn"
        Me.RepositoryItemTimeSpanEdit1.Mask.UseMaskAsDisplayFormat = True
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("mask", "hh:mm:ss.ffffff")
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("allowNegativeValues", False)
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("defaultPart", DevExpress.Data.Mask.TimeSpanMaskPart.Minutes)
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("inputMode", DevExpress.Data.Mask.TimeSpanMaskInputMode.TimeSpanEditor)
        Me.RepositoryItemTimeSpanEdit1.MaxDays = 0
        Me.RepositoryItemTimeSpanEdit1.MaxHours = 10
        Me.RepositoryItemTimeSpanEdit1.MinValue = New Global.System.Nullable(Of System.TimeSpan)(System.TimeSpan.Parse("00:00:00"))
        Me.RepositoryItemTimeSpanEdit1.Name = "RepositoryItemTimeSpanEdit1"
        Me.RepositoryItemTimeSpanEdit1.ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.Never
        Me.RepositoryItemTimeSpanEdit1.TimeEditStyle = DevExpress.XtraEditors.Repository.TimeEditStyle.SpinButtons
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.GridControl1.Location = New System.Drawing.Point(11, 66)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTimeSpanEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(661, 480)
        Me.GridControl1.TabIndex = 53
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'btnGetChaptersFromCue
        '
        Me.btnGetChaptersFromCue.Enabled = False
        Me.btnGetChaptersFromCue.Location = New System.Drawing.Point(12, 64)
        Me.btnGetChaptersFromCue.Name = "btnGetChaptersFromCue"
        Me.btnGetChaptersFromCue.Size = New System.Drawing.Size(76, 23)
        Me.btnGetChaptersFromCue.TabIndex = 73
        Me.btnGetChaptersFromCue.Text = "From Cue file"
        Me.btnGetChaptersFromCue.ToolTip = "Get Chapters from a Cue file"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(14, 254)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(76, 23)
        Me.btnClear.TabIndex = 74
        Me.btnClear.Text = "Clear"
        Me.btnClear.ToolTip = "Remove all Chapters from list"
        '
        'btnEditTags
        '
        Me.btnEditTags.Enabled = False
        Me.btnEditTags.Location = New System.Drawing.Point(271, 37)
        Me.btnEditTags.Name = "btnEditTags"
        Me.btnEditTags.Size = New System.Drawing.Size(90, 23)
        Me.btnEditTags.TabIndex = 75
        Me.btnEditTags.Text = "Edit/View Tags"
        Me.btnEditTags.ToolTip = "View/Edit Tags"
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.btnInsertChapter)
        Me.GroupControl1.Controls.Add(Me.btnGetChaptersFromMBZ)
        Me.GroupControl1.Controls.Add(Me.btnGetChaptersFromCue)
        Me.GroupControl1.Controls.Add(Me.btnPaste)
        Me.GroupControl1.Controls.Add(Me.btnClear)
        Me.GroupControl1.Controls.Add(Me.btnAddNoOfChapters)
        Me.GroupControl1.Controls.Add(Me.nudNoOfChapters)
        Me.GroupControl1.Controls.Add(Me.btnRemoveSelected)
        Me.GroupControl1.Controls.Add(Me.btnSaveChapterFile)
        Me.GroupControl1.Location = New System.Drawing.Point(683, 66)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(103, 380)
        Me.GroupControl1.TabIndex = 76
        Me.GroupControl1.Text = "Chapters"
        '
        'btnInsertChapter
        '
        Me.btnInsertChapter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnInsertChapter.Location = New System.Drawing.Point(14, 180)
        Me.btnInsertChapter.Name = "btnInsertChapter"
        Me.btnInsertChapter.Size = New System.Drawing.Size(76, 23)
        Me.btnInsertChapter.TabIndex = 76
        Me.btnInsertChapter.Text = "Insert"
        Me.btnInsertChapter.ToolTip = "Insert a new Chapter at before current Row"
        '
        'btnGetChaptersFromMBZ
        '
        Me.btnGetChaptersFromMBZ.Enabled = False
        Me.btnGetChaptersFromMBZ.Location = New System.Drawing.Point(12, 35)
        Me.btnGetChaptersFromMBZ.Name = "btnGetChaptersFromMBZ"
        Me.btnGetChaptersFromMBZ.Size = New System.Drawing.Size(76, 23)
        Me.btnGetChaptersFromMBZ.TabIndex = 75
        Me.btnGetChaptersFromMBZ.Text = "From MBZ"
        Me.btnGetChaptersFromMBZ.ToolTip = "Get Chapters from Cue file"
        '
        'btnSaveAsMKA
        '
        Me.btnSaveAsMKA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAsMKA.Enabled = False
        Me.btnSaveAsMKA.Location = New System.Drawing.Point(543, 561)
        Me.btnSaveAsMKA.Name = "btnSaveAsMKA"
        Me.btnSaveAsMKA.Size = New System.Drawing.Size(86, 23)
        Me.btnSaveAsMKA.TabIndex = 77
        Me.btnSaveAsMKA.Text = "Save as MKA"
        '
        'lblProcessInfo
        '
        Me.lblProcessInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProcessInfo.AutoSize = True
        Me.lblProcessInfo.Location = New System.Drawing.Point(14, 574)
        Me.lblProcessInfo.Name = "lblProcessInfo"
        Me.lblProcessInfo.Size = New System.Drawing.Size(74, 13)
        Me.lblProcessInfo.TabIndex = 78
        Me.lblProcessInfo.Text = "lblProcessInfo"
        Me.lblProcessInfo.Visible = False
        '
        'btnExtractAudio
        '
        Me.btnExtractAudio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExtractAudio.Enabled = False
        Me.btnExtractAudio.Location = New System.Drawing.Point(359, 561)
        Me.btnExtractAudio.Name = "btnExtractAudio"
        Me.btnExtractAudio.Size = New System.Drawing.Size(86, 23)
        Me.btnExtractAudio.TabIndex = 79
        Me.btnExtractAudio.Text = "Extract Audio"
        Me.btnExtractAudio.ToolTip = "Output Selected Audio Stream(s) to MKA, MKV, M4A or FLAC"
        Me.btnExtractAudio.Visible = False
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnPreferences})
        Me.BarManager1.MaxItemId = 1
        '
        'Bar1
        '
        Me.Bar1.BarName = "Tools"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnPreferences)})
        Me.Bar1.Offset = 5
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DisableCustomization = True
        Me.Bar1.OptionsBar.DrawBorder = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.Text = "Tools"
        '
        'bbtnPreferences
        '
        Me.bbtnPreferences.Caption = "Preferences"
        Me.bbtnPreferences.Id = 0
        Me.bbtnPreferences.Name = "bbtnPreferences"
        Me.bbtnPreferences.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(800, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 598)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(800, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 576)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(800, 22)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 576)
        '
        'frmMediaFileChapterEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 598)
        Me.Controls.Add(Me.btnExtractAudio)
        Me.Controls.Add(Me.lblProcessInfo)
        Me.Controls.Add(Me.btnSaveAsMKA)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.btnEditTags)
        Me.Controls.Add(Me.ProgressBarControl1)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.lblAudioStream)
        Me.Controls.Add(Me.btnSetAudioStream)
        Me.Controls.Add(Me.btnMusicBrainzTagging)
        Me.Controls.Add(Me.btnSaveCue)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.btnOpenMKVFile)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmMediaFileChapterEditor.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 569)
        Me.Name = "frmMediaFileChapterEditor"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Create/Edit Chapters in MKV, MKA, MP4 and M4A files"
        CType(Me.nudNoOfChapters.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTimeSpanEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
