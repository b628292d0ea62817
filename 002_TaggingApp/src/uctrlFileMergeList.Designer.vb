Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uctrlFileMergeList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctrlFileMergeList))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtOutputFileName = New DevExpress.XtraEditors.TextEdit()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lblError = New DevExpress.XtraEditors.LabelControl()
        Me.svgImageBoxError = New DevExpress.XtraEditors.SvgImageBox()
        Me.UctrlMergeFile1 = New TaggingApp.uctrlMergeFileInfo()
        CType(Me.txtOutputFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.svgImageBoxError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(14, 7)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Output File Name:"
        '
        'txtOutputFileName
        '
        Me.txtOutputFileName.Location = New System.Drawing.Point(107, 4)
        Me.txtOutputFileName.Name = "txtOutputFileName"
        Me.txtOutputFileName.Size = New System.Drawing.Size(354, 20)
        Me.txtOutputFileName.TabIndex = 1
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupControl1.Controls.Add(Me.lblError)
        Me.GroupControl1.Controls.Add(Me.svgImageBoxError)
        Me.GroupControl1.Controls.Add(Me.UctrlMergeFile1)
        Me.GroupControl1.Location = New System.Drawing.Point(14, 30)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(654, 65)
        Me.GroupControl1.TabIndex = 4
        Me.GroupControl1.Text = "Mono Files to Merge"
        '
        'lblError
        '
        Me.lblError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.Appearance.Options.UseTextOptions = True
        Me.lblError.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblError.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblError.Location = New System.Drawing.Point(365, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(243, 40)
        Me.lblError.TabIndex = 6
        Me.lblError.Text = "Error"
        '
        'svgImageBoxError
        '
        Me.svgImageBoxError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.svgImageBoxError.Location = New System.Drawing.Point(614, 0)
        Me.svgImageBoxError.Name = "svgImageBoxError"
        Me.svgImageBoxError.Size = New System.Drawing.Size(40, 40)
        Me.svgImageBoxError.SvgImage = CType(resources.GetObject("svgImageBoxError.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.svgImageBoxError.TabIndex = 5
        Me.svgImageBoxError.Visible = False
        '
        'UctrlMergeFile1
        '
        Me.UctrlMergeFile1.ChannelName = "FL"
        Me.UctrlMergeFile1.ChannelNo = 0
        Me.UctrlMergeFile1.FileName = "Test File Name for design purposes.wav"
        Me.UctrlMergeFile1.Location = New System.Drawing.Point(5, 26)
        Me.UctrlMergeFile1.Name = "UctrlMergeFile1"
        Me.UctrlMergeFile1.Size = New System.Drawing.Size(638, 18)
        Me.UctrlMergeFile1.TabIndex = 0
        Me.UctrlMergeFile1.Visible = False
        '
        'uctrlFileMergeList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.txtOutputFileName)
        Me.Controls.Add(Me.LabelControl1)
        Me.Name = "uctrlFileMergeList"
        Me.Size = New System.Drawing.Size(680, 98)
        CType(Me.txtOutputFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.svgImageBoxError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelControl1 As LabelControl
    Friend WithEvents txtOutputFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents UctrlMergeFile1 As uctrlMergeFileInfo
    Friend WithEvents svgImageBoxError As SvgImageBox
    Friend WithEvents lblError As LabelControl
End Class
