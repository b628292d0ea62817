<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uctrlMergeFileInfo
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblChannelNo = New DevExpress.XtraEditors.LabelControl()
        Me.lblChannelName = New DevExpress.XtraEditors.LabelControl()
        Me.lblFileName = New DevExpress.XtraEditors.LabelControl()
        Me.SuspendLayout()
        '
        'lblChannelNo
        '
        Me.lblChannelNo.Location = New System.Drawing.Point(11, 2)
        Me.lblChannelNo.Name = "lblChannelNo"
        Me.lblChannelNo.Size = New System.Drawing.Size(13, 13)
        Me.lblChannelNo.TabIndex = 0
        Me.lblChannelNo.Text = "Ch"
        '
        'lblChannelName
        '
        Me.lblChannelName.Location = New System.Drawing.Point(39, 2)
        Me.lblChannelName.Name = "lblChannelName"
        Me.lblChannelName.Size = New System.Drawing.Size(11, 13)
        Me.lblChannelName.TabIndex = 1
        Me.lblChannelName.Text = "FL"
        '
        'lblFileName
        '
        Me.lblFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFileName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblFileName.Location = New System.Drawing.Point(65, 2)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(519, 13)
        Me.lblFileName.TabIndex = 2
        Me.lblFileName.Text = "FL"
        '
        'uctrlMergeFileInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblChannelName)
        Me.Controls.Add(Me.lblChannelNo)
        Me.Name = "uctrlMergeFileInfo"
        Me.Size = New System.Drawing.Size(638, 18)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblChannelNo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblChannelName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFileName As DevExpress.XtraEditors.LabelControl
End Class
