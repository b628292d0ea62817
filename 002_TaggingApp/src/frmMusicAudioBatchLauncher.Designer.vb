Partial Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmMusicAudioBatchLauncher))
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancelProcessing = New DevExpress.XtraEditors.SimpleButton()
        Me.label1 = New DevExpress.XtraEditors.LabelControl()
        Me.tbSource = New DevExpress.XtraEditors.TextEdit()
        Me.bSource = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStartProcessing = New DevExpress.XtraEditors.SimpleButton()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.barBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.chkRemoveReplayGain = New DevExpress.XtraEditors.CheckEdit()
        Me.btnUpdate = New DevExpress.XtraEditors.SimpleButton()
        Me.chkGetExistingReplayGain = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAnalyzeReplayGain = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnAnalyzeReplyGain = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnAnalyzeAlbumArt = New DevExpress.XtraEditors.CheckEdit()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.rbtnAnalyzeDiscArt = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnMusicBrainzIDs = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnCheckSilentChannels = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCreateNewDRFiles = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnGetDynamicRange = New DevExpress.XtraEditors.CheckEdit()
        Me.chkExractEmbeddedArt = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.tbSource.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemoveReplayGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkGetExistingReplayGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAnalyzeReplayGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnAnalyzeReplyGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnAnalyzeAlbumArt.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnAnalyzeDiscArt.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnMusicBrainzIDs.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnCheckSilentChannels.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateNewDRFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnGetDynamicRange.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkExractEmbeddedArt.Properties, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left), Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New Drawing.Point(13, 613)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New Drawing.Size(18, 13)
        Me.lblInfo.TabIndex = 43
        Me.lblInfo.Text = "info"
        Me.lblInfo.UseMnemonic = False
        '
        'btnCancelProcessing
        '
        Me.btnCancelProcessing.Anchor = CType((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.btnCancelProcessing.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.btnCancelProcessing.Location = New Drawing.Point(579, 259)
        Me.btnCancelProcessing.Name = "btnCancelProcessing"
        Me.btnCancelProcessing.Size = New Drawing.Size(127, 23)
        Me.btnCancelProcessing.TabIndex = 42
        Me.btnCancelProcessing.Text = "Cancel Processing"
        '
        'label1
        '
        Me.label1.Location = New Drawing.Point(13, 39)
        Me.label1.Name = "label1"
        Me.label1.Size = New Drawing.Size(84, 13)
        Me.label1.TabIndex = 39
        Me.label1.Text = "Source Directory:"
        '
        'tbSource
        '
        Me.tbSource.Location = New Drawing.Point(106, 36)
        Me.tbSource.Name = "tbSource"
        Me.tbSource.Size = New Drawing.Size(455, 20)
        Me.tbSource.TabIndex = 38
        '
        'bSource
        '
        Me.bSource.Location = New Drawing.Point(567, 34)
        Me.bSource.Name = "bSource"
        Me.bSource.Size = New Drawing.Size(74, 23)
        Me.bSource.TabIndex = 40
        Me.bSource.Text = "Browse"
        '
        'btnStartProcessing
        '
        Me.btnStartProcessing.Anchor = CType((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.btnStartProcessing.Enabled = False
        Me.btnStartProcessing.Location = New Drawing.Point(712, 259)
        Me.btnStartProcessing.Name = "btnStartProcessing"
        Me.btnStartProcessing.Size = New Drawing.Size(155, 23)
        Me.btnStartProcessing.TabIndex = 37
        Me.btnStartProcessing.Text = "Start Analyzing"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barBtnPreferences})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 1
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPreferences)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.Text = "Main menu"
        '
        'barBtnPreferences
        '
        Me.barBtnPreferences.Caption = "Preferences"
        Me.barBtnPreferences.Id = 0
        Me.barBtnPreferences.ItemAppearance.Normal.Font = New Drawing.Font("Tahoma", 9.0!)
        Me.barBtnPreferences.ItemAppearance.Normal.Options.UseFont = True
        Me.barBtnPreferences.Name = "barBtnPreferences"
        Me.barBtnPreferences.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New Drawing.Size(882, 21)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New Drawing.Point(0, 631)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New Drawing.Size(882, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New Drawing.Point(0, 21)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New Drawing.Size(0, 610)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New Drawing.Point(882, 21)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New Drawing.Size(0, 610)
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        Me.XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = Windows.Forms.FormStartPosition.CenterParent
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom) _
            Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New Drawing.Font("Consolas", 9.0!)
        Me.GridControl1.Location = New Drawing.Point(12, 288)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New Drawing.Size(855, 301)
        Me.GridControl1.TabIndex = 77
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Anchor = CType(((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.ProgressBarControl1.Location = New Drawing.Point(12, 596)
        Me.ProgressBarControl1.MenuManager = Me.BarManager1
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Properties.ShowTitle = True
        Me.ProgressBarControl1.Size = New Drawing.Size(679, 15)
        Me.ProgressBarControl1.TabIndex = 82
        Me.ProgressBarControl1.Visible = False
        '
        'chkRemoveReplayGain
        '
        Me.chkRemoveReplayGain.Enabled = False
        Me.chkRemoveReplayGain.Location = New Drawing.Point(353, 83)
        Me.chkRemoveReplayGain.Name = "chkRemoveReplayGain"
        Me.chkRemoveReplayGain.Properties.Caption = "During Update: Remove Replay Gain from All Files Selected"
        Me.chkRemoveReplayGain.Size = New Drawing.Size(350, 18)
        Me.chkRemoveReplayGain.TabIndex = 87
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.btnUpdate.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New Drawing.Point(697, 596)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New Drawing.Size(170, 23)
        Me.btnUpdate.TabIndex = 92
        Me.btnUpdate.Text = "Update Replay Gain for Selected"
        '
        'chkGetExistingReplayGain
        '
        Me.chkGetExistingReplayGain.Enabled = False
        Me.chkGetExistingReplayGain.Location = New Drawing.Point(124, 83)
        Me.chkGetExistingReplayGain.Name = "chkGetExistingReplayGain"
        Me.chkGetExistingReplayGain.Properties.Caption = "Get Existing ReplayGain (if any)"
        Me.chkGetExistingReplayGain.Size = New Drawing.Size(187, 18)
        Me.chkGetExistingReplayGain.TabIndex = 102
        '
        'chkAnalyzeReplayGain
        '
        Me.chkAnalyzeReplayGain.Enabled = False
        Me.chkAnalyzeReplayGain.Location = New Drawing.Point(124, 104)
        Me.chkAnalyzeReplayGain.Name = "chkAnalyzeReplayGain"
        Me.chkAnalyzeReplayGain.Properties.Caption = "Analyze ReplayGain (slow)"
        Me.chkAnalyzeReplayGain.Size = New Drawing.Size(208, 18)
        Me.chkAnalyzeReplayGain.TabIndex = 103
        '
        'rbtnAnalyzeReplyGain
        '
        Me.rbtnAnalyzeReplyGain.Enabled = False
        Me.rbtnAnalyzeReplyGain.Location = New Drawing.Point(106, 62)
        Me.rbtnAnalyzeReplyGain.Name = "rbtnAnalyzeReplyGain"
        Me.rbtnAnalyzeReplyGain.Properties.Caption = "Analyze Replay Gain for all sub-folders (under Source Directory)"
        Me.rbtnAnalyzeReplyGain.Size = New Drawing.Size(405, 18)
        Me.rbtnAnalyzeReplyGain.TabIndex = 108
        '
        'rbtnAnalyzeAlbumArt
        '
        Me.rbtnAnalyzeAlbumArt.Enabled = False
        Me.rbtnAnalyzeAlbumArt.Location = New Drawing.Point(106, 129)
        Me.rbtnAnalyzeAlbumArt.Name = "rbtnAnalyzeAlbumArt"
        Me.rbtnAnalyzeAlbumArt.Properties.Caption = "Check Cover Art for all files in album sub-folders (under Source Directory)"
        Me.rbtnAnalyzeAlbumArt.Size = New Drawing.Size(418, 18)
        Me.rbtnAnalyzeAlbumArt.TabIndex = 109
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New Drawing.Point(557, 615)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New Drawing.Size(134, 10)
        Me.MarqueeProgressBarControl1.TabIndex = 114
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'rbtnAnalyzeDiscArt
        '
        Me.rbtnAnalyzeDiscArt.Enabled = False
        Me.rbtnAnalyzeDiscArt.Location = New Drawing.Point(106, 174)
        Me.rbtnAnalyzeDiscArt.Name = "rbtnAnalyzeDiscArt"
        Me.rbtnAnalyzeDiscArt.Properties.Caption = "Check Disc Art in album sub-folders (under Source Directory)"
        Me.rbtnAnalyzeDiscArt.Size = New Drawing.Size(481, 18)
        Me.rbtnAnalyzeDiscArt.TabIndex = 119
        '
        'rbtnMusicBrainzIDs
        '
        Me.rbtnMusicBrainzIDs.Enabled = False
        Me.rbtnMusicBrainzIDs.Location = New Drawing.Point(106, 240)
        Me.rbtnMusicBrainzIDs.Name = "rbtnMusicBrainzIDs"
        Me.rbtnMusicBrainzIDs.Properties.Caption = "Check Musicbrainz AlbumArtistID, AlbumID and ReleaseGroupID"
        Me.rbtnMusicBrainzIDs.Size = New Drawing.Size(405, 18)
        Me.rbtnMusicBrainzIDs.TabIndex = 124
        '
        'rbtnCheckSilentChannels
        '
        Me.rbtnCheckSilentChannels.Enabled = False
        Me.rbtnCheckSilentChannels.Location = New Drawing.Point(106, 264)
        Me.rbtnCheckSilentChannels.Name = "rbtnCheckSilentChannels"
        Me.rbtnCheckSilentChannels.Properties.Caption = "Check for Silent Channels"
        Me.rbtnCheckSilentChannels.Size = New Drawing.Size(226, 18)
        Me.rbtnCheckSilentChannels.TabIndex = 129
        '
        'chkCreateNewDRFiles
        '
        Me.chkCreateNewDRFiles.Enabled = False
        Me.chkCreateNewDRFiles.Location = New Drawing.Point(124, 217)
        Me.chkCreateNewDRFiles.Name = "chkCreateNewDRFiles"
        Me.chkCreateNewDRFiles.Properties.Caption = "Re-Create a new DR file (if DR file already exists)"
        Me.chkCreateNewDRFiles.Size = New Drawing.Size(262, 18)
        Me.chkCreateNewDRFiles.TabIndex = 134
        '
        'rbtnGetDynamicRange
        '
        Me.rbtnGetDynamicRange.Enabled = False
        Me.rbtnGetDynamicRange.Location = New Drawing.Point(106, 197)
        Me.rbtnGetDynamicRange.Name = "rbtnGetDynamicRange"
        Me.rbtnGetDynamicRange.Properties.Caption = "Get Dynamic Range for album sub-folders (under Source Directory)"
        Me.rbtnGetDynamicRange.Size = New Drawing.Size(418, 18)
        Me.rbtnGetDynamicRange.TabIndex = 139
        '
        'chkExractEmbeddedArt
        '
        Me.chkExractEmbeddedArt.Enabled = False
        Me.chkExractEmbeddedArt.Location = New Drawing.Point(124, 150)
        Me.chkExractEmbeddedArt.Name = "chkExractEmbeddedArt"
        Me.chkExractEmbeddedArt.Properties.Caption = "Extract Embedded Cover to 'folder.jpg' if cover art file does not exist"
        Me.chkExractEmbeddedArt.Size = New Drawing.Size(400, 18)
        Me.chkExractEmbeddedArt.TabIndex = 144
        '
        'frmMusicAudioBatchLauncher
        '
        Me.AutoScaleDimensions = New Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New Drawing.Size(882, 631)
        Me.Controls.Add(Me.chkExractEmbeddedArt)
        Me.Controls.Add(Me.rbtnGetDynamicRange)
        Me.Controls.Add(Me.chkCreateNewDRFiles)
        Me.Controls.Add(Me.rbtnCheckSilentChannels)
        Me.Controls.Add(Me.rbtnMusicBrainzIDs)
        Me.Controls.Add(Me.rbtnAnalyzeDiscArt)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.rbtnAnalyzeAlbumArt)
        Me.Controls.Add(Me.rbtnAnalyzeReplyGain)
        Me.Controls.Add(Me.chkAnalyzeReplayGain)
        Me.Controls.Add(Me.chkGetExistingReplayGain)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.chkRemoveReplayGain)
        Me.Controls.Add(Me.ProgressBarControl1)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnCancelProcessing)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.tbSource)
        Me.Controls.Add(Me.bSource)
        Me.Controls.Add(Me.btnStartProcessing)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.DoubleBuffered = True
        Me.IconOptions.Icon = CType(resources.GetObject("frmMusicAudioBatchLauncher.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New Drawing.Size(840, 453)
        Me.Name = "frmMusicAudioBatchLauncher"
        Me.SizeGripStyle = Windows.Forms.SizeGripStyle.Show
        Me.Text = "Audio File Batch Tools"
        CType(Me.tbSource.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemoveReplayGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkGetExistingReplayGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAnalyzeReplayGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnAnalyzeReplyGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnAnalyzeAlbumArt.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnAnalyzeDiscArt.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnMusicBrainzIDs.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnCheckSilentChannels.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateNewDRFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnGetDynamicRange.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkExractEmbeddedArt.Properties, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCancelProcessing As DevExpress.XtraEditors.SimpleButton
    Private WithEvents label1 As DevExpress.XtraEditors.LabelControl
    Private WithEvents tbSource As DevExpress.XtraEditors.TextEdit
    Private WithEvents bSource As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStartProcessing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
End Class
