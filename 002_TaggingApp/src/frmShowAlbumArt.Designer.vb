Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.TableLayout
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmShowAlbumArt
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
        Dim template As New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TableColumnDefinition1 As New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition2 As New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition3 As New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition4 As New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition5 As New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim tileItemElement1 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim tileItemElement2 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim tileItemElement3 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim tileItemElement4 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim tileItemElement5 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition1 As New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim ItemTemplateBase1 As New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TemplatedItemElement1 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement2 As New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition2 As New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim EditorButtonImageOptions1 As New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As New DevExpress.Utils.SerializableAppearanceObject()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowAlbumArt))
        Me.GalleryControl1 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        Me.GalleryControlClient1 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lbxReleases = New DevExpress.XtraEditors.ListBoxControl()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblTopInfo = New DevExpress.XtraEditors.LabelControl()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar4 = New DevExpress.XtraBars.Bar()
        Me.BarButtonPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.barBtnEPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnImportSourceFile = New DevExpress.XtraBars.BarButtonItem()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.cboAlbumArtist = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnScrape = New DevExpress.XtraEditors.SimpleButton()
        Me.TextAlbum = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.btlFindFromLocalFolders = New DevExpress.XtraEditors.SimpleButton()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.hyperlinklanarttv = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.btnStopSearching = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFanarttv = New DevExpress.XtraEditors.LabelControl()
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GalleryControl1.SuspendLayout()
        CType(Me.lbxReleases, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cboAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextAlbum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GalleryControl1
        '
        Me.GalleryControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GalleryControl1.Controls.Add(Me.GalleryControlClient1)
        Me.GalleryControl1.Gallery.ImageSize = New System.Drawing.Size(180, 180)
        Me.GalleryControl1.Gallery.ShowItemText = True
        Me.GalleryControl1.Location = New System.Drawing.Point(380, 46)
        Me.GalleryControl1.Name = "GalleryControl1"
        Me.GalleryControl1.Size = New System.Drawing.Size(464, 393)
        Me.GalleryControl1.TabIndex = 57
        Me.GalleryControl1.Text = "GalleryControl1"
        '
        'GalleryControlClient1
        '
        Me.GalleryControlClient1.GalleryControl = Me.GalleryControl1
        Me.GalleryControlClient1.Location = New System.Drawing.Point(2, 2)
        Me.GalleryControlClient1.Size = New System.Drawing.Size(443, 389)
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(8, 154)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl1.TabIndex = 63
        Me.LabelControl1.Text = "Releases:"
        '
        'lbxReleases
        '
        Me.lbxReleases.Appearance.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.lbxReleases.Appearance.Options.UseFont = True
        Me.lbxReleases.Enabled = False
        Me.lbxReleases.Location = New System.Drawing.Point(8, 170)
        Me.lbxReleases.Name = "lbxReleases"
        Me.lbxReleases.Size = New System.Drawing.Size(333, 158)
        Me.lbxReleases.SortOrder = System.Windows.Forms.SortOrder.Ascending
        Me.lbxReleases.TabIndex = 58
        TableColumnDefinition1.Length.Value = 180.0R
        TableColumnDefinition2.Length.Value = 60.0R
        TableColumnDefinition3.Length.Value = 143.0R
        template.Columns.Add(TableColumnDefinition1)
        template.Columns.Add(TableColumnDefinition2)
        template.Columns.Add(TableColumnDefinition3)
        tileItemElement1.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tileItemElement1.Appearance.Normal.Options.UseFont = True
        tileItemElement1.FieldName = "ReleaseName"
        tileItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement1.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        tileItemElement1.Text = "ReleaseName"
        tileItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        tileItemElement2.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tileItemElement2.Appearance.Normal.Options.UseFont = True
        tileItemElement2.ColumnIndex = 1
        tileItemElement2.FieldName = "ReleaseDate"
        tileItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement2.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        tileItemElement2.Text = "ReleaseDate"
        tileItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        tileItemElement3.Appearance.Normal.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tileItemElement3.Appearance.Normal.Options.UseFont = True
        tileItemElement3.ColumnIndex = 2
        tileItemElement3.FieldName = "Type"
        tileItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement3.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        tileItemElement3.Text = "Type"
        tileItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        tileItemElement4.ColumnIndex = 2
        tileItemElement4.FieldName = "ReleaseID"
        tileItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement4.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        tileItemElement4.Text = "ReleaseID"
        tileItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement4.TextVisible = False
        tileItemElement5.FieldName = "ReleaseGroupID"
        tileItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement5.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        tileItemElement5.Text = "ReleaseGroupID"
        tileItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        tileItemElement5.TextVisible = False
        template.Elements.Add(tileItemElement1)
        template.Elements.Add(tileItemElement2)
        template.Elements.Add(tileItemElement3)
        template.Elements.Add(tileItemElement4)
        template.Elements.Add(tileItemElement5)
        template.Name = "template1"
        TableRowDefinition1.Length.Value = 15.0R
        template.Rows.Add(TableRowDefinition1)
        Me.lbxReleases.Templates.Add(template)
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(380, 443)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(363, 12)
        Me.MarqueeProgressBarControl1.TabIndex = 66
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(762, 452)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(82, 23)
        Me.btnClose.TabIndex = 68
        Me.btnClose.Text = "Close"
        '
        'lblTopInfo
        '
        Me.lblTopInfo.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point)
        Me.lblTopInfo.Appearance.Options.UseFont = True
        Me.lblTopInfo.Appearance.Options.UseTextOptions = True
        Me.lblTopInfo.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblTopInfo.Location = New System.Drawing.Point(400, 27)
        Me.lblTopInfo.Name = "lblTopInfo"
        Me.lblTopInfo.Size = New System.Drawing.Size(225, 13)
        Me.lblTopInfo.TabIndex = 69
        Me.lblTopInfo.Text = "Double-Click on Image to Save to Album Folder"
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Main menu"
        '
        'Bar1
        '
        Me.Bar1.BarName = "Main menu"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Main menu"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Main menu"
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Main menu"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar4})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarSubItem1, Me.barBtnEPreferences, Me.barBtnImportSourceFile, Me.BarButtonPreferences})
        Me.BarManager1.MainMenu = Me.Bar4
        Me.BarManager1.MaxItemId = 4
        '
        'Bar4
        '
        Me.Bar4.BarName = "Main menu"
        Me.Bar4.DockCol = 0
        Me.Bar4.DockRow = 0
        Me.Bar4.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar4.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonPreferences)})
        Me.Bar4.OptionsBar.AllowQuickCustomization = False
        Me.Bar4.OptionsBar.DrawDragBorder = False
        Me.Bar4.Text = "Main menu"
        '
        'BarButtonPreferences
        '
        Me.BarButtonPreferences.Caption = "Preferences"
        Me.BarButtonPreferences.Id = 3
        Me.BarButtonPreferences.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.BarButtonPreferences.ItemAppearance.Normal.Options.UseFont = True
        Me.BarButtonPreferences.Name = "BarButtonPreferences"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(856, 21)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 487)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(856, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 21)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 466)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(856, 21)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 466)
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Preferences"
        Me.BarSubItem1.Id = 0
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'barBtnEPreferences
        '
        Me.barBtnEPreferences.Caption = "Export Source File"
        Me.barBtnEPreferences.Id = 1
        Me.barBtnEPreferences.Name = "barBtnEPreferences"
        '
        'barBtnImportSourceFile
        '
        Me.barBtnImportSourceFile.Caption = "Import Source File"
        Me.barBtnImportSourceFile.Id = 2
        Me.barBtnImportSourceFile.Name = "barBtnImportSourceFile"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.cboAlbumArtist)
        Me.GroupControl1.Controls.Add(Me.btnScrape)
        Me.GroupControl1.Controls.Add(Me.TextAlbum)
        Me.GroupControl1.Controls.Add(Me.LabelControl5)
        Me.GroupControl1.Controls.Add(Me.LabelControl6)
        Me.GroupControl1.Controls.Add(Me.lbxReleases)
        Me.GroupControl1.Controls.Add(Me.LabelControl1)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 27)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(353, 340)
        Me.GroupControl1.TabIndex = 74
        Me.GroupControl1.Text = "Online Artwork Search"
        '
        'cboAlbumArtist
        '
        Me.cboAlbumArtist.Location = New System.Drawing.Point(8, 54)
        Me.cboAlbumArtist.Name = "cboAlbumArtist"
        Me.cboAlbumArtist.Properties.Appearance.Options.UseFont = True
        Me.cboAlbumArtist.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.cboAlbumArtist.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cboAlbumArtist.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAlbumArtist.Size = New System.Drawing.Size(333, 20)
        Me.cboAlbumArtist.TabIndex = 69
        '
        'btnScrape
        '
        Me.btnScrape.Location = New System.Drawing.Point(8, 125)
        Me.btnScrape.Name = "btnScrape"
        Me.btnScrape.Size = New System.Drawing.Size(144, 23)
        Me.btnScrape.TabIndex = 68
        Me.btnScrape.Text = "Scrape Fanart.tv website"
        '
        'TextAlbum
        '
        Me.TextAlbum.Location = New System.Drawing.Point(8, 99)
        Me.TextAlbum.Name = "TextAlbum"
        Me.TextAlbum.Properties.Appearance.Options.UseFont = True
        Me.TextAlbum.Size = New System.Drawing.Size(333, 20)
        Me.TextAlbum.TabIndex = 67
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(8, 82)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(63, 13)
        Me.LabelControl5.TabIndex = 66
        Me.LabelControl5.Text = "Album Name:"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(8, 37)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl6.TabIndex = 65
        Me.LabelControl6.Text = "Album Artist:"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.btlFindFromLocalFolders)
        Me.GroupControl2.Location = New System.Drawing.Point(12, 373)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(353, 82)
        Me.GroupControl2.TabIndex = 75
        Me.GroupControl2.Text = "Local Artwork Search"
        '
        'btlFindFromLocalFolders
        '
        Me.btlFindFromLocalFolders.Location = New System.Drawing.Point(18, 40)
        Me.btlFindFromLocalFolders.Name = "btlFindFromLocalFolders"
        Me.btlFindFromLocalFolders.Size = New System.Drawing.Size(144, 23)
        Me.btlFindFromLocalFolders.TabIndex = 66
        Me.btlFindFromLocalFolders.Text = "Find from Local Folders"
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckEdit1.Location = New System.Drawing.Point(732, 24)
        Me.CheckEdit1.MenuManager = Me.BarManager1
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = "Show 800 x 800"
        Me.CheckEdit1.Size = New System.Drawing.Size(112, 20)
        Me.CheckEdit1.TabIndex = 85
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(380, 463)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(82, 19)
        Me.btnClear.TabIndex = 90
        Me.btnClear.Text = "Clear Art"
        '
        'hyperlinklanarttv
        '
        Me.hyperlinklanarttv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hyperlinklanarttv.Location = New System.Drawing.Point(252, 461)
        Me.hyperlinklanarttv.Name = "hyperlinklanarttv"
        Me.hyperlinklanarttv.Size = New System.Drawing.Size(72, 13)
        Me.hyperlinklanarttv.TabIndex = 96
        Me.hyperlinklanarttv.Text = "<href=https://fanart.tv/music-fanart/>www.fanart.tv</href>"
        Me.hyperlinklanarttv.Visible = False
        '
        'btnStopSearching
        '
        Me.btnStopSearching.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStopSearching.Location = New System.Drawing.Point(468, 463)
        Me.btnStopSearching.Name = "btnStopSearching"
        Me.btnStopSearching.Size = New System.Drawing.Size(82, 19)
        Me.btnStopSearching.TabIndex = 101
        Me.btnStopSearching.Text = "Stop Searching"
        '
        'lblFanarttv
        '
        Me.lblFanarttv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFanarttv.Location = New System.Drawing.Point(12, 463)
        Me.lblFanarttv.Name = "lblFanarttv"
        Me.lblFanarttv.Size = New System.Drawing.Size(234, 13)
        Me.lblFanarttv.TabIndex = 106
        Me.lblFanarttv.Text = "Please support Fanart.tv by visiting the website:"
        Me.lblFanarttv.Visible = False
        '
        'frmShowAlbumArt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(856, 487)
        Me.Controls.Add(Me.lblFanarttv)
        Me.Controls.Add(Me.btnStopSearching)
        Me.Controls.Add(Me.hyperlinklanarttv)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.CheckEdit1)
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.lblTopInfo)
        Me.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.GalleryControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.IconOptions.Icon = CType(resources.GetObject("frmShowAlbumArt.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(858, 519)
        Me.Name = "frmShowAlbumArt"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Find Album Artwork"
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GalleryControl1.ResumeLayout(False)
        CType(Me.lbxReleases, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.cboAlbumArtist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextAlbum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GalleryControl1 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient1 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbxReleases As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblTopInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar4 As DevExpress.XtraBars.Bar
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barBtnEPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barBtnImportSourceFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btlFindFromLocalFolders As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cboAlbumArtist As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnScrape As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TextAlbum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarButtonPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents hyperlinklanarttv As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents btnStopSearching As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFanarttv As DevExpress.XtraEditors.LabelControl
End Class
