' Stand-in for the DevExpress controls: tab panes (TabControl/TabPage), accordion side bar, and gallery of pictures.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.Utils.Animation
    Public Enum Transitions
        Fade = 0
        Slide = 1
        Push = 2
        Shape = 3
        Comb = 4
        Cover = 5
        Dissolve = 6
        Clock = 7
        SegmentedFade = 8
        Zoom = 9
    End Enum
End Namespace

Namespace DevExpress.Utils.Drawing
    Public Enum ImageLayoutMode
        [Default] = 0
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
        Stretch
        ZoomInside
        ZoomOutside
        StretchHorizontal
        StretchVertical
        Squeeze
    End Enum
End Namespace

Namespace DevExpress.XtraBars.Navigation

    Public Enum ItemShowMode
        [Default] = 0
        Image = 1
        Text = 2
        ImageAndText = 3
        ImageOrText = 4
    End Enum

    Public Enum ScrollBarMode
        [Default] = 0
        Auto = 1
        Fluent = 2
        Touch = 3
        Hidden = 4
    End Enum

    Public Enum ElementStyle
        Group = 0
        Item = 1
    End Enum

    Public Enum AccordionControlState
        Normal = 0
        Minimized = 1
    End Enum

    Public Enum AccordionControlResizeMode
        [Default] = 0
        InnerResizeZone = 1
        ControlBounds = 2
        None = 3
    End Enum

    Public Enum AccordionControlViewType
        Standard = 0
        HamburgerMenu = 1
    End Enum

    Public Class NavigationPageProperties
        Public Property ShowMode As ItemShowMode
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
    End Class

    Public Class PageImageOptions
        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    ''' <summary>A page of a TabPane (a TabPage); Caption is the tab text.</summary>
    Public Class NavigationPageBase
        Inherits TabPage

        Public ReadOnly Property Properties As New NavigationPageProperties
        Public ReadOnly Property ImageOptions As New PageImageOptions
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property ItemShowMode As ItemShowMode

        Public Property Caption As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

    End Class

    Public Class TabNavigationPage
        Inherits NavigationPageBase
    End Class

    Public Class NavigationPageEventArgs
        Inherits EventArgs
        Public ReadOnly Property Page As NavigationPageBase
        Public Sub New(page As NavigationPageBase)
            Me.Page = page
        End Sub
    End Class

    Public Class SelectedPageChangedEventArgs
        Inherits NavigationPageEventArgs
        Public ReadOnly Property OldPage As NavigationPageBase
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            MyBase.New(page)
            Me.OldPage = oldPage
        End Sub
    End Class

    Public Delegate Sub SelectedPageChangedEventHandler(sender As Object, e As SelectedPageChangedEventArgs)

    Public Class SelectedPageChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property OldPage As NavigationPageBase
        Public ReadOnly Property Page As NavigationPageBase
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            Me.OldPage = oldPage : Me.Page = page
        End Sub
    End Class

    Public Delegate Sub SelectedPageChangingEventHandler(sender As Object, e As SelectedPageChangingEventArgs)

    Public Class NavigationPageCollection
        Inherits Collection(Of NavigationPageBase)

        Private ReadOnly _owner As TabControl

        Friend Sub New(owner As TabControl)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As NavigationPageBase)
            MyBase.InsertItem(index, item)
            If Not _owner.TabPages.Contains(item) Then _owner.TabPages.Add(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            _owner.TabPages.Remove(Me(index))
            MyBase.RemoveItem(index)
        End Sub

        Public Sub AddRange(pages As NavigationPageBase())
            For Each p In pages
                Add(p)
            Next
        End Sub
    End Class

    ''' <summary>Pages with tab headers (TabControl); SelectedPageChanging/SelectedPageChanged follow tab changes.</summary>
    Public Class TabPane
        Inherits TabControl
        Implements ISupportInitialize

        Private _lastPage As NavigationPageBase

        Public Event SelectedPageChanged As SelectedPageChangedEventHandler
        Public Event SelectedPageChanging As SelectedPageChangingEventHandler

        Public Sub New()
            Pages = New NavigationPageCollection(Me)
        End Sub

        Public ReadOnly Property Pages As NavigationPageCollection
        Public ReadOnly Property PageProperties As New NavigationPageProperties
        Public ReadOnly Property AppearanceButton As New StateAppearances
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property TransitionType As DevExpress.Utils.Animation.Transitions
        Public Property RegularSize As Size

        Public Property SelectedPage As NavigationPageBase
            Get
                Return TryCast(SelectedTab, NavigationPageBase)
            End Get
            Set(value As NavigationPageBase)
                If value IsNot Nothing Then SelectedTab = value
            End Set
        End Property

        Protected Overrides Sub OnSelecting(e As TabControlCancelEventArgs)
            MyBase.OnSelecting(e)
            Dim args As New SelectedPageChangingEventArgs(_lastPage, TryCast(e.TabPage, NavigationPageBase))
            RaiseEvent SelectedPageChanging(Me, args)
            If args.Cancel Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Dim page = SelectedPage
            If page Is _lastPage Then Return
            Dim old = _lastPage
            _lastPage = page
            RaiseEvent SelectedPageChanged(Me, New SelectedPageChangedEventArgs(old, page))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _lastPage = SelectedPage
        End Sub
    End Class

    Public Class AccordionContentContainer
        Inherits Panel
    End Class

    Public Class AccordionOptionsMinimizing
        Public Property AllowMinimizeMode As DefaultBoolean
        Public Property State As AccordionControlState
    End Class

    ''' <summary>An entry of the accordion: a header (unless HeaderVisible is False) and, when expanded, its content.</summary>
    Public Class AccordionControlElement
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property Expanded As Boolean
        Public Property HeaderVisible As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Style As ElementStyle
        Public Property ContentContainer As AccordionContentContainer
        Public Property Tag As Object
        Public Property Hint As String = ""
        Public ReadOnly Property Appearance As New StateAppearances
        Public ReadOnly Property ImageOptions As New PageImageOptions
        Public ReadOnly Property Elements As New AccordionControlElementCollection

        Public Event Click As EventHandler

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class AccordionControlElementCollection
        Inherits Collection(Of AccordionControlElement)

        Public Sub AddRange(items As AccordionControlElement())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    ''' <summary>Side bar that stacks its elements top-down: a header label per element, the content of expanded ones below it.</summary>
    Public Class AccordionControl
        Inherits Panel
        Implements ISupportInitialize

        Public ReadOnly Property Elements As New AccordionControlElementCollection
        Public ReadOnly Property OptionsMinimizing As New AccordionOptionsMinimizing
        Public Property ResizeMode As AccordionControlResizeMode
        Public Property ScrollBarMode As ScrollBarMode
        Public Property ShowGroupExpandButtons As Boolean = True
        Public Property ShowItemExpandButtons As Boolean = True
        Public Property ViewType As AccordionControlViewType
        Public ReadOnly Property Appearance As New StateAppearances

        Public Event ElementClick As EventHandler

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _collapsedWidth = Width
            Arrange()
        End Sub

        Private _collapsedWidth As Integer
        Private _open As Boolean

        ''' <summary>Hamburger view: the bar keeps its designer width and a top button opens it (over the form) to MaximumSize.</summary>
        Private Sub ToggleOpen()
            _open = Not _open
            Width = If(_open, If(MaximumSize.Width > 0, MaximumSize.Width, 250), _collapsedWidth)
            If _open Then BringToFront()
            Arrange()
        End Sub

        ''' <summary>Lays out the headers and expanded contents from the top.</summary>
        Public Sub Arrange()
            For Each l In Controls.OfType(Of Label)().Where(Function(x) TypeOf x.Tag Is AccordionControlElement OrElse Object.Equals(x.Tag, "menu")).ToList()
                Controls.Remove(l)
                l.Dispose()
            Next
            Dim y = 0
            If ViewType = AccordionControlViewType.HamburgerMenu Then
                Dim menu As New Label With {.Text = "≡", .Tag = "menu", .Location = New Point(0, 0), .Size = New Size(40, 28), .TextAlign = ContentAlignment.MiddleCenter,
                                            .Font = New Font(Font.FontFamily, 14), .Cursor = Cursors.Hand}
                AddHandler menu.Click, Sub() ToggleOpen()
                Controls.Add(menu)
                y = menu.Height
                If Not _open Then
                    For Each el In Elements
                        If el.ContentContainer IsNot Nothing Then el.ContentContainer.Visible = False
                    Next
                    Return
                End If
            ElseIf OptionsMinimizing.State = AccordionControlState.Normal AndAlso MaximumSize.Width > Width Then
                Width = MaximumSize.Width
            End If
            For Each el In Elements
                ArrangeElement(el, y)
            Next
        End Sub

        Private Sub ArrangeElement(el As AccordionControlElement, ByRef y As Integer)
            If Not el.Visible Then Return
            If el.HeaderVisible Then
                Dim l As New Label With {.Text = el.Text, .Tag = el, .AutoSize = False, .Location = New Point(0, y), .Width = ClientSize.Width, .Height = 26,
                                         .TextAlign = ContentAlignment.MiddleLeft, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
                If el.Appearance.Normal.FontSet Then l.Font = el.Appearance.Normal.Font
                AddHandler l.Click, Sub()
                                        el.Expanded = Not el.Expanded
                                        el.RaiseClick()
                                        RaiseEvent ElementClick(el, EventArgs.Empty)
                                        Arrange()
                                    End Sub
                Controls.Add(l)
                y += l.Height
            End If
            If el.ContentContainer IsNot Nothing Then
                el.ContentContainer.Visible = el.Expanded
                If el.Expanded Then
                    el.ContentContainer.Location = New Point(0, y)
                    el.ContentContainer.Width = ClientSize.Width
                    y += el.ContentContainer.Height
                End If
            End If
            If el.Expanded Then
                For Each c In el.Elements
                    ArrangeElement(c, y)
                Next
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Class GalleryItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As GalleryItem
        Public ReadOnly Property Gallery As GalleryControlGallery
        Public Sub New(gallery As GalleryControlGallery, item As GalleryItem)
            Me.Gallery = gallery : Me.Item = item
        End Sub
    End Class

    Public Delegate Sub GalleryItemClickEventHandler(sender As Object, e As GalleryItemClickEventArgs)

    Public Class GalleryItemImageOptions
        Public Property Image As Image
        Public Property HoverImage As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
    End Class

    ''' <summary>A picture with a caption and description in a gallery group.</summary>
    Public Class GalleryItem
        Public Property Caption As String = ""
        Public Property Description As String = ""
        Public Property Hint As String = ""
        Public Property Tag As Object
        Public Property Value As Object
        Public Property Checked As Boolean
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property ImageOptions As New GalleryItemImageOptions
        Public Property GalleryGroup As GalleryItemGroup

        Public Sub New()
        End Sub

        Public Sub New(image As Image, caption As String, description As String)
            ImageOptions.Image = image : Me.Caption = caption : Me.Description = description
        End Sub

        Public Sub New(image As Image, hoverImage As Image, caption As String, description As String)
            Me.New(image, caption, description)
            ImageOptions.HoverImage = hoverImage
        End Sub

        Public Property Image As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(value As Image)
                ImageOptions.Image = value
            End Set
        End Property

        ''' <summary>A copy with the same picture, texts and tag (not in a group).</summary>
        Public Function Clone() As GalleryItem
            Return New GalleryItem(Image, Caption, Description) With {.Hint = Hint, .Tag = Tag, .Value = Value, .Checked = Checked}
        End Function
    End Class

    Public Class GalleryItemCollection
        Inherits NotifyingCollection(Of GalleryItem)

        Private ReadOnly _group As GalleryItemGroup

        Friend Sub New(group As GalleryItemGroup)
            _group = group
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GalleryItem)
            item.GalleryGroup = _group
            MyBase.InsertItem(index, item)
        End Sub

        Public Overloads Sub AddRange(items As GalleryItem())
            MyBase.AddRange(items)
        End Sub
    End Class

    Public Class GalleryItemGroup
        Public Property Caption As String = ""
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Public ReadOnly Property Items As GalleryItemCollection
        Public Property Gallery As GalleryControlGallery

        Public Sub New()
            Items = New GalleryItemCollection(Me)
            AddHandler Items.CollectionChanged, Sub() If Gallery IsNot Nothing Then Gallery.Changed()
        End Sub
    End Class

    Public Class GalleryItemGroupCollection
        Inherits NotifyingCollection(Of GalleryItemGroup)

        Private ReadOnly _gallery As GalleryControlGallery

        Friend Sub New(gallery As GalleryControlGallery)
            _gallery = gallery
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GalleryItemGroup)
            item.Gallery = _gallery
            MyBase.InsertItem(index, item)
        End Sub

        Public Overloads Sub AddRange(items As GalleryItemGroup())
            MyBase.AddRange(items)
        End Sub
    End Class

    ''' <summary>The gallery of a GalleryControl: groups of items, image size, click events.</summary>
    Public Class GalleryControlGallery
        Private ReadOnly _owner As GalleryControl
        Private _imageSize As New Size(64, 64)

        Public Event ItemClick As GalleryItemClickEventHandler
        Public Event ItemDoubleClick As GalleryItemClickEventHandler

        Friend Sub New(owner As GalleryControl)
            _owner = owner
            Groups = New GalleryItemGroupCollection(Me)
            AddHandler Groups.CollectionChanged, Sub() Changed()
        End Sub

        Public ReadOnly Property Groups As GalleryItemGroupCollection
        Public Property ShowItemText As Boolean
        Public Property ShowGroupCaption As Boolean = True
        Public Property FixedImageSize As Boolean
        Public Property ItemImageLayout As DevExpress.Utils.Drawing.ImageLayoutMode
        Public Property ItemAutoSizeMode As DevExpress.XtraBars.Ribbon.Gallery.GalleryItemAutoSizeMode
        Public ReadOnly Property Appearance As New StateAppearances

        Public Property ImageSize As Size
            Get
                Return _imageSize
            End Get
            Set(value As Size)
                _imageSize = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            _owner.RebuildTiles()
        End Sub

        Friend Sub RaiseItemClick(item As GalleryItem, doubleClick As Boolean)
            Dim e As New GalleryItemClickEventArgs(Me, item)
            If doubleClick Then
                RaiseEvent ItemDoubleClick(_owner, e)
                _owner.RaiseItemDoubleClick(e)
            Else
                RaiseEvent ItemClick(_owner, e)
                _owner.RaiseItemClick(e)
            End If
        End Sub

        Public Function GetCheckedItems() As List(Of GalleryItem)
            Return Groups.SelectMany(Function(g) g.Items).Where(Function(i) i.Checked).ToList()
        End Function

    End Class

    ''' <summary>Client area of a GalleryControl (where the tiles are laid out).</summary>
    Public Class GalleryControlClient
        Inherits FlowLayoutPanel

        Private _gallery As GalleryControl

        Public Sub New()
            AutoScroll = True
            WrapContents = True
        End Sub

        Public Property GalleryControl As GalleryControl
            Get
                Return _gallery
            End Get
            Set(value As GalleryControl)
                _gallery = value
                Dock = DockStyle.Fill
            End Set
        End Property
    End Class

    ''' <summary>Gallery of pictures: each item is a picture tile with its caption; clicks raise ItemClick/ItemDoubleClick.</summary>
    Public Class GalleryControl
        Inherits Panel
        Implements ISupportInitialize

        Private _client As GalleryControlClient
        Private _initDepth As Integer

        Public Event ItemClick As GalleryItemClickEventHandler
        Public Event ItemDoubleClick As GalleryItemClickEventHandler

        Public Sub New()
            Gallery = New GalleryControlGallery(Me)
            BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Gallery As GalleryControlGallery
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Friend Sub RaiseItemClick(e As GalleryItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        Friend Sub RaiseItemDoubleClick(e As GalleryItemClickEventArgs)
            RaiseEvent ItemDoubleClick(Me, e)
        End Sub

        Private ReadOnly Property Client As GalleryControlClient
            Get
                If _client Is Nothing Then _client = Controls.OfType(Of GalleryControlClient)().FirstOrDefault()
                If _client Is Nothing Then
                    _client = New GalleryControlClient With {.GalleryControl = Me}
                    Controls.Add(_client)
                End If
                Return _client
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is GalleryControlClient Then
                _client = DirectCast(e.Control, GalleryControlClient)
                _client.Dock = DockStyle.Fill
            End If
        End Sub

        Friend Sub RebuildTiles()
            If _initDepth > 0 Then Return
            Dim c = Client
            c.SuspendLayout()
            For Each t In c.Controls.Cast(Of Control)().ToList()
                c.Controls.Remove(t)
                t.Dispose()
            Next
            Dim sz = Gallery.ImageSize
            For Each g In Gallery.Groups
                If Not g.Visible Then Continue For
                If Gallery.ShowGroupCaption AndAlso g.Caption <> "" Then
                    Dim cap As New Label With {.Text = g.Caption, .AutoSize = False, .Width = Math.Max(50, c.ClientSize.Width - 25), .Height = 20, .Font = New Font(Font, FontStyle.Bold)}
                    c.Controls.Add(cap)
                    c.SetFlowBreak(cap, True)
                End If
                For Each it In g.Items
                    If Not it.Visible Then Continue For
                    Dim item = it
                    Dim tile As New Panel With {.Size = New Size(sz.Width + 6, sz.Height + If(Gallery.ShowItemText, 40, 6)), .Margin = New Padding(3)}
                    Dim pic As New PictureBox With {.Image = item.Image, .SizeMode = If(Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.Stretch, PictureBoxSizeMode.StretchImage, PictureBoxSizeMode.Zoom),
                                                    .Bounds = New Rectangle(3, 3, sz.Width, sz.Height)}
                    tile.Controls.Add(pic)
                    If Gallery.ShowItemText Then
                        tile.Controls.Add(New Label With {.Text = item.Caption & If(item.Description <> "", Environment.NewLine & item.Description, ""),
                                                          .Bounds = New Rectangle(0, sz.Height + 4, sz.Width + 6, 36), .TextAlign = ContentAlignment.TopCenter})
                    End If
                    For Each part As Control In tile.Controls.Cast(Of Control)().Concat({tile})
                        AddHandler part.Click, Sub() Gallery.RaiseItemClick(item, False)
                        AddHandler part.DoubleClick, Sub() Gallery.RaiseItemClick(item, True)
                        If item.Hint <> "" Then DevExpress.XtraEditors.StubUi.SetToolTip(part, item.Hint)
                    Next
                    c.Controls.Add(tile)
                Next
                If c.Controls.Count > 0 Then c.SetFlowBreak(c.Controls(c.Controls.Count - 1), True)
            Next
            c.ResumeLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initDepth += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initDepth > 0 Then _initDepth -= 1
            RebuildTiles()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon.Gallery

    Public Enum GalleryItemAutoSizeMode
        [Default] = 0
        None = 1
        ImageSize = 2
        Vertical = 3
    End Enum

End Namespace
