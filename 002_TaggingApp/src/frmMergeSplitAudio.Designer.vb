<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMergeSplitAudio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMergeSplitAudio))
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnApplyNoOfChapters = New DevExpress.XtraEditors.SimpleButton()
        Me.nudNoOfChapters = New DevExpress.XtraEditors.SpinEdit()
        Me.Label1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnRemoveSelected = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSplit = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraOpenFileDialog1 = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.btnMerge = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveCue = New DevExpress.XtraEditors.SimpleButton()
        Me.txtMergedFileName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.txtInputFileToSplit = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.btnAddCue = New DevExpress.XtraEditors.SimpleButton()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.bbGetTracksFromMusicBrainz = New DevExpress.XtraBars.BarButtonItem()
        Me.bbPasteTracks = New DevExpress.XtraBars.BarButtonItem()
        Me.BarListItem1 = New DevExpress.XtraBars.BarListItem()
        Me.beditDiscNumber = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.bbRemoveLeadingNumbers = New DevExpress.XtraBars.BarButtonItem()
        Me.bbRemoveTraingNumbers = New DevExpress.XtraBars.BarButtonItem()
        Me.bbRemoveText = New DevExpress.XtraBars.BarButtonItem()
        Me.bbPrefsTime = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.bbRemoveBracketedText = New DevExpress.XtraBars.BarButtonItem()
        Me.bbPrefsNoise = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemTimeSpanEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTimeSpanEdit()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.lblStartTrackNo = New DevExpress.XtraEditors.LabelControl()
        Me.spinEditTrackStart = New DevExpress.XtraEditors.SpinEdit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoOfChapters.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMergedFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInputFileToSplit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTimeSpanEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEditTrackStart.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!)
        Me.GridControl1.Location = New System.Drawing.Point(21, 76)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(1021, 518)
        Me.GridControl1.TabIndex = 62
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.DetailHeight = 431
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsEditForm.PopupEditFormWidth = 933
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Location = New System.Drawing.Point(21, 41)
        Me.btnAddFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(99, 28)
        Me.btnAddFiles.TabIndex = 1
        Me.btnAddFiles.Text = "Add Audio Files"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(943, 642)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(91, 28)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        '
        'btnApplyNoOfChapters
        '
        Me.btnApplyNoOfChapters.Location = New System.Drawing.Point(545, 41)
        Me.btnApplyNoOfChapters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnApplyNoOfChapters.Name = "btnApplyNoOfChapters"
        Me.btnApplyNoOfChapters.Size = New System.Drawing.Size(76, 28)
        Me.btnApplyNoOfChapters.TabIndex = 58
        Me.btnApplyNoOfChapters.Text = "Apply"
        Me.btnApplyNoOfChapters.Visible = False
        '
        'nudNoOfChapters
        '
        Me.nudNoOfChapters.EditValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudNoOfChapters.Location = New System.Drawing.Point(498, 43)
        Me.nudNoOfChapters.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.nudNoOfChapters.Name = "nudNoOfChapters"
        Me.nudNoOfChapters.Properties.IsFloatValue = False
        Me.nudNoOfChapters.Properties.Mask.EditMask = "N00"
        Me.nudNoOfChapters.Size = New System.Drawing.Size(40, 26)
        Me.nudNoOfChapters.TabIndex = 57
        Me.nudNoOfChapters.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(408, 47)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Create Tracks:"
        Me.Label1.Visible = False
        '
        'btnRemoveSelected
        '
        Me.btnRemoveSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveSelected.Location = New System.Drawing.Point(918, 44)
        Me.btnRemoveSelected.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnRemoveSelected.Name = "btnRemoveSelected"
        Me.btnRemoveSelected.Size = New System.Drawing.Size(115, 28)
        Me.btnRemoveSelected.TabIndex = 55
        Me.btnRemoveSelected.Text = "Remove Selected"
        '
        'btnSplit
        '
        Me.btnSplit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSplit.Location = New System.Drawing.Point(14, 640)
        Me.btnSplit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSplit.Name = "btnSplit"
        Me.btnSplit.Size = New System.Drawing.Size(91, 28)
        Me.btnSplit.TabIndex = 54
        Me.btnSplit.Text = "Split"
        '
        'XtraOpenFileDialog1
        '
        Me.XtraOpenFileDialog1.FileName = Nothing
        Me.XtraOpenFileDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'btnMerge
        '
        Me.btnMerge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMerge.Location = New System.Drawing.Point(14, 604)
        Me.btnMerge.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnMerge.Name = "btnMerge"
        Me.btnMerge.Size = New System.Drawing.Size(91, 28)
        Me.btnMerge.TabIndex = 63
        Me.btnMerge.Text = "Merge"
        '
        'btnSaveCue
        '
        Me.btnSaveCue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveCue.Location = New System.Drawing.Point(845, 642)
        Me.btnSaveCue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSaveCue.Name = "btnSaveCue"
        Me.btnSaveCue.Size = New System.Drawing.Size(91, 28)
        Me.btnSaveCue.TabIndex = 64
        Me.btnSaveCue.Text = "Save Cue"
        '
        'txtMergedFileName
        '
        Me.txtMergedFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMergedFileName.Location = New System.Drawing.Point(189, 609)
        Me.txtMergedFileName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMergedFileName.Name = "txtMergedFileName"
        Me.txtMergedFileName.Size = New System.Drawing.Size(540, 26)
        Me.txtMergedFileName.TabIndex = 65
        '
        'LabelControl3
        '
        Me.LabelControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl3.Location = New System.Drawing.Point(118, 612)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(67, 16)
        Me.LabelControl3.TabIndex = 66
        Me.LabelControl3.Text = "Output File:"
        '
        'txtInputFileToSplit
        '
        Me.txtInputFileToSplit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputFileToSplit.Location = New System.Drawing.Point(189, 645)
        Me.txtInputFileToSplit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtInputFileToSplit.Name = "txtInputFileToSplit"
        Me.txtInputFileToSplit.Size = New System.Drawing.Size(540, 26)
        Me.txtInputFileToSplit.TabIndex = 67
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Location = New System.Drawing.Point(127, 647)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(58, 16)
        Me.LabelControl1.TabIndex = 68
        Me.LabelControl1.Text = "Input File:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(736, 642)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(91, 28)
        Me.btnBrowse.TabIndex = 69
        Me.btnBrowse.Text = "Browse"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(736, 610)
        Me.MarqueeProgressBarControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(298, 22)
        Me.MarqueeProgressBarControl1.TabIndex = 71
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(736, 610)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(298, 22)
        Me.ProgressBar1.TabIndex = 72
        Me.ProgressBar1.Visible = False
        '
        'btnAddCue
        '
        Me.btnAddCue.Location = New System.Drawing.Point(127, 41)
        Me.btnAddCue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAddCue.Name = "btnAddCue"
        Me.btnAddCue.Size = New System.Drawing.Size(92, 28)
        Me.btnAddCue.TabIndex = 73
        Me.btnAddCue.Text = "Add CUE"
        '
        'Bar2
        '
        Me.Bar2.AutoUpdateMergedBars = DevExpress.Utils.DefaultBoolean.[False]
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'Bar1
        '
        Me.Bar1.AutoUpdateMergedBars = DevExpress.Utils.DefaultBoolean.[False]
        Me.Bar1.BarName = "Main menu"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.MultiLine = True
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Main menu"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbPasteTracks, Me.BarSubItem1, Me.bbRemoveLeadingNumbers, Me.bbRemoveTraingNumbers, Me.bbRemoveText, Me.bbPrefsTime, Me.bbRemoveBracketedText, Me.bbPrefsNoise, Me.bbGetTracksFromMusicBrainz, Me.BarButtonItem1, Me.BarListItem1, Me.beditDiscNumber})
        Me.BarManager1.MainMenu = Me.Bar3
        Me.BarManager1.MaxItemId = 14
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemSpinEdit1})
        '
        'Bar3
        '
        Me.Bar3.AutoUpdateMergedBars = DevExpress.Utils.DefaultBoolean.[False]
        Me.Bar3.BarName = "Main menu"
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.bbGetTracksFromMusicBrainz), New DevExpress.XtraBars.LinkPersistInfo(Me.bbPasteTracks), New DevExpress.XtraBars.LinkPersistInfo(Me.BarListItem1), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.beditDiscNumber, "", False, True, True, 33)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.MultiLine = True
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Main menu"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Preferences"
        Me.BarButtonItem1.Id = 11
        Me.BarButtonItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarButtonItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'bbGetTracksFromMusicBrainz
        '
        Me.bbGetTracksFromMusicBrainz.Caption = "Get Track Tags from MusicBrainz"
        Me.bbGetTracksFromMusicBrainz.Id = 10
        Me.bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.bbGetTracksFromMusicBrainz.ItemAppearance.Normal.Options.UseFont = True
        Me.bbGetTracksFromMusicBrainz.Name = "bbGetTracksFromMusicBrainz"
        '
        'bbPasteTracks
        '
        Me.bbPasteTracks.Caption = "Paste Track Titles from Clipboard"
        Me.bbPasteTracks.Id = 0
        Me.bbPasteTracks.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.bbPasteTracks.ItemAppearance.Normal.Options.UseFont = True
        Me.bbPasteTracks.Name = "bbPasteTracks"
        '
        'BarListItem1
        '
        Me.BarListItem1.Caption = "Disc Number Prefix"
        Me.BarListItem1.Id = 12
        Me.BarListItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarListItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarListItem1.Name = "BarListItem1"
        '
        'beditDiscNumber
        '
        Me.beditDiscNumber.Caption = "BarEditItem1"
        Me.beditDiscNumber.CaptionAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.beditDiscNumber.Edit = Me.RepositoryItemSpinEdit1
        Me.beditDiscNumber.Id = 13
        Me.beditDiscNumber.Name = "beditDiscNumber"
        Me.beditDiscNumber.UseEditorPadding = False
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.AutoHeight = False
        Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemSpinEdit1.MaskSettings.Set("mask", "N00")
        Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {9, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.barDockControlTop.Size = New System.Drawing.Size(1048, 37)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 681)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1048, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 37)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 644)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1048, 37)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 644)
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Preferences"
        Me.BarSubItem1.Id = 2
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'bbRemoveLeadingNumbers
        '
        Me.bbRemoveLeadingNumbers.Caption = "Remove Leading Numbers"
        Me.bbRemoveLeadingNumbers.Id = 3
        Me.bbRemoveLeadingNumbers.Name = "bbRemoveLeadingNumbers"
        '
        'bbRemoveTraingNumbers
        '
        Me.bbRemoveTraingNumbers.Caption = "Remove Trailing Numbers"
        Me.bbRemoveTraingNumbers.Id = 4
        Me.bbRemoveTraingNumbers.Name = "bbRemoveTraingNumbers"
        '
        'bbRemoveText
        '
        Me.bbRemoveText.Caption = "Remove Text (below)"
        Me.bbRemoveText.Id = 6
        Me.bbRemoveText.Name = "bbRemoveText"
        '
        'bbPrefsTime
        '
        Me.bbPrefsTime.Caption = "Silence Duration (s):"
        Me.bbPrefsTime.Edit = Me.RepositoryItemTextEdit1
        Me.bbPrefsTime.Id = 7
        Me.bbPrefsTime.Name = "bbPrefsTime"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'bbRemoveBracketedText
        '
        Me.bbRemoveBracketedText.Caption = "Remove '(Text in Brackets)'"
        Me.bbRemoveBracketedText.Id = 8
        Me.bbRemoveBracketedText.Name = "bbRemoveBracketedText"
        '
        'bbPrefsNoise
        '
        Me.bbPrefsNoise.Caption = "Silence Level (-dB):"
        Me.bbPrefsNoise.Edit = Me.RepositoryItemTextEdit2
        Me.bbPrefsNoise.Id = 9
        Me.bbPrefsNoise.Name = "bbPrefsNoise"
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'RepositoryItemTimeSpanEdit1
        '
        Me.RepositoryItemTimeSpanEdit1.AllowEditDays = False
        Me.RepositoryItemTimeSpanEdit1.AllowEditMilliseconds = True
        Me.RepositoryItemTimeSpanEdit1.AutoHeight = False
        Me.RepositoryItemTimeSpanEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemTimeSpanEdit1.DisplayFormat.FormatString = "hh:mm:ss.fff"
        Me.RepositoryItemTimeSpanEdit1.EditFormat.FormatString = "hh:mm:ss.sss"
        Me.RepositoryItemTimeSpanEdit1.Mask.UseMaskAsDisplayFormat = True
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("mask", "[d.]hh:mm:ss[.fff]")
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("allowNegativeValues", False)
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("defaultPart", CType(2, DevExpress.Data.Mask.TimeSpanMaskPart))
        Me.RepositoryItemTimeSpanEdit1.MaskSettings.Set("inputMode", CType(0, DevExpress.Data.Mask.TimeSpanMaskInputMode))
        Me.RepositoryItemTimeSpanEdit1.MaxDays = 0
        Me.RepositoryItemTimeSpanEdit1.MaxHours = 23
        Me.RepositoryItemTimeSpanEdit1.MinValue = New System.Nullable(Of System.TimeSpan)(System.TimeSpan.Parse("00:00:00"))
        Me.RepositoryItemTimeSpanEdit1.Name = "RepositoryItemTimeSpanEdit1"
        Me.RepositoryItemTimeSpanEdit1.ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.Never
        Me.RepositoryItemTimeSpanEdit1.TimeEditStyle = DevExpress.XtraEditors.Repository.TimeEditStyle.SpinButtons
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Enabled = False
        Me.btnClear.Location = New System.Drawing.Point(822, 44)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(89, 28)
        Me.btnClear.TabIndex = 83
        Me.btnClear.Text = "Clear List"
        '
        'lblStartTrackNo
        '
        Me.lblStartTrackNo.Location = New System.Drawing.Point(247, 47)
        Me.lblStartTrackNo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lblStartTrackNo.Name = "lblStartTrackNo"
        Me.lblStartTrackNo.Size = New System.Drawing.Size(87, 16)
        Me.lblStartTrackNo.TabIndex = 88
        Me.lblStartTrackNo.Text = "Start Track No."
        Me.lblStartTrackNo.Visible = False
        '
        'spinEditTrackStart
        '
        Me.spinEditTrackStart.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spinEditTrackStart.Location = New System.Drawing.Point(337, 43)
        Me.spinEditTrackStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.spinEditTrackStart.Name = "spinEditTrackStart"
        Me.spinEditTrackStart.Properties.IsFloatValue = False
        Me.spinEditTrackStart.Properties.MaskSettings.Set("mask", "N00")
        Me.spinEditTrackStart.Size = New System.Drawing.Size(30, 26)
        Me.spinEditTrackStart.TabIndex = 93
        Me.spinEditTrackStart.Visible = False
        '
        'frmMergeSplitAudio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1048, 681)
        Me.Controls.Add(Me.spinEditTrackStart)
        Me.Controls.Add(Me.lblStartTrackNo)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnAddCue)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.txtInputFileToSplit)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.txtMergedFileName)
        Me.Controls.Add(Me.btnSaveCue)
        Me.Controls.Add(Me.btnMerge)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnApplyNoOfChapters)
        Me.Controls.Add(Me.nudNoOfChapters)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnRemoveSelected)
        Me.Controls.Add(Me.btnSplit)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmMergeSplitAudio.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(973, 658)
        Me.Name = "frmMergeSplitAudio"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Merge and Split Audio Files"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoOfChapters.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMergedFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInputFileToSplit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTimeSpanEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEditTrackStart.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnApplyNoOfChapters As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents nudNoOfChapters As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnRemoveSelected As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSplit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraOpenFileDialog1 As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents btnMerge As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSaveCue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtMergedFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtInputFileToSplit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents ProgressBar1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnAddCue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbRemoveLeadingNumbers As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbRemoveTraingNumbers As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbRemoveBracketedText As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbRemoveText As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbPrefsTime As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents bbPasteTracks As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents RepositoryItemTimeSpanEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTimeSpanEdit
    Friend WithEvents bbPrefsNoise As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents bbGetTracksFromMusicBrainz As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblStartTrackNo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarListItem1 As DevExpress.XtraBars.BarListItem
    Friend WithEvents beditDiscNumber As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents spinEditTrackStart As DevExpress.XtraEditors.SpinEdit
End Class
