<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMPEGHDecoderQueue
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnStopProcessing = New DevExpress.XtraEditors.SimpleButton()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        btnStart = New DevExpress.XtraEditors.SimpleButton()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        ListBoxControl1 = New DevExpress.XtraEditors.ListBoxControl()
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ListBoxControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        btnClose.Location = New System.Drawing.Point(546, 343)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(74, 23)
        btnClose.TabIndex = 76
        btnClose.Text = "Close"
        ' 
        ' btnStopProcessing
        ' 
        btnStopProcessing.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        btnStopProcessing.Enabled = False
        btnStopProcessing.Location = New System.Drawing.Point(362, 343)
        btnStopProcessing.Name = "btnStopProcessing"
        btnStopProcessing.Size = New System.Drawing.Size(88, 23)
        btnStopProcessing.TabIndex = 75
        btnStopProcessing.Text = "Stop Processing"
        ' 
        ' Label1
        ' 
        Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Label1.Location = New System.Drawing.Point(12, 348)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(89, 13)
        Label1.TabIndex = 77
        Label1.Text = "Job Status: Ready"
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        XtraScrollableControl1.Location = New System.Drawing.Point(12, 31)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New System.Drawing.Size(608, 306)
        XtraScrollableControl1.TabIndex = 78
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        ProgressBarControl1.Location = New System.Drawing.Point(84, 10)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New System.Drawing.Size(536, 15)
        ProgressBarControl1.TabIndex = 79
        ProgressBarControl1.Visible = False
        ' 
        ' btnStart
        ' 
        btnStart.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        btnStart.Location = New System.Drawing.Point(456, 343)
        btnStart.Name = "btnStart"
        btnStart.Size = New System.Drawing.Size(84, 23)
        btnStart.TabIndex = 80
        btnStart.Text = "Start Queue"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New System.Drawing.Point(12, 9)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New System.Drawing.Size(66, 13)
        LabelControl1.TabIndex = 81
        LabelControl1.Text = "Job Progress:"
        ' 
        ' ListBoxControl1
        ' 
        ListBoxControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        ListBoxControl1.Location = New System.Drawing.Point(12, 37)
        ListBoxControl1.Name = "ListBoxControl1"
        ListBoxControl1.Size = New System.Drawing.Size(608, 300)
        ListBoxControl1.TabIndex = 82
        ListBoxControl1.Visible = False
        ' 
        ' frmMPEGHDecoderQueue
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(632, 378)
        Controls.Add(XtraScrollableControl1)
        Controls.Add(ListBoxControl1)
        Controls.Add(LabelControl1)
        Controls.Add(btnStart)
        Controls.Add(ProgressBarControl1)
        Controls.Add(Label1)
        Controls.Add(btnClose)
        Controls.Add(btnStopProcessing)
        Name = "frmMPEGHDecoderQueue"
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Text = "MPEGH Decoder Queue"
        CType(ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ListBoxControl1, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStopProcessing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListBoxControl1 As DevExpress.XtraEditors.ListBoxControl
End Class
