Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uctrlXMLtag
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
        Me.Label = New DevExpress.XtraEditors.LabelControl()
        Me.txtTagValue = New DevExpress.XtraEditors.MemoEdit()
        CType(Me.txtTagValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label.Location = New System.Drawing.Point(3, 6)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(58, 13)
        Me.Label.TabIndex = 0
        Me.Label.Text = "Tag Caption"
        Me.Label.Visible = False
        '
        'txtTagValue
        '
        Me.txtTagValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTagValue.Location = New System.Drawing.Point(0, 0)
        Me.txtTagValue.Name = "txtTagValue"
        Me.txtTagValue.Size = New System.Drawing.Size(405, 22)
        Me.txtTagValue.TabIndex = 1
        '
        'uctrlXMLtag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label)
        Me.Controls.Add(Me.txtTagValue)
        Me.MinimumSize = New System.Drawing.Size(50, 22)
        Me.Name = "uctrlXMLtag"
        Me.Size = New System.Drawing.Size(405, 22)
        CType(Me.txtTagValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label As LabelControl
    Friend WithEvents txtTagValue As MemoEdit
End Class
