<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConvertMKVtoFLACPrefs
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConvertMKVtoFLACPrefs))
        Me.cboFLACCompression = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.chkJRiverXMLFiles = New DevExpress.XtraEditors.CheckEdit()
        Me.chkShowFirstGenreOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUseFirstReleaseYear = New DevExpress.XtraEditors.CheckEdit()
        Me.chkTagMKVfiles = New DevExpress.XtraEditors.CheckEdit()
        Me.chkUse16bitDDplus = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.cboFLACCompression.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkJRiverXMLFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowFirstGenreOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUseFirstReleaseYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTagMKVfiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUse16bitDDplus.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboFLACCompression
        '
        Me.cboFLACCompression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFLACCompression.Location = New System.Drawing.Point(160, 15)
        Me.cboFLACCompression.Name = "cboFLACCompression"
        Me.cboFLACCompression.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboFLACCompression.Properties.DropDownRows = 8
        Me.cboFLACCompression.Properties.Items.AddRange(New Object() {"Level 0", "Level 1", "Level 2", "Level 3", "Level 4", "Level 5 (Default)", "Level 6", "Level 7", "Level 8"})
        Me.cboFLACCompression.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboFLACCompression.Size = New System.Drawing.Size(128, 22)
        Me.cboFLACCompression.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(33, 19)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(121, 13)
        Me.LabelControl1.TabIndex = 76
        Me.LabelControl1.Text = "FLAC Compression Level:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(236, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(155, 179)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 24)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save"
        '
        'chkJRiverXMLFiles
        '
        Me.chkJRiverXMLFiles.Location = New System.Drawing.Point(33, 66)
        Me.chkJRiverXMLFiles.Name = "chkJRiverXMLFiles"
        Me.chkJRiverXMLFiles.Properties.Caption = "Create/Update JRiver XML tagging files for MKVs"
        Me.chkJRiverXMLFiles.Size = New System.Drawing.Size(271, 20)
        Me.chkJRiverXMLFiles.TabIndex = 3
        '
        'chkShowFirstGenreOnly
        '
        Me.chkShowFirstGenreOnly.Location = New System.Drawing.Point(33, 140)
        Me.chkShowFirstGenreOnly.Name = "chkShowFirstGenreOnly"
        Me.chkShowFirstGenreOnly.Properties.Caption = "Show First MusicBrainz Genre Only"
        Me.chkShowFirstGenreOnly.Size = New System.Drawing.Size(215, 20)
        Me.chkShowFirstGenreOnly.TabIndex = 6
        '
        'chkUseFirstReleaseYear
        '
        Me.chkUseFirstReleaseYear.Location = New System.Drawing.Point(33, 114)
        Me.chkUseFirstReleaseYear.Name = "chkUseFirstReleaseYear"
        Me.chkUseFirstReleaseYear.Properties.Caption = "Use MusicBrainz First Release Year"
        Me.chkUseFirstReleaseYear.Size = New System.Drawing.Size(235, 20)
        Me.chkUseFirstReleaseYear.TabIndex = 5
        '
        'chkTagMKVfiles
        '
        Me.chkTagMKVfiles.Location = New System.Drawing.Point(33, 90)
        Me.chkTagMKVfiles.Name = "chkTagMKVfiles"
        Me.chkTagMKVfiles.Properties.Caption = "Tag MKV files"
        Me.chkTagMKVfiles.Size = New System.Drawing.Size(112, 20)
        Me.chkTagMKVfiles.TabIndex = 4
        '
        'chkUse16bitDDplus
        '
        Me.chkUse16bitDDplus.Location = New System.Drawing.Point(33, 42)
        Me.chkUse16bitDDplus.Name = "chkUse16bitDDplus"
        Me.chkUse16bitDDplus.Properties.Caption = "Use 16 bit for Dolby Digital Plus to FLAC/WAV"
        Me.chkUse16bitDDplus.Size = New System.Drawing.Size(259, 20)
        Me.chkUse16bitDDplus.TabIndex = 2
        '
        'frmConvertMKVtoFLACPrefs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 215)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkUse16bitDDplus)
        Me.Controls.Add(Me.chkTagMKVfiles)
        Me.Controls.Add(Me.chkUseFirstReleaseYear)
        Me.Controls.Add(Me.chkShowFirstGenreOnly)
        Me.Controls.Add(Me.chkJRiverXMLFiles)
        Me.Controls.Add(Me.cboFLACCompression)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmConvertMKVtoFLACPrefs.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConvertMKVtoFLACPrefs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        CType(Me.cboFLACCompression.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkJRiverXMLFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowFirstGenreOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUseFirstReleaseYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTagMKVfiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUse16bitDDplus.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboFLACCompression As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkJRiverXMLFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkShowFirstGenreOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUseFirstReleaseYear As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkTagMKVfiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkUse16bitDDplus As DevExpress.XtraEditors.CheckEdit
End Class
