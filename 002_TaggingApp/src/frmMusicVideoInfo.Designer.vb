<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMusicVideoInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMusicVideoInfo))
        Label4 = New DevExpress.XtraEditors.LabelControl()
        LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        btnGenre = New DevExpress.XtraEditors.SimpleButton()
        txtYear = New DevExpress.XtraEditors.TextEdit()
        txtGenre = New DevExpress.XtraEditors.TextEdit()
        txtConcertName = New DevExpress.XtraEditors.TextEdit()
        txtArtist = New DevExpress.XtraEditors.TextEdit()
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnCopyTracks = New DevExpress.XtraEditors.SimpleButton()
        lblCurrentFolder = New DevExpress.XtraEditors.LabelControl()
        btnCancel = New DevExpress.XtraEditors.SimpleButton()
        btnScrape = New DevExpress.XtraEditors.SimpleButton()
        CType(txtYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtGenre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtConcertName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Label4
        ' 
        Label4.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        Label4.Location = New Point(67, 112)
        Label4.Name = "Label4"
        Label4.Size = New Size(33, 13)
        Label4.TabIndex = 50
        Label4.Text = "Genre:"
        ' 
        ' LabelControl5
        ' 
        LabelControl5.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        LabelControl5.Location = New Point(28, 60)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Size(72, 13)
        LabelControl5.TabIndex = 52
        LabelControl5.Text = "Concert Name:"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        LabelControl3.Location = New Point(74, 86)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(26, 13)
        LabelControl3.TabIndex = 49
        LabelControl3.Text = "Year:"
        ' 
        ' LabelControl6
        ' 
        LabelControl6.LineLocation = DevExpress.XtraEditors.LineLocation.Right
        LabelControl6.Location = New Point(68, 34)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Size(30, 13)
        LabelControl6.TabIndex = 51
        LabelControl6.Text = "Artist:"
        ' 
        ' btnGenre
        ' 
        btnGenre.Location = New Point(294, 109)
        btnGenre.Name = "btnGenre"
        btnGenre.Size = New Size(66, 20)
        btnGenre.TabIndex = 55
        btnGenre.Text = "Genre"
        ' 
        ' txtYear
        ' 
        txtYear.Location = New Point(106, 83)
        txtYear.Name = "txtYear"
        txtYear.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtYear.Properties.Appearance.Options.UseFont = True
        txtYear.Properties.Mask.BeepOnError = True
        txtYear.Properties.Mask.EditMask = "####"
        txtYear.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        txtYear.Size = New Size(57, 20)
        txtYear.TabIndex = 53
        ' 
        ' txtGenre
        ' 
        txtGenre.Location = New Point(106, 109)
        txtGenre.Name = "txtGenre"
        txtGenre.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtGenre.Properties.Appearance.Options.UseFont = True
        txtGenre.Size = New Size(181, 20)
        txtGenre.TabIndex = 54
        ' 
        ' txtConcertName
        ' 
        txtConcertName.Location = New Point(106, 57)
        txtConcertName.Name = "txtConcertName"
        txtConcertName.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtConcertName.Properties.Appearance.Options.UseFont = True
        txtConcertName.Size = New Size(355, 20)
        txtConcertName.TabIndex = 56
        ' 
        ' txtArtist
        ' 
        txtArtist.Location = New Point(106, 31)
        txtArtist.Name = "txtArtist"
        txtArtist.Properties.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtArtist.Properties.Appearance.Options.UseFont = True
        txtArtist.Size = New Size(355, 20)
        txtArtist.TabIndex = 57
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.DialogResult = DialogResult.Cancel
        btnClose.Location = New Point(382, 150)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(79, 23)
        btnClose.TabIndex = 59
        btnClose.Text = "Close"
        ' 
        ' btnCopyTracks
        ' 
        btnCopyTracks.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCopyTracks.Location = New Point(297, 150)
        btnCopyTracks.Name = "btnCopyTracks"
        btnCopyTracks.Size = New Size(79, 23)
        btnCopyTracks.TabIndex = 58
        btnCopyTracks.Text = "Save"
        ' 
        ' lblCurrentFolder
        ' 
        lblCurrentFolder.Location = New Point(28, 7)
        lblCurrentFolder.Name = "lblCurrentFolder"
        lblCurrentFolder.Size = New Size(70, 13)
        lblCurrentFolder.TabIndex = 60
        lblCurrentFolder.Text = "Current Folder"
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(106, 150)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(109, 23)
        btnCancel.TabIndex = 61
        btnCancel.Text = "Cancel Processing"
        btnCancel.Visible = False
        ' 
        ' btnScrape
        ' 
        btnScrape.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnScrape.Enabled = False
        btnScrape.Location = New Point(382, 2)
        btnScrape.Name = "btnScrape"
        btnScrape.Size = New Size(79, 23)
        btnScrape.TabIndex = 63
        btnScrape.Text = "Scrape"
        btnScrape.Visible = False
        ' 
        ' frmMusicVideoInfo
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(486, 185)
        ControlBox = False
        Controls.Add(btnScrape)
        Controls.Add(btnCancel)
        Controls.Add(lblCurrentFolder)
        Controls.Add(btnClose)
        Controls.Add(btnCopyTracks)
        Controls.Add(txtArtist)
        Controls.Add(txtConcertName)
        Controls.Add(btnGenre)
        Controls.Add(txtYear)
        Controls.Add(txtGenre)
        Controls.Add(Label4)
        Controls.Add(LabelControl5)
        Controls.Add(LabelControl3)
        Controls.Add(LabelControl6)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmMusicVideoInfo.IconOptions.Icon"), Icon)
        MaximumSize = New Size(488, 223)
        MinimumSize = New Size(488, 217)
        Name = "frmMusicVideoInfo"
        SizeGripStyle = SizeGripStyle.Hide
        StartPosition = FormStartPosition.CenterParent
        Text = "Music Video / Concert Naming (Used in Kodi NFO files & JRiver XML files)"
        CType(txtYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtGenre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtConcertName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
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
    Friend WithEvents btnCopyTracks As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblCurrentFolder As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnScrape As DevExpress.XtraEditors.SimpleButton
End Class
