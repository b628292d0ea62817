Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMusicBrainzTagging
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
        Dim TemplateBase1 As DevExpress.XtraEditors.TableLayout.ItemTemplateBase = New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TableColumnDefinition1 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition2 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition3 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TemplatedItemElement1 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement2 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement3 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement4 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement5 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition1 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim TemplateBase2 As DevExpress.XtraEditors.TableLayout.ItemTemplateBase = New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TableColumnDefinition4 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition5 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TemplatedItemElement6 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement7 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition2 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMusicBrainzTagging))
        Me.lbxReleases = New DevExpress.XtraEditors.ListBoxControl()
        Me.gpctrlAlbumInfo = New DevExpress.XtraEditors.GroupControl()
        Me.lblMBZ = New DevExpress.XtraEditors.LabelControl()
        Me.txtMBZReleaseGroupID = New DevExpress.XtraEditors.ButtonEdit()
        Me.lblNoOfTracks = New DevExpress.XtraEditors.LabelControl()
        Me.lblTracks = New DevExpress.XtraEditors.LabelControl()
        Me.lblDiscs = New DevExpress.XtraEditors.LabelControl()
        Me.lbxDiscs = New DevExpress.XtraEditors.ListBoxControl()
        Me.btnCopyTracksToEdit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnGenre = New DevExpress.XtraEditors.SimpleButton()
        Me.txtYear = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lbxTracks = New DevExpress.XtraEditors.ListBoxControl()
        Me.txtGenre = New DevExpress.XtraEditors.TextEdit()
        Me.Label4 = New DevExpress.XtraEditors.LabelControl()
        Me.chkShowFirstGenreOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.btnShowHideArtwork = New DevExpress.XtraEditors.SimpleButton()
        Me.TextAlbum = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.btnFind = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.btnCopyTracks = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.cboAlbumArtist = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.GalleryControl1 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        Me.GalleryControlClient1 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFanarttv = New DevExpress.XtraEditors.LabelControl()
        Me.lblFanarttv2 = New DevExpress.XtraEditors.LabelControl()
        Me.hyperlinklanarttv = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.chkUseFirstReleaseYear = New DevExpress.XtraEditors.CheckEdit()
        Me.txtArtist = New DevExpress.XtraEditors.ButtonEdit()
        Me.cboReleaseFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.lbxReleases, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gpctrlAlbumInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpctrlAlbumInfo.SuspendLayout()
        CType(Me.txtMBZReleaseGroupID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbxDiscs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbxTracks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowFirstGenreOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextAlbum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GalleryControl1.SuspendLayout()
        CType(Me.chkUseFirstReleaseYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboReleaseFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbxReleases
        '
        Me.lbxReleases.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.lbxReleases.Appearance.Options.UseFont = True
        Me.lbxReleases.Enabled = False
        Me.lbxReleases.ItemHeight = 19
        Me.lbxReleases.Location = New System.Drawing.Point(105, 66)
        Me.lbxReleases.Name = "lbxReleases"
        Me.lbxReleases.Size = New System.Drawing.Size(402, 112)
        Me.lbxReleases.SortOrder = System.Windows.Forms.SortOrder.Ascending
        Me.lbxReleases.TabIndex = 0
        TableColumnDefinition1.Length.Value = 190.0R
        TableColumnDefinition2.Length.Value = 60.0R
        TableColumnDefinition3.Length.Value = 143.0R
        TemplateBase1.Columns.Add(TableColumnDefinition1)
        TemplateBase1.Columns.Add(TableColumnDefinition2)
        TemplateBase1.Columns.Add(TableColumnDefinition3)
        TemplatedItemElement1.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TemplatedItemElement1.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement1.FieldName = "ReleaseName"
        TemplatedItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement1.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement1.Text = "ReleaseName"
        TemplatedItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement2.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TemplatedItemElement2.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement2.ColumnIndex = 1
        TemplatedItemElement2.FieldName = "ReleaseDate"
        TemplatedItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement2.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement2.Text = "ReleaseDate"
        TemplatedItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement3.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TemplatedItemElement3.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement3.ColumnIndex = 2
        TemplatedItemElement3.FieldName = "Type"
        TemplatedItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement3.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement3.Text = "Type"
        TemplatedItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement4.ColumnIndex = 2
        TemplatedItemElement4.FieldName = "ReleaseID"
        TemplatedItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement4.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement4.Text = "ReleaseID"
        TemplatedItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement4.TextVisible = False
        TemplatedItemElement5.FieldName = "ReleaseGroupID"
        TemplatedItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement5.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement5.Text = "ReleaseGroupID"
        TemplatedItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement5.TextVisible = False
        TemplateBase1.Elements.Add(TemplatedItemElement1)
        TemplateBase1.Elements.Add(TemplatedItemElement2)
        TemplateBase1.Elements.Add(TemplatedItemElement3)
        TemplateBase1.Elements.Add(TemplatedItemElement4)
        TemplateBase1.Elements.Add(TemplatedItemElement5)
        TemplateBase1.Name = "template1"
        TableRowDefinition1.Length.Value = 15.0R
        TemplateBase1.Rows.Add(TableRowDefinition1)
        Me.lbxReleases.Templates.Add(TemplateBase1)
        '
        'gpctrlAlbumInfo
        '
        Me.gpctrlAlbumInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lblMBZ)
        Me.gpctrlAlbumInfo.Controls.Add(Me.txtMBZReleaseGroupID)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lblNoOfTracks)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lblTracks)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lblDiscs)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lbxDiscs)
        Me.gpctrlAlbumInfo.Controls.Add(Me.btnCopyTracksToEdit)
        Me.gpctrlAlbumInfo.Controls.Add(Me.btnGenre)
        Me.gpctrlAlbumInfo.Controls.Add(Me.txtYear)
        Me.gpctrlAlbumInfo.Controls.Add(Me.LabelControl3)
        Me.gpctrlAlbumInfo.Controls.Add(Me.LabelControl4)
        Me.gpctrlAlbumInfo.Controls.Add(Me.lbxTracks)
        Me.gpctrlAlbumInfo.Controls.Add(Me.txtGenre)
        Me.gpctrlAlbumInfo.Controls.Add(Me.Label4)
        Me.gpctrlAlbumInfo.Enabled = False
        Me.gpctrlAlbumInfo.Location = New System.Drawing.Point(12, 193)
        Me.gpctrlAlbumInfo.Name = "gpctrlAlbumInfo"
        Me.gpctrlAlbumInfo.Size = New System.Drawing.Size(500, 376)
        Me.gpctrlAlbumInfo.TabIndex = 1
        Me.gpctrlAlbumInfo.Text = "Album Information"
        '
        'lblMBZ
        '
        Me.lblMBZ.Location = New System.Drawing.Point(164, 36)
        Me.lblMBZ.Name = "lblMBZ"
        Me.lblMBZ.Size = New System.Drawing.Size(82, 13)
        Me.lblMBZ.TabIndex = 104
        Me.lblMBZ.Text = "ReleaseGroupID:"
        '
        'txtMBZReleaseGroupID
        '
        Me.txtMBZReleaseGroupID.Location = New System.Drawing.Point(252, 32)
        Me.txtMBZReleaseGroupID.Name = "txtMBZReleaseGroupID"
        Me.txtMBZReleaseGroupID.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "Show MusicBrainz IDs", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.txtMBZReleaseGroupID.Size = New System.Drawing.Size(241, 20)
        Me.txtMBZReleaseGroupID.TabIndex = 103
        '
        'lblNoOfTracks
        '
        Me.lblNoOfTracks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoOfTracks.Appearance.Options.UseTextOptions = True
        Me.lblNoOfTracks.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.lblNoOfTracks.Location = New System.Drawing.Point(13, 305)
        Me.lblNoOfTracks.Name = "lblNoOfTracks"
        Me.lblNoOfTracks.Size = New System.Drawing.Size(6, 13)
        Me.lblNoOfTracks.TabIndex = 97
        Me.lblNoOfTracks.Text = "0"
        '
        'lblTracks
        '
        Me.lblTracks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTracks.Appearance.Options.UseTextOptions = True
        Me.lblTracks.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.lblTracks.Location = New System.Drawing.Point(13, 286)
        Me.lblTracks.Name = "lblTracks"
        Me.lblTracks.Size = New System.Drawing.Size(68, 13)
        Me.lblTracks.TabIndex = 96
        Me.lblTracks.Text = "No. of Tracks:"
        '
        'lblDiscs
        '
        Me.lblDiscs.Location = New System.Drawing.Point(8, 119)
        Me.lblDiscs.Name = "lblDiscs"
        Me.lblDiscs.Size = New System.Drawing.Size(24, 13)
        Me.lblDiscs.TabIndex = 91
        Me.lblDiscs.Text = "Discs"
        Me.lblDiscs.Visible = False
        '
        'lbxDiscs
        '
        Me.lbxDiscs.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.lbxDiscs.Appearance.Options.UseFont = True
        Me.lbxDiscs.Location = New System.Drawing.Point(8, 135)
        Me.lbxDiscs.Name = "lbxDiscs"
        Me.lbxDiscs.Size = New System.Drawing.Size(79, 121)
        Me.lbxDiscs.TabIndex = 90
        Me.lbxDiscs.Visible = False
        '
        'btnCopyTracksToEdit
        '
        Me.btnCopyTracksToEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyTracksToEdit.Location = New System.Drawing.Point(93, 348)
        Me.btnCopyTracksToEdit.Name = "btnCopyTracksToEdit"
        Me.btnCopyTracksToEdit.Size = New System.Drawing.Size(108, 23)
        Me.btnCopyTracksToEdit.TabIndex = 58
        Me.btnCopyTracksToEdit.Text = "Edit Track Titles"
        '
        'btnGenre
        '
        Me.btnGenre.Location = New System.Drawing.Point(427, 59)
        Me.btnGenre.Name = "btnGenre"
        Me.btnGenre.Size = New System.Drawing.Size(66, 20)
        Me.btnGenre.TabIndex = 45
        Me.btnGenre.Text = "Genre"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(93, 32)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Properties.Appearance.Options.UseFont = True
        Me.txtYear.Size = New System.Drawing.Size(39, 20)
        Me.txtYear.TabIndex = 3
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(8, 35)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(26, 13)
        Me.LabelControl3.TabIndex = 4
        Me.LabelControl3.Text = "Year:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(8, 87)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl4.TabIndex = 45
        Me.LabelControl4.Text = "Track List:"
        '
        'lbxTracks
        '
        Me.lbxTracks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxTracks.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.lbxTracks.Appearance.Options.UseFont = True
        Me.lbxTracks.ItemAutoHeight = True
        Me.lbxTracks.ItemHeight = 18
        Me.lbxTracks.Location = New System.Drawing.Point(93, 84)
        Me.lbxTracks.Name = "lbxTracks"
        Me.lbxTracks.Size = New System.Drawing.Size(400, 262)
        Me.lbxTracks.TabIndex = 43
        TableColumnDefinition4.Length.Value = 321.0R
        TableColumnDefinition5.Length.Value = 65.0R
        TemplateBase2.Columns.Add(TableColumnDefinition4)
        TemplateBase2.Columns.Add(TableColumnDefinition5)
        TemplatedItemElement6.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!)
        TemplatedItemElement6.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement6.FieldName = "TrackName"
        TemplatedItemElement6.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement6.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement6.Text = "TrackName"
        TemplatedItemElement6.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement7.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!)
        TemplatedItemElement7.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement7.ColumnIndex = 1
        TemplatedItemElement7.FieldName = "Artist"
        TemplatedItemElement7.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement7.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.Squeeze
        TemplatedItemElement7.Text = "Artist"
        TemplatedItemElement7.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement7.TextVisible = False
        TemplateBase2.Elements.Add(TemplatedItemElement6)
        TemplateBase2.Elements.Add(TemplatedItemElement7)
        TemplateBase2.Name = "Track"
        TableRowDefinition2.AutoHeight = True
        TemplateBase2.Rows.Add(TableRowDefinition2)
        Me.lbxTracks.Templates.Add(TemplateBase2)
        '
        'txtGenre
        '
        Me.txtGenre.Location = New System.Drawing.Point(93, 58)
        Me.txtGenre.Name = "txtGenre"
        Me.txtGenre.Properties.Appearance.Options.UseFont = True
        Me.txtGenre.Size = New System.Drawing.Size(328, 20)
        Me.txtGenre.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Genre:"
        '
        'chkShowFirstGenreOnly
        '
        Me.chkShowFirstGenreOnly.Location = New System.Drawing.Point(11, 592)
        Me.chkShowFirstGenreOnly.Name = "chkShowFirstGenreOnly"
        Me.chkShowFirstGenreOnly.Properties.Caption = "Show First MusicBrainz Genre Only"
        Me.chkShowFirstGenreOnly.Size = New System.Drawing.Size(201, 20)
        Me.chkShowFirstGenreOnly.TabIndex = 89
        '
        'btnShowHideArtwork
        '
        Me.btnShowHideArtwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowHideArtwork.Location = New System.Drawing.Point(407, 582)
        Me.btnShowHideArtwork.Name = "btnShowHideArtwork"
        Me.btnShowHideArtwork.Size = New System.Drawing.Size(88, 23)
        Me.btnShowHideArtwork.TabIndex = 57
        Me.btnShowHideArtwork.Text = "Artwork >>"
        '
        'TextAlbum
        '
        Me.TextAlbum.Location = New System.Drawing.Point(105, 40)
        Me.TextAlbum.Name = "TextAlbum"
        Me.TextAlbum.Properties.Appearance.Options.UseFont = True
        Me.TextAlbum.Size = New System.Drawing.Size(328, 20)
        Me.TextAlbum.TabIndex = 1
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(20, 43)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(63, 13)
        Me.LabelControl5.TabIndex = 48
        Me.LabelControl5.Text = "Album Name:"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(20, 18)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl6.TabIndex = 46
        Me.LabelControl6.Text = "Album Artist:"
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(439, 15)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(66, 21)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "Find"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(20, 67)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl1.TabIndex = 51
        Me.LabelControl1.Text = "Releases:"
        '
        'btnCopyTracks
        '
        Me.btnCopyTracks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyTracks.Enabled = False
        Me.btnCopyTracks.Location = New System.Drawing.Point(313, 582)
        Me.btnCopyTracks.Name = "btnCopyTracks"
        Me.btnCopyTracks.Size = New System.Drawing.Size(88, 23)
        Me.btnCopyTracks.TabIndex = 52
        Me.btnCopyTracks.Text = "Copy Tags"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(219, 582)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 23)
        Me.btnClose.TabIndex = 53
        Me.btnClose.Text = "Close"
        '
        'cboAlbumArtist
        '
        Me.cboAlbumArtist.Location = New System.Drawing.Point(-195, 96)
        Me.cboAlbumArtist.Name = "cboAlbumArtist"
        Me.cboAlbumArtist.Properties.Appearance.Options.UseFont = True
        Me.cboAlbumArtist.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.cboAlbumArtist.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cboAlbumArtist.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Drop)})
        Me.cboAlbumArtist.Size = New System.Drawing.Size(328, 22)
        Me.cboAlbumArtist.TabIndex = 0
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(105, 180)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(402, 10)
        Me.MarqueeProgressBarControl1.TabIndex = 55
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'GalleryControl1
        '
        Me.GalleryControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GalleryControl1.Controls.Add(Me.GalleryControlClient1)
        Me.GalleryControl1.Gallery.ImageSize = New System.Drawing.Size(180, 180)
        Me.GalleryControl1.Gallery.ShowItemText = True
        Me.GalleryControl1.Location = New System.Drawing.Point(528, 17)
        Me.GalleryControl1.Name = "GalleryControl1"
        Me.GalleryControl1.Size = New System.Drawing.Size(424, 553)
        Me.GalleryControl1.TabIndex = 56
        Me.GalleryControl1.Text = "GalleryControl1"
        '
        'GalleryControlClient1
        '
        Me.GalleryControlClient1.GalleryControl = Me.GalleryControl1
        Me.GalleryControlClient1.Location = New System.Drawing.Point(2, 2)
        Me.GalleryControlClient1.Size = New System.Drawing.Size(403, 549)
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl2.Location = New System.Drawing.Point(650, 1)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(168, 13)
        Me.LabelControl2.TabIndex = 84
        Me.LabelControl2.Text = "Double-click on Artwork to Select it"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(611, 575)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(82, 19)
        Me.btnClear.TabIndex = 91
        Me.btnClear.Text = "Clear Art"
        '
        'lblFanarttv
        '
        Me.lblFanarttv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFanarttv.Location = New System.Drawing.Point(726, 573)
        Me.lblFanarttv.Name = "lblFanarttv"
        Me.lblFanarttv.Size = New System.Drawing.Size(218, 13)
        Me.lblFanarttv.TabIndex = 97
        Me.lblFanarttv.Text = "Online images from Fanart.tv. Please support"
        '
        'lblFanarttv2
        '
        Me.lblFanarttv2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFanarttv2.Location = New System.Drawing.Point(726, 591)
        Me.lblFanarttv2.Name = "lblFanarttv2"
        Me.lblFanarttv2.Size = New System.Drawing.Size(111, 13)
        Me.lblFanarttv2.TabIndex = 99
        Me.lblFanarttv2.Text = "by visiting the website:"
        '
        'hyperlinklanarttv
        '
        Me.hyperlinklanarttv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hyperlinklanarttv.Location = New System.Drawing.Point(843, 591)
        Me.hyperlinklanarttv.Name = "hyperlinklanarttv"
        Me.hyperlinklanarttv.Size = New System.Drawing.Size(72, 13)
        Me.hyperlinklanarttv.TabIndex = 100
        Me.hyperlinklanarttv.Text = "<href=https://fanart.tv/music-fanart/>www.fanart.tv</href>"
        '
        'chkUseFirstReleaseYear
        '
        Me.chkUseFirstReleaseYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUseFirstReleaseYear.Location = New System.Drawing.Point(11, 573)
        Me.chkUseFirstReleaseYear.Name = "chkUseFirstReleaseYear"
        Me.chkUseFirstReleaseYear.Properties.Caption = "Use MusicBrainz First Release Year"
        Me.chkUseFirstReleaseYear.Size = New System.Drawing.Size(201, 20)
        Me.chkUseFirstReleaseYear.TabIndex = 101
        '
        'txtArtist
        '
        Me.txtArtist.Location = New System.Drawing.Point(105, 16)
        Me.txtArtist.Name = "txtArtist"
        Me.txtArtist.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "Go to MusicBrainz Website", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.txtArtist.Size = New System.Drawing.Size(328, 20)
        Me.txtArtist.TabIndex = 102
        '
        'cboReleaseFormat
        '
        Me.cboReleaseFormat.Location = New System.Drawing.Point(439, 39)
        Me.cboReleaseFormat.Margin = New System.Windows.Forms.Padding(2)
        Me.cboReleaseFormat.Name = "cboReleaseFormat"
        Me.cboReleaseFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Drop)})
        Me.cboReleaseFormat.Properties.Items.AddRange(New Object() {"All", "Blu-ray", "DVD", "SACD", "DualDisc"})
        Me.cboReleaseFormat.Size = New System.Drawing.Size(66, 20)
        Me.cboReleaseFormat.TabIndex = 103
        '
        'frmMusicBrainzTagging
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(965, 614)
        Me.Controls.Add(Me.cboReleaseFormat)
        Me.Controls.Add(Me.txtArtist)
        Me.Controls.Add(Me.chkUseFirstReleaseYear)
        Me.Controls.Add(Me.hyperlinklanarttv)
        Me.Controls.Add(Me.lblFanarttv2)
        Me.Controls.Add(Me.chkShowFirstGenreOnly)
        Me.Controls.Add(Me.lblFanarttv)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.btnShowHideArtwork)
        Me.Controls.Add(Me.GalleryControl1)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnCopyTracks)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.TextAlbum)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.gpctrlAlbumInfo)
        Me.Controls.Add(Me.lbxReleases)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IconOptions.Icon = CType(resources.GetObject("frmMusicBrainzTagging.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMusicBrainzTagging"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MusicBrainz Tagging"
        CType(Me.lbxReleases, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gpctrlAlbumInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpctrlAlbumInfo.ResumeLayout(False)
        Me.gpctrlAlbumInfo.PerformLayout()
        CType(Me.txtMBZReleaseGroupID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbxDiscs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbxTracks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGenre.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowFirstGenreOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextAlbum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GalleryControl1.ResumeLayout(False)
        CType(Me.chkUseFirstReleaseYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboReleaseFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbxReleases As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents gpctrlAlbumInfo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtYear As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnGenre As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtGenre As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbxTracks As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextAlbum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnFind As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCopyTracks As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboAlbumArtist As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents btnCopyTracksToEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GalleryControl1 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient1 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents btnShowHideArtwork As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFanarttv As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFanarttv2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hyperlinklanarttv As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents chkShowFirstGenreOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblDiscs As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbxDiscs As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents chkUseFirstReleaseYear As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblNoOfTracks As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTracks As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtArtist As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents cboReleaseFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents txtMBZReleaseGroupID As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents lblMBZ As DevExpress.XtraEditors.LabelControl
End Class
