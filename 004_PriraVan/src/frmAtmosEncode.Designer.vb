Partial Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmAtmosEncode))
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        cboChannelLayouts = New DevExpress.XtraEditors.ComboBoxEdit()
        lblSourceType = New DevExpress.XtraEditors.LabelControl()
        btnAddFolderFiles = New DevExpress.XtraEditors.SimpleButton()
        btnCreate = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        btnClear = New DevExpress.XtraEditors.SimpleButton()
        btnRemove = New DevExpress.XtraEditors.SimpleButton()
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(components)
        Label1 = New DevExpress.XtraEditors.LabelControl()
        btnConvertMLPFiles = New DevExpress.XtraEditors.SimpleButton()
        cboFrameRate = New DevExpress.XtraEditors.ComboBoxEdit()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        btnAddFiles = New DevExpress.XtraEditors.SimpleButton()
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        chkUseDolbyDEE = New DevExpress.XtraEditors.CheckEdit()
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        blOptimiseBitRate = New DevExpress.XtraEditors.LabelControl()
        tsOptimiseBiteRate = New DevExpress.XtraEditors.ToggleSwitch()
        lblPrependUnit = New DevExpress.XtraEditors.LabelControl()
        spinPrepend = New DevExpress.XtraEditors.SpinEdit()
        lblPrependSilence = New DevExpress.XtraEditors.LabelControl()
        btnGetDDELocation = New DevExpress.XtraEditors.SimpleButton()
        lblBitrate = New DevExpress.XtraEditors.LabelControl()
        lblFormat = New DevExpress.XtraEditors.LabelControl()
        cboFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        cboBitRate = New DevExpress.XtraEditors.ComboBoxEdit()
        lblOutputTypes = New DevExpress.XtraEditors.LabelControl()
        cboOutputFolder = New DevExpress.XtraEditors.ComboBoxEdit()
        lblOutputFolder = New DevExpress.XtraEditors.LabelControl()
        chkOutputMP4 = New DevExpress.XtraEditors.CheckEdit()
        lblDRC = New DevExpress.XtraEditors.LabelControl()
        chkOutputM4A = New DevExpress.XtraEditors.CheckEdit()
        chkOutputMKV = New DevExpress.XtraEditors.CheckEdit()
        lblDialnorm = New DevExpress.XtraEditors.LabelControl()
        cboDRC = New DevExpress.XtraEditors.ComboBoxEdit()
        cboDialNorm = New DevExpress.XtraEditors.ComboBoxEdit()
        btnDecode = New DevExpress.XtraEditors.SimpleButton()
        spinNoOfProcesses = New DevExpress.XtraEditors.SpinEdit()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        CType(cboChannelLayouts.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboFrameRate.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseDolbyDEE.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(tsOptimiseBiteRate.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(spinPrepend.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboFormat.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboBitRate.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboOutputFolder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOutputMP4.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOutputM4A.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOutputMKV.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboDRC.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboDialNorm.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(spinNoOfProcesses.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.ShowNewFolderButton = False
        XtraFolderBrowserDialog1.StartPosition = FormStartPosition.CenterParent
        ' 
        ' cboChannelLayouts
        ' 
        cboChannelLayouts.Location = New Point(132, 12)
        cboChannelLayouts.Name = "cboChannelLayouts"
        cboChannelLayouts.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboChannelLayouts.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboChannelLayouts.Size = New Size(124, 22)
        cboChannelLayouts.TabIndex = 65
        ' 
        ' lblSourceType
        ' 
        lblSourceType.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblSourceType.Location = New Point(17, 16)
        lblSourceType.Name = "lblSourceType"
        lblSourceType.Size = New Size(115, 13)
        lblSourceType.TabIndex = 66
        lblSourceType.Text = "Source Channel Layout:"
        ' 
        ' btnAddFolderFiles
        ' 
        btnAddFolderFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFolderFiles.Location = New Point(892, 186)
        btnAddFolderFiles.Name = "btnAddFolderFiles"
        btnAddFolderFiles.Size = New Size(80, 22)
        btnAddFolderFiles.TabIndex = 67
        btnAddFolderFiles.Text = "Add Folder"
        btnAddFolderFiles.ToolTip = "Select your Source WAV files folder(s) to Process"
        ' 
        ' btnCreate
        ' 
        btnCreate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCreate.Enabled = False
        btnCreate.Location = New Point(766, 557)
        btnCreate.Name = "btnCreate"
        btnCreate.Size = New Size(114, 22)
        btnCreate.TabIndex = 70
        btnCreate.Text = "Create Atmos Files"
        btnCreate.ToolTip = "Process All files in Grid && Create Atmos Mezzanine Files"
        ' 
        ' GridControl1
        ' 
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 9F)
        GridControl1.Location = New Point(11, 182)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(869, 357)
        GridControl1.TabIndex = 71
        GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {GridView1})
        ' 
        ' GridView1
        ' 
        GridView1.Appearance.Row.Font = New Font("Consolas", 8.25F)
        GridView1.Appearance.Row.Options.UseFont = True
        GridView1.DetailHeight = 345
        GridView1.GridControl = GridControl1
        GridView1.Name = "GridView1"
        GridView1.OptionsCustomization.AllowGroup = False
        GridView1.OptionsEditForm.PopupEditFormWidth = 746
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' btnClear
        ' 
        btnClear.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClear.Enabled = False
        btnClear.Location = New Point(892, 282)
        btnClear.Name = "btnClear"
        btnClear.Size = New Size(80, 22)
        btnClear.TabIndex = 73
        btnClear.Text = "Clear List"
        btnClear.ToolTip = "Remove All current Files from Grid"
        ' 
        ' btnRemove
        ' 
        btnRemove.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRemove.Enabled = False
        btnRemove.Location = New Point(892, 253)
        btnRemove.Name = "btnRemove"
        btnRemove.Size = New Size(80, 22)
        btnRemove.TabIndex = 72
        btnRemove.Text = "Remove"
        btnRemove.ToolTip = "Remove Selected Files from Grid"
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Location = New Point(892, 557)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(80, 22)
        btnClose.TabIndex = 74
        btnClose.Text = "Close"
        ' 
        ' DefaultLookAndFeel1
        ' 
        DefaultLookAndFeel1.LookAndFeel.SkinName = "WXI"
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(11, 569)
        Label1.Name = "Label1"
        Label1.Size = New Size(69, 13)
        Label1.TabIndex = 76
        Label1.Text = "Status: Ready"
        ' 
        ' btnConvertMLPFiles
        ' 
        btnConvertMLPFiles.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvertMLPFiles.Location = New Point(657, 557)
        btnConvertMLPFiles.Name = "btnConvertMLPFiles"
        btnConvertMLPFiles.Size = New Size(103, 22)
        btnConvertMLPFiles.TabIndex = 77
        btnConvertMLPFiles.Text = "Convert MLP Files"
        btnConvertMLPFiles.ToolTip = "Remove Selected Files from Grid"
        ' 
        ' cboFrameRate
        ' 
        cboFrameRate.Location = New Point(382, 12)
        cboFrameRate.Name = "cboFrameRate"
        cboFrameRate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboFrameRate.Properties.Items.AddRange(New Object() {"23.976", "24", "25", "29.97", "30"})
        cboFrameRate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboFrameRate.Size = New Size(57, 22)
        cboFrameRate.TabIndex = 78
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl1.Appearance.Options.UseTextOptions = True
        LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl1.Location = New Point(282, 16)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(98, 13)
        LabelControl1.TabIndex = 79
        LabelControl1.Text = "Encode Frame Rate:"
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBarControl1.Location = New Point(11, 545)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New Size(640, 18)
        ProgressBarControl1.TabIndex = 80
        ProgressBarControl1.Visible = False
        ' 
        ' btnAddFiles
        ' 
        btnAddFiles.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddFiles.Location = New Point(892, 214)
        btnAddFiles.Name = "btnAddFiles"
        btnAddFiles.Size = New Size(80, 22)
        btnAddFiles.TabIndex = 81
        btnAddFiles.Text = "Add Files"
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = FormStartPosition.CenterParent
        ' 
        ' chkUseDolbyDEE
        ' 
        chkUseDolbyDEE.Location = New Point(14, 27)
        chkUseDolbyDEE.Name = "chkUseDolbyDEE"
        chkUseDolbyDEE.Properties.Caption = "Use Dolby Encoder Engine (Only if Installed)"
        chkUseDolbyDEE.Size = New Size(256, 20)
        chkUseDolbyDEE.TabIndex = 82
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Controls.Add(blOptimiseBitRate)
        GroupControl1.Controls.Add(tsOptimiseBiteRate)
        GroupControl1.Controls.Add(lblPrependUnit)
        GroupControl1.Controls.Add(spinPrepend)
        GroupControl1.Controls.Add(lblPrependSilence)
        GroupControl1.Controls.Add(btnGetDDELocation)
        GroupControl1.Controls.Add(lblBitrate)
        GroupControl1.Controls.Add(lblFormat)
        GroupControl1.Controls.Add(cboFormat)
        GroupControl1.Controls.Add(cboBitRate)
        GroupControl1.Controls.Add(lblOutputTypes)
        GroupControl1.Controls.Add(cboOutputFolder)
        GroupControl1.Controls.Add(lblOutputFolder)
        GroupControl1.Controls.Add(chkOutputMP4)
        GroupControl1.Controls.Add(lblDRC)
        GroupControl1.Controls.Add(chkOutputM4A)
        GroupControl1.Controls.Add(chkUseDolbyDEE)
        GroupControl1.Controls.Add(chkOutputMKV)
        GroupControl1.Controls.Add(lblDialnorm)
        GroupControl1.Controls.Add(cboDRC)
        GroupControl1.Controls.Add(cboDialNorm)
        GroupControl1.Location = New Point(11, 43)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(698, 135)
        GroupControl1.TabIndex = 83
        GroupControl1.Text = "Dolby Encoder Engine Settings"
        ' 
        ' blOptimiseBitRate
        ' 
        blOptimiseBitRate.Appearance.Options.UseTextOptions = True
        blOptimiseBitRate.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        blOptimiseBitRate.AppearancePressed.Options.UseTextOptions = True
        blOptimiseBitRate.AppearancePressed.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        blOptimiseBitRate.Location = New Point(282, 30)
        blOptimiseBitRate.Name = "blOptimiseBitRate"
        blOptimiseBitRate.Size = New Size(86, 13)
        blOptimiseBitRate.TabIndex = 103
        blOptimiseBitRate.Text = "Optimise Bit Rate:"
        ' 
        ' tsOptimiseBiteRate
        ' 
        tsOptimiseBiteRate.Location = New Point(370, 26)
        tsOptimiseBiteRate.Margin = New Padding(2)
        tsOptimiseBiteRate.Name = "tsOptimiseBiteRate"
        tsOptimiseBiteRate.Properties.OffText = "Off"
        tsOptimiseBiteRate.Properties.OnText = "On"
        tsOptimiseBiteRate.Size = New Size(74, 24)
        tsOptimiseBiteRate.TabIndex = 102
        ' 
        ' lblPrependUnit
        ' 
        lblPrependUnit.Location = New Point(430, 83)
        lblPrependUnit.Name = "lblPrependUnit"
        lblPrependUnit.Size = New Size(16, 13)
        lblPrependUnit.TabIndex = 101
        lblPrependUnit.Text = "sec"
        ' 
        ' spinPrepend
        ' 
        spinPrepend.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        spinPrepend.Location = New Point(370, 79)
        spinPrepend.Name = "spinPrepend"
        spinPrepend.Properties.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        spinPrepend.Properties.Appearance.Options.UseFont = True
        spinPrepend.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        spinPrepend.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        spinPrepend.Properties.Mask.UseMaskAsDisplayFormat = True
        spinPrepend.Properties.MaskSettings.Set("mask", "0.0")
        spinPrepend.Properties.MaxValue = New Decimal(New Integer() {3, 0, 0, 0})
        spinPrepend.Size = New Size(53, 22)
        spinPrepend.TabIndex = 100
        ' 
        ' lblPrependSilence
        ' 
        lblPrependSilence.Appearance.Options.UseTextOptions = True
        lblPrependSilence.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblPrependSilence.AppearancePressed.Options.UseTextOptions = True
        lblPrependSilence.AppearancePressed.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblPrependSilence.Location = New Point(286, 81)
        lblPrependSilence.Name = "lblPrependSilence"
        lblPrependSilence.Size = New Size(80, 13)
        lblPrependSilence.TabIndex = 99
        lblPrependSilence.Text = "Prepend Silence:"
        ' 
        ' btnGetDDELocation
        ' 
        btnGetDDELocation.Enabled = False
        btnGetDDELocation.Location = New Point(205, 1)
        btnGetDDELocation.Name = "btnGetDDELocation"
        btnGetDDELocation.Size = New Size(94, 18)
        btnGetDDELocation.TabIndex = 98
        btnGetDDELocation.Text = "Set DEE Location"
        btnGetDDELocation.ToolTip = "Select your DEE program folder"
        btnGetDDELocation.Visible = False
        ' 
        ' lblBitrate
        ' 
        lblBitrate.Appearance.Options.UseTextOptions = True
        lblBitrate.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblBitrate.AppearancePressed.Options.UseTextOptions = True
        lblBitrate.AppearancePressed.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblBitrate.Location = New Point(325, 55)
        lblBitrate.Name = "lblBitrate"
        lblBitrate.Size = New Size(42, 13)
        lblBitrate.TabIndex = 97
        lblBitrate.Text = "Bit Rate:"
        ' 
        ' lblFormat
        ' 
        lblFormat.Appearance.Options.UseTextOptions = True
        lblFormat.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblFormat.Location = New Point(43, 55)
        lblFormat.Name = "lblFormat"
        lblFormat.Size = New Size(38, 13)
        lblFormat.TabIndex = 95
        lblFormat.Text = "Format:"
        ' 
        ' cboFormat
        ' 
        cboFormat.Location = New Point(87, 52)
        cboFormat.Name = "cboFormat"
        cboFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboFormat.Properties.DropDownRows = 3
        cboFormat.Properties.Items.AddRange(New Object() {"Dolby TrueHD", "Dolby Digital Plus (Blu-ray)", "Dolby Digital Plus (Online)"})
        cboFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboFormat.Size = New Size(158, 22)
        cboFormat.TabIndex = 94
        ' 
        ' cboBitRate
        ' 
        cboBitRate.Location = New Point(370, 52)
        cboBitRate.Name = "cboBitRate"
        cboBitRate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboBitRate.Properties.DropDownRows = 10
        cboBitRate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboBitRate.Size = New Size(53, 22)
        cboBitRate.TabIndex = 96
        ' 
        ' lblOutputTypes
        ' 
        lblOutputTypes.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        lblOutputTypes.Location = New Point(485, 30)
        lblOutputTypes.Name = "lblOutputTypes"
        lblOutputTypes.Size = New Size(181, 13)
        lblOutputTypes.TabIndex = 93
        lblOutputTypes.Text = "Output Type(s) (mlp always created):"
        ' 
        ' cboOutputFolder
        ' 
        cboOutputFolder.Location = New Point(87, 79)
        cboOutputFolder.Name = "cboOutputFolder"
        cboOutputFolder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboOutputFolder.Properties.Items.AddRange(New Object() {"Same as Source", "Under Source in Sub-Folder"})
        cboOutputFolder.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboOutputFolder.Size = New Size(158, 22)
        cboOutputFolder.TabIndex = 89
        ' 
        ' lblOutputFolder
        ' 
        lblOutputFolder.Appearance.Options.UseTextOptions = True
        lblOutputFolder.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblOutputFolder.Location = New Point(14, 82)
        lblOutputFolder.Name = "lblOutputFolder"
        lblOutputFolder.Size = New Size(71, 13)
        lblOutputFolder.TabIndex = 88
        lblOutputFolder.Text = "Output Folder:"
        ' 
        ' chkOutputMP4
        ' 
        chkOutputMP4.Location = New Point(485, 103)
        chkOutputMP4.Name = "chkOutputMP4"
        chkOutputMP4.Properties.Caption = "Output Atmos in MP4"
        chkOutputMP4.Size = New Size(139, 20)
        chkOutputMP4.TabIndex = 92
        ' 
        ' lblDRC
        ' 
        lblDRC.Appearance.Options.UseTextOptions = True
        lblDRC.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblDRC.Location = New Point(57, 110)
        lblDRC.Name = "lblDRC"
        lblDRC.Size = New Size(25, 13)
        lblDRC.TabIndex = 86
        lblDRC.Text = "DRC:"
        ' 
        ' chkOutputM4A
        ' 
        chkOutputM4A.Location = New Point(485, 76)
        chkOutputM4A.Name = "chkOutputM4A"
        chkOutputM4A.Properties.Caption = "Output Atmos in M4A"
        chkOutputM4A.Size = New Size(139, 20)
        chkOutputM4A.TabIndex = 91
        ' 
        ' chkOutputMKV
        ' 
        chkOutputMKV.Location = New Point(485, 50)
        chkOutputMKV.Name = "chkOutputMKV"
        chkOutputMKV.Properties.Caption = "Output Atmos in MKV"
        chkOutputMKV.Size = New Size(139, 20)
        chkOutputMKV.TabIndex = 90
        ' 
        ' lblDialnorm
        ' 
        lblDialnorm.Appearance.Options.UseTextOptions = True
        lblDialnorm.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblDialnorm.AppearancePressed.Options.UseTextOptions = True
        lblDialnorm.AppearancePressed.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblDialnorm.Location = New Point(319, 110)
        lblDialnorm.Name = "lblDialnorm"
        lblDialnorm.Size = New Size(45, 13)
        lblDialnorm.TabIndex = 85
        lblDialnorm.Text = "Dialnorm:"
        ' 
        ' cboDRC
        ' 
        cboDRC.Location = New Point(87, 106)
        cboDRC.Name = "cboDRC"
        cboDRC.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboDRC.Properties.DropDownRows = 5
        cboDRC.Properties.Items.AddRange(New Object() {"Music Light", "Music Standard", "Film Light", "Film Standard", "Speech"})
        cboDRC.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboDRC.Size = New Size(114, 22)
        cboDRC.TabIndex = 83
        ' 
        ' cboDialNorm
        ' 
        cboDialNorm.Location = New Point(370, 106)
        cboDialNorm.Name = "cboDialNorm"
        cboDialNorm.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboDialNorm.Properties.DropDownRows = 10
        cboDialNorm.Properties.Items.AddRange(New Object() {"No", "-31", "-30", "-29", "-28", "-27", "-26", "-25", "-24", "-23", "-22", "-21", "-20", "-19", "-18", "-17", "-16", "-15", "-14", "-13", "-12", "-11", "-10", "-9", "-8", "-7", "-6", "-5", "-4", "-3", "-2", "-1"})
        cboDialNorm.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cboDialNorm.Size = New Size(53, 22)
        cboDialNorm.TabIndex = 84
        ' 
        ' btnDecode
        ' 
        btnDecode.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnDecode.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        btnDecode.Appearance.Options.UseFont = True
        btnDecode.Enabled = False
        btnDecode.Location = New Point(881, 10)
        btnDecode.Name = "btnDecode"
        btnDecode.Size = New Size(91, 22)
        btnDecode.TabIndex = 84
        btnDecode.Text = "Decode Atmos"
        btnDecode.ToolTip = "Select your Source WAV files folder(s) to Process"
        ' 
        ' spinNoOfProcesses
        ' 
        spinNoOfProcesses.EditValue = New Decimal(New Integer() {4, 0, 0, 0})
        spinNoOfProcesses.Location = New Point(496, 12)
        spinNoOfProcesses.Margin = New Padding(2)
        spinNoOfProcesses.Name = "spinNoOfProcesses"
        spinNoOfProcesses.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        spinNoOfProcesses.Properties.DisplayFormat.FormatString = "0"
        spinNoOfProcesses.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        spinNoOfProcesses.Properties.EditFormat.FormatString = "0"
        spinNoOfProcesses.Properties.MaskSettings.Set("mask", "0")
        spinNoOfProcesses.Properties.MaxValue = New Decimal(New Integer() {4, 0, 0, 0})
        spinNoOfProcesses.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        spinNoOfProcesses.Size = New Size(32, 22)
        spinNoOfProcesses.TabIndex = 85
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(533, 16)
        LabelControl2.Margin = New Padding(2)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(97, 13)
        LabelControl2.TabIndex = 86
        LabelControl2.Text = "Concurrent Encodes"
        ' 
        ' MarqueeProgressBarControl1
        ' 
        MarqueeProgressBarControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        MarqueeProgressBarControl1.EditValue = 0
        MarqueeProgressBarControl1.Location = New Point(342, 569)
        MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        MarqueeProgressBarControl1.Size = New Size(309, 10)
        MarqueeProgressBarControl1.TabIndex = 87
        MarqueeProgressBarControl1.Visible = False
        ' 
        ' frmAtmosEncode
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        CancelButton = btnClose
        ClientSize = New Size(986, 594)
        Controls.Add(MarqueeProgressBarControl1)
        Controls.Add(LabelControl2)
        Controls.Add(spinNoOfProcesses)
        Controls.Add(btnDecode)
        Controls.Add(GroupControl1)
        Controls.Add(btnAddFiles)
        Controls.Add(GridControl1)
        Controls.Add(ProgressBarControl1)
        Controls.Add(LabelControl1)
        Controls.Add(cboFrameRate)
        Controls.Add(btnConvertMLPFiles)
        Controls.Add(Label1)
        Controls.Add(btnClose)
        Controls.Add(btnClear)
        Controls.Add(btnRemove)
        Controls.Add(btnCreate)
        Controls.Add(btnAddFolderFiles)
        Controls.Add(cboChannelLayouts)
        Controls.Add(lblSourceType)
        IconOptions.Icon = CType(resources.GetObject("frmAtmosEncode.IconOptions.Icon"), Icon)
        MinimumSize = New Size(988, 624)
        Name = "frmAtmosEncode"
        SizeGripStyle = Windows.Forms.SizeGripStyle.Show
        Text = "EVDETRA Atmos Helper"
        CType(cboChannelLayouts.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(cboFrameRate.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseDolbyDEE.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        GroupControl1.PerformLayout()
        CType(tsOptimiseBiteRate.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(spinPrepend.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboFormat.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboBitRate.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboOutputFolder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOutputMP4.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOutputM4A.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOutputMKV.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboDRC.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboDialNorm.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(spinNoOfProcesses.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
