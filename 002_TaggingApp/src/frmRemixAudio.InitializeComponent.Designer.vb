Partial Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemixAudio))
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnConvert = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnStop = New DevExpress.XtraEditors.SimpleButton()
        Me.Label3 = New DevExpress.XtraEditors.LabelControl()
        Me.chkAddSilentChannelToQuad = New DevExpress.XtraEditors.CheckEdit()
        Me.btnAddSubFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.chkRemoveSilentCentreChannel = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemoveCentreAndSubChannels = New DevExpress.XtraEditors.CheckEdit()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.chkRemix7pt1To5pt1 = New DevExpress.XtraEditors.CheckEdit()
        Me.cboOutputFiles = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelProgress = New DevExpress.XtraEditors.LabelControl()
        Me.chkInvertChannelPhase = New DevExpress.XtraEditors.CheckEdit()
        Me.chkComboChannels = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.chkAddSilentCandLFEtoQuad = New DevExpress.XtraEditors.CheckEdit()
        Me.btnConvertToMLP = New DevExpress.XtraEditors.SimpleButton()
        Me.chkAddSilentCto5chFile = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAddSilentLFEto5chFile = New DevExpress.XtraEditors.CheckEdit()
        Me.ChkRemixUserDefined = New DevExpress.XtraEditors.CheckEdit()
        Me.chkExpertMode = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRefreshSilentChannels = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemixSpecial = New DevExpress.XtraEditors.CheckEdit()
        Me.cboResampleRate = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblResample = New DevExpress.XtraEditors.LabelControl()
        Me.cboCompression = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblCompression = New DevExpress.XtraEditors.LabelControl()
        Me.chkConvertDTSFLACtoPCMFLAC = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemixPenteo = New DevExpress.XtraEditors.CheckEdit()
        Me.chkMoveQuadRears = New DevExpress.XtraEditors.CheckEdit()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.txtDestination = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.SpinEditProcessors = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.chkQuadBackToSLSR = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemixMCHtoStereo = New DevExpress.XtraEditors.CheckEdit()
        Me.lblResampleTo = New DevExpress.XtraEditors.LabelControl()
        Me.ceResampleBits = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ceReampleRate = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.chkUseEAC3 = New DevExpress.XtraEditors.CheckEdit()
        Me.chk5pt1BackToSLSR = New DevExpress.XtraEditors.CheckEdit()
        Me.chk5pt1SidesToBLBR = New DevExpress.XtraEditors.CheckEdit()
        Me.chkQuadSidesToBLBR = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.chkAddSilentChannelToQuad.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemoveSilentCentreChannel.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemoveCentreAndSubChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemix7pt1To5pt1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkInvertChannelPhase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkComboChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAddSilentCandLFEtoQuad.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAddSilentCto5chFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAddSilentLFEto5chFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkRemixUserDefined.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkExpertMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRefreshSilentChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemixSpecial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboResampleRate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboCompression.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkConvertDTSFLACtoPCMFLAC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemixPenteo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMoveQuadRears.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEditProcessors.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkQuadBackToSLSR.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemixMCHtoStereo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceResampleBits.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceReampleRate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseEAC3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chk5pt1BackToSLSR.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chk5pt1SidesToBLBR.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkQuadSidesToBLBR.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Enabled = False
        Me.btnClear.Location = New System.Drawing.Point(1444, 256)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(94, 23)
        Me.btnClear.TabIndex = 28
        Me.btnClear.Text = "Clear List"
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Enabled = False
        Me.btnConvert.Location = New System.Drawing.Point(1444, 673)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(94, 23)
        Me.btnConvert.TabIndex = 27
        Me.btnConvert.Text = "Convert"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(1444, 227)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(94, 23)
        Me.btnRemove.TabIndex = 26
        Me.btnRemove.Text = "Remove"
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFiles.Location = New System.Drawing.Point(1444, 187)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(94, 23)
        Me.btnAddFiles.TabIndex = 25
        Me.btnAddFiles.Text = "Add Files"
        '
        'btnAddFolderFiles
        '
        Me.btnAddFolderFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolderFiles.Location = New System.Drawing.Point(1444, 158)
        Me.btnAddFolderFiles.Name = "btnAddFolderFiles"
        Me.btnAddFolderFiles.Size = New System.Drawing.Size(94, 23)
        Me.btnAddFolderFiles.TabIndex = 24
        Me.btnAddFolderFiles.Text = "Add Folder(s)"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(10, 667)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Status: Ready"
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(1444, 644)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(94, 23)
        Me.btnStop.TabIndex = 30
        Me.btnStop.Text = "Stop"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(177, 13)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Remix Multichannel files (flac or wav)"
        '
        'chkAddSilentChannelToQuad
        '
        Me.chkAddSilentChannelToQuad.Location = New System.Drawing.Point(10, 28)
        Me.chkAddSilentChannelToQuad.Name = "chkAddSilentChannelToQuad"
        Me.chkAddSilentChannelToQuad.Properties.Caption = "Add Silent Channel (to Quad files only)"
        Me.chkAddSilentChannelToQuad.Size = New System.Drawing.Size(223, 20)
        Me.chkAddSilentChannelToQuad.TabIndex = 34
        '
        'btnAddSubFolderFiles
        '
        Me.btnAddSubFolderFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddSubFolderFiles.Location = New System.Drawing.Point(1444, 129)
        Me.btnAddSubFolderFiles.Name = "btnAddSubFolderFiles"
        Me.btnAddSubFolderFiles.Size = New System.Drawing.Size(94, 23)
        Me.btnAddSubFolderFiles.TabIndex = 36
        Me.btnAddSubFolderFiles.Text = "Add Sub Folders"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridControl1.Location = New System.Drawing.Point(10, 126)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(1425, 517)
        Me.GridControl1.TabIndex = 53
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
        Me.GridView1.OptionsEditForm.PopupEditFormWidth = 686
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'chkRemoveSilentCentreChannel
        '
        Me.chkRemoveSilentCentreChannel.Location = New System.Drawing.Point(230, 28)
        Me.chkRemoveSilentCentreChannel.Name = "chkRemoveSilentCentreChannel"
        Me.chkRemoveSilentCentreChannel.Properties.Caption = "Remove Channel 3 (Silent Centre) (from 5 Ch files only)"
        Me.chkRemoveSilentCentreChannel.Size = New System.Drawing.Size(315, 20)
        Me.chkRemoveSilentCentreChannel.TabIndex = 54
        '
        'chkRemoveCentreAndSubChannels
        '
        Me.chkRemoveCentreAndSubChannels.Location = New System.Drawing.Point(230, 51)
        Me.chkRemoveCentreAndSubChannels.Name = "chkRemoveCentreAndSubChannels"
        Me.chkRemoveCentreAndSubChannels.Properties.Caption = "Remove Channels 3 && 4 (Centre && LFE) (from 6 Ch files only)"
        Me.chkRemoveCentreAndSubChannels.Size = New System.Drawing.Size(315, 20)
        Me.chkRemoveCentreAndSubChannels.TabIndex = 55
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = CType(1, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'XtraAddFilesDialog
        '
        Me.XtraAddFilesDialog.FileName = Nothing
        Me.XtraAddFilesDialog.Multiselect = True
        Me.XtraAddFilesDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'chkRemix7pt1To5pt1
        '
        Me.chkRemix7pt1To5pt1.Location = New System.Drawing.Point(781, 28)
        Me.chkRemix7pt1To5pt1.Name = "chkRemix7pt1To5pt1"
        Me.chkRemix7pt1To5pt1.Properties.Caption = "Remix 7.1 to 5.1 (from 8 Ch files)"
        Me.chkRemix7pt1To5pt1.Size = New System.Drawing.Size(204, 20)
        Me.chkRemix7pt1To5pt1.TabIndex = 56
        '
        'cboOutputFiles
        '
        Me.cboOutputFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOutputFiles.Location = New System.Drawing.Point(1271, 674)
        Me.cboOutputFiles.Name = "cboOutputFiles"
        Me.cboOutputFiles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboOutputFiles.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
        Me.cboOutputFiles.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboOutputFiles.Size = New System.Drawing.Size(164, 22)
        Me.cboOutputFiles.TabIndex = 58
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(1144, 678)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 13)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Output (Remixed) Option:"
        '
        'LabelProgress
        '
        Me.LabelProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelProgress.Location = New System.Drawing.Point(10, 686)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(96, 13)
        Me.LabelProgress.TabIndex = 60
        Me.LabelProgress.Text = "Sub Folder Progress"
        '
        'chkInvertChannelPhase
        '
        Me.chkInvertChannelPhase.Location = New System.Drawing.Point(1254, 51)
        Me.chkInvertChannelPhase.Name = "chkInvertChannelPhase"
        Me.chkInvertChannelPhase.Properties.Caption = "Invert Phase (6 Ch file only)"
        Me.chkInvertChannelPhase.Size = New System.Drawing.Size(167, 20)
        Me.chkInvertChannelPhase.TabIndex = 61
        '
        'chkComboChannels
        '
        Me.chkComboChannels.EditValue = ""
        Me.chkComboChannels.Enabled = False
        Me.chkComboChannels.Location = New System.Drawing.Point(1254, 74)
        Me.chkComboChannels.Name = "chkComboChannels"
        Me.chkComboChannels.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.chkComboChannels.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Front Left", CType(1, Short)), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Front Right", CType(2, Short)), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Centre", CType(3, Short)), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "LFE", CType(4, Short)), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Left Rear", CType(5, Short)), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(Nothing, "Right Rear", CType(6, Short))})
        Me.chkComboChannels.Properties.SelectAllItemVisible = False
        Me.chkComboChannels.Size = New System.Drawing.Size(151, 22)
        Me.chkComboChannels.TabIndex = 62
        '
        'chkAddSilentCandLFEtoQuad
        '
        Me.chkAddSilentCandLFEtoQuad.Location = New System.Drawing.Point(10, 51)
        Me.chkAddSilentCandLFEtoQuad.Name = "chkAddSilentCandLFEtoQuad"
        Me.chkAddSilentCandLFEtoQuad.Properties.Caption = "Add Silent C && LFE (to Quad files only)"
        Me.chkAddSilentCandLFEtoQuad.Size = New System.Drawing.Size(208, 20)
        Me.chkAddSilentCandLFEtoQuad.TabIndex = 63
        '
        'btnConvertToMLP
        '
        Me.btnConvertToMLP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvertToMLP.Enabled = False
        Me.btnConvertToMLP.Location = New System.Drawing.Point(1444, 511)
        Me.btnConvertToMLP.Name = "btnConvertToMLP"
        Me.btnConvertToMLP.Size = New System.Drawing.Size(94, 23)
        Me.btnConvertToMLP.TabIndex = 64
        Me.btnConvertToMLP.Text = "Convert to MLP"
        Me.btnConvertToMLP.Visible = False
        '
        'chkAddSilentCto5chFile
        '
        Me.chkAddSilentCto5chFile.Location = New System.Drawing.Point(10, 75)
        Me.chkAddSilentCto5chFile.Name = "chkAddSilentCto5chFile"
        Me.chkAddSilentCto5chFile.Properties.Caption = "Add Silent C (to 5 Ch files files only)"
        Me.chkAddSilentCto5chFile.Size = New System.Drawing.Size(210, 20)
        Me.chkAddSilentCto5chFile.TabIndex = 65
        '
        'chkAddSilentLFEto5chFile
        '
        Me.chkAddSilentLFEto5chFile.Location = New System.Drawing.Point(10, 98)
        Me.chkAddSilentLFEto5chFile.Name = "chkAddSilentLFEto5chFile"
        Me.chkAddSilentLFEto5chFile.Properties.Caption = "Add Silent LFE (to 5 Ch files files only)"
        Me.chkAddSilentLFEto5chFile.Size = New System.Drawing.Size(210, 20)
        Me.chkAddSilentLFEto5chFile.TabIndex = 66
        '
        'ChkRemixUserDefined
        '
        Me.ChkRemixUserDefined.Location = New System.Drawing.Point(1254, 101)
        Me.ChkRemixUserDefined.Name = "ChkRemixUserDefined"
        Me.ChkRemixUserDefined.Properties.Caption = "Remix (User Defined) (Not set)"
        Me.ChkRemixUserDefined.Size = New System.Drawing.Size(180, 20)
        Me.ChkRemixUserDefined.TabIndex = 67
        '
        'chkExpertMode
        '
        Me.chkExpertMode.Location = New System.Drawing.Point(1254, 28)
        Me.chkExpertMode.Name = "chkExpertMode"
        Me.chkExpertMode.Properties.Caption = "Expert Mode"
        Me.chkExpertMode.Size = New System.Drawing.Size(88, 20)
        Me.chkExpertMode.TabIndex = 68
        '
        'chkRefreshSilentChannels
        '
        Me.chkRefreshSilentChannels.Location = New System.Drawing.Point(230, 75)
        Me.chkRefreshSilentChannels.Name = "chkRefreshSilentChannels"
        Me.chkRefreshSilentChannels.Properties.Caption = "Refresh Silent Channels (Remove&& Recreate) (5 && 6 Ch files)"
        Me.chkRefreshSilentChannels.Size = New System.Drawing.Size(322, 20)
        Me.chkRefreshSilentChannels.TabIndex = 69
        '
        'chkRemixSpecial
        '
        Me.chkRemixSpecial.Location = New System.Drawing.Point(781, 51)
        Me.chkRemixSpecial.Name = "chkRemixSpecial"
        Me.chkRemixSpecial.Properties.Caption = "Remix to 6Ch, Resample && Reencode"
        Me.chkRemixSpecial.Size = New System.Drawing.Size(204, 20)
        Me.chkRemixSpecial.TabIndex = 70
        '
        'cboResampleRate
        '
        Me.cboResampleRate.Enabled = False
        Me.cboResampleRate.Location = New System.Drawing.Point(874, 75)
        Me.cboResampleRate.Name = "cboResampleRate"
        Me.cboResampleRate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboResampleRate.Properties.Items.AddRange(New Object() {"", "44.1 kHz", "48 kHz", "88.2 kHz", "96 kHz", "176.4 kHz", "192 kHz"})
        Me.cboResampleRate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboResampleRate.Size = New System.Drawing.Size(77, 22)
        Me.cboResampleRate.TabIndex = 72
        '
        'lblResample
        '
        Me.lblResample.Enabled = False
        Me.lblResample.Location = New System.Drawing.Point(809, 78)
        Me.lblResample.Name = "lblResample"
        Me.lblResample.Size = New System.Drawing.Size(63, 13)
        Me.lblResample.TabIndex = 71
        Me.lblResample.Text = "Resample to:"
        '
        'cboCompression
        '
        Me.cboCompression.Enabled = False
        Me.cboCompression.Location = New System.Drawing.Point(880, 99)
        Me.cboCompression.Name = "cboCompression"
        Me.cboCompression.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboCompression.Properties.Items.AddRange(New Object() {"", "0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cboCompression.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboCompression.Size = New System.Drawing.Size(56, 22)
        Me.cboCompression.TabIndex = 74
        '
        'lblCompression
        '
        Me.lblCompression.Enabled = False
        Me.lblCompression.Location = New System.Drawing.Point(783, 103)
        Me.lblCompression.Name = "lblCompression"
        Me.lblCompression.Size = New System.Drawing.Size(91, 13)
        Me.lblCompression.TabIndex = 73
        Me.lblCompression.Text = "FLAC compression:"
        '
        'chkConvertDTSFLACtoPCMFLAC
        '
        Me.chkConvertDTSFLACtoPCMFLAC.Location = New System.Drawing.Point(1006, 51)
        Me.chkConvertDTSFLACtoPCMFLAC.Name = "chkConvertDTSFLACtoPCMFLAC"
        Me.chkConvertDTSFLACtoPCMFLAC.Properties.Caption = "Convert DTS FLAC to PCM FLAC"
        Me.chkConvertDTSFLACtoPCMFLAC.Size = New System.Drawing.Size(197, 20)
        Me.chkConvertDTSFLACtoPCMFLAC.TabIndex = 76
        '
        'chkRemixPenteo
        '
        Me.chkRemixPenteo.Location = New System.Drawing.Point(1006, 28)
        Me.chkRemixPenteo.Name = "chkRemixPenteo"
        Me.chkRemixPenteo.Properties.Caption = "Correct Penteo 4.1 Channel Layout"
        Me.chkRemixPenteo.Size = New System.Drawing.Size(206, 20)
        Me.chkRemixPenteo.TabIndex = 77
        '
        'chkMoveQuadRears
        '
        Me.chkMoveQuadRears.Location = New System.Drawing.Point(230, 98)
        Me.chkMoveQuadRears.Name = "chkMoveQuadRears"
        Me.chkMoveQuadRears.Properties.Caption = "Move Quad Sides to Back (Remix Quad to a 7.1 file)"
        Me.chkMoveQuadRears.Size = New System.Drawing.Size(304, 20)
        Me.chkMoveQuadRears.TabIndex = 78
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(10, 647)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(1426, 15)
        Me.MarqueeProgressBarControl1.TabIndex = 79
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.Location = New System.Drawing.Point(727, 674)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(347, 22)
        Me.txtDestination.TabIndex = 80
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(1076, 673)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(52, 23)
        Me.btnBrowse.TabIndex = 81
        Me.btnBrowse.Text = "Browse"
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Location = New System.Drawing.Point(604, 678)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl1.TabIndex = 82
        Me.LabelControl1.Text = "Output Folder (optional):"
        '
        'SpinEditProcessors
        '
        Me.SpinEditProcessors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpinEditProcessors.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Location = New System.Drawing.Point(1500, 591)
        Me.SpinEditProcessors.Name = "SpinEditProcessors"
        Me.SpinEditProcessors.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SpinEditProcessors.Properties.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Properties.IsFloatValue = False
        Me.SpinEditProcessors.Properties.MaskSettings.Set("mask", "N00")
        Me.SpinEditProcessors.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.SpinEditProcessors.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Size = New System.Drawing.Size(37, 22)
        Me.SpinEditProcessors.TabIndex = 83
        '
        'LabelControl2
        '
        Me.LabelControl2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl2.Location = New System.Drawing.Point(1444, 572)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(92, 13)
        Me.LabelControl2.TabIndex = 84
        Me.LabelControl2.Text = "Parallel Processing:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl3.Location = New System.Drawing.Point(1444, 594)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(52, 13)
        Me.LabelControl3.TabIndex = 85
        Me.LabelControl3.Text = "Processes:"
        '
        'chkQuadBackToSLSR
        '
        Me.chkQuadBackToSLSR.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.chkQuadBackToSLSR.Location = New System.Drawing.Point(561, 28)
        Me.chkQuadBackToSLSR.Name = "chkQuadBackToSLSR"
        Me.chkQuadBackToSLSR.Properties.Caption = "Remix Quad Back to Sides (4 Ch files)"
        Me.chkQuadBackToSLSR.Size = New System.Drawing.Size(204, 20)
        Me.chkQuadBackToSLSR.TabIndex = 86
        '
        'chkRemixMCHtoStereo
        '
        Me.chkRemixMCHtoStereo.Location = New System.Drawing.Point(1006, 74)
        Me.chkRemixMCHtoStereo.Name = "chkRemixMCHtoStereo"
        Me.chkRemixMCHtoStereo.Properties.Caption = "Remix Quad, 5.1 or 7.1 to Stereo"
        Me.chkRemixMCHtoStereo.Size = New System.Drawing.Size(192, 20)
        Me.chkRemixMCHtoStereo.TabIndex = 87
        '
        'lblResampleTo
        '
        Me.lblResampleTo.Enabled = False
        Me.lblResampleTo.Location = New System.Drawing.Point(1026, 99)
        Me.lblResampleTo.Name = "lblResampleTo"
        Me.lblResampleTo.Size = New System.Drawing.Size(63, 13)
        Me.lblResampleTo.TabIndex = 88
        Me.lblResampleTo.Text = "Resample to:"
        '
        'ceResampleBits
        '
        Me.ceResampleBits.EditValue = ""
        Me.ceResampleBits.Location = New System.Drawing.Point(1180, 96)
        Me.ceResampleBits.Name = "ceResampleBits"
        Me.ceResampleBits.Properties.AutoComplete = False
        Me.ceResampleBits.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ceResampleBits.Properties.DropDownRows = 4
        Me.ceResampleBits.Properties.Items.AddRange(New Object() {"", "16 bit", "24 bit", "32 bit"})
        Me.ceResampleBits.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ceResampleBits.Size = New System.Drawing.Size(57, 22)
        Me.ceResampleBits.TabIndex = 90
        '
        'ceReampleRate
        '
        Me.ceReampleRate.EditValue = ""
        Me.ceReampleRate.Location = New System.Drawing.Point(1098, 96)
        Me.ceReampleRate.Name = "ceReampleRate"
        Me.ceReampleRate.Properties.AutoComplete = False
        Me.ceReampleRate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ceReampleRate.Properties.DropDownRows = 7
        Me.ceReampleRate.Properties.Items.AddRange(New Object() {"", "44.1 kHz", "48 kHz", "88.2 kHz", "96 kHz", "176.4 kHz", "192 kHz"})
        Me.ceReampleRate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ceReampleRate.Size = New System.Drawing.Size(79, 22)
        Me.ceReampleRate.TabIndex = 89
        '
        'chkUseEAC3
        '
        Me.chkUseEAC3.Location = New System.Drawing.Point(942, 99)
        Me.chkUseEAC3.Name = "chkUseEAC3"
        Me.chkUseEAC3.Properties.Caption = "EAC3"
        Me.chkUseEAC3.Size = New System.Drawing.Size(64, 20)
        Me.chkUseEAC3.TabIndex = 91
        '
        'chk5pt1BackToSLSR
        '
        Me.chk5pt1BackToSLSR.Location = New System.Drawing.Point(561, 75)
        Me.chk5pt1BackToSLSR.Name = "chk5pt1BackToSLSR"
        Me.chk5pt1BackToSLSR.Properties.Caption = "Remix 5.1 Back to Sides (6 Ch files)"
        Me.chk5pt1BackToSLSR.Size = New System.Drawing.Size(204, 20)
        Me.chk5pt1BackToSLSR.TabIndex = 92
        '
        'chk5pt1SidesToBLBR
        '
        Me.chk5pt1SidesToBLBR.Location = New System.Drawing.Point(561, 98)
        Me.chk5pt1SidesToBLBR.Name = "chk5pt1SidesToBLBR"
        Me.chk5pt1SidesToBLBR.Properties.Caption = "Remix 5.1 Sides to Back (6 Ch files)"
        Me.chk5pt1SidesToBLBR.Size = New System.Drawing.Size(204, 20)
        Me.chk5pt1SidesToBLBR.TabIndex = 93
        '
        'chkQuadSidesToBLBR
        '
        Me.chkQuadSidesToBLBR.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.chkQuadSidesToBLBR.Location = New System.Drawing.Point(561, 51)
        Me.chkQuadSidesToBLBR.Name = "chkQuadSidesToBLBR"
        Me.chkQuadSidesToBLBR.Properties.Caption = "Remix Quad Sides to Back (4 Ch files)"
        Me.chkQuadSidesToBLBR.Size = New System.Drawing.Size(204, 20)
        Me.chkQuadSidesToBLBR.TabIndex = 94
        '
        'frmRemixAudio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1545, 703)
        Me.Controls.Add(Me.chkQuadSidesToBLBR)
        Me.Controls.Add(Me.chk5pt1SidesToBLBR)
        Me.Controls.Add(Me.chk5pt1BackToSLSR)
        Me.Controls.Add(Me.chkUseEAC3)
        Me.Controls.Add(Me.lblResampleTo)
        Me.Controls.Add(Me.chkRemixMCHtoStereo)
        Me.Controls.Add(Me.chkQuadBackToSLSR)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.SpinEditProcessors)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.txtDestination)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.chkMoveQuadRears)
        Me.Controls.Add(Me.chkRemixPenteo)
        Me.Controls.Add(Me.chkConvertDTSFLACtoPCMFLAC)
        Me.Controls.Add(Me.cboCompression)
        Me.Controls.Add(Me.lblCompression)
        Me.Controls.Add(Me.cboResampleRate)
        Me.Controls.Add(Me.lblResample)
        Me.Controls.Add(Me.chkRemixSpecial)
        Me.Controls.Add(Me.chkRefreshSilentChannels)
        Me.Controls.Add(Me.chkExpertMode)
        Me.Controls.Add(Me.ChkRemixUserDefined)
        Me.Controls.Add(Me.chkAddSilentLFEto5chFile)
        Me.Controls.Add(Me.chkAddSilentCto5chFile)
        Me.Controls.Add(Me.btnConvertToMLP)
        Me.Controls.Add(Me.chkAddSilentCandLFEtoQuad)
        Me.Controls.Add(Me.chkComboChannels)
        Me.Controls.Add(Me.chkInvertChannelPhase)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.cboOutputFiles)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkRemix7pt1To5pt1)
        Me.Controls.Add(Me.chkRemoveCentreAndSubChannels)
        Me.Controls.Add(Me.chkRemoveSilentCentreChannel)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.btnAddSubFolderFiles)
        Me.Controls.Add(Me.chkAddSilentChannelToQuad)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnAddFolderFiles)
        Me.Controls.Add(Me.ceResampleBits)
        Me.Controls.Add(Me.ceReampleRate)
        Me.IconOptions.Icon = CType(resources.GetObject("frmRemixAudio.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 402)
        Me.Name = "frmRemixAudio"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Remix Audio Channels"
        CType(Me.chkAddSilentChannelToQuad.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemoveSilentCentreChannel.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemoveCentreAndSubChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemix7pt1To5pt1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkInvertChannelPhase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkComboChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAddSilentCandLFEtoQuad.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAddSilentCto5chFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAddSilentLFEto5chFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChkRemixUserDefined.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkExpertMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRefreshSilentChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemixSpecial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboResampleRate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboCompression.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkConvertDTSFLACtoPCMFLAC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemixPenteo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMoveQuadRears.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEditProcessors.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkQuadBackToSLSR.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemixMCHtoStereo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceResampleBits.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceReampleRate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseEAC3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chk5pt1BackToSLSR.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chk5pt1SidesToBLBR.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkQuadSidesToBLBR.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
