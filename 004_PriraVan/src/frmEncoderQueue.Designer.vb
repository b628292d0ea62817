<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEncoderQueue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEncoderQueue))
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
        btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnClose.Location = New System.Drawing.Point(638, 421)
        btnClose.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(86, 28)
        btnClose.TabIndex = 76
        btnClose.Text = "Close"
        ' 
        ' btnStopProcessing
        ' 
        btnStopProcessing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnStopProcessing.Enabled = False
        btnStopProcessing.Location = New System.Drawing.Point(423, 421)
        btnStopProcessing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        btnStopProcessing.Name = "btnStopProcessing"
        btnStopProcessing.Size = New System.Drawing.Size(103, 28)
        btnStopProcessing.TabIndex = 75
        btnStopProcessing.Text = "Stop Processing"
        ' 
        ' Label1
        ' 
        Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Label1.Location = New System.Drawing.Point(14, 427)
        Label1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(103, 16)
        Label1.TabIndex = 77
        Label1.Text = "Job Status: Ready"
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        XtraScrollableControl1.Location = New System.Drawing.Point(14, 38)
        XtraScrollableControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New System.Drawing.Size(710, 376)
        XtraScrollableControl1.TabIndex = 78
        ' 
        ' ProgressBarControl1
        ' 
        ProgressBarControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ProgressBarControl1.Location = New System.Drawing.Point(98, 12)
        ProgressBarControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.Appearance.Font = New System.Drawing.Font("Consolas", 8.25F)
        ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New System.Drawing.Size(626, 18)
        ProgressBarControl1.TabIndex = 79
        ProgressBarControl1.Visible = False
        ' 
        ' btnStart
        ' 
        btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnStart.Location = New System.Drawing.Point(533, 421)
        btnStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        btnStart.Name = "btnStart"
        btnStart.Size = New System.Drawing.Size(98, 28)
        btnStart.TabIndex = 80
        btnStart.Text = "Start Queue"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New System.Drawing.Point(14, 11)
        LabelControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New System.Drawing.Size(78, 16)
        LabelControl1.TabIndex = 81
        LabelControl1.Text = "Job Progress:"
        ' 
        ' ListBoxControl1
        ' 
        ListBoxControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ListBoxControl1.Location = New System.Drawing.Point(14, 46)
        ListBoxControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        ListBoxControl1.Name = "ListBoxControl1"
        ListBoxControl1.Size = New System.Drawing.Size(710, 368)
        ListBoxControl1.TabIndex = 82
        ListBoxControl1.Visible = False
        ' 
        ' frmEncoderQueue
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(7F, 16F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(738, 464)
        Controls.Add(XtraScrollableControl1)
        Controls.Add(ListBoxControl1)
        Controls.Add(LabelControl1)
        Controls.Add(btnStart)
        Controls.Add(ProgressBarControl1)
        Controls.Add(Label1)
        Controls.Add(btnClose)
        Controls.Add(btnStopProcessing)
        IconOptions.Icon = CType(resources.GetObject("frmEncoderQueue.IconOptions.Icon"), System.Drawing.Icon)
        Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        MinimumSize = New System.Drawing.Size(740, 500)
        Name = "frmEncoderQueue"
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Text = "Dolby Encoder Queue"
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
