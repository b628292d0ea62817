Imports DevExpress.Utils.Svg

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlChannelPlayer
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctrlChannelPlayer))
        Me.btnApplyGain = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStop = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPlay = New DevExpress.XtraEditors.SimpleButton()
        Me.btnViewWaveForm = New DevExpress.XtraEditors.SimpleButton()
        Me.btnChannelOutput = New DevExpress.XtraEditors.SimpleButton()
        Me.lblDR = New DevExpress.XtraEditors.LabelControl()
        Me.cboPlayChannels = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.cboPlayChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnApplyGain
        '
        Me.btnApplyGain.Enabled = False
        Me.btnApplyGain.Location = New System.Drawing.Point(3, 72)
        Me.btnApplyGain.Name = "btnApplyGain"
        Me.btnApplyGain.Size = New System.Drawing.Size(102, 23)
        Me.btnApplyGain.TabIndex = 1
        Me.btnApplyGain.Text = "Apply Gain"
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnStop.ImageOptions.SvgImage = CType(resources.GetObject("btnStop.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnStop.ImageOptions.SvgImageSize = New System.Drawing.Size(20, 20)
        Me.btnStop.Location = New System.Drawing.Point(55, 3)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnStop.Size = New System.Drawing.Size(24, 24)
        Me.btnStop.TabIndex = 4
        Me.btnStop.ToolTip = "Stop Playback"
        '
        'btnPlay
        '
        Me.btnPlay.Enabled = False
        Me.btnPlay.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnPlay.ImageOptions.SvgImage = CType(resources.GetObject("btnPlay.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnPlay.ImageOptions.SvgImageSize = New System.Drawing.Size(20, 20)
        Me.btnPlay.Location = New System.Drawing.Point(3, 3)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(24, 24)
        Me.btnPlay.TabIndex = 2
        Me.btnPlay.ToolTip = "Play (All Channels)"
        '
        'btnViewWaveForm
        '
        Me.btnViewWaveForm.Enabled = False
        Me.btnViewWaveForm.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnViewWaveForm.ImageOptions.SvgImage = CType(resources.GetObject("btnViewWaveForm.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnViewWaveForm.ImageOptions.SvgImageSize = New System.Drawing.Size(20, 20)
        Me.btnViewWaveForm.Location = New System.Drawing.Point(81, 3)
        Me.btnViewWaveForm.Name = "btnViewWaveForm"
        Me.btnViewWaveForm.Size = New System.Drawing.Size(24, 24)
        Me.btnViewWaveForm.TabIndex = 5
        Me.btnViewWaveForm.ToolTip = "View Waveforms"
        '
        'btnChannelOutput
        '
        Me.btnChannelOutput.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnChannelOutput.ImageOptions.SvgImage = CType(resources.GetObject("btnChannelOutput.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnChannelOutput.ImageOptions.SvgImageSize = New System.Drawing.Size(20, 20)
        Me.btnChannelOutput.Location = New System.Drawing.Point(29, 3)
        Me.btnChannelOutput.Name = "btnChannelOutput"
        Me.btnChannelOutput.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnChannelOutput.Size = New System.Drawing.Size(24, 24)
        Me.btnChannelOutput.TabIndex = 3
        Me.btnChannelOutput.ToolTip = "Select Channels to Play"
        '
        'lblDR
        '
        Me.lblDR.Appearance.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.lblDR.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblDR.Appearance.Options.UseFont = True
        Me.lblDR.Appearance.Options.UseForeColor = True
        Me.lblDR.Appearance.Options.UseTextOptions = True
        Me.lblDR.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblDR.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblDR.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblDR.Location = New System.Drawing.Point(17, 33)
        Me.lblDR.Name = "lblDR"
        Me.lblDR.Size = New System.Drawing.Size(74, 33)
        Me.lblDR.TabIndex = 104
        Me.lblDR.Text = "DR"
        '
        'cboPlayChannels
        '
        Me.cboPlayChannels.Location = New System.Drawing.Point(30, 5)
        Me.cboPlayChannels.Name = "cboPlayChannels"
        Me.cboPlayChannels.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboPlayChannels.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboPlayChannels.Size = New System.Drawing.Size(15, 20)
        Me.cboPlayChannels.TabIndex = 105
        '
        'uctrlChannelPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblDR)
        Me.Controls.Add(Me.btnChannelOutput)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.btnViewWaveForm)
        Me.Controls.Add(Me.btnApplyGain)
        Me.Controls.Add(Me.cboPlayChannels)
        Me.Name = "uctrlChannelPlayer"
        Me.Size = New System.Drawing.Size(108, 98)
        CType(Me.cboPlayChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnApplyGain As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPlay As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnViewWaveForm As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnChannelOutput As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblDR As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboPlayChannels As DevExpress.XtraEditors.ComboBoxEdit

End Class
