<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class utrlMPEGHDecodeProgress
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
        lblFileName = New DevExpress.XtraEditors.LabelControl()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' lblFileName
        ' 
        lblFileName.Location = New Point(3, 3)
        lblFileName.Name = "lblFileName"
        lblFileName.Size = New Size(20, 13)
        lblFileName.TabIndex = 89
        lblFileName.Text = "File:"
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Dock = DockStyle.Bottom
        ProgressBarControl1.Location = New Point(0, 22)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Properties.Step = 1
        ProgressBarControl1.Size = New Size(566, 15)
        ProgressBarControl1.TabIndex = 90
        ' 
        ' utrlMPEGHDecodeProgress
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(ProgressBarControl1)
        Controls.Add(lblFileName)
        Name = "utrlMPEGHDecodeProgress"
        Size = New Size(566, 37)
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl

End Class
