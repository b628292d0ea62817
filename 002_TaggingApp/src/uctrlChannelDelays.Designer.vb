<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlChannelDelays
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.UctrlChannelDelay8 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay7 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay6 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay5 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay4 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay3 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay2 = New TaggingApp.uctrlChannelDelay()
        Me.UctrlChannelDelay1 = New TaggingApp.uctrlChannelDelay()
        Me.btnApplyDelay = New DevExpress.XtraEditors.SimpleButton()
        Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.AppearanceCaption.Options.UseTextOptions = True
        Me.GroupControl1.AppearanceCaption.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisPath
        Me.GroupControl1.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay8)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay7)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay6)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay5)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay4)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay3)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay2)
        Me.GroupControl1.Controls.Add(Me.UctrlChannelDelay1)
        Me.GroupControl1.Controls.Add(Me.btnApplyDelay)
        Me.GroupControl1.Location = New System.Drawing.Point(4, 4)
        Me.GroupControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupControl1.MaximumSize = New System.Drawing.Size(903, 116)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(903, 116)
        Me.GroupControl1.TabIndex = 1
        Me.GroupControl1.Text = "File:"
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(796, 43)
        Me.MarqueeProgressBarControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(99, 12)
        Me.MarqueeProgressBarControl1.TabIndex = 9
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(30, 76)
        Me.LabelControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(62, 16)
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Delay (ms)"
        '
        'UctrlChannelDelay8
        '
        Me.UctrlChannelDelay8.Channel = Nothing
        Me.UctrlChannelDelay8.ChannelNo = 0
        Me.UctrlChannelDelay8.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay8.Location = New System.Drawing.Point(701, 32)
        Me.UctrlChannelDelay8.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay8.Name = "UctrlChannelDelay8"
        Me.UctrlChannelDelay8.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay8.TabIndex = 7
        Me.UctrlChannelDelay8.Visible = False
        '
        'UctrlChannelDelay7
        '
        Me.UctrlChannelDelay7.Channel = Nothing
        Me.UctrlChannelDelay7.ChannelNo = 0
        Me.UctrlChannelDelay7.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay7.Location = New System.Drawing.Point(615, 32)
        Me.UctrlChannelDelay7.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay7.Name = "UctrlChannelDelay7"
        Me.UctrlChannelDelay7.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay7.TabIndex = 6
        Me.UctrlChannelDelay7.Visible = False
        '
        'UctrlChannelDelay6
        '
        Me.UctrlChannelDelay6.Channel = Nothing
        Me.UctrlChannelDelay6.ChannelNo = 0
        Me.UctrlChannelDelay6.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay6.Location = New System.Drawing.Point(528, 32)
        Me.UctrlChannelDelay6.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay6.Name = "UctrlChannelDelay6"
        Me.UctrlChannelDelay6.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay6.TabIndex = 5
        Me.UctrlChannelDelay6.Visible = False
        '
        'UctrlChannelDelay5
        '
        Me.UctrlChannelDelay5.Channel = Nothing
        Me.UctrlChannelDelay5.ChannelNo = 0
        Me.UctrlChannelDelay5.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay5.Location = New System.Drawing.Point(442, 32)
        Me.UctrlChannelDelay5.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay5.Name = "UctrlChannelDelay5"
        Me.UctrlChannelDelay5.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay5.TabIndex = 4
        Me.UctrlChannelDelay5.Visible = False
        '
        'UctrlChannelDelay4
        '
        Me.UctrlChannelDelay4.Channel = Nothing
        Me.UctrlChannelDelay4.ChannelNo = 0
        Me.UctrlChannelDelay4.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay4.Location = New System.Drawing.Point(356, 32)
        Me.UctrlChannelDelay4.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay4.Name = "UctrlChannelDelay4"
        Me.UctrlChannelDelay4.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay4.TabIndex = 3
        Me.UctrlChannelDelay4.Visible = False
        '
        'UctrlChannelDelay3
        '
        Me.UctrlChannelDelay3.Channel = Nothing
        Me.UctrlChannelDelay3.ChannelNo = 0
        Me.UctrlChannelDelay3.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay3.Location = New System.Drawing.Point(270, 32)
        Me.UctrlChannelDelay3.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay3.Name = "UctrlChannelDelay3"
        Me.UctrlChannelDelay3.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay3.TabIndex = 2
        Me.UctrlChannelDelay3.Visible = False
        '
        'UctrlChannelDelay2
        '
        Me.UctrlChannelDelay2.Channel = Nothing
        Me.UctrlChannelDelay2.ChannelNo = 0
        Me.UctrlChannelDelay2.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay2.Location = New System.Drawing.Point(183, 32)
        Me.UctrlChannelDelay2.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay2.Name = "UctrlChannelDelay2"
        Me.UctrlChannelDelay2.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay2.TabIndex = 1
        Me.UctrlChannelDelay2.Visible = False
        '
        'UctrlChannelDelay1
        '
        Me.UctrlChannelDelay1.Channel = Nothing
        Me.UctrlChannelDelay1.ChannelNo = 0
        Me.UctrlChannelDelay1.Delay = New Decimal(New Integer() {0, 0, 0, 0})
        Me.UctrlChannelDelay1.Location = New System.Drawing.Point(97, 32)
        Me.UctrlChannelDelay1.Margin = New System.Windows.Forms.Padding(5)
        Me.UctrlChannelDelay1.Name = "UctrlChannelDelay1"
        Me.UctrlChannelDelay1.Size = New System.Drawing.Size(79, 80)
        Me.UctrlChannelDelay1.TabIndex = 0
        Me.UctrlChannelDelay1.Visible = False
        '
        'btnApplyDelay
        '
        Me.btnApplyDelay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyDelay.Enabled = False
        Me.btnApplyDelay.Location = New System.Drawing.Point(796, 71)
        Me.btnApplyDelay.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApplyDelay.Name = "btnApplyDelay"
        Me.btnApplyDelay.Size = New System.Drawing.Size(99, 28)
        Me.btnApplyDelay.TabIndex = 7
        Me.btnApplyDelay.Text = "Apply Delay"
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarControl1.Location = New System.Drawing.Point(101, 120)
        Me.ProgressBarControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        Me.ProgressBarControl1.Size = New System.Drawing.Size(683, 12)
        Me.ProgressBarControl1.TabIndex = 10
        Me.ProgressBarControl1.Visible = False
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(20, 62)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(51, 13)
        Me.LabelControl3.TabIndex = 3
        Me.LabelControl3.Text = "Delay (ms)"
        '
        'uctrlChannelDelays
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProgressBarControl1)
        Me.Controls.Add(Me.GroupControl1)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "uctrlChannelDelays"
        Me.Size = New System.Drawing.Size(911, 136)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnApplyDelay As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents UctrlChannelDelay8 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay7 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay6 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay5 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay4 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay3 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay2 As uctrlChannelDelay
    Friend WithEvents UctrlChannelDelay1 As uctrlChannelDelay
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl

End Class
