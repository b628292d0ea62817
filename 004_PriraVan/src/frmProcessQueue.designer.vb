<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessQueue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcessQueue))
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnStopProcessing = New DevExpress.XtraEditors.SimpleButton()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        QueueProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        btnStart = New DevExpress.XtraEditors.SimpleButton()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        ListBoxControl1 = New DevExpress.XtraEditors.ListBoxControl()
        CType(QueueProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ListBoxControl1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Location = New Point(638, 585)
        btnClose.Margin = New Padding(4)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(86, 28)
        btnClose.TabIndex = 76
        btnClose.Text = "Close"
        ' 
        ' btnStopProcessing
        ' 
        btnStopProcessing.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStopProcessing.Enabled = False
        btnStopProcessing.Location = New Point(527, 586)
        btnStopProcessing.Margin = New Padding(4)
        btnStopProcessing.Name = "btnStopProcessing"
        btnStopProcessing.Size = New Size(103, 28)
        btnStopProcessing.TabIndex = 75
        btnStopProcessing.Text = "Stop Processing"
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label1.Location = New Point(14, 591)
        Label1.Margin = New Padding(4)
        Label1.Name = "Label1"
        Label1.Size = New Size(103, 16)
        Label1.TabIndex = 77
        Label1.Text = "Job Status: Ready"
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        XtraScrollableControl1.Location = New Point(14, 38)
        XtraScrollableControl1.Margin = New Padding(4)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New Size(710, 540)
        XtraScrollableControl1.TabIndex = 78
        ' 
        ' QueueProgressBarControl1
        ' 
        QueueProgressBarControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        QueueProgressBarControl1.Location = New Point(98, 12)
        QueueProgressBarControl1.Margin = New Padding(4)
        QueueProgressBarControl1.Name = "QueueProgressBarControl1"
        QueueProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        QueueProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.[Solid]
        QueueProgressBarControl1.Properties.ShowTitle = True
        QueueProgressBarControl1.Size = New Size(626, 18)
        QueueProgressBarControl1.TabIndex = 79
        ' 
        ' btnStart
        ' 
        btnStart.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnStart.Location = New Point(421, 587)
        btnStart.Margin = New Padding(4)
        btnStart.Name = "btnStart"
        btnStart.Size = New Size(98, 28)
        btnStart.TabIndex = 80
        btnStart.Text = "Start Queue"
        btnStart.Visible = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(14, 11)
        LabelControl1.Margin = New Padding(4)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(78, 16)
        LabelControl1.TabIndex = 81
        LabelControl1.Text = "Job Progress:"
        ' 
        ' ListBoxControl1
        ' 
        ListBoxControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ListBoxControl1.Location = New Point(14, 46)
        ListBoxControl1.Margin = New Padding(4)
        ListBoxControl1.Name = "ListBoxControl1"
        ListBoxControl1.Size = New Size(710, 532)
        ListBoxControl1.TabIndex = 82
        ListBoxControl1.Visible = False
        ' 
        ' frmProcessQueue
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(738, 628)
        Controls.Add(XtraScrollableControl1)
        Controls.Add(ListBoxControl1)
        Controls.Add(LabelControl1)
        Controls.Add(btnStart)
        Controls.Add(QueueProgressBarControl1)
        Controls.Add(Label1)
        Controls.Add(btnClose)
        Controls.Add(btnStopProcessing)
        IconOptions.Icon = CType(resources.GetObject("frmProcessQueue.IconOptions.Icon"), Icon)
        Margin = New Padding(4)
        MinimumSize = New Size(740, 336)
        Name = "frmProcessQueue"
        SizeGripStyle = SizeGripStyle.Show
        Text = "Dolby Encoder Queue"
        CType(QueueProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ListBoxControl1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStopProcessing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents QueueProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListBoxControl1 As DevExpress.XtraEditors.ListBoxControl
End Class
