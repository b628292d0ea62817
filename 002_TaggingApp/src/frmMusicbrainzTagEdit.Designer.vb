<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMusicbrainzTagEdit
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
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
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMusicbrainzTagEdit))
        btnExit = New DevExpress.XtraEditors.SimpleButton()
        btnSave = New DevExpress.XtraEditors.SimpleButton()
        LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        txtAlbumTitle = New DevExpress.XtraEditors.TextEdit()
        txtYear = New DevExpress.XtraEditors.TextEdit()
        txtGenre = New DevExpress.XtraEditors.TextEdit()
        txtMBAlbumArtistID = New DevExpress.XtraEditors.TextEdit()
        txtMBReleaseID = New DevExpress.XtraEditors.TextEdit()
        txtMBRealeaseGroupID = New DevExpress.XtraEditors.TextEdit()
        txtDiscSubTitle = New DevExpress.XtraEditors.TextEdit()
        LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        txtSongTitle = New DevExpress.XtraEditors.TextEdit()
        lblSongTitle = New DevExpress.XtraEditors.LabelControl()
        txtArtist = New DevExpress.XtraEditors.ButtonEdit()
        CType(txtAlbumTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtGenre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtMBAlbumArtistID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtMBReleaseID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtMBRealeaseGroupID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDiscSubTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtSongTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(txtArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnExit
        ' 
        btnExit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnExit.Location = New Drawing.Point(352, 282)
        btnExit.Name = "btnExit"
        btnExit.Size = New Drawing.Size(76, 23)
        btnExit.TabIndex = 34
        btnExit.Text = "Exit"
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Drawing.Point(270, 282)
        btnSave.Name = "btnSave"
        btnSave.Size = New Drawing.Size(76, 23)
        btnSave.TabIndex = 33
        btnSave.Text = "Save"
        ' 
        ' LabelControl10
        ' 
        LabelControl10.Appearance.Options.UseTextOptions = True
        LabelControl10.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl10.Location = New Drawing.Point(184, 96)
        LabelControl10.Name = "LabelControl10"
        LabelControl10.Size = New Drawing.Size(33, 13)
        LabelControl10.TabIndex = 38
        LabelControl10.Text = "Genre:"
        ' 
        ' LabelControl9
        ' 
        LabelControl9.Appearance.Options.UseTextOptions = True
        LabelControl9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl9.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        LabelControl9.Location = New Drawing.Point(40, 96)
        LabelControl9.Name = "LabelControl9"
        LabelControl9.Size = New Drawing.Size(62, 13)
        LabelControl9.TabIndex = 37
        LabelControl9.Text = "Year:"
        ' 
        ' LabelControl7
        ' 
        LabelControl7.Appearance.Options.UseTextOptions = True
        LabelControl7.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl7.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        LabelControl7.Location = New Drawing.Point(22, 70)
        LabelControl7.Name = "LabelControl7"
        LabelControl7.Size = New Drawing.Size(81, 13)
        LabelControl7.TabIndex = 36
        LabelControl7.Text = "Album Title:"
        ' 
        ' LabelControl6
        ' 
        LabelControl6.Appearance.Options.UseTextOptions = True
        LabelControl6.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl6.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        LabelControl6.Location = New Drawing.Point(40, 18)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Drawing.Size(62, 13)
        LabelControl6.TabIndex = 35
        LabelControl6.Text = "Artist:"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Appearance.Options.UseTextOptions = True
        LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        LabelControl1.Location = New Drawing.Point(112, 156)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Drawing.Size(85, 13)
        LabelControl1.TabIndex = 39
        LabelControl1.Text = "Musicbrainz Tags:"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Appearance.Options.UseTextOptions = True
        LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl2.Location = New Drawing.Point(32, 178)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Drawing.Size(74, 13)
        LabelControl2.TabIndex = 40
        LabelControl2.Text = "AlbumArtisttID:"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Appearance.Options.UseTextOptions = True
        LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl3.Location = New Drawing.Point(49, 205)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Drawing.Size(53, 13)
        LabelControl3.TabIndex = 41
        LabelControl3.Text = "ReleaseID:"
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Appearance.Options.UseTextOptions = True
        LabelControl4.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl4.Location = New Drawing.Point(20, 231)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Drawing.Size(82, 13)
        LabelControl4.TabIndex = 42
        LabelControl4.Text = "ReleaseGroupID:"
        ' 
        ' txtAlbumTitle
        ' 
        txtAlbumTitle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtAlbumTitle.Location = New Drawing.Point(109, 66)
        txtAlbumTitle.Margin = New Padding(3, 2, 3, 2)
        txtAlbumTitle.Name = "txtAlbumTitle"
        txtAlbumTitle.Size = New Drawing.Size(319, 22)
        txtAlbumTitle.TabIndex = 44
        ' 
        ' txtYear
        ' 
        txtYear.Location = New Drawing.Point(108, 92)
        txtYear.Margin = New Padding(3, 2, 3, 2)
        txtYear.Name = "txtYear"
        txtYear.Size = New Drawing.Size(52, 22)
        txtYear.TabIndex = 45
        ' 
        ' txtGenre
        ' 
        txtGenre.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtGenre.Location = New Drawing.Point(221, 92)
        txtGenre.Margin = New Padding(3, 2, 3, 2)
        txtGenre.Name = "txtGenre"
        txtGenre.Size = New Drawing.Size(207, 22)
        txtGenre.TabIndex = 46
        ' 
        ' txtMBAlbumArtistID
        ' 
        txtMBAlbumArtistID.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtMBAlbumArtistID.Location = New Drawing.Point(109, 174)
        txtMBAlbumArtistID.Margin = New Padding(3, 2, 3, 2)
        txtMBAlbumArtistID.Name = "txtMBAlbumArtistID"
        txtMBAlbumArtistID.Size = New Drawing.Size(319, 22)
        txtMBAlbumArtistID.TabIndex = 47
        ' 
        ' txtMBReleaseID
        ' 
        txtMBReleaseID.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtMBReleaseID.Location = New Drawing.Point(108, 201)
        txtMBReleaseID.Margin = New Padding(3, 2, 3, 2)
        txtMBReleaseID.Name = "txtMBReleaseID"
        txtMBReleaseID.Size = New Drawing.Size(319, 22)
        txtMBReleaseID.TabIndex = 48
        ' 
        ' txtMBRealeaseGroupID
        ' 
        txtMBRealeaseGroupID.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtMBRealeaseGroupID.Location = New Drawing.Point(108, 227)
        txtMBRealeaseGroupID.Margin = New Padding(3, 2, 3, 2)
        txtMBRealeaseGroupID.Name = "txtMBRealeaseGroupID"
        txtMBRealeaseGroupID.Size = New Drawing.Size(319, 22)
        txtMBRealeaseGroupID.TabIndex = 49
        ' 
        ' txtDiscSubTitle
        ' 
        txtDiscSubTitle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtDiscSubTitle.Location = New Drawing.Point(108, 118)
        txtDiscSubTitle.Margin = New Padding(3, 2, 3, 2)
        txtDiscSubTitle.Name = "txtDiscSubTitle"
        txtDiscSubTitle.Size = New Drawing.Size(320, 22)
        txtDiscSubTitle.TabIndex = 51
        ' 
        ' LabelControl5
        ' 
        LabelControl5.Appearance.Options.UseTextOptions = True
        LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        LabelControl5.Location = New Drawing.Point(20, 122)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Drawing.Size(82, 13)
        LabelControl5.TabIndex = 50
        LabelControl5.Text = "DiscSubTitle:"
        ' 
        ' txtSongTitle
        ' 
        txtSongTitle.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtSongTitle.Location = New Drawing.Point(108, 40)
        txtSongTitle.Margin = New Padding(3, 2, 3, 2)
        txtSongTitle.Name = "txtSongTitle"
        txtSongTitle.Size = New Drawing.Size(320, 22)
        txtSongTitle.TabIndex = 53
        ' 
        ' lblSongTitle
        ' 
        lblSongTitle.Appearance.Options.UseTextOptions = True
        lblSongTitle.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        lblSongTitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        lblSongTitle.Location = New Drawing.Point(40, 44)
        lblSongTitle.Name = "lblSongTitle"
        lblSongTitle.Size = New Drawing.Size(62, 13)
        lblSongTitle.TabIndex = 52
        lblSongTitle.Text = "Song Title:"
        ' 
        ' txtArtist
        ' 
        txtArtist.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtArtist.Location = New Drawing.Point(108, 13)
        txtArtist.Name = "txtArtist"
        txtArtist.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "Go to MusicBrainz Website", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        txtArtist.Size = New Drawing.Size(320, 22)
        txtArtist.TabIndex = 103
        ' 
        ' frmMusicbrainzTagEdit
        ' 
        AcceptButton = btnSave
        AutoScaleDimensions = New Drawing.SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = btnExit
        ClientSize = New Drawing.Size(438, 317)
        Controls.Add(txtArtist)
        Controls.Add(txtSongTitle)
        Controls.Add(lblSongTitle)
        Controls.Add(txtDiscSubTitle)
        Controls.Add(LabelControl5)
        Controls.Add(txtMBRealeaseGroupID)
        Controls.Add(txtMBReleaseID)
        Controls.Add(txtMBAlbumArtistID)
        Controls.Add(txtGenre)
        Controls.Add(txtYear)
        Controls.Add(txtAlbumTitle)
        Controls.Add(LabelControl4)
        Controls.Add(LabelControl3)
        Controls.Add(LabelControl2)
        Controls.Add(LabelControl1)
        Controls.Add(LabelControl10)
        Controls.Add(LabelControl9)
        Controls.Add(LabelControl7)
        Controls.Add(LabelControl6)
        Controls.Add(btnExit)
        Controls.Add(btnSave)
        IconOptions.Image = CType(resources.GetObject("frmMusicbrainzTagEdit.IconOptions.Image"), Drawing.Image)
        Margin = New Padding(3, 2, 3, 2)
        MaximizeBox = False
        MinimumSize = New Drawing.Size(440, 327)
        Name = "frmMusicbrainzTagEdit"
        StartPosition = FormStartPosition.CenterParent
        Text = "Edit Chaptered Media File Tags"
        CType(txtAlbumTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtGenre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtMBAlbumArtistID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtMBReleaseID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtMBRealeaseGroupID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtDiscSubTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtSongTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(txtArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents btnExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtAlbumTitle As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtYear As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtGenre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtMBAlbumArtistID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtMBReleaseID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtMBRealeaseGroupID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDiscSubTitle As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSongTitle As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblSongTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtArtist As DevExpress.XtraEditors.ButtonEdit
End Class
