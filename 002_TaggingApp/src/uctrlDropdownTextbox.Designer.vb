<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlDropdownTextbox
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
        CType(Me.cboText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboText
        '
        Me.cboText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboText.Location = New System.Drawing.Point(0, 0)
        Me.cboText.Name = "cboText"
        Me.cboText.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.cboText.Properties.Appearance.Options.UseFont = True
        Me.cboText.Properties.AutoComplete = False
        Me.cboText.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboText.Size = New System.Drawing.Size(260, 22)
        Me.cboText.TabIndex = 1
        '
        'uctrlDropdownTextbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.cboText)
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.MinimumSize = New System.Drawing.Size(260, 23)
        Me.Name = "uctrlDropdownTextbox"
        Me.Size = New System.Drawing.Size(260, 23)
        CType(Me.cboText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cboText As DevExpress.XtraEditors.ComboBoxEdit
End Class
