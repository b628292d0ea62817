<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAtmosDecode
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAtmosDecode))
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnConvert = New DevExpress.XtraEditors.SimpleButton()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        cboChannelLayout = New DevExpress.XtraEditors.ComboBoxEdit()
        ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        lblProgress = New DevExpress.XtraEditors.LabelControl()
        lblInfo = New DevExpress.XtraEditors.LabelControl()
        btnOpenMKVFile = New DevExpress.XtraEditors.SimpleButton()
        XtraOpenMKVFile = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        btnGetDRPLocation = New DevExpress.XtraEditors.SimpleButton()
        chkSplitMKV = New DevExpress.XtraEditors.CheckEdit()
        LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        cbolTHDChannelPres = New DevExpress.XtraEditors.ComboBoxEdit()
        lblTHDChannelPres = New DevExpress.XtraEditors.LabelControl()
        chkRearChannelsBeforeSides = New DevExpress.XtraEditors.CheckEdit()
        LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        spinTargetPeakGain = New DevExpress.XtraEditors.SpinEdit()
        lblTargetPeak = New DevExpress.XtraEditors.LabelControl()
        chkApplyAutoGain = New DevExpress.XtraEditors.CheckEdit()
        LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        chkOutputMono = New DevExpress.XtraEditors.CheckEdit()
        chkOutputMCH = New DevExpress.XtraEditors.CheckEdit()
        spinChannelGain = New DevExpress.XtraEditors.SpinEdit()
        lblApplyChannelGain = New DevExpress.XtraEditors.LabelControl()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        btnClearList = New DevExpress.XtraEditors.SimpleButton()
        GridControl1 = New DevExpress.XtraGrid.GridControl()
        GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        btnOpenFolders = New DevExpress.XtraEditors.SimpleButton()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        XtraAddFilesDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        XtraOpenFileDialog1 = New DevExpress.XtraEditors.XtraOpenFileDialog(components)
        chkAutoAddToEncoder = New DevExpress.XtraEditors.CheckEdit()
        ProgressBar2 = New DevExpress.XtraEditors.ProgressBarControl()
        CType(cboChannelLayout.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(chkSplitMKV.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cbolTHDChannelPres.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkRearChannelsBeforeSides.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(spinTargetPeakGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkApplyAutoGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOutputMono.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOutputMCH.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(spinChannelGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridView1, ComponentModel.ISupportInitialize).BeginInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkAutoAddToEncoder.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProgressBar2.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Location = New Point(731, 487)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(74, 23)
        btnClose.TabIndex = 8
        btnClose.Text = "Close"
        ' 
        ' btnConvert
        ' 
        btnConvert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnConvert.Enabled = False
        btnConvert.Location = New Point(651, 487)
        btnConvert.Name = "btnConvert"
        btnConvert.Size = New Size(74, 23)
        btnConvert.TabIndex = 7
        btnConvert.Text = "Decode"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(9, 33)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(116, 13)
        LabelControl1.TabIndex = 45
        LabelControl1.Text = "Output Channel Layout:"
        ' 
        ' cboChannelLayout
        ' 
        cboChannelLayout.Location = New Point(130, 30)
        cboChannelLayout.Name = "cboChannelLayout"
        cboChannelLayout.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        cboChannelLayout.Properties.DropDownRows = 9
        cboChannelLayout.Properties.Items.AddRange(New Object() {"Stereo", "5.1", "7.1", "5.1.2", "5.1.4", "7.1.2", "7.1.4", "9.1.4", "9.1.6"})
        cboChannelLayout.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboChannelLayout.Size = New Size(72, 28)
        cboChannelLayout.TabIndex = 4
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBar1.Location = New Point(12, 466)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Properties.Appearance.Font = New Font("Tahoma", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ProgressBar1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        ProgressBar1.Properties.ShowTitle = True
        ProgressBar1.Size = New Size(794, 14)
        ProgressBar1.TabIndex = 48
        ProgressBar1.Visible = False
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl2.Appearance.Font = New Font("Consolas", 8.25F)
        LabelControl2.Appearance.Options.UseFont = True
        LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        LabelControl2.Location = New Point(209, 3)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(597, 13)
        LabelControl2.TabIndex = 49
        LabelControl2.Text = "Supports decoding Atmos TrueHD or EAC3 in files: .mkv .mka .mp4 .m4a .mlp, .thd && .eac3"
        ' 
        ' lblProgress
        ' 
        lblProgress.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lblProgress.Appearance.Options.UseFont = True
        lblProgress.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        lblProgress.Location = New Point(12, 484)
        lblProgress.Name = "lblProgress"
        lblProgress.Size = New Size(487, 13)
        lblProgress.TabIndex = 51
        ' 
        ' lblInfo
        ' 
        lblInfo.Appearance.Options.UseFont = True
        lblInfo.Location = New Point(224, 33)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New Size(0, 13)
        lblInfo.TabIndex = 53
        ' 
        ' btnOpenMKVFile
        ' 
        btnOpenMKVFile.Location = New Point(12, 12)
        btnOpenMKVFile.Name = "btnOpenMKVFile"
        btnOpenMKVFile.Size = New Size(88, 25)
        btnOpenMKVFile.TabIndex = 0
        btnOpenMKVFile.Text = "Add  File(s)"
        ' 
        ' XtraOpenMKVFile
        ' 
        XtraOpenMKVFile.FileName = Nothing
        XtraOpenMKVFile.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl1.Controls.Add(btnGetDRPLocation)
        GroupControl1.Controls.Add(chkSplitMKV)
        GroupControl1.Controls.Add(LabelControl5)
        GroupControl1.Controls.Add(cbolTHDChannelPres)
        GroupControl1.Controls.Add(lblTHDChannelPres)
        GroupControl1.Controls.Add(chkRearChannelsBeforeSides)
        GroupControl1.Controls.Add(LabelControl8)
        GroupControl1.Controls.Add(spinTargetPeakGain)
        GroupControl1.Controls.Add(lblTargetPeak)
        GroupControl1.Controls.Add(chkApplyAutoGain)
        GroupControl1.Controls.Add(LabelControl6)
        GroupControl1.Controls.Add(LabelControl4)
        GroupControl1.Controls.Add(chkOutputMono)
        GroupControl1.Controls.Add(chkOutputMCH)
        GroupControl1.Controls.Add(spinChannelGain)
        GroupControl1.Controls.Add(lblApplyChannelGain)
        GroupControl1.Controls.Add(LabelControl3)
        GroupControl1.Controls.Add(cboChannelLayout)
        GroupControl1.Controls.Add(LabelControl1)
        GroupControl1.Controls.Add(lblInfo)
        GroupControl1.Location = New Point(12, 43)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(794, 158)
        GroupControl1.TabIndex = 55
        GroupControl1.Text = "Atmos Decoder Settings"
        ' 
        ' btnGetDRPLocation
        ' 
        btnGetDRPLocation.Enabled = False
        btnGetDRPLocation.Location = New Point(197, 0)
        btnGetDRPLocation.Name = "btnGetDRPLocation"
        btnGetDRPLocation.Size = New Size(94, 18)
        btnGetDRPLocation.TabIndex = 105
        btnGetDRPLocation.Text = "Set DRP Location"
        btnGetDRPLocation.ToolTip = "Select your Dolby Reference Player program folder"
        ' 
        ' chkSplitMKV
        ' 
        chkSplitMKV.Location = New Point(130, 134)
        chkSplitMKV.Name = "chkSplitMKV"
        chkSplitMKV.Properties.Caption = "Split MKV into Chapter files"
        chkSplitMKV.Size = New Size(178, 22)
        chkSplitMKV.TabIndex = 104
        ' 
        ' LabelControl5
        ' 
        LabelControl5.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic)
        LabelControl5.Appearance.Options.UseFont = True
        LabelControl5.Location = New Point(508, 34)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Size(217, 13)
        LabelControl5.TabIndex = 103
        LabelControl5.Text = "NOT less than Channel Layout channel count"
        ' 
        ' cbolTHDChannelPres
        ' 
        cbolTHDChannelPres.Location = New Point(457, 30)
        cbolTHDChannelPres.Name = "cbolTHDChannelPres"
        cbolTHDChannelPres.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        cbolTHDChannelPres.Properties.DropDownRows = 4
        cbolTHDChannelPres.Properties.Items.AddRange(New Object() {"16", "8", "6", "2"})
        cbolTHDChannelPres.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cbolTHDChannelPres.Size = New Size(45, 28)
        cbolTHDChannelPres.TabIndex = 101
        ' 
        ' lblTHDChannelPres
        ' 
        lblTHDChannelPres.Appearance.Options.UseFont = True
        lblTHDChannelPres.Appearance.Options.UseTextOptions = True
        lblTHDChannelPres.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblTHDChannelPres.Location = New Point(312, 34)
        lblTHDChannelPres.Name = "lblTHDChannelPres"
        lblTHDChannelPres.Size = New Size(146, 13)
        lblTHDChannelPres.TabIndex = 102
        lblTHDChannelPres.Text = "TrueHD Channel Presentation:"
        ' 
        ' chkRearChannelsBeforeSides
        ' 
        chkRearChannelsBeforeSides.Location = New Point(130, 110)
        chkRearChannelsBeforeSides.Name = "chkRearChannelsBeforeSides"
        chkRearChannelsBeforeSides.Properties.Caption = "Rear Channels before Sides"
        chkRearChannelsBeforeSides.Size = New Size(178, 22)
        chkRearChannelsBeforeSides.TabIndex = 100
        ' 
        ' LabelControl8
        ' 
        LabelControl8.Appearance.Options.UseFont = True
        LabelControl8.Location = New Point(621, 91)
        LabelControl8.Name = "LabelControl8"
        LabelControl8.Size = New Size(12, 13)
        LabelControl8.TabIndex = 99
        LabelControl8.Text = "dB"
        ' 
        ' spinTargetPeakGain
        ' 
        spinTargetPeakGain.EditValue = New Decimal(New Integer() {5, 0, 0, -2147418112})
        spinTargetPeakGain.Location = New Point(565, 90)
        spinTargetPeakGain.Name = "spinTargetPeakGain"
        spinTargetPeakGain.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        spinTargetPeakGain.Properties.Appearance.Options.UseFont = True
        spinTargetPeakGain.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        spinTargetPeakGain.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        spinTargetPeakGain.Properties.Mask.UseMaskAsDisplayFormat = True
        spinTargetPeakGain.Properties.MaskSettings.Set("mask", "#0.0")
        spinTargetPeakGain.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, -2147418112})
        spinTargetPeakGain.Properties.MinValue = New Decimal(New Integer() {15, 0, 0, Integer.MinValue})
        spinTargetPeakGain.Size = New Size(50, 28)
        spinTargetPeakGain.TabIndex = 98
        ' 
        ' lblTargetPeak
        ' 
        lblTargetPeak.Appearance.Options.UseFont = True
        lblTargetPeak.Appearance.Options.UseTextOptions = True
        lblTargetPeak.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblTargetPeak.Location = New Point(499, 94)
        lblTargetPeak.Name = "lblTargetPeak"
        lblTargetPeak.Size = New Size(62, 13)
        lblTargetPeak.TabIndex = 97
        lblTargetPeak.Text = "Target Peak:"
        ' 
        ' chkApplyAutoGain
        ' 
        chkApplyAutoGain.Location = New Point(457, 67)
        chkApplyAutoGain.Name = "chkApplyAutoGain"
        chkApplyAutoGain.Properties.Caption = "Auto Calculate Gain To Apply"
        chkApplyAutoGain.Size = New Size(178, 22)
        chkApplyAutoGain.TabIndex = 6
        ' 
        ' LabelControl6
        ' 
        LabelControl6.Appearance.Options.UseFont = True
        LabelControl6.Appearance.Options.UseTextOptions = True
        LabelControl6.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl6.Location = New Point(354, 70)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Size(102, 13)
        LabelControl6.TabIndex = 95
        LabelControl6.Text = "Output Gain Options:"
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Appearance.Options.UseFont = True
        LabelControl4.Location = New Point(621, 118)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Size(12, 13)
        LabelControl4.TabIndex = 94
        LabelControl4.Text = "dB"
        ' 
        ' chkOutputMono
        ' 
        chkOutputMono.Location = New Point(130, 86)
        chkOutputMono.Name = "chkOutputMono"
        chkOutputMono.Properties.Caption = "Mono WAVs (1 per channel)"
        chkOutputMono.Size = New Size(172, 22)
        chkOutputMono.TabIndex = 93
        ' 
        ' chkOutputMCH
        ' 
        chkOutputMCH.Location = New Point(130, 64)
        chkOutputMCH.Name = "chkOutputMCH"
        chkOutputMCH.Properties.Caption = "Multichannel Interleaved WAV"
        chkOutputMCH.Size = New Size(178, 22)
        chkOutputMCH.TabIndex = 5
        ' 
        ' spinChannelGain
        ' 
        spinChannelGain.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        spinChannelGain.Location = New Point(565, 116)
        spinChannelGain.Name = "spinChannelGain"
        spinChannelGain.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        spinChannelGain.Properties.Appearance.Options.UseFont = True
        spinChannelGain.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        spinChannelGain.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        spinChannelGain.Properties.Mask.UseMaskAsDisplayFormat = True
        spinChannelGain.Properties.MaskSettings.Set("mask", "#0.0")
        spinChannelGain.Properties.MaxValue = New Decimal(New Integer() {20, 0, 0, 0})
        spinChannelGain.Properties.MinValue = New Decimal(New Integer() {10, 0, 0, Integer.MinValue})
        spinChannelGain.Size = New Size(50, 28)
        spinChannelGain.TabIndex = 80
        ' 
        ' lblApplyChannelGain
        ' 
        lblApplyChannelGain.Appearance.Options.UseFont = True
        lblApplyChannelGain.Appearance.Options.UseTextOptions = True
        lblApplyChannelGain.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblApplyChannelGain.Location = New Point(466, 118)
        lblApplyChannelGain.Name = "lblApplyChannelGain"
        lblApplyChannelGain.Size = New Size(97, 13)
        lblApplyChannelGain.TabIndex = 57
        lblApplyChannelGain.Text = "Apply Channel Gain:"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Appearance.Options.UseFont = True
        LabelControl3.Location = New Point(25, 67)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(97, 13)
        LabelControl3.TabIndex = 54
        LabelControl3.Text = "Output File Options:"
        ' 
        ' btnClearList
        ' 
        btnClearList.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClearList.Location = New Point(571, 487)
        btnClearList.Name = "btnClearList"
        btnClearList.Size = New Size(74, 23)
        btnClearList.TabIndex = 101
        btnClearList.Text = "Clear List"
        ' 
        ' GridControl1
        ' 
        GridControl1.AllowDrop = True
        GridControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GridControl1.Font = New Font("Consolas", 9F)
        GridControl1.Location = New Point(12, 207)
        GridControl1.MainView = GridView1
        GridControl1.Name = "GridControl1"
        GridControl1.Size = New Size(794, 253)
        GridControl1.TabIndex = 72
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
        GridView1.OptionsView.ShowGroupPanel = False
        ' 
        ' btnOpenFolders
        ' 
        btnOpenFolders.Location = New Point(106, 12)
        btnOpenFolders.Name = "btnOpenFolders"
        btnOpenFolders.Size = New Size(88, 25)
        btnOpenFolders.TabIndex = 1
        btnOpenFolders.Text = "Add Folders(s)"
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' 
        ' MarqueeProgressBarControl1
        ' 
        MarqueeProgressBarControl1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        MarqueeProgressBarControl1.EditValue = 0
        MarqueeProgressBarControl1.Location = New Point(12, 503)
        MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        MarqueeProgressBarControl1.Size = New Size(553, 13)
        MarqueeProgressBarControl1.TabIndex = 116
        MarqueeProgressBarControl1.Visible = False
        ' 
        ' XtraAddFilesDialog
        ' 
        XtraAddFilesDialog.FileName = Nothing
        XtraAddFilesDialog.Multiselect = True
        XtraAddFilesDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' 
        ' XtraOpenFileDialog1
        ' 
        XtraOpenFileDialog1.FileName = Nothing
        XtraOpenFileDialog1.Multiselect = True
        XtraOpenFileDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' 
        ' chkAutoAddToEncoder
        ' 
        chkAutoAddToEncoder.Location = New Point(209, 20)
        chkAutoAddToEncoder.Name = "chkAutoAddToEncoder"
        chkAutoAddToEncoder.Properties.Caption = "Auto add Decoded WAV files to the Encoder dialog (only valid for MCH Interleaved W" &
    "AVs)"
        chkAutoAddToEncoder.Size = New Size(457, 22)
        chkAutoAddToEncoder.TabIndex = 106
        ' 
        ' ProgressBar2
        ' 
        ProgressBar2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ProgressBar2.Location = New Point(10, 501)
        ProgressBar2.Name = "ProgressBar2"
        ProgressBar2.Properties.Appearance.Font = New Font("Tahoma", 7.8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ProgressBar2.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        ProgressBar2.Properties.ShowTitle = True
        ProgressBar2.Size = New Size(553, 14)
        ProgressBar2.TabIndex = 117
        ProgressBar2.Visible = False
        ' 
        ' frmAtmosDecode
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        AutoSize = True
        AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        CancelButton = btnClose
        ClientSize = New Size(820, 519)
        Controls.Add(ProgressBar2)
        Controls.Add(chkAutoAddToEncoder)
        Controls.Add(MarqueeProgressBarControl1)
        Controls.Add(btnClearList)
        Controls.Add(btnOpenFolders)
        Controls.Add(GridControl1)
        Controls.Add(GroupControl1)
        Controls.Add(btnOpenMKVFile)
        Controls.Add(lblProgress)
        Controls.Add(LabelControl2)
        Controls.Add(ProgressBar1)
        Controls.Add(btnClose)
        Controls.Add(btnConvert)
        DoubleBuffered = True
        IconOptions.Icon = CType(resources.GetObject("frmAtmosDecode.IconOptions.Icon"), System.Drawing.Icon)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(819, 412)
        Name = "frmAtmosDecode"
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Decode Dolby Atmos to Multichannel WAV"
        CType(cboChannelLayout.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBar1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        GroupControl1.PerformLayout()
        CType(chkSplitMKV.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cbolTHDChannelPres.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkRearChannelsBeforeSides.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(spinTargetPeakGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkApplyAutoGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOutputMono.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOutputMCH.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(spinChannelGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GridControl1, ComponentModel.ISupportInitialize).EndInit()
        CType(GridView1, ComponentModel.ISupportInitialize).EndInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkAutoAddToEncoder.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProgressBar2.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboChannelLayout As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ProgressBar1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProgress As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnOpenMKVFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraOpenMKVFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents spinChannelGain As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblApplyChannelGain As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkOutputMono As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkOutputMCH As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinTargetPeakGain As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblTargetPeak As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkApplyAutoGain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkRearChannelsBeforeSides As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnClearList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenFolders As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents cbolTHDChannelPres As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblTHDChannelPres As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkSplitMKV As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents XtraOpenFileDialog1 As DevExpress.XtraEditors.XtraOpenFileDialog
    Private WithEvents btnGetDRPLocation As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkAutoAddToEncoder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProgressBar2 As DevExpress.XtraEditors.ProgressBarControl
End Class
