<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmShowAlbumArtPreferences
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowAlbumArtPreferences))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.MemoEditDiscArtNames = New DevExpress.XtraEditors.MemoEdit()
        Me.MemoEditCoverArtNames = New DevExpress.XtraEditors.MemoEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.btnAddMusic = New DevExpress.XtraEditors.SimpleButton()
        Me.MemoEditSearchFolders = New DevExpress.XtraEditors.MemoEdit()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.MemoEditDiscArtNames.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MemoEditCoverArtNames.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.MemoEditSearchFolders.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.MemoEditDiscArtNames)
        Me.GroupControl1.Controls.Add(Me.MemoEditCoverArtNames)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Controls.Add(Me.LabelControl5)
        Me.GroupControl1.Location = New System.Drawing.Point(13, 13)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(406, 137)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "File Names"
        '
        'MemoEditDiscArtNames
        '
        Me.MemoEditDiscArtNames.Location = New System.Drawing.Point(213, 53)
        Me.MemoEditDiscArtNames.Name = "MemoEditDiscArtNames"
        Me.MemoEditDiscArtNames.Size = New System.Drawing.Size(178, 76)
        Me.MemoEditDiscArtNames.TabIndex = 72
        '
        'MemoEditCoverArtNames
        '
        Me.MemoEditCoverArtNames.Location = New System.Drawing.Point(14, 53)
        Me.MemoEditCoverArtNames.Name = "MemoEditCoverArtNames"
        Me.MemoEditCoverArtNames.Size = New System.Drawing.Size(179, 76)
        Me.MemoEditCoverArtNames.TabIndex = 71
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(213, 34)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(95, 13)
        Me.LabelControl1.TabIndex = 70
        Me.LabelControl1.Text = "Disc Art File Names:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(13, 34)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(105, 13)
        Me.LabelControl5.TabIndex = 68
        Me.LabelControl5.Text = "Cover Art File Names:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(296, 383)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(213, 383)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 24)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.btnAddMusic)
        Me.GroupControl2.Controls.Add(Me.MemoEditSearchFolders)
        Me.GroupControl2.Location = New System.Drawing.Point(12, 166)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(406, 203)
        Me.GroupControl2.TabIndex = 12
        Me.GroupControl2.Text = "Local Folders to Search (root for recursive search):"
        '
        'btnAddMusic
        '
        Me.btnAddMusic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddMusic.Location = New System.Drawing.Point(14, 172)
        Me.btnAddMusic.Name = "btnAddMusic"
        Me.btnAddMusic.Size = New System.Drawing.Size(83, 23)
        Me.btnAddMusic.TabIndex = 16
        Me.btnAddMusic.Text = "Browse"
        '
        'MemoEditSearchFolders
        '
        Me.MemoEditSearchFolders.Location = New System.Drawing.Point(15, 39)
        Me.MemoEditSearchFolders.Name = "MemoEditSearchFolders"
        Me.MemoEditSearchFolders.Size = New System.Drawing.Size(377, 127)
        Me.MemoEditSearchFolders.TabIndex = 0
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = CType(1, DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle)
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        '
        'frmShowAlbumArtPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 419)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupControl1)
        Me.IconOptions.Icon = CType(resources.GetObject("frmShowAlbumArtPreferences.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(460, 478)
        Me.MinimumSize = New System.Drawing.Size(432, 452)
        Me.Name = "frmShowAlbumArtPreferences"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Album Art Search Preferences"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.MemoEditDiscArtNames.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MemoEditCoverArtNames.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.MemoEditSearchFolders.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents MemoEditSearchFolders As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents btnAddMusic As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MemoEditDiscArtNames As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents MemoEditCoverArtNames As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
End Class
