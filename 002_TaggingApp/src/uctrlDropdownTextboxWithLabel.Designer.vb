<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlDropdownTextboxWithLabel
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboText = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblLabel = New DevExpress.XtraEditors.LabelControl()
        CType(Me.cboText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboText
        '
        Me.cboText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboText.Location = New System.Drawing.Point(122, 6)
        Me.cboText.Name = "cboText"
        Me.cboText.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.cboText.Properties.Appearance.Options.UseFont = True
        Me.cboText.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboText.Size = New System.Drawing.Size(359, 20)
        Me.cboText.TabIndex = 1
        '
        'lblLabel
        '
        Me.lblLabel.Location = New System.Drawing.Point(16, 9)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(52, 13)
        Me.lblLabel.TabIndex = 2
        Me.lblLabel.Text = "Field Name"
        '
        'uctrlDropdownTextboxWithLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.cboText)
        Me.Name = "uctrlDropdownTextboxWithLabel"
        Me.Size = New System.Drawing.Size(492, 30)
        CType(Me.cboText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboText As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblLabel As DevExpress.XtraEditors.LabelControl

End Class
