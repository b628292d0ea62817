<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMusicCUEInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMusicCUEInfo))
        Me.Label4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.btnGenre = New DevExpress.XtraEditors.SimpleButton()
        Me.txtYear = New DevExpress.XtraEditors.TextEdit()
        Me.txtGenre = New DevExpress.XtraEditors.TextEdit()
        Me.txtConcertName = New DevExpress.XtraEditors.TextEdit()
        Me.txtArtist = New DevExpress.XtraEditors.TextEdit()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.lblCurrentFolder = New DevExpress.XtraEditors.LabelControl()
        Me.chkCreateMKAwithNoChapters = New DevExpress.XtraEditors.CheckEdit()
        Me.chkRemoveVideoStreamAndSaveAsMKV = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtOutputFileName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.txtYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtConcertName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateMKAwithNoChapters.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRemoveVideoStreamAndSaveAsMKV.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOutputFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.Label4.Location = New System.Drawing.Point(75, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Genre:"
        '
        'LabelControl5
        '
        Me.LabelControl5.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.LabelControl5.Location = New System.Drawing.Point(36, 61)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(63, 13)
        Me.LabelControl5.TabIndex = 52
        Me.LabelControl5.Text = "Album Name:"
        '
        'LabelControl3
        '
        Me.LabelControl3.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.LabelControl3.Location = New System.Drawing.Point(82, 88)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(26, 13)
        Me.LabelControl3.TabIndex = 49
        Me.LabelControl3.Text = "Year:"
        '
        'LabelControl6
        '
        Me.LabelControl6.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.LabelControl6.Location = New System.Drawing.Point(76, 34)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl6.TabIndex = 51
        Me.LabelControl6.Text = "Artist:"
        '
        'btnGenre
        '
        Me.btnGenre.Location = New System.Drawing.Point(301, 113)
        Me.btnGenre.Name = "btnGenre"
        Me.btnGenre.Size = New System.Drawing.Size(66, 20)
        Me.btnGenre.TabIndex = 55
        Me.btnGenre.Text = "Genre"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(114, 85)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYear.Properties.Appearance.Options.UseFont = True
        Me.txtYear.Properties.Mask.BeepOnError = True
        Me.txtYear.Properties.Mask.EditMask = "####"
        Me.txtYear.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.txtYear.Size = New System.Drawing.Size(57, 22)
        Me.txtYear.TabIndex = 53
        '
        'txtGenre
        '
        Me.txtGenre.Location = New System.Drawing.Point(114, 112)
        Me.txtGenre.Name = "txtGenre"
        Me.txtGenre.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGenre.Properties.Appearance.Options.UseFont = True
        Me.txtGenre.Size = New System.Drawing.Size(181, 22)
        Me.txtGenre.TabIndex = 54
        '
        'txtConcertName
        '
        Me.txtConcertName.Location = New System.Drawing.Point(114, 58)
        Me.txtConcertName.Name = "txtConcertName"
        Me.txtConcertName.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConcertName.Properties.Appearance.Options.UseFont = True
        Me.txtConcertName.Size = New System.Drawing.Size(355, 22)
        Me.txtConcertName.TabIndex = 56
        '
        'txtArtist
        '
        Me.txtArtist.Location = New System.Drawing.Point(114, 31)
        Me.txtArtist.Name = "txtArtist"
        Me.txtArtist.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtArtist.Properties.Appearance.Options.UseFont = True
        Me.txtArtist.Size = New System.Drawing.Size(355, 22)
        Me.txtArtist.TabIndex = 57
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(447, 237)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(79, 23)
        Me.btnClose.TabIndex = 59
        Me.btnClose.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(362, 237)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(79, 23)
        Me.btnSave.TabIndex = 58
        Me.btnSave.Text = "Save"
        '
        'lblCurrentFolder
        '
        Me.lblCurrentFolder.Location = New System.Drawing.Point(20, 3)
        Me.lblCurrentFolder.Name = "lblCurrentFolder"
        Me.lblCurrentFolder.Size = New System.Drawing.Size(70, 13)
        Me.lblCurrentFolder.TabIndex = 60
        Me.lblCurrentFolder.Text = "Current Folder"
        '
        'chkCreateMKAwithNoChapters
        '
        Me.chkCreateMKAwithNoChapters.Location = New System.Drawing.Point(114, 172)
        Me.chkCreateMKAwithNoChapters.Name = "chkCreateMKAwithNoChapters"
        Me.chkCreateMKAwithNoChapters.Properties.Caption = "Create Chapterless mka file (for Kodi music libray CUE import)"
        Me.chkCreateMKAwithNoChapters.Size = New System.Drawing.Size(412, 20)
        Me.chkCreateMKAwithNoChapters.TabIndex = 61
        Me.chkCreateMKAwithNoChapters.ToolTip = "Kodi 21 will only import chapterless MKA files from a cue file"
        '
        'chkRemoveVideoStreamAndSaveAsMKV
        '
        Me.chkRemoveVideoStreamAndSaveAsMKV.Location = New System.Drawing.Point(114, 198)
        Me.chkRemoveVideoStreamAndSaveAsMKV.Name = "chkRemoveVideoStreamAndSaveAsMKV"
        Me.chkRemoveVideoStreamAndSaveAsMKV.Properties.Caption = "Remove Video Stream and save as .mkv (for Kodi music libray CUE import)"
        Me.chkRemoveVideoStreamAndSaveAsMKV.Size = New System.Drawing.Size(412, 20)
        Me.chkRemoveVideoStreamAndSaveAsMKV.TabIndex = 62
        Me.chkRemoveVideoStreamAndSaveAsMKV.ToolTip = "Kodi will import Matroska files with .mkv extension with chapters from a cue file"
        '
        'LabelControl1
        '
        Me.LabelControl1.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.LabelControl1.Location = New System.Drawing.Point(21, 144)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl1.TabIndex = 63
        Me.LabelControl1.Text = "Output File Name:"
        '
        'txtOutputFileName
        '
        Me.txtOutputFileName.Location = New System.Drawing.Point(114, 139)
        Me.txtOutputFileName.Name = "txtOutputFileName"
        Me.txtOutputFileName.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutputFileName.Properties.Appearance.Options.UseFont = True
        Me.txtOutputFileName.Size = New System.Drawing.Size(412, 22)
        Me.txtOutputFileName.TabIndex = 64
        '
        'LabelControl2
        '
        Me.LabelControl2.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Me.LabelControl2.Location = New System.Drawing.Point(21, 143)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl2.TabIndex = 63
        Me.LabelControl2.Text = "Output File Name:"
        '
        'frmMusicCUEInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 270)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtOutputFileName)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.chkRemoveVideoStreamAndSaveAsMKV)
        Me.Controls.Add(Me.chkCreateMKAwithNoChapters)
        Me.Controls.Add(Me.lblCurrentFolder)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtArtist)
        Me.Controls.Add(Me.txtConcertName)
        Me.Controls.Add(Me.btnGenre)
        Me.Controls.Add(Me.txtYear)
        Me.Controls.Add(Me.txtGenre)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmMusicCUEInfo.IconOptions.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(540, 300)
        Me.MinimumSize = New System.Drawing.Size(500, 300)
        Me.Name = "frmMusicCUEInfo"
        Me.RightToLeftLayout = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CUE Naming"
        CType(Me.txtYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtConcertName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateMKAwithNoChapters.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRemoveVideoStreamAndSaveAsMKV.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOutputFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnGenre As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtYear As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtGenre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtConcertName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtArtist As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblCurrentFolder As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkCreateMKAwithNoChapters As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemoveVideoStreamAndSaveAsMKV As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtOutputFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
End Class
