<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPlaylistPreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlaylistPreferences))
        GroupBox1 = New DevExpress.XtraEditors.GroupControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        lblExample = New DevExpress.XtraEditors.LabelControl()
        Label2 = New DevExpress.XtraEditors.LabelControl()
        chkRemoveDrive = New DevExpress.XtraEditors.CheckEdit()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        cboAboluteOrRelative = New DevExpress.XtraEditors.ComboBoxEdit()
        chkUseForwardSlashes = New DevExpress.XtraEditors.CheckEdit()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        btnSave = New DevExpress.XtraEditors.SimpleButton()
        chkGetFilePlayTime = New DevExpress.XtraEditors.CheckEdit()
        GroupBox2 = New DevExpress.XtraEditors.GroupControl()
        chkReTagAlbumName = New DevExpress.XtraEditors.CheckEdit()
        Label5 = New DevExpress.XtraEditors.LabelControl()
        Label4 = New DevExpress.XtraEditors.LabelControl()
        chkReTagTrackNo = New DevExpress.XtraEditors.CheckEdit()
        chkReNumberFiles = New DevExpress.XtraEditors.CheckEdit()
        Label3 = New DevExpress.XtraEditors.LabelControl()
        chkReTagToVariousArtists = New DevExpress.XtraEditors.CheckEdit()
        chkReTagSongTitle = New DevExpress.XtraEditors.CheckEdit()
        chkRenameFilesAfterCopy = New DevExpress.XtraEditors.CheckEdit()
        CType(GroupBox1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        CType(chkRemoveDrive.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboAboluteOrRelative.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseForwardSlashes.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkGetFilePlayTime.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupBox2, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox2.SuspendLayout()
        CType(chkReTagAlbumName.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkReTagTrackNo.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkReNumberFiles.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkReTagToVariousArtists.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkReTagSongTitle.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkRenameFilesAfterCopy.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(LabelControl1)
        GroupBox1.Controls.Add(lblExample)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(chkRemoveDrive)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(cboAboluteOrRelative)
        GroupBox1.Controls.Add(chkUseForwardSlashes)
        GroupBox1.Location = New Point(12, 12)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(348, 146)
        GroupBox1.TabIndex = 0
        GroupBox1.Text = "Music File Path Format in Playlist:"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic)
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(46, 50)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(242, 13)
        LabelControl1.TabIndex = 6
        LabelControl1.Text = "Forward slashes needed for non-Windows devices"
        ' 
        ' lblExample
        ' 
        lblExample.Location = New Point(78, 122)
        lblExample.Name = "lblExample"
        lblExample.Size = New Size(44, 13)
        lblExample.TabIndex = 5
        lblExample.Text = "Example:"
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(28, 122)
        Label2.Name = "Label2"
        Label2.Size = New Size(44, 13)
        Label2.TabIndex = 4
        Label2.Text = "Example:"
        ' 
        ' chkRemoveDrive
        ' 
        chkRemoveDrive.Location = New Point(43, 96)
        chkRemoveDrive.Name = "chkRemoveDrive"
        chkRemoveDrive.Properties.Caption = " Remove Drive Letter"
        chkRemoveDrive.Size = New Size(130, 19)
        chkRemoveDrive.TabIndex = 3
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(25, 77)
        Label1.Name = "Label1"
        Label1.Size = New Size(148, 13)
        Label1.TabIndex = 2
        Label1.Text = "Use Absolute or Relative paths"
        ' 
        ' cboAboluteOrRelative
        ' 
        cboAboluteOrRelative.Location = New Point(186, 74)
        cboAboluteOrRelative.Name = "cboAboluteOrRelative"
        cboAboluteOrRelative.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cboAboluteOrRelative.Properties.Items.AddRange(New Object() {"Absolute", "Relative"})
        cboAboluteOrRelative.Size = New Size(96, 20)
        cboAboluteOrRelative.TabIndex = 1
        ' 
        ' chkUseForwardSlashes
        ' 
        chkUseForwardSlashes.Location = New Point(25, 29)
        chkUseForwardSlashes.Name = "chkUseForwardSlashes"
        chkUseForwardSlashes.Properties.Caption = " Use Forward Slashes (not Back Slashes) for folder paths"
        chkUseForwardSlashes.Size = New Size(291, 19)
        chkUseForwardSlashes.TabIndex = 0
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(285, 432)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 1
        btnCancel.Text = "Cancel"
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Point(204, 432)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(75, 23)
        btnSave.TabIndex = 2
        btnSave.Text = "Save"
        ' 
        ' chkGetFilePlayTime
        ' 
        chkGetFilePlayTime.Location = New Point(37, 167)
        chkGetFilePlayTime.Name = "chkGetFilePlayTime"
        chkGetFilePlayTime.Properties.Caption = "Get Track Duration on Saving playlist (slower)"
        chkGetFilePlayTime.Size = New Size(241, 19)
        chkGetFilePlayTime.TabIndex = 3
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(chkReTagAlbumName)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(chkReTagTrackNo)
        GroupBox2.Controls.Add(chkReNumberFiles)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(chkReTagToVariousArtists)
        GroupBox2.Controls.Add(chkReTagSongTitle)
        GroupBox2.Controls.Add(chkRenameFilesAfterCopy)
        GroupBox2.Location = New Point(12, 200)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(348, 225)
        GroupBox2.TabIndex = 4
        GroupBox2.Text = "Copying Playlist Media Files - Copied File Options"
        ' 
        ' chkReTagAlbumName
        ' 
        chkReTagAlbumName.Location = New Point(25, 114)
        chkReTagAlbumName.Name = "chkReTagAlbumName"
        chkReTagAlbumName.Properties.Caption = " Re-Tag Album Name to Playlist Name"
        chkReTagAlbumName.Size = New Size(211, 19)
        chkReTagAlbumName.TabIndex = 11
        ' 
        ' Label5
        ' 
        Label5.Location = New Point(22, 145)
        Label5.Name = "Label5"
        Label5.Size = New Size(70, 13)
        Label5.TabIndex = 10
        Label5.Text = "File Renaming:"
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(22, 29)
        Label4.Name = "Label4"
        Label4.Size = New Size(59, 13)
        Label4.TabIndex = 6
        Label4.Text = "Re-Tagging:"
        ' 
        ' chkReTagTrackNo
        ' 
        chkReTagTrackNo.Location = New Point(25, 91)
        chkReTagTrackNo.Name = "chkReTagTrackNo"
        chkReTagTrackNo.Properties.Caption = " Re-Tag Track Number"
        chkReTagTrackNo.Size = New Size(148, 19)
        chkReTagTrackNo.TabIndex = 9
        ' 
        ' chkReNumberFiles
        ' 
        chkReNumberFiles.Location = New Point(25, 161)
        chkReNumberFiles.Name = "chkReNumberFiles"
        chkReNumberFiles.Properties.Caption = " Re-Number File Name"
        chkReNumberFiles.Size = New Size(130, 19)
        chkReNumberFiles.TabIndex = 8
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(46, 206)
        Label3.Name = "Label3"
        Label3.Size = New Size(212, 13)
        Label3.TabIndex = 7
        Label3.Text = "Example:   01.  Artist Name  - Song Title.flac"
        ' 
        ' chkReTagToVariousArtists
        ' 
        chkReTagToVariousArtists.Location = New Point(25, 45)
        chkReTagToVariousArtists.Name = "chkReTagToVariousArtists"
        chkReTagToVariousArtists.Properties.Caption = " Re-Tag  Album Artist to 'Various Artists'"
        chkReTagToVariousArtists.Size = New Size(223, 19)
        chkReTagToVariousArtists.TabIndex = 6
        ' 
        ' chkReTagSongTitle
        ' 
        chkReTagSongTitle.Location = New Point(25, 68)
        chkReTagSongTitle.Name = "chkReTagSongTitle"
        chkReTagSongTitle.Properties.Caption = " Re-Tag  Song Title to Include Artist Name"
        chkReTagSongTitle.Size = New Size(241, 19)
        chkReTagSongTitle.TabIndex = 5
        ' 
        ' chkRenameFilesAfterCopy
        ' 
        chkRenameFilesAfterCopy.Location = New Point(25, 184)
        chkRenameFilesAfterCopy.Name = "chkRenameFilesAfterCopy"
        chkRenameFilesAfterCopy.Properties.Caption = " Rename Files to Include Artist Name"
        chkRenameFilesAfterCopy.Size = New Size(197, 19)
        chkRenameFilesAfterCopy.TabIndex = 4
        ' 
        ' frmPlaylistPreferences
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(372, 467)
        Controls.Add(GroupBox2)
        Controls.Add(chkGetFilePlayTime)
        Controls.Add(btnSave)
        Controls.Add(btnCancel)
        Controls.Add(GroupBox1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmPlaylistPreferences.IconOptions.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmPlaylistPreferences"
        StartPosition = FormStartPosition.CenterParent
        Text = "Playlist Preferences"
        CType(GroupBox1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(chkRemoveDrive.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboAboluteOrRelative.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseForwardSlashes.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkGetFilePlayTime.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupBox2, ComponentModel.ISupportInitialize).EndInit()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(chkReTagAlbumName.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkReTagTrackNo.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkReNumberFiles.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkReTagToVariousArtists.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkReTagSongTitle.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkRenameFilesAfterCopy.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents GroupBox1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblExample As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkRemoveDrive As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboAboluteOrRelative As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkUseForwardSlashes As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkGetFilePlayTime As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupBox2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkReTagToVariousArtists As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkReTagSongTitle As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRenameFilesAfterCopy As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkReTagAlbumName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Label5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkReTagTrackNo As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkReNumberFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
