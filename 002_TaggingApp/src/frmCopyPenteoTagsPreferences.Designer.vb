<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCopyPenteoTagsPreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCopyPenteoTagsPreferences))
        Me.GroupBox2 = New DevExpress.XtraEditors.GroupControl()
        Me.chkRemixQuadSilentCandLFE = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.chkRemixQuadSilentC = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.chkTagWithCoverArt = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.chkRenameWithTitle = New DevExpress.XtraEditors.CheckEdit()
        Me.Label5 = New DevExpress.XtraEditors.LabelControl()
        Me.Label4 = New DevExpress.XtraEditors.LabelControl()
        Me.Label3 = New DevExpress.XtraEditors.LabelControl()
        Me.chkReTagAlbumArtist = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRenameFilesWithArtistName = New DevExpress.XtraEditors.CheckEdit()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.chkRemix4pt1in6ch = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.GroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.chkRemixQuadSilentCandLFE.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemixQuadSilentC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTagWithCoverArt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRenameWithTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkReTagAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRenameFilesWithArtistName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemix4pt1in6ch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkRemixQuadSilentCandLFE)
        Me.GroupBox2.Controls.Add(Me.LabelControl3)
        Me.GroupBox2.Controls.Add(Me.chkRemixQuadSilentC)
        Me.GroupBox2.Controls.Add(Me.LabelControl2)
        Me.GroupBox2.Controls.Add(Me.chkTagWithCoverArt)
        Me.GroupBox2.Controls.Add(Me.LabelControl1)
        Me.GroupBox2.Controls.Add(Me.chkRenameWithTitle)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkReTagAlbumArtist)
        Me.GroupBox2.Controls.Add(Me.chkRenameFilesWithArtistName)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(325, 338)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.Text = "Updating Output FLAC files"
        '
        'chkRemixQuadSilentCandLFE
        '
        Me.chkRemixQuadSilentCandLFE.Location = New System.Drawing.Point(31, 285)
        Me.chkRemixQuadSilentCandLFE.Name = "chkRemixQuadSilentCandLFE"
        Me.chkRemixQuadSilentCandLFE.Properties.Caption = " Remix Quad (add Silent Centre && LFE)"
        Me.chkRemixQuadSilentCandLFE.Size = New System.Drawing.Size(242, 19)
        Me.chkRemixQuadSilentCandLFE.TabIndex = 17
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(22, 241)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(118, 13)
        Me.LabelControl3.TabIndex = 16
        Me.LabelControl3.Text = "Quad Channel Remixing:"
        '
        'chkRemixQuadSilentC
        '
        Me.chkRemixQuadSilentC.Location = New System.Drawing.Point(31, 260)
        Me.chkRemixQuadSilentC.Name = "chkRemixQuadSilentC"
        Me.chkRemixQuadSilentC.Properties.Caption = " Remix Quad (add Silent Centre)"
        Me.chkRemixQuadSilentC.Size = New System.Drawing.Size(234, 19)
        Me.chkRemixQuadSilentC.TabIndex = 15
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(59, 96)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(185, 13)
        Me.LabelControl2.TabIndex = 14
        Me.LabelControl2.Text = "Supports 'folder.jpg' or 'cover.jpg' files"
        '
        'chkTagWithCoverArt
        '
        Me.chkTagWithCoverArt.Location = New System.Drawing.Point(34, 71)
        Me.chkTagWithCoverArt.Name = "chkTagWithCoverArt"
        Me.chkTagWithCoverArt.Properties.Caption = "Tag with Cover Art (if file exists)"
        Me.chkTagWithCoverArt.Size = New System.Drawing.Size(250, 19)
        Me.chkTagWithCoverArt.TabIndex = 13
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(59, 209)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(140, 13)
        Me.LabelControl1.TabIndex = 12
        Me.LabelControl1.Text = "Example:   01. Song Title.flac"
        '
        'chkRenameWithTitle
        '
        Me.chkRenameWithTitle.Location = New System.Drawing.Point(31, 184)
        Me.chkRenameWithTitle.Name = "chkRenameWithTitle"
        Me.chkRenameWithTitle.Properties.Caption = " Rename Files with (song) Title Only"
        Me.chkRenameWithTitle.Size = New System.Drawing.Size(197, 19)
        Me.chkRenameWithTitle.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(22, 121)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "File Renaming:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(22, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Re-Tagging:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(59, 165)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(206, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Example:   01. Artist Name - Song Title.flac"
        '
        'chkReTagAlbumArtist
        '
        Me.chkReTagAlbumArtist.Location = New System.Drawing.Point(34, 46)
        Me.chkReTagAlbumArtist.Name = "chkReTagAlbumArtist"
        Me.chkReTagAlbumArtist.Properties.Caption = " Re-Tag  Album Artist with (song) Artist"
        Me.chkReTagAlbumArtist.Size = New System.Drawing.Size(250, 19)
        Me.chkReTagAlbumArtist.TabIndex = 6
        '
        'chkRenameFilesWithArtistName
        '
        Me.chkRenameFilesWithArtistName.Location = New System.Drawing.Point(31, 140)
        Me.chkRenameFilesWithArtistName.Name = "chkRenameFilesWithArtistName"
        Me.chkRenameFilesWithArtistName.Properties.Caption = " Rename Files with Artist and Title"
        Me.chkRenameFilesWithArtistName.Size = New System.Drawing.Size(197, 19)
        Me.chkRenameFilesWithArtistName.TabIndex = 4
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(184, 356)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(265, 356)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'chkRemix4pt1in6ch
        '
        Me.chkRemix4pt1in6ch.Location = New System.Drawing.Point(43, 322)
        Me.chkRemix4pt1in6ch.Name = "chkRemix4pt1in6ch"
        Me.chkRemix4pt1in6ch.Properties.Caption = " Remix 4.1 in 6 ch files (move silent channel 6 to centre)"
        Me.chkRemix4pt1in6ch.Size = New System.Drawing.Size(291, 19)
        Me.chkRemix4pt1in6ch.TabIndex = 18
        '
        'frmCopyPenteoTagsPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 394)
        Me.Controls.Add(Me.chkRemix4pt1in6ch)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.IconOptions.Icon = CType(resources.GetObject("frmCopyPenteoTagsPreferences.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(354, 430)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(354, 427)
        Me.Name = "frmCopyPenteoTagsPreferences"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Penteo Copy Tags Preferences"
        CType(Me.GroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.chkRemixQuadSilentCandLFE.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemixQuadSilentC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTagWithCoverArt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRenameWithTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkReTagAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRenameFilesWithArtistName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemix4pt1in6ch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkReTagAlbumArtist As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRenameFilesWithArtistName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkRenameWithTitle As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkTagWithCoverArt As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemixQuadSilentCandLFE As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkRemixQuadSilentC As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemix4pt1in6ch As DevExpress.XtraEditors.CheckEdit
End Class
