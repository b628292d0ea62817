Partial Class frmMusicVideoScraper2
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim ItemTemplateBase1 As DevExpress.XtraEditors.TableLayout.ItemTemplateBase = New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TableColumnDefinition1 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition2 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TemplatedItemElement1 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement2 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement3 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement4 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement5 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement6 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition1 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim TableRowDefinition2 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim TableRowDefinition3 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmMusicVideoScraper2))
        GalleryControl1 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        GalleryControlClient1 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        btnSaveAll = New DevExpress.XtraEditors.SimpleButton()
        btnClose = New DevExpress.XtraEditors.SimpleButton()
        btnScrape = New DevExpress.XtraEditors.SimpleButton()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        lbxReleases = New DevExpress.XtraEditors.ListBoxControl()
        GalleryControl2 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        GalleryControlClient2 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        TabPane1 = New DevExpress.XtraBars.Navigation.TabPane()
        TabNavigationPage1 = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        TabNavigationPage2 = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        GalleryControl3 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        GalleryControlClient3 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        TabNavigationPage3 = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        GalleryControl4 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        GalleryControlClient4 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        btnRemoveAll = New DevExpress.XtraEditors.SimpleButton()
        GroupBox1 = New DevExpress.XtraEditors.GroupControl()
        lbxTags = New DevExpress.XtraEditors.ListBoxControl()
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        PopUpMenuEdit = New DevExpress.XtraBars.BarButtonItem()
        PopUpMenuAddSimpleTag = New DevExpress.XtraBars.BarButtonItem()
        PopUpMenuAddPerformer = New DevExpress.XtraBars.BarButtonItem()
        BarHeaderItem1 = New DevExpress.XtraBars.BarHeaderItem()
        PopUpMenuDelete = New DevExpress.XtraBars.BarButtonItem()
        PopUpStaticLine = New DevExpress.XtraBars.BarStaticItem()
        PopUpMenuAddGenre = New DevExpress.XtraBars.BarButtonItem()
        txtAlbum = New DevExpress.XtraEditors.TextEdit()
        Label2 = New DevExpress.XtraEditors.LabelControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        txtArtist = New DevExpress.XtraEditors.TextEdit()
        MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        txtConcertName = New DevExpress.XtraEditors.TextEdit()
        SplitContainerMain = New DevExpress.XtraEditors.SplitContainerControl()
        SplitContainerGallery = New DevExpress.XtraEditors.SplitContainerControl()
        GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        txtUserGenre = New DevExpress.XtraEditors.TextEdit()
        LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        txtUserYear = New DevExpress.XtraEditors.TextEdit()
        LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        txtUserAlbum = New DevExpress.XtraEditors.TextEdit()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        txtUserArtist = New DevExpress.XtraEditors.TextEdit()
        btnCancelBatchProcessing = New DevExpress.XtraEditors.SimpleButton()
        btnSaveNFOs = New DevExpress.XtraEditors.SimpleButton()
        PopupMenu1 = New DevExpress.XtraBars.PopupMenu(components)
        btnSaveArtOnly = New DevExpress.XtraEditors.SimpleButton()
        CType(GalleryControl1, ComponentModel.ISupportInitialize).BeginInit()
        GalleryControl1.SuspendLayout()
        CType(lbxReleases, ComponentModel.ISupportInitialize).BeginInit()
        CType(GalleryControl2, ComponentModel.ISupportInitialize).BeginInit()
        GalleryControl2.SuspendLayout()
        CType(TabPane1, ComponentModel.ISupportInitialize).BeginInit()
        TabPane1.SuspendLayout()
        TabNavigationPage1.SuspendLayout()
        TabNavigationPage2.SuspendLayout()
        CType(GalleryControl3, ComponentModel.ISupportInitialize).BeginInit()
        GalleryControl3.SuspendLayout()
        TabNavigationPage3.SuspendLayout()
        CType(GalleryControl4, ComponentModel.ISupportInitialize).BeginInit()
        GalleryControl4.SuspendLayout()
        CType(GroupBox1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox1.SuspendLayout()
        CType(lbxTags, ComponentModel.ISupportInitialize).BeginInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtAlbum.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtArtist.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(txtConcertName.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerMain, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerMain.Panel1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerMain.Panel1.SuspendLayout()
        CType(SplitContainerMain.Panel2, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerMain.Panel2.SuspendLayout()
        SplitContainerMain.SuspendLayout()
        CType(SplitContainerGallery, ComponentModel.ISupportInitialize).BeginInit()
        CType(SplitContainerGallery.Panel1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerGallery.Panel1.SuspendLayout()
        CType(SplitContainerGallery.Panel2, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainerGallery.Panel2.SuspendLayout()
        SplitContainerGallery.SuspendLayout()
        CType(GroupControl2, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl2.SuspendLayout()
        CType(txtUserGenre.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtUserYear.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtUserAlbum.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtUserArtist.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GalleryControl1
        ' 
        GalleryControl1.Controls.Add(GalleryControlClient1)
        GalleryControl1.Dock = DockStyle.Fill
        GalleryControl1.Gallery.ImageSize = New Size(180, 180)
        GalleryControl1.Gallery.ShowItemText = True
        GalleryControl1.Location = New Point(0, 0)
        GalleryControl1.Name = "GalleryControl1"
        GalleryControl1.Size = New Size(502, 267)
        GalleryControl1.TabIndex = 57
        GalleryControl1.Text = "GalleryControl1"
        ' 
        ' GalleryControlClient1
        ' 
        GalleryControlClient1.GalleryControl = GalleryControl1
        GalleryControlClient1.Location = New Point(2, 2)
        GalleryControlClient1.Size = New Size(481, 263)
        ' 
        ' btnSaveAll
        ' 
        btnSaveAll.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSaveAll.Location = New Point(757, 573)
        btnSaveAll.Name = "btnSaveAll"
        btnSaveAll.Size = New Size(78, 23)
        btnSaveAll.TabIndex = 59
        btnSaveAll.Text = "Save All"
        ' 
        ' btnClose
        ' 
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnClose.Location = New Point(841, 573)
        btnClose.Name = "btnClose"
        btnClose.Size = New Size(78, 23)
        btnClose.TabIndex = 60
        btnClose.Text = "Close"
        ' 
        ' btnScrape
        ' 
        btnScrape.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        btnScrape.Location = New Point(332, 27)
        btnScrape.Name = "btnScrape"
        btnScrape.Size = New Size(47, 21)
        btnScrape.TabIndex = 8
        btnScrape.Text = "Scrape"
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(17, 83)
        Label1.Name = "Label1"
        Label1.Size = New Size(62, 13)
        Label1.TabIndex = 60
        Label1.Text = "Search Text:"
        ' 
        ' lbxReleases
        ' 
        lbxReleases.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lbxReleases.Appearance.Font = New Font("Consolas", 8.25F)
        lbxReleases.Appearance.Options.UseFont = True
        lbxReleases.Enabled = False
        lbxReleases.Location = New Point(87, 106)
        lbxReleases.Name = "lbxReleases"
        lbxReleases.Size = New Size(292, 47)
        lbxReleases.SortOrder = SortOrder.Ascending
        lbxReleases.TabIndex = 63
        ' 
        ' GalleryControl2
        ' 
        GalleryControl2.Controls.Add(GalleryControlClient2)
        GalleryControl2.Dock = DockStyle.Fill
        GalleryControl2.Gallery.ImageSize = New Size(180, 180)
        GalleryControl2.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.TopLeft
        GalleryControl2.Gallery.ShowItemText = True
        GalleryControl2.Location = New Point(0, 0)
        GalleryControl2.Name = "GalleryControl2"
        GalleryControl2.Size = New Size(502, 251)
        GalleryControl2.TabIndex = 64
        GalleryControl2.Text = "Selected Art"
        ' 
        ' GalleryControlClient2
        ' 
        GalleryControlClient2.GalleryControl = GalleryControl2
        GalleryControlClient2.Location = New Point(2, 2)
        GalleryControlClient2.Size = New Size(481, 247)
        ' 
        ' TabPane1
        ' 
        TabPane1.AppearanceButton.Hovered.Font = New Font("Tahoma", 11.25F, FontStyle.Bold)
        TabPane1.AppearanceButton.Hovered.Options.UseFont = True
        TabPane1.AppearanceButton.Normal.Font = New Font("Tahoma", 9.75F, FontStyle.Bold)
        TabPane1.AppearanceButton.Normal.Options.UseFont = True
        TabPane1.AppearanceButton.Pressed.Font = New Font("Tahoma", 12F, FontStyle.Bold)
        TabPane1.AppearanceButton.Pressed.Options.UseFont = True
        TabPane1.Controls.Add(TabNavigationPage1)
        TabPane1.Controls.Add(TabNavigationPage2)
        TabPane1.Controls.Add(TabNavigationPage3)
        TabPane1.Dock = DockStyle.Fill
        TabPane1.Font = New Font("Tahoma", 11.25F, FontStyle.Bold)
        TabPane1.Location = New Point(0, 0)
        TabPane1.Name = "TabPane1"
        TabPane1.PageProperties.AppearanceCaption.Font = New Font("Tahoma", 12F, FontStyle.Bold)
        TabPane1.PageProperties.AppearanceCaption.Options.UseFont = True
        TabPane1.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {TabNavigationPage1, TabNavigationPage2, TabNavigationPage3})
        TabPane1.RegularSize = New Size(502, 300)
        TabPane1.SelectedPage = TabNavigationPage1
        TabPane1.Size = New Size(502, 300)
        TabPane1.TabIndex = 65
        TabPane1.Text = "TabPane1"
        TabPane1.TransitionType = DevExpress.Utils.Animation.Transitions.Slide
        ' 
        ' TabNavigationPage1
        ' 
        TabNavigationPage1.Caption = "Posters"
        TabNavigationPage1.Controls.Add(GalleryControl1)
        TabNavigationPage1.Font = New Font("Tahoma", 12F, FontStyle.Bold)
        TabNavigationPage1.ItemShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage1.Name = "TabNavigationPage1"
        TabNavigationPage1.Properties.AppearanceCaption.Font = New Font("Tahoma", 9.75F, FontStyle.Bold)
        TabNavigationPage1.Properties.AppearanceCaption.Options.UseFont = True
        TabNavigationPage1.Properties.ShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage1.Size = New Size(502, 267)
        ' 
        ' TabNavigationPage2
        ' 
        TabNavigationPage2.Caption = "Fanart"
        TabNavigationPage2.Controls.Add(GalleryControl3)
        TabNavigationPage2.Font = New Font("Tahoma", 9.75F, FontStyle.Bold)
        TabNavigationPage2.ItemShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage2.Name = "TabNavigationPage2"
        TabNavigationPage2.Properties.AppearanceCaption.Font = New Font("Tahoma", 9.75F, FontStyle.Bold)
        TabNavigationPage2.Properties.AppearanceCaption.Options.UseFont = True
        TabNavigationPage2.Properties.ShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage2.Size = New Size(500, 257)
        ' 
        ' GalleryControl3
        ' 
        GalleryControl3.Controls.Add(GalleryControlClient3)
        GalleryControl3.Dock = DockStyle.Fill
        GalleryControl3.Gallery.ImageSize = New Size(180, 180)
        GalleryControl3.Gallery.ShowItemText = True
        GalleryControl3.Location = New Point(0, 0)
        GalleryControl3.Name = "GalleryControl3"
        GalleryControl3.Size = New Size(500, 257)
        GalleryControl3.TabIndex = 58
        GalleryControl3.Text = "GalleryControl3"
        ' 
        ' GalleryControlClient3
        ' 
        GalleryControlClient3.GalleryControl = GalleryControl3
        GalleryControlClient3.Location = New Point(0, 0)
        GalleryControlClient3.Size = New Size(0, 0)
        ' 
        ' TabNavigationPage3
        ' 
        TabNavigationPage3.Caption = "Performers"
        TabNavigationPage3.Controls.Add(GalleryControl4)
        TabNavigationPage3.Font = New Font("Tahoma", 12F, FontStyle.Bold)
        TabNavigationPage3.ItemShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage3.Name = "TabNavigationPage3"
        TabNavigationPage3.Properties.AppearanceCaption.Font = New Font("Tahoma", 9.75F, FontStyle.Bold)
        TabNavigationPage3.Properties.AppearanceCaption.Options.UseFont = True
        TabNavigationPage3.Properties.ShowMode = DevExpress.XtraBars.Navigation.ItemShowMode.ImageAndText
        TabNavigationPage3.Size = New Size(500, 257)
        ' 
        ' GalleryControl4
        ' 
        GalleryControl4.Controls.Add(GalleryControlClient4)
        GalleryControl4.Dock = DockStyle.Fill
        GalleryControl4.Gallery.ImageSize = New Size(180, 180)
        GalleryControl4.Gallery.ShowItemText = True
        GalleryControl4.Location = New Point(0, 0)
        GalleryControl4.Name = "GalleryControl4"
        GalleryControl4.Size = New Size(500, 257)
        GalleryControl4.TabIndex = 59
        GalleryControl4.Text = "GalleryControl4"
        ' 
        ' GalleryControlClient4
        ' 
        GalleryControlClient4.GalleryControl = GalleryControl4
        GalleryControlClient4.Location = New Point(0, 0)
        GalleryControlClient4.Size = New Size(0, 0)
        ' 
        ' btnRemoveAll
        ' 
        btnRemoveAll.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnRemoveAll.Location = New Point(12, 573)
        btnRemoveAll.Name = "btnRemoveAll"
        btnRemoveAll.Size = New Size(79, 23)
        btnRemoveAll.TabIndex = 67
        btnRemoveAll.Text = "Remove All"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.AutoSize = True
        GroupBox1.Controls.Add(lbxTags)
        GroupBox1.Location = New Point(3, 288)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(391, 274)
        GroupBox1.TabIndex = 68
        GroupBox1.Text = "Concert Tags:"
        ' 
        ' lbxTags
        ' 
        lbxTags.AllowHtmlDraw = DevExpress.Utils.DefaultBoolean.True
        lbxTags.Appearance.Font = New Font("Consolas", 8.25F)
        lbxTags.Appearance.Options.UseFont = True
        lbxTags.Dock = DockStyle.Fill
        lbxTags.ItemAutoHeight = True
        lbxTags.ItemHeight = 49
        lbxTags.Location = New Point(2, 23)
        lbxTags.Margin = New Padding(0)
        lbxTags.MultiColumn = True
        lbxTags.Name = "lbxTags"
        lbxTags.Size = New Size(387, 249)
        lbxTags.TabIndex = 0
        TableColumnDefinition1.Length.Value = 80.0R
        TableColumnDefinition2.Length.Value = 311.0R
        ItemTemplateBase1.Columns.Add(TableColumnDefinition1)
        ItemTemplateBase1.Columns.Add(TableColumnDefinition2)
        TemplatedItemElement1.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement1.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement1.FieldName = "TagName"
        TemplatedItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement1.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement1.Text = "TagName"
        TemplatedItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement2.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement2.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement2.ColumnIndex = 1
        TemplatedItemElement2.FieldName = "TagValue"
        TemplatedItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement2.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement2.Text = "TagValue"
        TemplatedItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement3.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement3.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement3.FieldName = "TagName2"
        TemplatedItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement3.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement3.RowIndex = 1
        TemplatedItemElement3.Text = "TagName2"
        TemplatedItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement4.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement4.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement4.ColumnIndex = 1
        TemplatedItemElement4.FieldName = "TagValue2"
        TemplatedItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement4.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement4.RowIndex = 1
        TemplatedItemElement4.Text = "TagValue2"
        TemplatedItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement5.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement5.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement5.FieldName = "TagName3"
        TemplatedItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement5.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement5.RowIndex = 2
        TemplatedItemElement5.Text = "TagName3"
        TemplatedItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement6.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement6.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement6.ColumnIndex = 1
        TemplatedItemElement6.FieldName = "TagValue3"
        TemplatedItemElement6.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement6.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement6.RowIndex = 2
        TemplatedItemElement6.Text = "TagValue3"
        TemplatedItemElement6.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        ItemTemplateBase1.Elements.Add(TemplatedItemElement1)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement2)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement3)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement4)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement5)
        ItemTemplateBase1.Elements.Add(TemplatedItemElement6)
        ItemTemplateBase1.Name = "TagTemplate"
        TableRowDefinition1.AutoHeight = True
        TableRowDefinition1.Length.Value = 15.0R
        TableRowDefinition2.AutoHeight = True
        TableRowDefinition2.Length.Value = 15.0R
        TableRowDefinition3.AutoHeight = True
        TableRowDefinition3.Length.Value = 15.0R
        ItemTemplateBase1.Rows.Add(TableRowDefinition1)
        ItemTemplateBase1.Rows.Add(TableRowDefinition2)
        ItemTemplateBase1.Rows.Add(TableRowDefinition3)
        lbxTags.Templates.Add(ItemTemplateBase1)
        ' 
        ' BarManager1
        ' 
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {PopUpMenuEdit, PopUpMenuAddSimpleTag, PopUpMenuAddPerformer, BarHeaderItem1, PopUpMenuDelete, PopUpStaticLine, PopUpMenuAddGenre})
        BarManager1.MaxItemId = 7
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(928, 0)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 608)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(928, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 0)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 608)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(928, 0)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 608)
        ' 
        ' PopUpMenuEdit
        ' 
        PopUpMenuEdit.Caption = "Edit"
        PopUpMenuEdit.Id = 0
        PopUpMenuEdit.Name = "PopUpMenuEdit"
        ' 
        ' PopUpMenuAddSimpleTag
        ' 
        PopUpMenuAddSimpleTag.Caption = "Add Simple Tag"
        PopUpMenuAddSimpleTag.Id = 1
        PopUpMenuAddSimpleTag.Name = "PopUpMenuAddSimpleTag"
        ' 
        ' PopUpMenuAddPerformer
        ' 
        PopUpMenuAddPerformer.Caption = "Add Performer"
        PopUpMenuAddPerformer.Id = 2
        PopUpMenuAddPerformer.Name = "PopUpMenuAddPerformer"
        ' 
        ' BarHeaderItem1
        ' 
        BarHeaderItem1.Caption = "BarHeaderItem1"
        BarHeaderItem1.Id = 3
        BarHeaderItem1.Name = "BarHeaderItem1"
        ' 
        ' PopUpMenuDelete
        ' 
        PopUpMenuDelete.Caption = "Delete"
        PopUpMenuDelete.Id = 4
        PopUpMenuDelete.Name = "PopUpMenuDelete"
        ' 
        ' PopUpStaticLine
        ' 
        PopUpStaticLine.Caption = "--------------------"
        PopUpStaticLine.Id = 5
        PopUpStaticLine.Name = "PopUpStaticLine"
        ' 
        ' PopUpMenuAddGenre
        ' 
        PopUpMenuAddGenre.Caption = "Add Genre"
        PopUpMenuAddGenre.Id = 6
        PopUpMenuAddGenre.Name = "PopUpMenuAddGenre"
        ' 
        ' txtAlbum
        ' 
        txtAlbum.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtAlbum.Location = New Point(86, 54)
        txtAlbum.Name = "txtAlbum"
        txtAlbum.Size = New Size(293, 20)
        txtAlbum.TabIndex = 56
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(17, 57)
        Label2.Name = "Label2"
        Label2.Size = New Size(65, 13)
        Label2.TabIndex = 2
        Label2.Text = "Concert Title:"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(17, 31)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(30, 13)
        LabelControl2.TabIndex = 0
        LabelControl2.Text = "Artist:"
        ' 
        ' txtArtist
        ' 
        txtArtist.Location = New Point(86, 29)
        txtArtist.Name = "txtArtist"
        txtArtist.Properties.Appearance.Options.UseFont = True
        txtArtist.Size = New Size(238, 20)
        txtArtist.TabIndex = 55
        ' 
        ' MarqueeProgressBarControl1
        ' 
        MarqueeProgressBarControl1.EditValue = 0
        MarqueeProgressBarControl1.Location = New Point(86, 155)
        MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        MarqueeProgressBarControl1.Size = New Size(293, 8)
        MarqueeProgressBarControl1.TabIndex = 56
        MarqueeProgressBarControl1.Visible = False
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(17, 109)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(47, 13)
        LabelControl1.TabIndex = 40
        LabelControl1.Text = "Releases:"
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Controls.Add(txtAlbum)
        GroupControl1.Controls.Add(Label1)
        GroupControl1.Controls.Add(Label2)
        GroupControl1.Controls.Add(btnScrape)
        GroupControl1.Controls.Add(LabelControl2)
        GroupControl1.Controls.Add(MarqueeProgressBarControl1)
        GroupControl1.Controls.Add(txtArtist)
        GroupControl1.Controls.Add(txtConcertName)
        GroupControl1.Controls.Add(lbxReleases)
        GroupControl1.Controls.Add(LabelControl1)
        GroupControl1.Location = New Point(3, 3)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(392, 166)
        GroupControl1.TabIndex = 69
        GroupControl1.Text = "Scrape Online:"
        ' 
        ' txtConcertName
        ' 
        txtConcertName.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtConcertName.Location = New Point(86, 80)
        txtConcertName.Name = "txtConcertName"
        txtConcertName.Properties.ReadOnly = True
        txtConcertName.Size = New Size(293, 20)
        txtConcertName.TabIndex = 61
        ' 
        ' SplitContainerMain
        ' 
        SplitContainerMain.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainerMain.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.None
        SplitContainerMain.Location = New Point(10, 3)
        SplitContainerMain.Name = "SplitContainerMain"
        ' 
        ' SplitContainerMain.Panel1
        ' 
        SplitContainerMain.Panel1.Controls.Add(SplitContainerGallery)
        SplitContainerMain.Panel1.MinSize = 370
        SplitContainerMain.Panel1.Text = "Panel1"
        ' 
        ' SplitContainerMain.Panel2
        ' 
        SplitContainerMain.Panel2.Controls.Add(GroupControl2)
        SplitContainerMain.Panel2.Controls.Add(GroupControl1)
        SplitContainerMain.Panel2.Controls.Add(GroupBox1)
        SplitContainerMain.Panel2.MinSize = 370
        SplitContainerMain.Panel2.Text = "Panel2"
        SplitContainerMain.ShowSplitGlyph = DevExpress.Utils.DefaultBoolean.True
        SplitContainerMain.Size = New Size(909, 561)
        SplitContainerMain.SplitterPosition = 502
        SplitContainerMain.TabIndex = 71
        ' 
        ' SplitContainerGallery
        ' 
        SplitContainerGallery.Dock = DockStyle.Fill
        SplitContainerGallery.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.None
        SplitContainerGallery.Horizontal = False
        SplitContainerGallery.Location = New Point(0, 0)
        SplitContainerGallery.Name = "SplitContainerGallery"
        ' 
        ' SplitContainerGallery.Panel1
        ' 
        SplitContainerGallery.Panel1.Controls.Add(TabPane1)
        SplitContainerGallery.Panel1.MinSize = 300
        SplitContainerGallery.Panel1.Text = "Panel1"
        ' 
        ' SplitContainerGallery.Panel2
        ' 
        SplitContainerGallery.Panel2.Controls.Add(GalleryControl2)
        SplitContainerGallery.Panel2.MinSize = 300
        SplitContainerGallery.Panel2.Text = "Panel2"
        SplitContainerGallery.Size = New Size(502, 561)
        SplitContainerGallery.SplitterPosition = 301
        SplitContainerGallery.TabIndex = 0
        ' 
        ' GroupControl2
        ' 
        GroupControl2.Controls.Add(txtUserGenre)
        GroupControl2.Controls.Add(LabelControl7)
        GroupControl2.Controls.Add(txtUserYear)
        GroupControl2.Controls.Add(LabelControl6)
        GroupControl2.Controls.Add(txtUserAlbum)
        GroupControl2.Controls.Add(LabelControl4)
        GroupControl2.Controls.Add(LabelControl5)
        GroupControl2.Controls.Add(txtUserArtist)
        GroupControl2.Location = New Point(3, 175)
        GroupControl2.Name = "GroupControl2"
        GroupControl2.Size = New Size(393, 107)
        GroupControl2.TabIndex = 70
        GroupControl2.Text = "Concert Tags  (Mandatory):"
        ' 
        ' txtUserGenre
        ' 
        txtUserGenre.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtUserGenre.Location = New Point(206, 80)
        txtUserGenre.Name = "txtUserGenre"
        txtUserGenre.Size = New Size(173, 20)
        txtUserGenre.TabIndex = 64
        ' 
        ' LabelControl7
        ' 
        LabelControl7.Location = New Point(167, 83)
        LabelControl7.Name = "LabelControl7"
        LabelControl7.Size = New Size(33, 13)
        LabelControl7.TabIndex = 63
        LabelControl7.Text = "Genre:"
        ' 
        ' txtUserYear
        ' 
        txtUserYear.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtUserYear.Location = New Point(86, 80)
        txtUserYear.Name = "txtUserYear"
        txtUserYear.Properties.MaskSettings.Set("MaskManagerType", GetType(DevExpress.Data.Mask.NumericMaskManager))
        txtUserYear.Properties.MaskSettings.Set("mask", "d4")
        txtUserYear.Size = New Size(44, 20)
        txtUserYear.TabIndex = 62
        ' 
        ' LabelControl6
        ' 
        LabelControl6.Location = New Point(17, 83)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Size(26, 13)
        LabelControl6.TabIndex = 61
        LabelControl6.Text = "Year:"
        ' 
        ' txtUserAlbum
        ' 
        txtUserAlbum.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtUserAlbum.Location = New Point(86, 54)
        txtUserAlbum.Name = "txtUserAlbum"
        txtUserAlbum.Size = New Size(293, 20)
        txtUserAlbum.TabIndex = 60
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Location = New Point(17, 57)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Size(65, 13)
        LabelControl4.TabIndex = 58
        LabelControl4.Text = "Concert Title:"
        ' 
        ' LabelControl5
        ' 
        LabelControl5.Location = New Point(17, 31)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Size(30, 13)
        LabelControl5.TabIndex = 57
        LabelControl5.Text = "Artist:"
        ' 
        ' txtUserArtist
        ' 
        txtUserArtist.Location = New Point(86, 28)
        txtUserArtist.Name = "txtUserArtist"
        txtUserArtist.Properties.Appearance.Options.UseFont = True
        txtUserArtist.Size = New Size(238, 20)
        txtUserArtist.TabIndex = 59
        ' 
        ' btnCancelBatchProcessing
        ' 
        btnCancelBatchProcessing.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancelBatchProcessing.DialogResult = DialogResult.Cancel
        btnCancelBatchProcessing.Location = New Point(530, 573)
        btnCancelBatchProcessing.Name = "btnCancelBatchProcessing"
        btnCancelBatchProcessing.Size = New Size(137, 23)
        btnCancelBatchProcessing.TabIndex = 72
        btnCancelBatchProcessing.Text = "Cancel Batch Processing"
        btnCancelBatchProcessing.Visible = False
        ' 
        ' btnSaveNFOs
        ' 
        btnSaveNFOs.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSaveNFOs.Location = New Point(673, 573)
        btnSaveNFOs.Name = "btnSaveNFOs"
        btnSaveNFOs.Size = New Size(78, 23)
        btnSaveNFOs.TabIndex = 73
        btnSaveNFOs.Text = "Save NFOs"
        ' 
        ' PopupMenu1
        ' 
        PopupMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(PopUpMenuEdit), New DevExpress.XtraBars.LinkPersistInfo(PopUpMenuDelete), New DevExpress.XtraBars.LinkPersistInfo(PopUpStaticLine), New DevExpress.XtraBars.LinkPersistInfo(PopUpMenuAddPerformer), New DevExpress.XtraBars.LinkPersistInfo(PopUpMenuAddGenre), New DevExpress.XtraBars.LinkPersistInfo(PopUpMenuAddSimpleTag)})
        PopupMenu1.Manager = BarManager1
        PopupMenu1.Name = "PopupMenu1"
        ' 
        ' btnSaveArtOnly
        ' 
        btnSaveArtOnly.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnSaveArtOnly.Location = New Point(97, 573)
        btnSaveArtOnly.Name = "btnSaveArtOnly"
        btnSaveArtOnly.Size = New Size(79, 23)
        btnSaveArtOnly.TabIndex = 78
        btnSaveArtOnly.Text = "Save Art Only"
        ' 
        ' frmMusicVideoScraper2
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(928, 608)
        Controls.Add(btnSaveArtOnly)
        Controls.Add(btnSaveNFOs)
        Controls.Add(btnCancelBatchProcessing)
        Controls.Add(SplitContainerMain)
        Controls.Add(btnRemoveAll)
        Controls.Add(btnClose)
        Controls.Add(btnSaveAll)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        IconOptions.Icon = CType(resources.GetObject("frmMusicVideoScraper2.IconOptions.Icon"), Icon)
        MinimumSize = New Size(797, 516)
        Name = "frmMusicVideoScraper2"
        SizeGripStyle = SizeGripStyle.Show
        Text = "Scrape a Concert and Select Poster, Fanart & Performer Art"
        CType(GalleryControl1, ComponentModel.ISupportInitialize).EndInit()
        GalleryControl1.ResumeLayout(False)
        CType(lbxReleases, ComponentModel.ISupportInitialize).EndInit()
        CType(GalleryControl2, ComponentModel.ISupportInitialize).EndInit()
        GalleryControl2.ResumeLayout(False)
        CType(TabPane1, ComponentModel.ISupportInitialize).EndInit()
        TabPane1.ResumeLayout(False)
        TabNavigationPage1.ResumeLayout(False)
        TabNavigationPage2.ResumeLayout(False)
        CType(GalleryControl3, ComponentModel.ISupportInitialize).EndInit()
        GalleryControl3.ResumeLayout(False)
        TabNavigationPage3.ResumeLayout(False)
        CType(GalleryControl4, ComponentModel.ISupportInitialize).EndInit()
        GalleryControl4.ResumeLayout(False)
        CType(GroupBox1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox1.ResumeLayout(False)
        CType(lbxTags, ComponentModel.ISupportInitialize).EndInit()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(txtAlbum.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtArtist.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        GroupControl1.PerformLayout()
        CType(txtConcertName.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(SplitContainerMain.Panel1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerMain.Panel1.ResumeLayout(False)
        CType(SplitContainerMain.Panel2, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerMain.Panel2.ResumeLayout(False)
        SplitContainerMain.Panel2.PerformLayout()
        CType(SplitContainerMain, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerMain.ResumeLayout(False)
        CType(SplitContainerGallery.Panel1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerGallery.Panel1.ResumeLayout(False)
        CType(SplitContainerGallery.Panel2, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerGallery.Panel2.ResumeLayout(False)
        CType(SplitContainerGallery, ComponentModel.ISupportInitialize).EndInit()
        SplitContainerGallery.ResumeLayout(False)
        CType(GroupControl2, ComponentModel.ISupportInitialize).EndInit()
        GroupControl2.ResumeLayout(False)
        GroupControl2.PerformLayout()
        CType(txtUserGenre.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtUserYear.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtUserAlbum.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(txtUserArtist.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(PopupMenu1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
