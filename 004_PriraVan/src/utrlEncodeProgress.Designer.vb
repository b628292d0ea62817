<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class utrlEncodeProgress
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        lblFileName = New DevExpress.XtraEditors.LabelControl()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' lblFileName
        ' 
        lblFileName.Location = New Point(4, 4)
        lblFileName.Margin = New Padding(4, 4, 4, 4)
        lblFileName.Name = "lblFileName"
        lblFileName.Size = New Size(25, 16)
        lblFileName.TabIndex = 89
        lblFileName.Text = "File:"
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Dock = DockStyle.Bottom
        ProgressBarControl1.Location = New Point(0, 28)
        ProgressBarControl1.Margin = New Padding(4, 4, 4, 4)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Properties.Step = 1
        ProgressBarControl1.Size = New Size(660, 18)
        ProgressBarControl1.TabIndex = 90
        ' 
        ' utrlEncodeProgress
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(ProgressBarControl1)
        Controls.Add(lblFileName)
        Margin = New Padding(4, 4, 4, 4)
        Name = "utrlEncodeProgress"
        Size = New Size(660, 46)
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lblFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl

End Class
