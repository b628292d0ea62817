<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmJoinSplitAudioPrefs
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
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.spinDuration = New DevExpress.XtraEditors.SpinEdit()
        Me.SpinNoiseElevel = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.SpinInterval = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.spinDuration.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinNoiseElevel.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinInterval.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(233, 154)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 30)
        Me.btnCancel.TabIndex = 77
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(139, 154)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 30)
        Me.btnSave.TabIndex = 76
        Me.btnSave.Text = "Save"
        '
        'LabelControl1
        '
        Me.LabelControl1.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl1.Location = New System.Drawing.Point(24, 47)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(164, 16)
        Me.LabelControl1.TabIndex = 78
        Me.LabelControl1.Text = "Silence Duration (Minimum):"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(24, 78)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(138, 16)
        Me.LabelControl2.TabIndex = 79
        Me.LabelControl2.Text = "Noise Level (Maximum):"
        '
        'spinDuration
        '
        Me.spinDuration.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spinDuration.EditValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.spinDuration.Location = New System.Drawing.Point(233, 44)
        Me.spinDuration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.spinDuration.Name = "spinDuration"
        Me.spinDuration.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spinDuration.Properties.Appearance.Options.UseFont = True
        Me.spinDuration.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinDuration.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.spinDuration.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.spinDuration.Properties.MaskSettings.Set("mask", "#0.0")
        Me.spinDuration.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinDuration.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.spinDuration.Size = New System.Drawing.Size(62, 28)
        Me.spinDuration.TabIndex = 80
        '
        'SpinNoiseElevel
        '
        Me.SpinNoiseElevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpinNoiseElevel.EditValue = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.SpinNoiseElevel.Location = New System.Drawing.Point(233, 75)
        Me.SpinNoiseElevel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SpinNoiseElevel.Name = "SpinNoiseElevel"
        Me.SpinNoiseElevel.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpinNoiseElevel.Properties.Appearance.Options.UseFont = True
        Me.SpinNoiseElevel.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SpinNoiseElevel.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.SpinNoiseElevel.Properties.MaskSettings.Set("mask", "#0")
        Me.SpinNoiseElevel.Properties.MaxValue = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.SpinNoiseElevel.Properties.MinValue = New Decimal(New Integer() {60, 0, 0, -2147483648})
        Me.SpinNoiseElevel.Size = New System.Drawing.Size(62, 28)
        Me.SpinNoiseElevel.TabIndex = 81
        '
        'LabelControl3
        '
        Me.LabelControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl3.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl3.Location = New System.Drawing.Point(302, 48)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(19, 16)
        Me.LabelControl3.TabIndex = 82
        Me.LabelControl3.Text = "sec"
        '
        'LabelControl4
        '
        Me.LabelControl4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl4.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl4.Location = New System.Drawing.Point(302, 79)
        Me.LabelControl4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(14, 16)
        Me.LabelControl4.TabIndex = 83
        Me.LabelControl4.Text = "dB"
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl5.Appearance.Options.UseFont = True
        Me.LabelControl5.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl5.Location = New System.Drawing.Point(24, 15)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(192, 18)
        Me.LabelControl5.TabIndex = 84
        Me.LabelControl5.Text = "Track Start Silence Detection:"
        '
        'LabelControl6
        '
        Me.LabelControl6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl6.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl6.Location = New System.Drawing.Point(302, 110)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(19, 16)
        Me.LabelControl6.TabIndex = 87
        Me.LabelControl6.Text = "sec"
        '
        'SpinInterval
        '
        Me.SpinInterval.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpinInterval.EditValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.SpinInterval.Location = New System.Drawing.Point(233, 106)
        Me.SpinInterval.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SpinInterval.Name = "SpinInterval"
        Me.SpinInterval.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpinInterval.Properties.Appearance.Options.UseFont = True
        Me.SpinInterval.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.SpinInterval.Properties.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.SpinInterval.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.SpinInterval.Properties.MaskSettings.Set("mask", "#0.0")
        Me.SpinInterval.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SpinInterval.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.SpinInterval.Size = New System.Drawing.Size(62, 28)
        Me.SpinInterval.TabIndex = 86
        '
        'LabelControl7
        '
        Me.LabelControl7.LineStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LabelControl7.Location = New System.Drawing.Point(23, 110)
        Me.LabelControl7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(162, 16)
        Me.LabelControl7.TabIndex = 85
        Me.LabelControl7.Text = "Silence Interval (Maximum):"
        '
        'frmJoinSplitAudioPrefs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 198)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.SpinInterval)
        Me.Controls.Add(Me.LabelControl7)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.SpinNoiseElevel)
        Me.Controls.Add(Me.spinDuration)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.ShowIcon = False
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJoinSplitAudioPrefs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        CType(Me.spinDuration.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinNoiseElevel.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinInterval.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinDuration As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents SpinNoiseElevel As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SpinInterval As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
End Class
