<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannelDelay
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Me.btnOpenFile = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.UctrlChannelDelays1 = New TaggingApp.uctrlChannelDelays()
        Me.SuspendLayout()
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(12, 12)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(110, 23)
        Me.btnOpenFile.TabIndex = 0
        Me.btnOpenFile.Text = "Open File..."
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(134, 17)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(400, 13)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "Open or drop a FLAC, WAV or DSF file, set each channel's delay (ms), then Apply."
        '
        'UctrlChannelDelays1
        '
        Me.UctrlChannelDelays1.Location = New System.Drawing.Point(12, 44)
        Me.UctrlChannelDelays1.Name = "UctrlChannelDelays1"
        Me.UctrlChannelDelays1.Size = New System.Drawing.Size(911, 136)
        Me.UctrlChannelDelays1.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(848, 190)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        '
        'frmChannelDelay
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(935, 225)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.UctrlChannelDelays1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Name = "frmChannelDelay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Channel Delay"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnOpenFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents UctrlChannelDelays1 As TaggingApp.uctrlChannelDelays
End Class
