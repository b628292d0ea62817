<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannelVolumePreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChannelVolumePreferences))
        Me.chkAutoSaveoDRinChannelVol = New DevExpress.XtraEditors.CheckEdit()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.chkDisplayProcessingTime = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.chkUseWindowsDefault = New DevExpress.XtraEditors.CheckEdit()
        Me.txtTempFolder = New DevExpress.XtraEditors.TextEdit()
        Me.lblFolder = New DevExpress.XtraEditors.LabelControl()
        CType(Me.chkAutoSaveoDRinChannelVol.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDisplayProcessingTime.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseWindowsDefault.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTempFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAutoSaveoDRinChannelVol
        '
        Me.chkAutoSaveoDRinChannelVol.Location = New System.Drawing.Point(14, 14)
        Me.chkAutoSaveoDRinChannelVol.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.chkAutoSaveoDRinChannelVol.Name = "chkAutoSaveoDRinChannelVol"
        Me.chkAutoSaveoDRinChannelVol.Properties.Caption = "Auto Save DR file when loading files in Channel Volume tool"
        Me.chkAutoSaveoDRinChannelVol.Size = New System.Drawing.Size(360, 21)
        Me.chkAutoSaveoDRinChannelVol.TabIndex = 79
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(488, 276)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(93, 30)
        Me.btnCancel.TabIndex = 81
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(387, 276)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 30)
        Me.btnSave.TabIndex = 80
        Me.btnSave.Text = "Save"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(518, 92)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(63, 28)
        Me.btnBrowse.TabIndex = 82
        Me.btnBrowse.Text = "Browse"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(14, 43)
        Me.LabelControl8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(527, 16)
        Me.LabelControl8.TabIndex = 88
        Me.LabelControl8.Text = "Temporary  Working Folder (only used if Source file in not WAV or FLAC) - Use fas" &
    "test drive"
        '
        'chkDisplayProcessingTime
        '
        Me.chkDisplayProcessingTime.Location = New System.Drawing.Point(12, 100)
        Me.chkDisplayProcessingTime.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.chkDisplayProcessingTime.Name = "chkDisplayProcessingTime"
        Me.chkDisplayProcessingTime.Properties.Caption = "Display Processing Time (find best setting for above)"
        Me.chkDisplayProcessingTime.Size = New System.Drawing.Size(349, 21)
        Me.chkDisplayProcessingTime.TabIndex = 92
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.RadioGroup1)
        Me.GroupControl1.Controls.Add(Me.chkDisplayProcessingTime)
        Me.GroupControl1.Location = New System.Drawing.Point(14, 128)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(567, 129)
        Me.GroupControl1.TabIndex = 93
        Me.GroupControl1.Text = "Waveform Processing"
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Location = New System.Drawing.Point(12, 34)
        Me.RadioGroup1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Columns = 1
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Read FLAC samples directly from file"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Convert FLAC to temporary WAV file && read WAV (uses Temp Working Folder above)")})
        Me.RadioGroup1.Size = New System.Drawing.Size(544, 62)
        Me.RadioGroup1.TabIndex = 75
        '
        'chkUseWindowsDefault
        '
        Me.chkUseWindowsDefault.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseWindowsDefault.Location = New System.Drawing.Point(35, 65)
        Me.chkUseWindowsDefault.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.chkUseWindowsDefault.Name = "chkUseWindowsDefault"
        Me.chkUseWindowsDefault.Properties.Caption = "Use Windows Default Temp folder"
        Me.chkUseWindowsDefault.Size = New System.Drawing.Size(546, 21)
        Me.chkUseWindowsDefault.TabIndex = 94
        '
        'txtTempFolder
        '
        Me.txtTempFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTempFolder.Location = New System.Drawing.Point(77, 95)
        Me.txtTempFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtTempFolder.Name = "txtTempFolder"
        Me.txtTempFolder.Size = New System.Drawing.Size(434, 22)
        Me.txtTempFolder.TabIndex = 95
        '
        'lblFolder
        '
        Me.lblFolder.Location = New System.Drawing.Point(35, 98)
        Me.lblFolder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(41, 16)
        Me.lblFolder.TabIndex = 96
        Me.lblFolder.Text = "Folder:"
        '
        'frmChannelVolumePreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.txtTempFolder)
        Me.Controls.Add(Me.chkUseWindowsDefault)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.LabelControl8)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chkAutoSaveoDRinChannelVol)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmChannelVolumePreferences.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(512, 276)
        Me.Name = "frmChannelVolumePreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Channel Volume Preferences"
        CType(Me.chkAutoSaveoDRinChannelVol.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDisplayProcessingTime.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseWindowsDefault.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTempFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAutoSaveoDRinChannelVol As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkDisplayProcessingTime As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents chkUseWindowsDefault As DevExpress.XtraEditors.CheckEdit
    Private WithEvents txtTempFolder As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblFolder As DevExpress.XtraEditors.LabelControl
End Class
