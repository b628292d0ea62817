<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class uctrlXMLTags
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.UctrlXMLtag1 = New TaggingApp.uctrlXMLtag()
        Me.SuspendLayout()
        '
        'UctrlXMLtag1
        '
        Me.UctrlXMLtag1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UctrlXMLtag1.AutoSize = True
        Me.UctrlXMLtag1.Location = New System.Drawing.Point(4, 0)
        Me.UctrlXMLtag1.MinimumSize = New System.Drawing.Size(100, 24)
        Me.UctrlXMLtag1.Name = "UctrlXMLtag1"
        Me.UctrlXMLtag1.Size = New System.Drawing.Size(405, 25)
        Me.UctrlXMLtag1.TabIndex = 0
        Me.UctrlXMLtag1.TagName = ""
        '
        'uctrlXMLTags
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UctrlXMLtag1)
        Me.Name = "uctrlXMLTags"
        Me.Size = New System.Drawing.Size(410, 51)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UctrlXMLtag1 As uctrlXMLtag
End Class
