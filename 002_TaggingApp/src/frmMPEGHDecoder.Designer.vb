<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMPEGHDecoder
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
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnConvert = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cboChannelLayout = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblProgress = New DevExpress.XtraEditors.LabelControl()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.btnOpenMKVFile = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraOpenMPEGFile = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lblLoudness = New DevExpress.XtraEditors.LabelControl()
        Me.cboTargetLoudness = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.chkConvertToFLAC = New DevExpress.XtraEditors.CheckEdit()
        Me.Label2 = New DevExpress.XtraEditors.LabelControl()
        Me.cboOutputFiles = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.chkOutputMono = New DevExpress.XtraEditors.CheckEdit()
        Me.chkOutputMCH = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.btnClearList = New DevExpress.XtraEditors.SimpleButton()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnOpenFolders = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.Label1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.cboChannelLayout.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cboTargetLoudness.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkConvertToFLAC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOutputMono.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOutputMCH.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(737, 573)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 23)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Close"
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Enabled = False
        Me.btnConvert.Location = New System.Drawing.Point(657, 573)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(74, 23)
        Me.btnConvert.TabIndex = 7
        Me.btnConvert.Text = "Decode"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(9, 33)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(116, 13)
        Me.LabelControl1.TabIndex = 45
        Me.LabelControl1.Text = "Output Channel Layout:"
        '
        'cboChannelLayout
        '
        Me.cboChannelLayout.Location = New System.Drawing.Point(130, 30)
        Me.cboChannelLayout.Name = "cboChannelLayout"
        Me.cboChannelLayout.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboChannelLayout.Properties.DropDownRows = 8
        Me.cboChannelLayout.Properties.Items.AddRange(New Object() {"Quad", "Quad (5.1 file)", "5.1", "7.1", "5.1.4", "7.1.4", "9.1.6", "22.2"})
        Me.cboChannelLayout.Size = New System.Drawing.Size(103, 20)
        Me.cboChannelLayout.TabIndex = 4
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 555)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.ProgressBar1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        Me.ProgressBar1.Properties.ShowTitle = True
        Me.ProgressBar1.Size = New System.Drawing.Size(799, 12)
        Me.ProgressBar1.TabIndex = 48
        Me.ProgressBar1.Visible = False
        '
        'LabelControl2
        '
        Me.LabelControl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl2.Location = New System.Drawing.Point(209, 19)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(602, 13)
        Me.LabelControl2.TabIndex = 49
        Me.LabelControl2.Text = "Supports decoding MPEG-H 3D Audio in M4A and MP4 files to WAV (or FLAC if 8 channe" &
    "ls or less)."
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.Appearance.Options.UseFont = True
        Me.lblProgress.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblProgress.Location = New System.Drawing.Point(12, 573)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(487, 13)
        Me.lblProgress.TabIndex = 51
        '
        'lblInfo
        '
        Me.lblInfo.Appearance.Options.UseFont = True
        Me.lblInfo.Location = New System.Drawing.Point(224, 33)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 13)
        Me.lblInfo.TabIndex = 53
        '
        'btnOpenMKVFile
        '
        Me.btnOpenMKVFile.Location = New System.Drawing.Point(12, 12)
        Me.btnOpenMKVFile.Name = "btnOpenMKVFile"
        Me.btnOpenMKVFile.Size = New System.Drawing.Size(88, 25)
        Me.btnOpenMKVFile.TabIndex = 0
        Me.btnOpenMKVFile.Text = "Add  File(s)"
        '
        'XtraOpenMPEGFile
        '
        Me.XtraOpenMPEGFile.FileName = Nothing
        Me.XtraOpenMPEGFile.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.lblLoudness)
        Me.GroupControl1.Controls.Add(Me.cboTargetLoudness)
        Me.GroupControl1.Controls.Add(Me.chkConvertToFLAC)
        Me.GroupControl1.Controls.Add(Me.Label2)
        Me.GroupControl1.Controls.Add(Me.cboOutputFiles)
        Me.GroupControl1.Controls.Add(Me.LabelControl6)
        Me.GroupControl1.Controls.Add(Me.chkOutputMono)
        Me.GroupControl1.Controls.Add(Me.chkOutputMCH)
        Me.GroupControl1.Controls.Add(Me.LabelControl3)
        Me.GroupControl1.Controls.Add(Me.cboChannelLayout)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Controls.Add(Me.lblInfo)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 43)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(799, 114)
        Me.GroupControl1.TabIndex = 55
        Me.GroupControl1.Text = "MPEG-H Decoder Settings"
        '
        'lblLoudness
        '
        Me.lblLoudness.Location = New System.Drawing.Point(9, 85)
        Me.lblLoudness.Name = "lblLoudness"
        Me.lblLoudness.Size = New System.Drawing.Size(84, 13)
        Me.lblLoudness.TabIndex = 105
        Me.lblLoudness.Text = "Target Loudness:"
        '
        'cboTargetLoudness
        '
        Me.cboTargetLoudness.Location = New System.Drawing.Point(130, 82)
        Me.cboTargetLoudness.Name = "cboTargetLoudness"
        Me.cboTargetLoudness.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cboTargetLoudness.Properties.DropDownRows = 10
        Me.cboTargetLoudness.Properties.Items.AddRange(New Object() {"-31", "-24", "-16"})
        Me.cboTargetLoudness.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboTargetLoudness.Size = New System.Drawing.Size(49, 20)
        Me.cboTargetLoudness.TabIndex = 104
        '
        'chkConvertToFLAC
        '
        Me.chkConvertToFLAC.Enabled = False
        Me.chkConvertToFLAC.Location = New System.Drawing.Point(324, 30)
        Me.chkConvertToFLAC.Name = "chkConvertToFLAC"
        Me.chkConvertToFLAC.Properties.Caption = "Convert to FLAC (if 8 channels or less)"
        Me.chkConvertToFLAC.Size = New System.Drawing.Size(246, 18)
        Me.chkConvertToFLAC.TabIndex = 102
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "Output Folder:"
        '
        'cboOutputFiles
        '
        Me.cboOutputFiles.Location = New System.Drawing.Point(130, 56)
        Me.cboOutputFiles.Name = "cboOutputFiles"
        Me.cboOutputFiles.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cboOutputFiles.Properties.DropDownRows = 2
        Me.cboOutputFiles.Properties.Items.AddRange(New Object() {"Same as Source", "Source Sub-folder"})
        Me.cboOutputFiles.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboOutputFiles.Size = New System.Drawing.Size(158, 20)
        Me.cboOutputFiles.TabIndex = 101
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.Options.UseFont = True
        Me.LabelControl6.Location = New System.Drawing.Point(374, 78)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(97, 13)
        Me.LabelControl6.TabIndex = 95
        Me.LabelControl6.Text = "Output Gain Option:"
        Me.LabelControl6.Visible = False
        '
        'chkOutputMono
        '
        Me.chkOutputMono.Location = New System.Drawing.Point(565, 75)
        Me.chkOutputMono.Name = "chkOutputMono"
        Me.chkOutputMono.Properties.Caption = "Mono WAVs (1 per channel)"
        Me.chkOutputMono.Size = New System.Drawing.Size(172, 18)
        Me.chkOutputMono.TabIndex = 93
        Me.chkOutputMono.Visible = False
        '
        'chkOutputMCH
        '
        Me.chkOutputMCH.Location = New System.Drawing.Point(565, 56)
        Me.chkOutputMCH.Name = "chkOutputMCH"
        Me.chkOutputMCH.Properties.Caption = "Multichannel Interleaved WAV"
        Me.chkOutputMCH.Size = New System.Drawing.Size(178, 18)
        Me.chkOutputMCH.TabIndex = 5
        Me.chkOutputMCH.Visible = False
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(379, 59)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(92, 13)
        Me.LabelControl3.TabIndex = 54
        Me.LabelControl3.Text = "Output File Option:"
        Me.LabelControl3.Visible = False
        '
        'btnClearList
        '
        Me.btnClearList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearList.Location = New System.Drawing.Point(577, 573)
        Me.btnClearList.Name = "btnClearList"
        Me.btnClearList.Size = New System.Drawing.Size(74, 23)
        Me.btnClearList.TabIndex = 101
        Me.btnClearList.Text = "Clear List"
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.GridControl1.Location = New System.Drawing.Point(12, 163)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(799, 386)
        Me.GridControl1.TabIndex = 72
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'btnOpenFolders
        '
        Me.btnOpenFolders.Location = New System.Drawing.Point(106, 12)
        Me.btnOpenFolders.Name = "btnOpenFolders"
        Me.btnOpenFolders.Size = New System.Drawing.Size(88, 25)
        Me.btnOpenFolders.TabIndex = 1
        Me.btnOpenFolders.Text = "Add Folders(s)"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.Wide
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 592)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 102
        Me.Label1.Text = "Status:"
        '
        'frmMPEGHDecoder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(823, 608)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClearList)
        Me.Controls.Add(Me.btnOpenFolders)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.btnOpenMKVFile)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnConvert)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(825, 550)
        Me.Name = "frmMPEGHDecoder"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Decode MPEG-H 3D Audio to Multichannel WAV"
        CType(Me.cboChannelLayout.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.cboTargetLoudness.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkConvertToFLAC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboOutputFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOutputMono.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOutputMCH.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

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
    Friend WithEvents XtraOpenMPEGFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkOutputMono As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkOutputMCH As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClearList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenFolders As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboOutputFiles As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkConvertToFLAC As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblLoudness As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboTargetLoudness As DevExpress.XtraEditors.ComboBoxEdit
End Class
