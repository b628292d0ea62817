<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uctrlChannelVolume
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        spinGain = New DevExpress.XtraEditors.SpinEdit()
        lblRMS = New DevExpress.XtraEditors.LabelControl()
        lblPeak = New DevExpress.XtraEditors.LabelControl()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(spinGain.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GroupControl1
        ' 
        GroupControl1.AppearanceCaption.Options.UseTextOptions = True
        GroupControl1.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        GroupControl1.Controls.Add(spinGain)
        GroupControl1.Controls.Add(lblRMS)
        GroupControl1.Controls.Add(lblPeak)
        GroupControl1.Location = New Point(2, 5)
        GroupControl1.Margin = New Padding(4)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(71, 113)
        GroupControl1.TabIndex = 0
        GroupControl1.Text = "CH"
        ' 
        ' spinGain
        ' 
        spinGain.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        spinGain.Location = New Point(4, 81)
        spinGain.Margin = New Padding(4)
        spinGain.Name = "spinGain"
        spinGain.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        spinGain.Properties.Appearance.Options.UseFont = True
        spinGain.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        spinGain.Properties.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        spinGain.Properties.Mask.EditMask = "#0.0"
        spinGain.Properties.Mask.UseMaskAsDisplayFormat = True
        spinGain.Properties.MaskSettings.Set("mask", "#0.0")
        spinGain.Properties.MaxValue = New Decimal(New Integer() {20, 0, 0, 0})
        spinGain.Properties.MinValue = New Decimal(New Integer() {10, 0, 0, Integer.MinValue})
        spinGain.Size = New Size(64, 24)
        spinGain.TabIndex = 1
        ' 
        ' lblRMS
        ' 
        lblRMS.Appearance.Font = New Font("Consolas", 8.25F)
        lblRMS.Appearance.Options.UseFont = True
        lblRMS.Appearance.Options.UseTextOptions = True
        lblRMS.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        lblRMS.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        lblRMS.Location = New Point(0, 58)
        lblRMS.Margin = New Padding(4)
        lblRMS.Name = "lblRMS"
        lblRMS.Size = New Size(71, 16)
        lblRMS.TabIndex = 2
        lblRMS.Text = "0.00"
        ' 
        ' lblPeak
        ' 
        lblPeak.Appearance.Font = New Font("Consolas", 8.25F)
        lblPeak.Appearance.Options.UseFont = True
        lblPeak.Appearance.Options.UseTextOptions = True
        lblPeak.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        lblPeak.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        lblPeak.Location = New Point(0, 34)
        lblPeak.Margin = New Padding(4)
        lblPeak.Name = "lblPeak"
        lblPeak.Size = New Size(71, 16)
        lblPeak.TabIndex = 1
        lblPeak.Text = "0.00"
        ' 
        ' uctrlChannelVolume
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(GroupControl1)
        DoubleBuffered = True
        Margin = New Padding(4)
        Name = "uctrlChannelVolume"
        Size = New Size(76, 117)
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        CType(spinGain.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblRMS As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblPeak As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinGain As DevExpress.XtraEditors.SpinEdit

End Class
