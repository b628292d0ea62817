<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucntrlTagEditor
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucntrlTagEditor))
        Me.ddtbTrack = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbTrackCount = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbDiscCount = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbDisc = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbTitle = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbArtist = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbAlbum = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbAlbumArtist = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbYear = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbGenre = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbRemixed = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.ddtbDiscSubTitle = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbComments = New TaggingApp.uctrlDropdownTextbox()
        Me.XtraOpenFile = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.ddtbMBZReleaseGroupID = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbMBZAlbumArtistID = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbMBZAlbumID = New TaggingApp.uctrlDropdownTextbox()
        Me.ddtbMBZArtistID = New TaggingApp.uctrlDropdownTextbox()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.lblArtInfo = New DevExpress.XtraEditors.LabelControl()
        Me.peCover = New DevExpress.XtraEditors.PictureEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.btnFindCover = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemoveCover = New DevExpress.XtraEditors.SimpleButton()
        Me.chkUsePropercaseTags = New DevExpress.XtraEditors.CheckEdit()
        Me.btnMBZ = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.peCover.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkUsePropercaseTags.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ddtbTrack
        '
        Me.ddtbTrack.AutoSize = True
        Me.ddtbTrack.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbTrack.FieldName = ""
        Me.ddtbTrack.Location = New System.Drawing.Point(74, 5)
        Me.ddtbTrack.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbTrack.MaximumSize = New System.Drawing.Size(50, 25)
        Me.ddtbTrack.MinimumSize = New System.Drawing.Size(50, 25)
        Me.ddtbTrack.Name = "ddtbTrack"
        Me.ddtbTrack.NumericOnly = False
        Me.ddtbTrack.Size = New System.Drawing.Size(50, 25)
        Me.ddtbTrack.TabIndex = 0
        Me.ddtbTrack.Value = ""
        Me.ddtbTrack.ValueList = Nothing
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl1.Location = New System.Drawing.Point(5, 9)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Track"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl2.Location = New System.Drawing.Point(129, 9)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(4, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "/"
        '
        'ddtbTrackCount
        '
        Me.ddtbTrackCount.AutoSize = True
        Me.ddtbTrackCount.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbTrackCount.FieldName = ""
        Me.ddtbTrackCount.Location = New System.Drawing.Point(136, 5)
        Me.ddtbTrackCount.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbTrackCount.MaximumSize = New System.Drawing.Size(50, 24)
        Me.ddtbTrackCount.MinimumSize = New System.Drawing.Size(50, 24)
        Me.ddtbTrackCount.Name = "ddtbTrackCount"
        Me.ddtbTrackCount.NumericOnly = False
        Me.ddtbTrackCount.Size = New System.Drawing.Size(50, 24)
        Me.ddtbTrackCount.TabIndex = 3
        Me.ddtbTrackCount.Value = ""
        Me.ddtbTrackCount.ValueList = Nothing
        '
        'ddtbDiscCount
        '
        Me.ddtbDiscCount.AutoSize = True
        Me.ddtbDiscCount.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbDiscCount.FieldName = ""
        Me.ddtbDiscCount.Location = New System.Drawing.Point(289, 5)
        Me.ddtbDiscCount.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbDiscCount.MaximumSize = New System.Drawing.Size(50, 24)
        Me.ddtbDiscCount.MinimumSize = New System.Drawing.Size(50, 24)
        Me.ddtbDiscCount.Name = "ddtbDiscCount"
        Me.ddtbDiscCount.NumericOnly = False
        Me.ddtbDiscCount.Size = New System.Drawing.Size(50, 24)
        Me.ddtbDiscCount.TabIndex = 7
        Me.ddtbDiscCount.Value = ""
        Me.ddtbDiscCount.ValueList = Nothing
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl3.Location = New System.Drawing.Point(283, 9)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(4, 13)
        Me.LabelControl3.TabIndex = 6
        Me.LabelControl3.Text = "/"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(202, 9)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(19, 13)
        Me.LabelControl4.TabIndex = 5
        Me.LabelControl4.Text = "Disc"
        '
        'ddtbDisc
        '
        Me.ddtbDisc.AutoSize = True
        Me.ddtbDisc.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbDisc.FieldName = ""
        Me.ddtbDisc.Location = New System.Drawing.Point(229, 5)
        Me.ddtbDisc.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbDisc.MaximumSize = New System.Drawing.Size(50, 24)
        Me.ddtbDisc.MinimumSize = New System.Drawing.Size(50, 24)
        Me.ddtbDisc.Name = "ddtbDisc"
        Me.ddtbDisc.NumericOnly = False
        Me.ddtbDisc.Size = New System.Drawing.Size(50, 24)
        Me.ddtbDisc.TabIndex = 4
        Me.ddtbDisc.Value = ""
        Me.ddtbDisc.ValueList = Nothing
        '
        'ddtbTitle
        '
        Me.ddtbTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbTitle.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbTitle.FieldName = ""
        Me.ddtbTitle.Location = New System.Drawing.Point(74, 32)
        Me.ddtbTitle.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbTitle.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbTitle.Name = "ddtbTitle"
        Me.ddtbTitle.NumericOnly = False
        Me.ddtbTitle.Size = New System.Drawing.Size(265, 25)
        Me.ddtbTitle.TabIndex = 8
        Me.ddtbTitle.Value = ""
        Me.ddtbTitle.ValueList = Nothing
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Options.UseTextOptions = True
        Me.LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl5.Location = New System.Drawing.Point(5, 36)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl5.TabIndex = 9
        Me.LabelControl5.Text = "Title"
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.Options.UseTextOptions = True
        Me.LabelControl6.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl6.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl6.Location = New System.Drawing.Point(5, 64)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl6.TabIndex = 11
        Me.LabelControl6.Text = "Artist"
        '
        'ddtbArtist
        '
        Me.ddtbArtist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbArtist.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbArtist.FieldName = ""
        Me.ddtbArtist.Location = New System.Drawing.Point(74, 59)
        Me.ddtbArtist.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbArtist.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbArtist.Name = "ddtbArtist"
        Me.ddtbArtist.NumericOnly = False
        Me.ddtbArtist.Size = New System.Drawing.Size(265, 25)
        Me.ddtbArtist.TabIndex = 10
        Me.ddtbArtist.Value = ""
        Me.ddtbArtist.ValueList = Nothing
        '
        'LabelControl7
        '
        Me.LabelControl7.Appearance.Options.UseTextOptions = True
        Me.LabelControl7.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl7.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl7.Location = New System.Drawing.Point(5, 91)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl7.TabIndex = 13
        Me.LabelControl7.Text = "Album"
        '
        'ddtbAlbum
        '
        Me.ddtbAlbum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbAlbum.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbAlbum.FieldName = ""
        Me.ddtbAlbum.Location = New System.Drawing.Point(74, 87)
        Me.ddtbAlbum.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbAlbum.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbAlbum.Name = "ddtbAlbum"
        Me.ddtbAlbum.NumericOnly = False
        Me.ddtbAlbum.Size = New System.Drawing.Size(265, 25)
        Me.ddtbAlbum.TabIndex = 12
        Me.ddtbAlbum.Value = ""
        Me.ddtbAlbum.ValueList = Nothing
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.Options.UseTextOptions = True
        Me.LabelControl8.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl8.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl8.Location = New System.Drawing.Point(5, 118)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl8.TabIndex = 15
        Me.LabelControl8.Text = "Album Artist"
        '
        'ddtbAlbumArtist
        '
        Me.ddtbAlbumArtist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbAlbumArtist.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbAlbumArtist.FieldName = ""
        Me.ddtbAlbumArtist.Location = New System.Drawing.Point(74, 114)
        Me.ddtbAlbumArtist.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbAlbumArtist.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbAlbumArtist.Name = "ddtbAlbumArtist"
        Me.ddtbAlbumArtist.NumericOnly = False
        Me.ddtbAlbumArtist.Size = New System.Drawing.Size(265, 25)
        Me.ddtbAlbumArtist.TabIndex = 14
        Me.ddtbAlbumArtist.Value = ""
        Me.ddtbAlbumArtist.ValueList = Nothing
        '
        'LabelControl9
        '
        Me.LabelControl9.Appearance.Options.UseTextOptions = True
        Me.LabelControl9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl9.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl9.Location = New System.Drawing.Point(5, 146)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl9.TabIndex = 17
        Me.LabelControl9.Text = "Year"
        '
        'ddtbYear
        '
        Me.ddtbYear.AutoSize = True
        Me.ddtbYear.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbYear.FieldName = ""
        Me.ddtbYear.Location = New System.Drawing.Point(74, 142)
        Me.ddtbYear.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbYear.MaximumSize = New System.Drawing.Size(65, 24)
        Me.ddtbYear.MinimumSize = New System.Drawing.Size(65, 24)
        Me.ddtbYear.Name = "ddtbYear"
        Me.ddtbYear.NumericOnly = False
        Me.ddtbYear.Size = New System.Drawing.Size(65, 24)
        Me.ddtbYear.TabIndex = 16
        Me.ddtbYear.Value = ""
        Me.ddtbYear.ValueList = Nothing
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(150, 146)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(29, 13)
        Me.LabelControl10.TabIndex = 19
        Me.LabelControl10.Text = "Genre"
        '
        'ddtbGenre
        '
        Me.ddtbGenre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbGenre.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbGenre.FieldName = ""
        Me.ddtbGenre.Location = New System.Drawing.Point(188, 142)
        Me.ddtbGenre.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbGenre.MinimumSize = New System.Drawing.Size(149, 24)
        Me.ddtbGenre.Name = "ddtbGenre"
        Me.ddtbGenre.NumericOnly = False
        Me.ddtbGenre.Size = New System.Drawing.Size(151, 24)
        Me.ddtbGenre.TabIndex = 18
        Me.ddtbGenre.Value = ""
        Me.ddtbGenre.ValueList = Nothing
        '
        'LabelControl11
        '
        Me.LabelControl11.Appearance.Options.UseTextOptions = True
        Me.LabelControl11.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl11.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl11.Location = New System.Drawing.Point(5, 173)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl11.TabIndex = 21
        Me.LabelControl11.Text = "Comments"
        '
        'LabelControl13
        '
        Me.LabelControl13.Appearance.Options.UseTextOptions = True
        Me.LabelControl13.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl13.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl13.Location = New System.Drawing.Point(5, 227)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl13.TabIndex = 29
        Me.LabelControl13.Text = "Remixed"
        '
        'ddtbRemixed
        '
        Me.ddtbRemixed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbRemixed.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbRemixed.FieldName = ""
        Me.ddtbRemixed.Location = New System.Drawing.Point(74, 223)
        Me.ddtbRemixed.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbRemixed.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbRemixed.Name = "ddtbRemixed"
        Me.ddtbRemixed.NumericOnly = False
        Me.ddtbRemixed.Size = New System.Drawing.Size(265, 25)
        Me.ddtbRemixed.TabIndex = 28
        Me.ddtbRemixed.Value = ""
        Me.ddtbRemixed.ValueList = Nothing
        '
        'LabelControl14
        '
        Me.LabelControl14.Appearance.Options.UseTextOptions = True
        Me.LabelControl14.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl14.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl14.Location = New System.Drawing.Point(2, 200)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(64, 13)
        Me.LabelControl14.TabIndex = 27
        Me.LabelControl14.Text = "Disc SubTitle"
        '
        'ddtbDiscSubTitle
        '
        Me.ddtbDiscSubTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbDiscSubTitle.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbDiscSubTitle.FieldName = ""
        Me.ddtbDiscSubTitle.Location = New System.Drawing.Point(74, 196)
        Me.ddtbDiscSubTitle.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbDiscSubTitle.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbDiscSubTitle.Name = "ddtbDiscSubTitle"
        Me.ddtbDiscSubTitle.NumericOnly = False
        Me.ddtbDiscSubTitle.Size = New System.Drawing.Size(265, 25)
        Me.ddtbDiscSubTitle.TabIndex = 26
        Me.ddtbDiscSubTitle.Value = ""
        Me.ddtbDiscSubTitle.ValueList = Nothing
        '
        'ddtbComments
        '
        Me.ddtbComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbComments.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbComments.FieldName = ""
        Me.ddtbComments.Location = New System.Drawing.Point(74, 169)
        Me.ddtbComments.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbComments.MinimumSize = New System.Drawing.Size(264, 24)
        Me.ddtbComments.Name = "ddtbComments"
        Me.ddtbComments.NumericOnly = False
        Me.ddtbComments.Size = New System.Drawing.Size(265, 25)
        Me.ddtbComments.TabIndex = 30
        Me.ddtbComments.Value = ""
        Me.ddtbComments.ValueList = Nothing
        '
        'XtraOpenFile
        '
        Me.XtraOpenFile.FileName = Nothing
        Me.XtraOpenFile.Location = New System.Drawing.Point(0, -7)
        Me.XtraOpenFile.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'ddtbMBZReleaseGroupID
        '
        Me.ddtbMBZReleaseGroupID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbMBZReleaseGroupID.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbMBZReleaseGroupID.FieldName = "MUSICBRAINZ"
        Me.ddtbMBZReleaseGroupID.Location = New System.Drawing.Point(89, 565)
        Me.ddtbMBZReleaseGroupID.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbMBZReleaseGroupID.MinimumSize = New System.Drawing.Size(250, 24)
        Me.ddtbMBZReleaseGroupID.Name = "ddtbMBZReleaseGroupID"
        Me.ddtbMBZReleaseGroupID.NumericOnly = False
        Me.ddtbMBZReleaseGroupID.Size = New System.Drawing.Size(250, 25)
        Me.ddtbMBZReleaseGroupID.TabIndex = 41
        Me.ddtbMBZReleaseGroupID.Value = ""
        Me.ddtbMBZReleaseGroupID.ValueList = Nothing
        '
        'ddtbMBZAlbumArtistID
        '
        Me.ddtbMBZAlbumArtistID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbMBZAlbumArtistID.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbMBZAlbumArtistID.FieldName = "MUSICBRAINZ"
        Me.ddtbMBZAlbumArtistID.Location = New System.Drawing.Point(89, 538)
        Me.ddtbMBZAlbumArtistID.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbMBZAlbumArtistID.MinimumSize = New System.Drawing.Size(250, 24)
        Me.ddtbMBZAlbumArtistID.Name = "ddtbMBZAlbumArtistID"
        Me.ddtbMBZAlbumArtistID.NumericOnly = False
        Me.ddtbMBZAlbumArtistID.Size = New System.Drawing.Size(250, 25)
        Me.ddtbMBZAlbumArtistID.TabIndex = 40
        Me.ddtbMBZAlbumArtistID.Value = ""
        Me.ddtbMBZAlbumArtistID.ValueList = Nothing
        '
        'ddtbMBZAlbumID
        '
        Me.ddtbMBZAlbumID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbMBZAlbumID.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbMBZAlbumID.FieldName = "MUSICBRAINZ"
        Me.ddtbMBZAlbumID.Location = New System.Drawing.Point(89, 511)
        Me.ddtbMBZAlbumID.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbMBZAlbumID.MinimumSize = New System.Drawing.Size(250, 24)
        Me.ddtbMBZAlbumID.Name = "ddtbMBZAlbumID"
        Me.ddtbMBZAlbumID.NumericOnly = False
        Me.ddtbMBZAlbumID.Size = New System.Drawing.Size(250, 25)
        Me.ddtbMBZAlbumID.TabIndex = 40
        Me.ddtbMBZAlbumID.Value = ""
        Me.ddtbMBZAlbumID.ValueList = Nothing
        '
        'ddtbMBZArtistID
        '
        Me.ddtbMBZArtistID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ddtbMBZArtistID.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ddtbMBZArtistID.FieldName = "MUSICBRAINZ"
        Me.ddtbMBZArtistID.Location = New System.Drawing.Point(89, 484)
        Me.ddtbMBZArtistID.Margin = New System.Windows.Forms.Padding(1)
        Me.ddtbMBZArtistID.MinimumSize = New System.Drawing.Size(250, 24)
        Me.ddtbMBZArtistID.Name = "ddtbMBZArtistID"
        Me.ddtbMBZArtistID.NumericOnly = False
        Me.ddtbMBZArtistID.Size = New System.Drawing.Size(250, 25)
        Me.ddtbMBZArtistID.TabIndex = 39
        Me.ddtbMBZArtistID.Value = ""
        Me.ddtbMBZArtistID.ValueList = Nothing
        '
        'LabelControl15
        '
        Me.LabelControl15.Appearance.Options.UseTextOptions = True
        Me.LabelControl15.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl15.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl15.Location = New System.Drawing.Point(-20, 488)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(104, 13)
        Me.LabelControl15.TabIndex = 42
        Me.LabelControl15.Text = "ArtistID"
        '
        'LabelControl16
        '
        Me.LabelControl16.Appearance.Options.UseTextOptions = True
        Me.LabelControl16.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl16.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl16.Location = New System.Drawing.Point(-3, 516)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl16.TabIndex = 43
        Me.LabelControl16.Text = "AlbumID"
        '
        'LabelControl17
        '
        Me.LabelControl17.Appearance.Options.UseTextOptions = True
        Me.LabelControl17.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl17.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl17.Location = New System.Drawing.Point(-4, 543)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl17.TabIndex = 44
        Me.LabelControl17.Text = "AlbumArtistID"
        '
        'LabelControl18
        '
        Me.LabelControl18.Appearance.Options.UseTextOptions = True
        Me.LabelControl18.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl18.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl18.Location = New System.Drawing.Point(-4, 569)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(87, 13)
        Me.LabelControl18.TabIndex = 45
        Me.LabelControl18.Text = "ReleaseGroupID"
        '
        'LabelControl19
        '
        Me.LabelControl19.Appearance.Options.UseTextOptions = True
        Me.LabelControl19.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.LabelControl19.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl19.Location = New System.Drawing.Point(6, 466)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(98, 13)
        Me.LabelControl19.TabIndex = 46
        Me.LabelControl19.Text = "MusicBrainz Tags:"
        '
        'lblArtInfo
        '
        Me.lblArtInfo.Appearance.Options.UseTextOptions = True
        Me.lblArtInfo.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblArtInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblArtInfo.ImageOptions.Alignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblArtInfo.Location = New System.Drawing.Point(74, 454)
        Me.lblArtInfo.Name = "lblArtInfo"
        Me.lblArtInfo.Size = New System.Drawing.Size(200, 13)
        Me.lblArtInfo.TabIndex = 51
        Me.lblArtInfo.Text = "Info"
        '
        'peCover
        '
        Me.peCover.Location = New System.Drawing.Point(74, 251)
        Me.peCover.Name = "peCover"
        Me.peCover.Properties.AllowDisposeImage = True
        Me.peCover.Properties.NullText = "No Cover"
        Me.peCover.Properties.ShowCameraMenuItem = DevExpress.XtraEditors.Controls.CameraMenuItemVisibility.Auto
        Me.peCover.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.peCover.Size = New System.Drawing.Size(200, 200)
        Me.peCover.TabIndex = 47
        '
        'LabelControl12
        '
        Me.LabelControl12.Appearance.Options.UseTextOptions = True
        Me.LabelControl12.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl12.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl12.Location = New System.Drawing.Point(5, 254)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl12.TabIndex = 48
        Me.LabelControl12.Text = "Album Art"
        '
        'btnFindCover
        '
        Me.btnFindCover.ImageOptions.Image = CType(resources.GetObject("btnFindCover.ImageOptions.Image"), System.Drawing.Image)
        Me.btnFindCover.Location = New System.Drawing.Point(32, 274)
        Me.btnFindCover.Name = "btnFindCover"
        Me.btnFindCover.Size = New System.Drawing.Size(32, 32)
        Me.btnFindCover.TabIndex = 49
        '
        'btnRemoveCover
        '
        Me.btnRemoveCover.ImageOptions.Image = CType(resources.GetObject("btnRemoveCover.ImageOptions.Image"), System.Drawing.Image)
        Me.btnRemoveCover.Location = New System.Drawing.Point(32, 306)
        Me.btnRemoveCover.Name = "btnRemoveCover"
        Me.btnRemoveCover.Size = New System.Drawing.Size(32, 32)
        Me.btnRemoveCover.TabIndex = 50
        '
        'chkUsePropercaseTags
        '
        Me.chkUsePropercaseTags.Location = New System.Drawing.Point(89, 593)
        Me.chkUsePropercaseTags.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkUsePropercaseTags.Name = "chkUsePropercaseTags"
        Me.chkUsePropercaseTags.Properties.Caption = "Use Proper Case Tags in Tag Editor"
        Me.chkUsePropercaseTags.Size = New System.Drawing.Size(248, 20)
        Me.chkUsePropercaseTags.TabIndex = 89
        '
        'btnMBZ
        '
        Me.btnMBZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMBZ.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnMBZ.Location = New System.Drawing.Point(315, 456)
        Me.btnMBZ.Name = "btnMBZ"
        Me.btnMBZ.Size = New System.Drawing.Size(24, 23)
        Me.btnMBZ.TabIndex = 90
        Me.btnMBZ.Text = "..."
        Me.btnMBZ.ToolTip = "Go to MusicBrainz Website"
        '
        'ucntrlTagEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.btnMBZ)
        Me.Controls.Add(Me.chkUsePropercaseTags)
        Me.Controls.Add(Me.lblArtInfo)
        Me.Controls.Add(Me.peCover)
        Me.Controls.Add(Me.LabelControl12)
        Me.Controls.Add(Me.btnFindCover)
        Me.Controls.Add(Me.btnRemoveCover)
        Me.Controls.Add(Me.LabelControl19)
        Me.Controls.Add(Me.LabelControl18)
        Me.Controls.Add(Me.LabelControl17)
        Me.Controls.Add(Me.LabelControl16)
        Me.Controls.Add(Me.LabelControl15)
        Me.Controls.Add(Me.ddtbComments)
        Me.Controls.Add(Me.LabelControl13)
        Me.Controls.Add(Me.ddtbRemixed)
        Me.Controls.Add(Me.LabelControl14)
        Me.Controls.Add(Me.ddtbDiscSubTitle)
        Me.Controls.Add(Me.LabelControl11)
        Me.Controls.Add(Me.LabelControl10)
        Me.Controls.Add(Me.ddtbGenre)
        Me.Controls.Add(Me.LabelControl9)
        Me.Controls.Add(Me.ddtbYear)
        Me.Controls.Add(Me.LabelControl8)
        Me.Controls.Add(Me.ddtbAlbumArtist)
        Me.Controls.Add(Me.LabelControl7)
        Me.Controls.Add(Me.ddtbAlbum)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.ddtbArtist)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.ddtbTitle)
        Me.Controls.Add(Me.ddtbDiscCount)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.ddtbDisc)
        Me.Controls.Add(Me.ddtbTrackCount)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.ddtbTrack)
        Me.Controls.Add(Me.ddtbMBZArtistID)
        Me.Controls.Add(Me.ddtbMBZAlbumID)
        Me.Controls.Add(Me.ddtbMBZAlbumArtistID)
        Me.Controls.Add(Me.ddtbMBZReleaseGroupID)
        Me.Name = "ucntrlTagEditor"
        Me.Size = New System.Drawing.Size(352, 623)
        CType(Me.peCover.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkUsePropercaseTags.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ddtbTrack As uctrlDropdownTextbox
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbTrackCount As uctrlDropdownTextbox
    Friend WithEvents ddtbDiscCount As uctrlDropdownTextbox
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbDisc As uctrlDropdownTextbox
    Friend WithEvents ddtbTitle As uctrlDropdownTextbox
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbArtist As uctrlDropdownTextbox
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbAlbum As uctrlDropdownTextbox
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbAlbumArtist As uctrlDropdownTextbox
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbYear As uctrlDropdownTextbox
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbGenre As uctrlDropdownTextbox
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbRemixed As uctrlDropdownTextbox
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ddtbDiscSubTitle As uctrlDropdownTextbox
    Friend WithEvents ddtbComments As uctrlDropdownTextbox
    Friend WithEvents XtraOpenFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents ddtbMBZReleaseGroupID As uctrlDropdownTextbox
    Friend WithEvents ddtbMBZAlbumArtistID As uctrlDropdownTextbox
    Friend WithEvents ddtbMBZAlbumID As uctrlDropdownTextbox
    Friend WithEvents ddtbMBZArtistID As uctrlDropdownTextbox
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblArtInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents peCover As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnFindCover As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemoveCover As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkUsePropercaseTags As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnMBZ As DevExpress.XtraEditors.SimpleButton
End Class
