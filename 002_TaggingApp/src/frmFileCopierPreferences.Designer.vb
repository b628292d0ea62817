<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFileCopierPreferences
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
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.txtCSVExportFolder = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.lblCSVExport = New DevExpress.XtraEditors.LabelControl()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCopyMetadataFilesOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCopyOnlyMediaFiles = New DevExpress.XtraEditors.CheckEdit()
        Me.chkExcludeExtrafanart = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.txtCSVExportFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCopyMetadataFilesOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCopyOnlyMediaFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkExcludeExtrafanart.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(421, 206)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(502, 206)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'txtCSVExportFolder
        '
        Me.txtCSVExportFolder.Location = New System.Drawing.Point(123, 23)
        Me.txtCSVExportFolder.Name = "txtCSVExportFolder"
        Me.txtCSVExportFolder.Size = New System.Drawing.Size(376, 20)
        Me.txtCSVExportFolder.TabIndex = 24
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(505, 21)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 26
        Me.btnBrowse.Text = "Browse"
        '
        'lblCSVExport
        '
        Me.lblCSVExport.Location = New System.Drawing.Point(12, 26)
        Me.lblCSVExport.Name = "lblCSVExport"
        Me.lblCSVExport.Size = New System.Drawing.Size(105, 13)
        Me.lblCSVExport.TabIndex = 25
        Me.lblCSVExport.Text = "Report Export Folder:"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Controls.Add(Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc)
        Me.GroupControl1.Controls.Add(Me.chkCopyMetadataFilesOnly)
        Me.GroupControl1.Controls.Add(Me.chkCopyOnlyMediaFiles)
        Me.GroupControl1.Controls.Add(Me.chkExcludeExtrafanart)
        Me.GroupControl1.Location = New System.Drawing.Point(13, 58)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(564, 138)
        Me.GroupControl1.TabIndex = 27
        Me.GroupControl1.Text = "Copying:  Exclude Folder/Files Options:"
        '
        'chkCopyArtistMetadataOnlyNoAlbumArtsEtc
        '
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Location = New System.Drawing.Point(14, 108)
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Name = "chkCopyArtistMetadataOnlyNoAlbumArtsEtc"
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Properties.Caption = "Copy Artist Metadata Only (ignore Album atrt etc)"
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Size = New System.Drawing.Size(263, 18)
        Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.TabIndex = 3
        '
        'chkCopyMetadataFilesOnly
        '
        Me.chkCopyMetadataFilesOnly.Location = New System.Drawing.Point(14, 58)
        Me.chkCopyMetadataFilesOnly.Name = "chkCopyMetadataFilesOnly"
        Me.chkCopyMetadataFilesOnly.Properties.Caption = "Copy Metadata Files only (Exclude Media files)"
        Me.chkCopyMetadataFilesOnly.Size = New System.Drawing.Size(263, 18)
        Me.chkCopyMetadataFilesOnly.TabIndex = 2
        '
        'chkCopyOnlyMediaFiles
        '
        Me.chkCopyOnlyMediaFiles.Location = New System.Drawing.Point(14, 33)
        Me.chkCopyOnlyMediaFiles.Name = "chkCopyOnlyMediaFiles"
        Me.chkCopyOnlyMediaFiles.Properties.Caption = "Copy Media Files only (Exclude Images && NFO files etc)"
        Me.chkCopyOnlyMediaFiles.Size = New System.Drawing.Size(263, 18)
        Me.chkCopyOnlyMediaFiles.TabIndex = 1
        '
        'chkExcludeExtrafanart
        '
        Me.chkExcludeExtrafanart.Location = New System.Drawing.Point(14, 83)
        Me.chkExcludeExtrafanart.Name = "chkExcludeExtrafanart"
        Me.chkExcludeExtrafanart.Properties.Caption = "Exclude 'Extrafanart' folder"
        Me.chkExcludeExtrafanart.Size = New System.Drawing.Size(172, 18)
        Me.chkExcludeExtrafanart.TabIndex = 0
        '
        'frmFileCopierPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 241)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.txtCSVExportFolder)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lblCSVExport)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimumSize = New System.Drawing.Size(591, 266)
        Me.Name = "frmFileCopierPreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        CType(Me.txtCSVExportFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCopyMetadataFilesOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCopyOnlyMediaFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkExcludeExtrafanart.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Private WithEvents txtCSVExportFolder As DevExpress.XtraEditors.TextEdit
    Private WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Private WithEvents lblCSVExport As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkExcludeExtrafanart As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCopyOnlyMediaFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCopyMetadataFilesOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCopyArtistMetadataOnlyNoAlbumArtsEtc As DevExpress.XtraEditors.CheckEdit
End Class
