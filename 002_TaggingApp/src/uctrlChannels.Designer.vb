<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctrlChannels
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit2 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit3 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit4 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit5 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit6 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit7 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit8 = New DevExpress.XtraEditors.CheckEdit()
        Me.chkProcessAllChannels = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkProcessAllChannels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(7, 33)
        Me.CheckEdit1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "FL"
        Me.CheckEdit1.Size = New System.Drawing.Size(42, 24)
        Me.CheckEdit1.TabIndex = 0
        Me.CheckEdit1.Visible = False
        '
        'CheckEdit2
        '
        Me.CheckEdit2.Location = New System.Drawing.Point(7, 63)
        Me.CheckEdit2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.Caption = "FR"
        Me.CheckEdit2.Size = New System.Drawing.Size(42, 24)
        Me.CheckEdit2.TabIndex = 1
        Me.CheckEdit2.Visible = False
        '
        'CheckEdit3
        '
        Me.CheckEdit3.Location = New System.Drawing.Point(7, 92)
        Me.CheckEdit3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit3.Name = "CheckEdit3"
        Me.CheckEdit3.Properties.Caption = "C"
        Me.CheckEdit3.Size = New System.Drawing.Size(42, 24)
        Me.CheckEdit3.TabIndex = 2
        Me.CheckEdit3.Visible = False
        '
        'CheckEdit4
        '
        Me.CheckEdit4.Location = New System.Drawing.Point(7, 122)
        Me.CheckEdit4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit4.Name = "CheckEdit4"
        Me.CheckEdit4.Properties.Caption = "LFE"
        Me.CheckEdit4.Size = New System.Drawing.Size(42, 24)
        Me.CheckEdit4.TabIndex = 3
        Me.CheckEdit4.Visible = False
        '
        'CheckEdit5
        '
        Me.CheckEdit5.Location = New System.Drawing.Point(56, 33)
        Me.CheckEdit5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit5.Name = "CheckEdit5"
        Me.CheckEdit5.Properties.Caption = "SL"
        Me.CheckEdit5.Size = New System.Drawing.Size(41, 24)
        Me.CheckEdit5.TabIndex = 4
        Me.CheckEdit5.Visible = False
        '
        'CheckEdit6
        '
        Me.CheckEdit6.Location = New System.Drawing.Point(56, 63)
        Me.CheckEdit6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit6.Name = "CheckEdit6"
        Me.CheckEdit6.Properties.Caption = "SR"
        Me.CheckEdit6.Size = New System.Drawing.Size(50, 24)
        Me.CheckEdit6.TabIndex = 5
        Me.CheckEdit6.Visible = False
        '
        'CheckEdit7
        '
        Me.CheckEdit7.Location = New System.Drawing.Point(56, 92)
        Me.CheckEdit7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit7.Name = "CheckEdit7"
        Me.CheckEdit7.Properties.Caption = "BL"
        Me.CheckEdit7.Size = New System.Drawing.Size(41, 24)
        Me.CheckEdit7.TabIndex = 6
        Me.CheckEdit7.Visible = False
        '
        'CheckEdit8
        '
        Me.CheckEdit8.Location = New System.Drawing.Point(56, 122)
        Me.CheckEdit8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckEdit8.Name = "CheckEdit8"
        Me.CheckEdit8.Properties.Caption = "BR"
        Me.CheckEdit8.Size = New System.Drawing.Size(41, 24)
        Me.CheckEdit8.TabIndex = 7
        Me.CheckEdit8.Visible = False
        '
        'chkProcessAllChannels
        '
        Me.chkProcessAllChannels.Location = New System.Drawing.Point(7, 4)
        Me.chkProcessAllChannels.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkProcessAllChannels.Name = "chkProcessAllChannels"
        Me.chkProcessAllChannels.Properties.Caption = "All Channels"
        Me.chkProcessAllChannels.Size = New System.Drawing.Size(99, 24)
        Me.chkProcessAllChannels.TabIndex = 79
        '
        'uctrlChannels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.Controls.Add(Me.chkProcessAllChannels)
        Me.Controls.Add(Me.CheckEdit8)
        Me.Controls.Add(Me.CheckEdit7)
        Me.Controls.Add(Me.CheckEdit6)
        Me.Controls.Add(Me.CheckEdit5)
        Me.Controls.Add(Me.CheckEdit4)
        Me.Controls.Add(Me.CheckEdit3)
        Me.Controls.Add(Me.CheckEdit2)
        Me.Controls.Add(Me.CheckEdit1)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "uctrlChannels"
        Me.Size = New System.Drawing.Size(110, 155)
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit8.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkProcessAllChannels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit2 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit3 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit4 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit5 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit6 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit7 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit8 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkProcessAllChannels As DevExpress.XtraEditors.CheckEdit

End Class
