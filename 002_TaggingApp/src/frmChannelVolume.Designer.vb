Partial Class frmChannelVolume
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChannelVolume))
        Me.XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.UctrlChannelVolumes1 = New TaggingApp.uctrlChannelVolumes()
        Me.colorLabel1 = New DevExpress.XtraEditors.LabelControl()
        Me.cboOutputFiles = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New DevExpress.XtraEditors.LabelControl()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.btnApplyGain = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.btnCopyGain = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.btnApplyTargets = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.btnDisparityCheck = New DevExpress.XtraEditors.SimpleButton()
        Me.spinFrontTarget = New DevExpress.XtraEditors.SpinEdit()
        Me.spinLFETarget = New DevExpress.XtraEditors.SpinEdit()
        Me.spinRearTarget = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.spinCentreTarget = New DevExpress.XtraEditors.SpinEdit()
        Me.spinFRDisparity = New DevExpress.XtraEditors.SpinEdit()
        Me.chkTargetIndividualChannels = New DevExpress.XtraEditors.CheckEdit()
        Me.AccordionControl1 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.AccordionContentContainer1 = New DevExpress.XtraBars.Navigation.AccordionContentContainer()
        Me.btnCalcNormalisation = New DevExpress.XtraEditors.SimpleButton()
        Me.lblNormTarget = New DevExpress.XtraEditors.LabelControl()
        Me.spinNormaliseTarget = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.spinLimiterTarget = New DevExpress.XtraEditors.SpinEdit()
        Me.chkLimiterOptionUseUserDefined = New DevExpress.XtraEditors.CheckEdit()
        Me.chkLimiterOptionUseAve = New DevExpress.XtraEditors.CheckEdit()
        Me.chkLimiterOptionUseMin = New DevExpress.XtraEditors.CheckEdit()
        Me.chkApplyLimiter = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.AccordionControlElement1 = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.AccordionControlElement2 = New DevExpress.XtraBars.Navigation.AccordionControlElement()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.txtDestination = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.SpinEditProcessors = New DevExpress.XtraEditors.SpinEdit()
        Me.lblDR = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.colorLabel14 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel13 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel12 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel11 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel10 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel9 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel8 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel7 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel6 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel5 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel4 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel3 = New DevExpress.XtraEditors.LabelControl()
        Me.colorLabel2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl26 = New DevExpress.XtraEditors.LabelControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.XtraScrollableControl1.SuspendLayout()
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinFrontTarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinLFETarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinRearTarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinCentreTarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinFRDisparity.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTargetIndividualChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AccordionControl1.SuspendLayout()
        Me.AccordionContentContainer1.SuspendLayout()
        CType(Me.spinNormaliseTarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinLimiterTarget.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkLimiterOptionUseUserDefined.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkLimiterOptionUseAve.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkLimiterOptionUseMin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkApplyLimiter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEditProcessors.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'XtraScrollableControl1
        '
        Me.XtraScrollableControl1.AllowDrop = True
        Me.XtraScrollableControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraScrollableControl1.Controls.Add(Me.UctrlChannelVolumes1)
        Me.XtraScrollableControl1.Location = New System.Drawing.Point(56, 68)
        Me.XtraScrollableControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.XtraScrollableControl1.Name = "XtraScrollableControl1"
        Me.XtraScrollableControl1.Size = New System.Drawing.Size(947, 719)
        Me.XtraScrollableControl1.TabIndex = 4
        '
        'UctrlChannelVolumes1
        '
        Me.UctrlChannelVolumes1.DR = 0!
        Me.UctrlChannelVolumes1.Location = New System.Drawing.Point(0, 4)
        Me.UctrlChannelVolumes1.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelVolumes1.MaximumSize = New System.Drawing.Size(925, 180)
        Me.UctrlChannelVolumes1.Name = "UctrlChannelVolumes1"
        Me.UctrlChannelVolumes1.Size = New System.Drawing.Size(915, 166)
        Me.UctrlChannelVolumes1.TabIndex = 3
        Me.UctrlChannelVolumes1.Visible = False
        '
        'colorLabel1
        '
        Me.colorLabel1.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel1.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel1.Appearance.Options.UseBackColor = True
        Me.colorLabel1.Appearance.Options.UseFont = True
        Me.colorLabel1.Appearance.Options.UseForeColor = True
        Me.colorLabel1.Appearance.Options.UseTextOptions = True
        Me.colorLabel1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel1.Location = New System.Drawing.Point(0, 0)
        Me.colorLabel1.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel1.Name = "colorLabel1"
        Me.colorLabel1.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel1.TabIndex = 0
        Me.colorLabel1.Text = "1"
        '
        'cboOutputFiles
        '
        Me.cboOutputFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOutputFiles.Location = New System.Drawing.Point(664, 799)
        Me.cboOutputFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.cboOutputFiles.Name = "cboOutputFiles"
        Me.cboOutputFiles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboOutputFiles.Properties.Items.AddRange(New Object() {"Overwrite Source Files", "Remix Folder (under Source)", "User Defined Folder"})
        Me.cboOutputFiles.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboOutputFiles.Size = New System.Drawing.Size(194, 22)
        Me.cboOutputFiles.TabIndex = 60
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(515, 804)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 16)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "Output (Remixed) Option:"
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarControl1.Location = New System.Drawing.Point(63, 44)
        Me.ProgressBarControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.ProgressBarControl1.Properties.ShowTitle = True
        Me.ProgressBarControl1.Size = New System.Drawing.Size(1058, 18)
        Me.ProgressBarControl1.TabIndex = 10
        Me.ProgressBarControl1.Visible = False
        '
        'btnApplyGain
        '
        Me.btnApplyGain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyGain.Enabled = False
        Me.btnApplyGain.Location = New System.Drawing.Point(990, 798)
        Me.btnApplyGain.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApplyGain.Name = "btnApplyGain"
        Me.btnApplyGain.Size = New System.Drawing.Size(120, 28)
        Me.btnApplyGain.TabIndex = 9
        Me.btnApplyGain.Text = "Apply Gain (All)"
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFiles.Location = New System.Drawing.Point(1017, 103)
        Me.btnAddFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(93, 28)
        Me.btnAddFiles.TabIndex = 62
        Me.btnAddFiles.Text = "Add Files"
        Me.btnAddFiles.Visible = False
        '
        'btnAddFolderFiles
        '
        Me.btnAddFolderFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolderFiles.Location = New System.Drawing.Point(1017, 68)
        Me.btnAddFolderFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddFolderFiles.Name = "btnAddFolderFiles"
        Me.btnAddFolderFiles.Size = New System.Drawing.Size(93, 28)
        Me.btnAddFolderFiles.TabIndex = 61
        Me.btnAddFolderFiles.Text = "Add Folder"
        Me.btnAddFolderFiles.Visible = False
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
        'btnCopyGain
        '
        Me.btnCopyGain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyGain.Enabled = False
        Me.btnCopyGain.Location = New System.Drawing.Point(865, 798)
        Me.btnCopyGain.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCopyGain.Name = "btnCopyGain"
        Me.btnCopyGain.Size = New System.Drawing.Size(119, 28)
        Me.btnCopyGain.TabIndex = 63
        Me.btnCopyGain.Text = "Copy First File Gain"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(1017, 139)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(93, 28)
        Me.btnClear.TabIndex = 64
        Me.btnClear.Text = "Clear"
        '
        'LabelControl1
        '
        Me.LabelControl1.Enabled = False
        Me.LabelControl1.Location = New System.Drawing.Point(7, 7)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(35, 16)
        Me.LabelControl1.TabIndex = 65
        Me.LabelControl1.Text = "Front:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Enabled = False
        Me.LabelControl2.Location = New System.Drawing.Point(7, 69)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(74, 16)
        Me.LabelControl2.TabIndex = 67
        Me.LabelControl2.Text = "LFE to Front:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Enabled = False
        Me.LabelControl3.Location = New System.Drawing.Point(7, 102)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl3.TabIndex = 69
        Me.LabelControl3.Text = "Surround to Front:"
        '
        'btnApplyTargets
        '
        Me.btnApplyTargets.Enabled = False
        Me.btnApplyTargets.Location = New System.Drawing.Point(44, 176)
        Me.btnApplyTargets.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApplyTargets.Name = "btnApplyTargets"
        Me.btnApplyTargets.Size = New System.Drawing.Size(135, 28)
        Me.btnApplyTargets.TabIndex = 71
        Me.btnApplyTargets.Text = "Calculate Target Gain"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(27, 247)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(25, 16)
        Me.LabelControl4.TabIndex = 73
        Me.LabelControl4.Text = "F/R:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.Location = New System.Drawing.Point(13, 215)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(135, 23)
        Me.LabelControl5.TabIndex = 74
        Me.LabelControl5.Text = "Disparity Check:"
        '
        'btnDisparityCheck
        '
        Me.btnDisparityCheck.Enabled = False
        Me.btnDisparityCheck.Location = New System.Drawing.Point(82, 276)
        Me.btnDisparityCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDisparityCheck.Name = "btnDisparityCheck"
        Me.btnDisparityCheck.Size = New System.Drawing.Size(98, 28)
        Me.btnDisparityCheck.TabIndex = 75
        Me.btnDisparityCheck.Text = "Check"
        '
        'spinFrontTarget
        '
        Me.spinFrontTarget.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinFrontTarget.Enabled = False
        Me.spinFrontTarget.Location = New System.Drawing.Point(117, 4)
        Me.spinFrontTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinFrontTarget.Name = "spinFrontTarget"
        Me.spinFrontTarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinFrontTarget.Properties.Appearance.Options.UseFont = True
        Me.spinFrontTarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinFrontTarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinFrontTarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinFrontTarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinFrontTarget.Properties.MinValue = New Decimal(New Integer() {12, 0, 0, -2147483648})
        Me.spinFrontTarget.Size = New System.Drawing.Size(63, 24)
        Me.spinFrontTarget.TabIndex = 67
        '
        'spinLFETarget
        '
        Me.spinLFETarget.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinLFETarget.Enabled = False
        Me.spinLFETarget.Location = New System.Drawing.Point(117, 66)
        Me.spinLFETarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinLFETarget.Name = "spinLFETarget"
        Me.spinLFETarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinLFETarget.Properties.Appearance.Options.UseFont = True
        Me.spinLFETarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinLFETarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinLFETarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinLFETarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinLFETarget.Properties.MinValue = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.spinLFETarget.Size = New System.Drawing.Size(63, 24)
        Me.spinLFETarget.TabIndex = 71
        '
        'spinRearTarget
        '
        Me.spinRearTarget.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinRearTarget.Enabled = False
        Me.spinRearTarget.Location = New System.Drawing.Point(117, 98)
        Me.spinRearTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinRearTarget.Name = "spinRearTarget"
        Me.spinRearTarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinRearTarget.Properties.Appearance.Options.UseFont = True
        Me.spinRearTarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinRearTarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinRearTarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinRearTarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinRearTarget.Properties.MaxValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.spinRearTarget.Properties.MinValue = New Decimal(New Integer() {9, 0, 0, -2147483648})
        Me.spinRearTarget.Size = New System.Drawing.Size(63, 24)
        Me.spinRearTarget.TabIndex = 76
        '
        'LabelControl6
        '
        Me.LabelControl6.Enabled = False
        Me.LabelControl6.Location = New System.Drawing.Point(7, 37)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl6.TabIndex = 77
        Me.LabelControl6.Text = "C to Front:"
        '
        'spinCentreTarget
        '
        Me.spinCentreTarget.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinCentreTarget.Enabled = False
        Me.spinCentreTarget.Location = New System.Drawing.Point(117, 34)
        Me.spinCentreTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinCentreTarget.Name = "spinCentreTarget"
        Me.spinCentreTarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinCentreTarget.Properties.Appearance.Options.UseFont = True
        Me.spinCentreTarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinCentreTarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinCentreTarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinCentreTarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinCentreTarget.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.spinCentreTarget.Properties.MinValue = New Decimal(New Integer() {9, 0, 0, -2147483648})
        Me.spinCentreTarget.Size = New System.Drawing.Size(63, 24)
        Me.spinCentreTarget.TabIndex = 78
        '
        'spinFRDisparity
        '
        Me.spinFRDisparity.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinFRDisparity.Location = New System.Drawing.Point(82, 244)
        Me.spinFRDisparity.Margin = New System.Windows.Forms.Padding(4)
        Me.spinFRDisparity.Name = "spinFRDisparity"
        Me.spinFRDisparity.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinFRDisparity.Properties.Appearance.Options.UseFont = True
        Me.spinFRDisparity.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinFRDisparity.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinFRDisparity.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinFRDisparity.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinFRDisparity.Size = New System.Drawing.Size(58, 24)
        Me.spinFRDisparity.TabIndex = 79
        '
        'chkTargetIndividualChannels
        '
        Me.chkTargetIndividualChannels.Enabled = False
        Me.chkTargetIndividualChannels.Location = New System.Drawing.Point(7, 130)
        Me.chkTargetIndividualChannels.Margin = New System.Windows.Forms.Padding(4)
        Me.chkTargetIndividualChannels.Name = "chkTargetIndividualChannels"
        Me.chkTargetIndividualChannels.Properties.Caption = "Target Individual"
        Me.chkTargetIndividualChannels.Size = New System.Drawing.Size(135, 21)
        Me.chkTargetIndividualChannels.TabIndex = 7
        '
        'AccordionControl1
        '
        Me.AccordionControl1.Controls.Add(Me.AccordionContentContainer1)
        Me.AccordionControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.AccordionControl1.Elements.AddRange(New DevExpress.XtraBars.Navigation.AccordionControlElement() {Me.AccordionControlElement1, Me.AccordionControlElement2})
        Me.AccordionControl1.Location = New System.Drawing.Point(0, 22)
        Me.AccordionControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.AccordionControl1.MaximumSize = New System.Drawing.Size(190, 0)
        Me.AccordionControl1.Name = "AccordionControl1"
        Me.AccordionControl1.OptionsMinimizing.AllowMinimizeMode = DevExpress.Utils.DefaultBoolean.[True]
        Me.AccordionControl1.OptionsMinimizing.State = DevExpress.XtraBars.Navigation.AccordionControlState.Normal
        Me.AccordionControl1.ResizeMode = DevExpress.XtraBars.Navigation.AccordionControlResizeMode.ControlBounds
        Me.AccordionControl1.ScrollBarMode = DevExpress.XtraBars.Navigation.ScrollBarMode.Touch
        Me.AccordionControl1.ShowGroupExpandButtons = False
        Me.AccordionControl1.ShowItemExpandButtons = False
        Me.AccordionControl1.Size = New System.Drawing.Size(45, 819)
        Me.AccordionControl1.TabIndex = 80
        Me.AccordionControl1.ViewType = DevExpress.XtraBars.Navigation.AccordionControlViewType.HamburgerMenu
        '
        'AccordionContentContainer1
        '
        Me.AccordionContentContainer1.Controls.Add(Me.btnCalcNormalisation)
        Me.AccordionContentContainer1.Controls.Add(Me.lblNormTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.spinNormaliseTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl12)
        Me.AccordionContentContainer1.Controls.Add(Me.spinLimiterTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.chkLimiterOptionUseUserDefined)
        Me.AccordionContentContainer1.Controls.Add(Me.chkLimiterOptionUseAve)
        Me.AccordionContentContainer1.Controls.Add(Me.chkLimiterOptionUseMin)
        Me.AccordionContentContainer1.Controls.Add(Me.chkApplyLimiter)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl11)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl7)
        Me.AccordionContentContainer1.Controls.Add(Me.btnApplyTargets)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl3)
        Me.AccordionContentContainer1.Controls.Add(Me.spinFRDisparity)
        Me.AccordionContentContainer1.Controls.Add(Me.btnDisparityCheck)
        Me.AccordionContentContainer1.Controls.Add(Me.spinFrontTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.spinCentreTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl4)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl6)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl5)
        Me.AccordionContentContainer1.Controls.Add(Me.spinRearTarget)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl1)
        Me.AccordionContentContainer1.Controls.Add(Me.LabelControl2)
        Me.AccordionContentContainer1.Controls.Add(Me.spinLFETarget)
        Me.AccordionContentContainer1.Controls.Add(Me.chkTargetIndividualChannels)
        Me.AccordionContentContainer1.Margin = New System.Windows.Forms.Padding(4)
        Me.AccordionContentContainer1.Name = "AccordionContentContainer1"
        Me.AccordionContentContainer1.Size = New System.Drawing.Size(168, 655)
        Me.AccordionContentContainer1.TabIndex = 1
        '
        'btnCalcNormalisation
        '
        Me.btnCalcNormalisation.Enabled = False
        Me.btnCalcNormalisation.Location = New System.Drawing.Point(44, 555)
        Me.btnCalcNormalisation.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCalcNormalisation.Name = "btnCalcNormalisation"
        Me.btnCalcNormalisation.Size = New System.Drawing.Size(135, 28)
        Me.btnCalcNormalisation.TabIndex = 89
        Me.btnCalcNormalisation.Text = "Calculate Norm Gain"
        '
        'lblNormTarget
        '
        Me.lblNormTarget.Location = New System.Drawing.Point(27, 527)
        Me.lblNormTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.lblNormTarget.Name = "lblNormTarget"
        Me.lblNormTarget.Size = New System.Drawing.Size(43, 16)
        Me.lblNormTarget.TabIndex = 88
        Me.lblNormTarget.Text = "Target:"
        '
        'spinNormaliseTarget
        '
        Me.spinNormaliseTarget.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinNormaliseTarget.Location = New System.Drawing.Point(84, 523)
        Me.spinNormaliseTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinNormaliseTarget.Name = "spinNormaliseTarget"
        Me.spinNormaliseTarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinNormaliseTarget.Properties.Appearance.Options.UseFont = True
        Me.spinNormaliseTarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinNormaliseTarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinNormaliseTarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinNormaliseTarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinNormaliseTarget.Properties.MinValue = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.spinNormaliseTarget.Size = New System.Drawing.Size(65, 24)
        Me.spinNormaliseTarget.TabIndex = 87
        '
        'LabelControl12
        '
        Me.LabelControl12.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.LabelControl12.Appearance.Options.UseFont = True
        Me.LabelControl12.Location = New System.Drawing.Point(13, 495)
        Me.LabelControl12.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(120, 23)
        Me.LabelControl12.TabIndex = 86
        Me.LabelControl12.Text = "Normalisation:"
        '
        'spinLimiterTarget
        '
        Me.spinLimiterTarget.EditValue = New Decimal(New Integer() {5, 0, 0, -2147418112})
        Me.spinLimiterTarget.Location = New System.Drawing.Point(84, 454)
        Me.spinLimiterTarget.Margin = New System.Windows.Forms.Padding(4)
        Me.spinLimiterTarget.Name = "spinLimiterTarget"
        Me.spinLimiterTarget.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.spinLimiterTarget.Properties.Appearance.Options.UseFont = True
        Me.spinLimiterTarget.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinLimiterTarget.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.spinLimiterTarget.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinLimiterTarget.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinLimiterTarget.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, -2147418112})
        Me.spinLimiterTarget.Properties.MinValue = New Decimal(New Integer() {9, 0, 0, -2147483648})
        Me.spinLimiterTarget.Size = New System.Drawing.Size(65, 24)
        Me.spinLimiterTarget.TabIndex = 85
        '
        'chkLimiterOptionUseUserDefined
        '
        Me.chkLimiterOptionUseUserDefined.Enabled = False
        Me.chkLimiterOptionUseUserDefined.Location = New System.Drawing.Point(10, 426)
        Me.chkLimiterOptionUseUserDefined.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLimiterOptionUseUserDefined.Name = "chkLimiterOptionUseUserDefined"
        Me.chkLimiterOptionUseUserDefined.Properties.Caption = "Target User Defined"
        Me.chkLimiterOptionUseUserDefined.Size = New System.Drawing.Size(152, 21)
        Me.chkLimiterOptionUseUserDefined.TabIndex = 84
        '
        'chkLimiterOptionUseAve
        '
        Me.chkLimiterOptionUseAve.Enabled = False
        Me.chkLimiterOptionUseAve.Location = New System.Drawing.Point(10, 399)
        Me.chkLimiterOptionUseAve.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLimiterOptionUseAve.Name = "chkLimiterOptionUseAve"
        Me.chkLimiterOptionUseAve.Properties.Caption = "Target Average Peak"
        Me.chkLimiterOptionUseAve.Size = New System.Drawing.Size(152, 21)
        Me.chkLimiterOptionUseAve.TabIndex = 83
        '
        'chkLimiterOptionUseMin
        '
        Me.chkLimiterOptionUseMin.Enabled = False
        Me.chkLimiterOptionUseMin.Location = New System.Drawing.Point(10, 373)
        Me.chkLimiterOptionUseMin.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLimiterOptionUseMin.Name = "chkLimiterOptionUseMin"
        Me.chkLimiterOptionUseMin.Properties.Caption = "Target Minimum Peak"
        Me.chkLimiterOptionUseMin.Size = New System.Drawing.Size(152, 21)
        Me.chkLimiterOptionUseMin.TabIndex = 82
        '
        'chkApplyLimiter
        '
        Me.chkApplyLimiter.Enabled = False
        Me.chkApplyLimiter.Location = New System.Drawing.Point(5, 345)
        Me.chkApplyLimiter.Margin = New System.Windows.Forms.Padding(4)
        Me.chkApplyLimiter.Name = "chkApplyLimiter"
        Me.chkApplyLimiter.Properties.Caption = "Apply Limiter"
        Me.chkApplyLimiter.Size = New System.Drawing.Size(135, 21)
        Me.chkApplyLimiter.TabIndex = 81
        '
        'LabelControl11
        '
        Me.LabelControl11.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.LabelControl11.Appearance.Options.UseFont = True
        Me.LabelControl11.Location = New System.Drawing.Point(13, 315)
        Me.LabelControl11.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(108, 23)
        Me.LabelControl11.TabIndex = 80
        Me.LabelControl11.Text = "Peak Limiter:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Enabled = False
        Me.LabelControl7.Location = New System.Drawing.Point(31, 153)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(86, 16)
        Me.LabelControl7.TabIndex = 79
        Me.LabelControl7.Text = "Front Channels"
        '
        'AccordionControlElement1
        '
        Me.AccordionControlElement1.Appearance.Default.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.AccordionControlElement1.Appearance.Default.Options.UseFont = True
        Me.AccordionControlElement1.Appearance.Disabled.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.AccordionControlElement1.Appearance.Disabled.Options.UseFont = True
        Me.AccordionControlElement1.Appearance.Hovered.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.AccordionControlElement1.Appearance.Hovered.Options.UseFont = True
        Me.AccordionControlElement1.Appearance.Normal.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.AccordionControlElement1.Appearance.Normal.Options.UseFont = True
        Me.AccordionControlElement1.Appearance.Pressed.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.AccordionControlElement1.Appearance.Pressed.Options.UseFont = True
        Me.AccordionControlElement1.Name = "AccordionControlElement1"
        Me.AccordionControlElement1.Text = "Target Gain:"
        '
        'AccordionControlElement2
        '
        Me.AccordionControlElement2.ContentContainer = Me.AccordionContentContainer1
        Me.AccordionControlElement2.Expanded = True
        Me.AccordionControlElement2.HeaderVisible = False
        Me.AccordionControlElement2.Name = "AccordionControlElement2"
        Me.AccordionControlElement2.Style = DevExpress.XtraBars.Navigation.ElementStyle.Item
        Me.AccordionControlElement2.Text = "Limiter"
        '
        'LabelControl8
        '
        Me.LabelControl8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl8.Location = New System.Drawing.Point(63, 804)
        Me.LabelControl8.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(142, 16)
        Me.LabelControl8.TabIndex = 86
        Me.LabelControl8.Text = "Output Folder (optional):"
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.Location = New System.Drawing.Point(205, 799)
        Me.txtDestination.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(238, 22)
        Me.txtDestination.TabIndex = 87
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(447, 798)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(61, 28)
        Me.btnBrowse.TabIndex = 88
        Me.btnBrowse.Text = "Browse"
        '
        'LabelControl9
        '
        Me.LabelControl9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl9.Location = New System.Drawing.Point(1002, 749)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl9.TabIndex = 91
        Me.LabelControl9.Text = "Processes:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl10.Location = New System.Drawing.Point(1003, 721)
        Me.LabelControl10.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(107, 16)
        Me.LabelControl10.TabIndex = 90
        Me.LabelControl10.Text = "Parallel Processing"
        '
        'SpinEditProcessors
        '
        Me.SpinEditProcessors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpinEditProcessors.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Location = New System.Drawing.Point(1067, 745)
        Me.SpinEditProcessors.Margin = New System.Windows.Forms.Padding(4)
        Me.SpinEditProcessors.Name = "SpinEditProcessors"
        Me.SpinEditProcessors.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SpinEditProcessors.Properties.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Properties.MaskSettings.Set("mask", "N2")
        Me.SpinEditProcessors.Properties.MaxValue = New Decimal(New Integer() {8, 0, 0, 0})
        Me.SpinEditProcessors.Properties.MinValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SpinEditProcessors.Size = New System.Drawing.Size(43, 24)
        Me.SpinEditProcessors.TabIndex = 92
        '
        'lblDR
        '
        Me.lblDR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDR.Appearance.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDR.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblDR.Appearance.Options.UseFont = True
        Me.lblDR.Appearance.Options.UseForeColor = True
        Me.lblDR.Appearance.Options.UseTextOptions = True
        Me.lblDR.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblDR.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblDR.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblDR.Location = New System.Drawing.Point(1017, 659)
        Me.lblDR.Margin = New System.Windows.Forms.Padding(4)
        Me.lblDR.Name = "lblDR"
        Me.lblDR.Size = New System.Drawing.Size(93, 42)
        Me.lblDR.TabIndex = 93
        Me.lblDR.Text = "DR"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.colorLabel14)
        Me.PanelControl2.Controls.Add(Me.colorLabel13)
        Me.PanelControl2.Controls.Add(Me.colorLabel12)
        Me.PanelControl2.Controls.Add(Me.colorLabel11)
        Me.PanelControl2.Controls.Add(Me.colorLabel10)
        Me.PanelControl2.Controls.Add(Me.colorLabel9)
        Me.PanelControl2.Controls.Add(Me.colorLabel8)
        Me.PanelControl2.Controls.Add(Me.colorLabel7)
        Me.PanelControl2.Controls.Add(Me.colorLabel6)
        Me.PanelControl2.Controls.Add(Me.colorLabel5)
        Me.PanelControl2.Controls.Add(Me.colorLabel4)
        Me.PanelControl2.Controls.Add(Me.colorLabel3)
        Me.PanelControl2.Controls.Add(Me.colorLabel2)
        Me.PanelControl2.Controls.Add(Me.colorLabel1)
        Me.PanelControl2.Location = New System.Drawing.Point(63, 27)
        Me.PanelControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(908, 18)
        Me.PanelControl2.TabIndex = 4
        '
        'colorLabel14
        '
        Me.colorLabel14.Appearance.BackColor = System.Drawing.Color.LimeGreen
        Me.colorLabel14.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel14.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel14.Appearance.Options.UseBackColor = True
        Me.colorLabel14.Appearance.Options.UseFont = True
        Me.colorLabel14.Appearance.Options.UseForeColor = True
        Me.colorLabel14.Appearance.Options.UseTextOptions = True
        Me.colorLabel14.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel14.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel14.Location = New System.Drawing.Point(847, 0)
        Me.colorLabel14.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel14.Name = "colorLabel14"
        Me.colorLabel14.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel14.TabIndex = 13
        Me.colorLabel14.Text = "14+"
        '
        'colorLabel13
        '
        Me.colorLabel13.Appearance.BackColor = System.Drawing.Color.Lime
        Me.colorLabel13.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel13.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel13.Appearance.Options.UseBackColor = True
        Me.colorLabel13.Appearance.Options.UseFont = True
        Me.colorLabel13.Appearance.Options.UseForeColor = True
        Me.colorLabel13.Appearance.Options.UseTextOptions = True
        Me.colorLabel13.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel13.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel13.Location = New System.Drawing.Point(782, 0)
        Me.colorLabel13.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel13.Name = "colorLabel13"
        Me.colorLabel13.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel13.TabIndex = 12
        Me.colorLabel13.Text = "13"
        '
        'colorLabel12
        '
        Me.colorLabel12.Appearance.BackColor = System.Drawing.Color.LawnGreen
        Me.colorLabel12.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel12.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel12.Appearance.Options.UseBackColor = True
        Me.colorLabel12.Appearance.Options.UseFont = True
        Me.colorLabel12.Appearance.Options.UseForeColor = True
        Me.colorLabel12.Appearance.Options.UseTextOptions = True
        Me.colorLabel12.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel12.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel12.Location = New System.Drawing.Point(716, 0)
        Me.colorLabel12.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel12.Name = "colorLabel12"
        Me.colorLabel12.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel12.TabIndex = 11
        Me.colorLabel12.Text = "12"
        '
        'colorLabel11
        '
        Me.colorLabel11.Appearance.BackColor = System.Drawing.Color.GreenYellow
        Me.colorLabel11.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel11.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel11.Appearance.Options.UseBackColor = True
        Me.colorLabel11.Appearance.Options.UseFont = True
        Me.colorLabel11.Appearance.Options.UseForeColor = True
        Me.colorLabel11.Appearance.Options.UseTextOptions = True
        Me.colorLabel11.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel11.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel11.Location = New System.Drawing.Point(651, 0)
        Me.colorLabel11.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel11.Name = "colorLabel11"
        Me.colorLabel11.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel11.TabIndex = 10
        Me.colorLabel11.Text = "11"
        '
        'colorLabel10
        '
        Me.colorLabel10.Appearance.BackColor = System.Drawing.Color.Gold
        Me.colorLabel10.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel10.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel10.Appearance.Options.UseBackColor = True
        Me.colorLabel10.Appearance.Options.UseFont = True
        Me.colorLabel10.Appearance.Options.UseForeColor = True
        Me.colorLabel10.Appearance.Options.UseTextOptions = True
        Me.colorLabel10.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel10.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel10.Location = New System.Drawing.Point(586, 0)
        Me.colorLabel10.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel10.Name = "colorLabel10"
        Me.colorLabel10.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel10.TabIndex = 9
        Me.colorLabel10.Text = "10"
        '
        'colorLabel9
        '
        Me.colorLabel9.Appearance.BackColor = System.Drawing.Color.Orange
        Me.colorLabel9.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel9.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel9.Appearance.Options.UseBackColor = True
        Me.colorLabel9.Appearance.Options.UseFont = True
        Me.colorLabel9.Appearance.Options.UseForeColor = True
        Me.colorLabel9.Appearance.Options.UseTextOptions = True
        Me.colorLabel9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel9.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel9.Location = New System.Drawing.Point(520, 0)
        Me.colorLabel9.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel9.Name = "colorLabel9"
        Me.colorLabel9.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel9.TabIndex = 8
        Me.colorLabel9.Text = "9"
        '
        'colorLabel8
        '
        Me.colorLabel8.Appearance.BackColor = System.Drawing.Color.Coral
        Me.colorLabel8.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel8.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel8.Appearance.Options.UseBackColor = True
        Me.colorLabel8.Appearance.Options.UseFont = True
        Me.colorLabel8.Appearance.Options.UseForeColor = True
        Me.colorLabel8.Appearance.Options.UseTextOptions = True
        Me.colorLabel8.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel8.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel8.Location = New System.Drawing.Point(455, 0)
        Me.colorLabel8.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel8.Name = "colorLabel8"
        Me.colorLabel8.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel8.TabIndex = 7
        Me.colorLabel8.Text = "8"
        '
        'colorLabel7
        '
        Me.colorLabel7.Appearance.BackColor = System.Drawing.Color.OrangeRed
        Me.colorLabel7.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel7.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel7.Appearance.Options.UseBackColor = True
        Me.colorLabel7.Appearance.Options.UseFont = True
        Me.colorLabel7.Appearance.Options.UseForeColor = True
        Me.colorLabel7.Appearance.Options.UseTextOptions = True
        Me.colorLabel7.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel7.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel7.Location = New System.Drawing.Point(390, 0)
        Me.colorLabel7.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel7.Name = "colorLabel7"
        Me.colorLabel7.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel7.TabIndex = 6
        Me.colorLabel7.Text = "7"
        '
        'colorLabel6
        '
        Me.colorLabel6.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel6.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel6.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel6.Appearance.Options.UseBackColor = True
        Me.colorLabel6.Appearance.Options.UseFont = True
        Me.colorLabel6.Appearance.Options.UseForeColor = True
        Me.colorLabel6.Appearance.Options.UseTextOptions = True
        Me.colorLabel6.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel6.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel6.Location = New System.Drawing.Point(327, 0)
        Me.colorLabel6.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel6.Name = "colorLabel6"
        Me.colorLabel6.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel6.TabIndex = 5
        Me.colorLabel6.Text = "6"
        '
        'colorLabel5
        '
        Me.colorLabel5.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel5.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel5.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel5.Appearance.Options.UseBackColor = True
        Me.colorLabel5.Appearance.Options.UseFont = True
        Me.colorLabel5.Appearance.Options.UseForeColor = True
        Me.colorLabel5.Appearance.Options.UseTextOptions = True
        Me.colorLabel5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel5.Location = New System.Drawing.Point(261, 0)
        Me.colorLabel5.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel5.Name = "colorLabel5"
        Me.colorLabel5.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel5.TabIndex = 4
        Me.colorLabel5.Text = "5"
        '
        'colorLabel4
        '
        Me.colorLabel4.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel4.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel4.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel4.Appearance.Options.UseBackColor = True
        Me.colorLabel4.Appearance.Options.UseFont = True
        Me.colorLabel4.Appearance.Options.UseForeColor = True
        Me.colorLabel4.Appearance.Options.UseTextOptions = True
        Me.colorLabel4.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel4.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel4.Location = New System.Drawing.Point(196, 0)
        Me.colorLabel4.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel4.Name = "colorLabel4"
        Me.colorLabel4.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel4.TabIndex = 3
        Me.colorLabel4.Text = "4"
        '
        'colorLabel3
        '
        Me.colorLabel3.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel3.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel3.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel3.Appearance.Options.UseBackColor = True
        Me.colorLabel3.Appearance.Options.UseFont = True
        Me.colorLabel3.Appearance.Options.UseForeColor = True
        Me.colorLabel3.Appearance.Options.UseTextOptions = True
        Me.colorLabel3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel3.Location = New System.Drawing.Point(131, 0)
        Me.colorLabel3.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel3.Name = "colorLabel3"
        Me.colorLabel3.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel3.TabIndex = 2
        Me.colorLabel3.Text = "3"
        '
        'colorLabel2
        '
        Me.colorLabel2.Appearance.BackColor = System.Drawing.Color.Red
        Me.colorLabel2.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.colorLabel2.Appearance.ForeColor = System.Drawing.Color.Black
        Me.colorLabel2.Appearance.Options.UseBackColor = True
        Me.colorLabel2.Appearance.Options.UseFont = True
        Me.colorLabel2.Appearance.Options.UseForeColor = True
        Me.colorLabel2.Appearance.Options.UseTextOptions = True
        Me.colorLabel2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colorLabel2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.colorLabel2.Location = New System.Drawing.Point(65, 0)
        Me.colorLabel2.Margin = New System.Windows.Forms.Padding(4)
        Me.colorLabel2.Name = "colorLabel2"
        Me.colorLabel2.Size = New System.Drawing.Size(58, 16)
        Me.colorLabel2.TabIndex = 1
        Me.colorLabel2.Text = "2"
        '
        'LabelControl26
        '
        Me.LabelControl26.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl26.Appearance.Options.UseFont = True
        Me.LabelControl26.Location = New System.Drawing.Point(975, 27)
        Me.LabelControl26.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl26.Name = "LabelControl26"
        Me.LabelControl26.Size = New System.Drawing.Size(59, 17)
        Me.LabelControl26.TabIndex = 94
        Me.LabelControl26.Text = "DR Scale"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 1
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.Text = "Main menu"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Preferences"
        Me.BarButtonItem1.Id = 0
        Me.BarButtonItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarButtonItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlTop.Size = New System.Drawing.Size(1125, 22)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 841)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlBottom.Size = New System.Drawing.Size(1125, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 22)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 819)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1125, 22)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Margin = New System.Windows.Forms.Padding(4)
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 819)
        '
        'frmChannelVolume
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1125, 841)
        Me.Controls.Add(Me.ProgressBarControl1)
        Me.Controls.Add(Me.LabelControl26)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.lblDR)
        Me.Controls.Add(Me.SpinEditProcessors)
        Me.Controls.Add(Me.LabelControl9)
        Me.Controls.Add(Me.LabelControl10)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.AccordionControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboOutputFiles)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnCopyGain)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnAddFolderFiles)
        Me.Controls.Add(Me.btnApplyGain)
        Me.Controls.Add(Me.XtraScrollableControl1)
        Me.Controls.Add(Me.txtDestination)
        Me.Controls.Add(Me.LabelControl8)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.DoubleBuffered = True
        Me.IconOptions.Icon = CType(resources.GetObject("frmChannelVolume.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(971, 452)
        Me.Name = "frmChannelVolume"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Edit Channel Volume (Gain)"
        Me.XtraScrollableControl1.ResumeLayout(False)
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinFrontTarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinLFETarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinRearTarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinCentreTarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinFRDisparity.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTargetIndividualChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AccordionControl1.ResumeLayout(False)
        Me.AccordionContentContainer1.ResumeLayout(False)
        Me.AccordionContentContainer1.PerformLayout()
        CType(Me.spinNormaliseTarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinLimiterTarget.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkLimiterOptionUseUserDefined.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkLimiterOptionUseAve.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkLimiterOptionUseMin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkApplyLimiter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEditProcessors.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
