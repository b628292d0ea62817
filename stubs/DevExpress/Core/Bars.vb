' Stand-in for the DevExpress controls: bars and menus. A BarManager turns its bars into a MenuStrip (main menu) or ToolStrips
' inside the BarDockControls on the form, and PopupMenus into ContextMenuStrips; clicking an item raises ItemClick.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None = 0
        Left = 1
        Top = 2
        Right = 3
        Bottom = 4
        Standalone = 5
    End Enum

    Public Enum BarItemVisibility
        Always = 0
        Never = 1
        OnlyInCustomizing = 2
        OnlyInRuntime = 3
    End Enum

    Public Enum BarItemPaintStyle
        Standard = 0
        Caption = 1
        CaptionGlyph = 2
        CaptionInMenu = 3
    End Enum

    Public Enum BarButtonStyle
        [Default] = 0
        Check = 1
        DropDown = 2
        CheckDropDown = 3
    End Enum

    Public Enum BarLinkUserDefines
        None = 0
        Caption = 1
        Glyph = 2
        PaintStyle = 4
        Width = 8
        KeyTip = 16
    End Enum

    Public Enum BarItemCaptionAlignment
        [Default] = 0
        Left = 1
        Top = 2
        Right = 3
        Bottom = 4
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class BarItemImageOptions
        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DisableCustomization As Boolean
        Public Property DrawBorder As Boolean = True
        Public Property DrawDragBorder As Boolean = True
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
        Public Property Hidden As Boolean
    End Class

    ''' <summary>One appearance of an item in a bar or menu.</summary>
    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Property UserWidth As Integer
        Public Property UserCaption As String = ""
        Public Property Visible As Boolean = True

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Caption As String
            Get
                Return If(UserCaption <> "", UserCaption, Item.Caption)
            End Get
        End Property
    End Class

    ''' <summary>Designer form of a link: the item and its link settings.</summary>
    Public Class LinkPersistInfo
        Public Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Property UserDefine As BarLinkUserDefines
        Public Property UserCaption As String = ""
        Public Property UserWidth As Integer
        Public Property Visible As Boolean = True

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub

        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, userCaption As String, beginGroup As Boolean, visible As Boolean, mostRecentlyUsed As Boolean, userWidth As Integer)
            Me.Item = item : Me.UserDefine = userDefine : Me.UserCaption = If(userCaption, "") : Me.BeginGroup = beginGroup
            Me.Visible = visible : Me.UserWidth = userWidth
        End Sub

        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, beginGroup As Boolean, userWidth As Integer)
            Me.Item = item : Me.UserDefine = userDefine : Me.BeginGroup = beginGroup : Me.UserWidth = userWidth
        End Sub

        Friend Function ToLink() As BarItemLink
            Return New BarItemLink(Item) With {.BeginGroup = BeginGroup, .UserWidth = UserWidth, .Visible = Visible,
                                               .UserCaption = If((UserDefine And BarLinkUserDefines.Caption) <> 0, UserCaption, "")}
        End Function
    End Class

    ''' <summary>Links of a bar, sub-menu or popup menu; a change rebuilds what shows them.</summary>
    Public Class BarItemLinkCollection
        Inherits Collection(Of BarItemLink)

        Friend Event Changed As EventHandler

        Protected Overrides Sub InsertItem(index As Integer, item As BarItemLink)
            MyBase.InsertItem(index, item) : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim l As New BarItemLink(item)
            MyBase.Add(l)
            Return l
        End Function

        Public Overloads Function Add(item As BarItem, beginGroup As Boolean) As BarItemLink
            Dim l As New BarItemLink(item) With {.BeginGroup = beginGroup}
            MyBase.Add(l)
            Return l
        End Function

        Public Overloads Sub Remove(item As BarItem)
            For i = Count - 1 To 0 Step -1
                If Me(i).Item Is item Then RemoveAt(i)
            Next
        End Sub
    End Class

    Public Class LinksInfo
        Inherits Collection(Of LinkPersistInfo)

        Private ReadOnly _links As BarItemLinkCollection

        Friend Sub New(links As BarItemLinkCollection)
            _links = links
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As LinkPersistInfo)
            MyBase.InsertItem(index, item)
            _links.Add(item.ToLink())
        End Sub

        Public Sub AddRange(items As LinkPersistInfo())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    ''' <summary>Anything that holds links: Bar, BarSubItem, PopupMenu.</summary>
    Public Interface IBarLinksHolder
        ReadOnly Property ItemLinks As BarItemLinkCollection
    End Interface

    ''' <summary>Base of bar items: caption, state and ItemClick; each shown link is a ToolStripItem kept in step.</summary>
    Public Class BarItem
        Inherits Component

        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility = BarItemVisibility.Always
        Private _hint As String = ""
        Friend ReadOnly Shown As New List(Of ToolStripItem)

        Public Event ItemClick As ItemClickEventHandler
        Public Event ItemPress As ItemClickEventHandler
        Public Event ItemDoubleClick As ItemClickEventHandler

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Manager As BarManager
        Public Property PaintStyle As BarItemPaintStyle
        Public Property SuperTip As SuperToolTip
        Public Property Description As String = ""
        Public Property AllowRightClickInMenu As Boolean = True
        Public Property Alignment As Integer
        Public Property Border As Integer
        Public Property Width As Integer
        Public Property Size As Size
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        Public ReadOnly Property ItemAppearance As New StateAppearances
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property Glyph As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(value As Image)
                ImageOptions.Image = value
            End Set
        End Property

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, caption As String)
            Me.Manager = manager : _caption = caption
            If manager IsNot Nothing Then manager.Items.Add(Me)
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                For Each t In Shown
                    If Not TypeOf t Is ToolStripControlHost Then t.Text = _caption
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each t In Shown
                    t.Enabled = value
                Next
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                For Each t In Shown
                    t.Visible = IsVisible
                Next
            End Set
        End Property

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = If(value, "")
                For Each t In Shown
                    t.ToolTipText = _hint
                Next
            End Set
        End Property

        Friend ReadOnly Property IsVisible As Boolean
            Get
                Return _visibility = BarItemVisibility.Always OrElse _visibility = BarItemVisibility.OnlyInRuntime
            End Get
        End Property

        ''' <summary>Raises ItemClick (on the item and its manager), as a user's click does.</summary>
        Public Overridable Sub PerformClick()
            PerformClick(Nothing)
        End Sub

        Friend Overridable Sub PerformClick(link As BarItemLink)
            If Not _enabled Then Return
            Dim e As New ItemClickEventArgs(Me, link)
            RaiseEvent ItemPress(Me, e)
            RaiseEvent ItemClick(Me, e)
            If Manager IsNot Nothing Then Manager.RaiseItemClick(e)
        End Sub

        ''' <summary>Makes the ToolStripItem that shows a link of this item (menu item in menus, button in tool bars).</summary>
        Friend Overridable Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim t As ToolStripItem
            If inMenu Then t = New ToolStripMenuItem(link.Caption) Else t = New ToolStripButton(link.Caption)
            AddHandler t.Click, Sub() PerformClick(link)
            Return t
        End Function

        Friend Function MakeShown(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim t = CreateToolStripItem(link, inMenu)
            t.Enabled = _enabled
            t.Visible = IsVisible AndAlso link.Visible
            t.ToolTipText = _hint
            If ImageOptions.Image IsNot Nothing AndAlso Not TypeOf t Is ToolStripControlHost Then
                t.Image = ImageOptions.Image
                If Not inMenu Then t.DisplayStyle = If(PaintStyle = BarItemPaintStyle.Standard OrElse PaintStyle = BarItemPaintStyle.CaptionInMenu, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText)
            End If
            If ItemAppearance.Normal.FontSet Then t.Font = ItemAppearance.Normal.Font
            t.Tag = Me
            Shown.Add(t)
            AddHandler t.Disposed, Sub() Shown.Remove(t)
            Return t
        End Function

        Public ReadOnly Property Links As IEnumerable(Of ToolStripItem)
            Get
                Return Shown
            End Get
        End Property

        Public Sub Refresh()
            Caption = _caption
        End Sub

    End Class

    Public Class BarButtonItem
        Inherits BarItem

        Private _down As Boolean

        Public Property ButtonStyle As BarButtonStyle
        Public Property ActAsDropDown As Boolean
        Public Property DropDownControl As PopupMenu
        Public Property GroupIndex As Integer

        Public Event DownChanged As ItemClickEventHandler

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager, caption)
        End Sub

        Public Property Down As Boolean
            Get
                Return _down
            End Get
            Set(value As Boolean)
                If _down = value Then Return
                _down = value
                For Each t In Shown
                    If TypeOf t Is ToolStripButton Then DirectCast(t, ToolStripButton).Checked = value
                    If TypeOf t Is ToolStripMenuItem Then DirectCast(t, ToolStripMenuItem).Checked = value
                Next
                RaiseEvent DownChanged(Me, New ItemClickEventArgs(Me, Nothing))
            End Set
        End Property

        Friend Overrides Sub PerformClick(link As BarItemLink)
            If ButtonStyle = BarButtonStyle.Check OrElse ButtonStyle = BarButtonStyle.CheckDropDown Then Down = Not Down
            MyBase.PerformClick(link)
        End Sub

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            If DropDownControl IsNot Nothing AndAlso (ButtonStyle = BarButtonStyle.DropDown OrElse ButtonStyle = BarButtonStyle.CheckDropDown) Then
                Dim popup = DropDownControl
                If inMenu Then
                    Dim mi As New ToolStripMenuItem(link.Caption)
                    AddHandler mi.DropDownOpening, Sub() popup.FillMenu(mi.DropDownItems)
                    mi.DropDownItems.Add(New ToolStripMenuItem(""))
                    If Not ActAsDropDown Then AddHandler mi.Click, Sub() PerformClick(link)
                    Return mi
                End If
                Dim b As ToolStripDropDownItem = If(ActAsDropDown, CType(New ToolStripDropDownButton(link.Caption), ToolStripDropDownItem), New ToolStripSplitButton(link.Caption))
                AddHandler b.DropDownOpening, Sub() popup.FillMenu(b.DropDownItems)
                b.DropDownItems.Add(New ToolStripMenuItem(""))
                If TypeOf b Is ToolStripSplitButton Then AddHandler DirectCast(b, ToolStripSplitButton).ButtonClick, Sub() PerformClick(link)
                Return b
            End If
            Dim t = MyBase.CreateToolStripItem(link, inMenu)
            If TypeOf t Is ToolStripButton Then DirectCast(t, ToolStripButton).Checked = _down
            If TypeOf t Is ToolStripMenuItem Then DirectCast(t, ToolStripMenuItem).Checked = _down
            Return t
        End Function
    End Class

    ''' <summary>Item with a check mark: Checked, CheckedChanged.</summary>
    Public Class BarCheckItem
        Inherits BarItem

        Private _checked As Boolean

        Public Property GroupIndex As Integer

        Public Event CheckedChanged As ItemClickEventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                For Each t In Shown
                    If TypeOf t Is ToolStripButton Then DirectCast(t, ToolStripButton).Checked = value
                    If TypeOf t Is ToolStripMenuItem Then DirectCast(t, ToolStripMenuItem).Checked = value
                Next
                RaiseEvent CheckedChanged(Me, New ItemClickEventArgs(Me, Nothing))
            End Set
        End Property

        Friend Overrides Sub PerformClick(link As BarItemLink)
            If Not Enabled Then Return
            Checked = Not Checked
            MyBase.PerformClick(link)
        End Sub

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim t = MyBase.CreateToolStripItem(link, inMenu)
            If TypeOf t Is ToolStripButton Then DirectCast(t, ToolStripButton).Checked = _checked
            If TypeOf t Is ToolStripMenuItem Then DirectCast(t, ToolStripMenuItem).Checked = _checked
            Return t
        End Function
    End Class

    ''' <summary>Text in a bar or menu.</summary>
    Public Class BarStaticItem
        Inherits BarItem

        Public Property TextAlignment As StringAlignment
        Public Property AutoSize As Integer

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim t As New ToolStripLabel(link.Caption)
            AddHandler t.Click, Sub() PerformClick(link)
            Return t
        End Function
    End Class

    Public Class BarHeaderItem
        Inherits BarStaticItem

        Public Property MultiColumn As DefaultBoolean

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Return New ToolStripLabel(link.Caption) With {.Font = New Font(Control.DefaultFont, FontStyle.Bold)}
        End Function
    End Class

    ''' <summary>Sub-menu: its links open under it.</summary>
    Public Class BarSubItem
        Inherits BarItem
        Implements IBarLinksHolder

        Private ReadOnly _links As New BarItemLinkCollection
        Private ReadOnly _info As LinksInfo


        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler

        Public Sub New()
            _info = New LinksInfo(_links)
        End Sub

        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager, caption)
            _info = New LinksInfo(_links)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection Implements IBarLinksHolder.ItemLinks
            Get
                Return _links
            End Get
        End Property

        Public ReadOnly Property LinksPersistInfo As LinksInfo
            Get
                Return _info
            End Get
        End Property

        Public Function AddItem(item As BarItem) As BarItemLink
            Return _links.Add(item)
        End Function

        Public Sub AddItems(items As BarItem())
            For Each i In items
                _links.Add(i)
            Next
        End Sub

        Public Sub ClearLinks()
            _links.Clear()
        End Sub

        Protected Overridable Sub FillItems(target As ToolStripItemCollection)
            BarManager.FillItems(target, _links, True)
        End Sub

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim d As ToolStripDropDownItem = If(inMenu, CType(New ToolStripMenuItem(link.Caption), ToolStripDropDownItem), New ToolStripDropDownButton(link.Caption) With {.ShowDropDownArrow = False})
            FillItems(d.DropDownItems)
            AddHandler d.DropDownOpening, Sub()
                                              FillItems(d.DropDownItems)
                                              RaiseEvent Popup(Me, EventArgs.Empty)
                                          End Sub
            AddHandler d.DropDownClosed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            Return d
        End Function
    End Class

    ''' <summary>Sub-menu listing the skins the stand-in knows; choosing one sets it on UserLookAndFeel.Default.</summary>
    Public Class SkinBarSubItem
        Inherits BarSubItem

        Protected Overrides Sub FillItems(target As ToolStripItemCollection)
            target.Clear()
            For Each s In DevExpress.Skins.SkinManager.Default.Skins
                Dim name = s.SkinName
                Dim mi As New ToolStripMenuItem(name) With {.Checked = (DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = name)}
                AddHandler mi.Click, Sub() DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(name)
                target.Add(mi)
            Next
        End Sub
    End Class

    ''' <summary>List of strings shown as menu entries; a click sets ItemIndex and raises ListItemClick.</summary>
    Public Class BarListItem
        Inherits BarItem

        Public ReadOnly Property Strings As New List(Of String)
        Public Property ItemIndex As Integer = -1
        Public Property ShowChecks As Boolean
        Public Property ShowNumbers As Boolean
        Public Property DataSource As Object

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim d As ToolStripDropDownItem = If(inMenu, CType(New ToolStripMenuItem(link.Caption), ToolStripDropDownItem), New ToolStripDropDownButton(link.Caption))
            Dim fill = Sub()
                           d.DropDownItems.Clear()
                           For i = 0 To Strings.Count - 1
                               Dim idx = i
                               Dim mi As New ToolStripMenuItem(If(ShowNumbers, (i + 1) & " ", "") & Strings(i)) With {.Checked = ShowChecks AndAlso i = ItemIndex}
                               AddHandler mi.Click, Sub()
                                                        ItemIndex = idx
                                                        PerformClick(link)
                                                    End Sub
                               d.DropDownItems.Add(mi)
                           Next
                       End Sub
            fill()
            AddHandler d.DropDownOpening, Sub() fill()
            Return d
        End Function
    End Class

    ''' <summary>Editor in a bar (made from the Edit repository item); EditValue is the editor's value.</summary>
    Public Class BarEditItem
        Inherits BarItem

        Private _edit As RepositoryItem
        Private _editValue As Object
        Private _updating As Boolean

        Public Property EditWidth As Integer = 100
        Public Property CaptionAlignment As HorzAlignment
        Public Property UseEditorPadding As Boolean = True

        Public Event EditValueChanged As EventHandler
        Public Event ShownEditor As ItemClickEventHandler
        Public Event HiddenEditor As ItemClickEventHandler

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, edit As RepositoryItem)
            MyBase.New(manager, "")
            _edit = edit
        End Sub

        Public Property Edit As RepositoryItem
            Get
                Return _edit
            End Get
            Set(value As RepositoryItem)
                _edit = value
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                If Object.Equals(_editValue, value) Then Return
                _editValue = value
                If Not _updating Then
                    _updating = True
                    For Each ed In Editors()
                        ed.EditValue = value
                    Next
                    _updating = False
                End If
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function Editors() As IEnumerable(Of BaseEdit)
            Return Shown.OfType(Of ToolStripControlHost)().Select(Function(h) TryCast(h.Control, BaseEdit)).Where(Function(e) e IsNot Nothing).ToList()
        End Function

        Friend Overrides Function CreateToolStripItem(link As BarItemLink, inMenu As Boolean) As ToolStripItem
            Dim ed As BaseEdit = If(_edit Is Nothing, New TextEdit(), _edit.CreateInplaceEditor())
            ed.Width = If(link.UserWidth > 0, link.UserWidth, EditWidth)
            ed.EditValue = _editValue
            AddHandler ed.EditValueChanged, Sub()
                                                If _updating Then Return
                                                _updating = True
                                                EditValue = ed.EditValue
                                                _updating = False
                                            End Sub
            Dim host As New ToolStripControlHost(ed) With {.AutoSize = False, .Size = New Size(ed.Width, 22)}
            Return host
        End Function

        ''' <summary>Puts the caption as a label in front of the editor.</summary>
        Friend Function CaptionItem() As ToolStripItem
            If String.IsNullOrEmpty(Caption) Then Return Nothing
            Return New ToolStripLabel(Caption)
        End Function
    End Class

    Public Class BarItems
        Inherits Collection(Of BarItem)

        Private ReadOnly _manager As BarManager

        Friend Sub New(manager As BarManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            MyBase.InsertItem(index, item)
            If item.Manager Is Nothing Then item.Manager = _manager
        End Sub

        Public Sub AddRange(items As BarItem())
            For Each i In items
                If Not Contains(i) Then Add(i)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As BarItem
            Get
                Return Me.FirstOrDefault(Function(i) i.Name = name)
            End Get
        End Property
    End Class

    ''' <summary>A tool bar or the main menu; shown as a ToolStrip/MenuStrip in the dock control of its DockStyle.</summary>
    Public Class Bar
        Implements IBarLinksHolder

        Private ReadOnly _links As New BarItemLinkCollection
        Private ReadOnly _info As LinksInfo
        Private _visible As Boolean = True
        Friend Strip As ToolStrip

        Public Property BarName As String = ""
        Public Property Text As String = ""
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property Offset As Integer
        Public Property Manager As BarManager
        Public Property StandaloneBarDockControl As Control
        Public Property AutoUpdateMergedBars As DefaultBoolean
        Public ReadOnly Property OptionsBar As New BarOptions
        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New()
            _info = New LinksInfo(_links)
            AddHandler _links.Changed, Sub() If Manager IsNot Nothing Then Manager.BarChanged(Me)
        End Sub

        Public Sub New(manager As BarManager, name As String)
            Me.New()
            Me.Manager = manager : BarName = name : Text = name
            If manager IsNot Nothing Then manager.Bars.Add(Me)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection Implements IBarLinksHolder.ItemLinks
            Get
                Return _links
            End Get
        End Property

        Public ReadOnly Property LinksPersistInfo As LinksInfo
            Get
                Return _info
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Strip IsNot Nothing Then
                    Strip.Visible = value
                    TryCast(Strip.Parent, BarDockControl)?.FitToStrips()
                End If
            End Set
        End Property

        Public Function AddItem(item As BarItem) As BarItemLink
            Return _links.Add(item)
        End Function

        Public Sub AddItems(items As BarItem())
            For Each i In items
                _links.Add(i)
            Next
        End Sub

        Public Sub ClearLinks()
            _links.Clear()
        End Sub

    End Class

    Public Class Bars
        Inherits Collection(Of Bar)

        Private ReadOnly _manager As BarManager

        Friend Sub New(manager As BarManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Bar)
            MyBase.InsertItem(index, item)
            item.Manager = _manager
        End Sub

        Public Sub AddRange(items As Bar())
            For Each b In items
                Add(b)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As Bar
            Get
                Return Me.FirstOrDefault(Function(b) b.BarName = name)
            End Get
        End Property
    End Class

    Public Class BarDockControls
        Inherits Collection(Of BarDockControl)

        Private ReadOnly _manager As BarManager

        Friend Sub New(manager As BarManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BarDockControl)
            MyBase.InsertItem(index, item)
            item.Manager = _manager
        End Sub

        Public Sub AddRange(items As BarDockControl())
            For Each d In items
                Add(d)
            Next
        End Sub
    End Class

    ''' <summary>Holds bars and items; builds their strips on EndInit (or when a dock control is created).</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Private _initDepth As Integer
        Private _built As Boolean

        Public Event ItemClick As ItemClickEventHandler

        Public Sub New()
            Bars = New Bars(Me)
            Items = New BarItems(Me)
            DockControls = New BarDockControls(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Bars As Bars
        Public ReadOnly Property Items As BarItems
        Public ReadOnly Property DockControls As BarDockControls
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection
        Public Property Form As Control
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property MaxItemId As Integer
        Public Property Images As Object
        Public Property AllowCustomization As Boolean = True
        Public Property AllowQuickCustomization As Boolean = True
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initDepth += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initDepth > 0 Then _initDepth -= 1
            If _initDepth = 0 Then Build()
        End Sub

        Public Sub BeginUpdate()
            _initDepth += 1
        End Sub

        Public Sub EndUpdate()
            EndInit()
        End Sub

        Friend Sub BarChanged(bar As Bar)
            If _built AndAlso _initDepth = 0 Then BuildBar(bar)
        End Sub

        ''' <summary>Shows every bar in the dock control of its side (the first one found in DockControls or on the form).</summary>
        Friend Sub Build()
            _built = True
            For Each b In Bars
                BuildBar(b)
            Next
        End Sub

        Private Function DockControlFor(side As BarDockStyle) As BarDockControl
            Dim dock = If(side = BarDockStyle.Bottom, DockStyle.Bottom, If(side = BarDockStyle.Left, DockStyle.Left, If(side = BarDockStyle.Right, DockStyle.Right, DockStyle.Top)))
            Return DockControls.FirstOrDefault(Function(d) d.Dock = dock)
        End Function

        Private Sub BuildBar(bar As Bar)
            Dim host As Control = If(bar.DockStyle = BarDockStyle.Standalone, bar.StandaloneBarDockControl, DockControlFor(bar.DockStyle))
            If host Is Nothing Then Return
            If bar.Strip IsNot Nothing Then
                bar.Strip.Parent?.Controls.Remove(bar.Strip)
                bar.Strip.Dispose()
            End If
            Dim isMenu = (bar Is MainMenu)
            Dim strip As ToolStrip = If(isMenu, New MenuStrip, New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden})
            strip.Dock = DockStyle.Top
            If bar.DockStyle = BarDockStyle.Left OrElse bar.DockStyle = BarDockStyle.Right Then
                strip.Dock = DockStyle.Fill
                strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            End If
            strip.Visible = bar.Visible
            strip.Text = bar.Text
            strip.Tag = bar
            FillItems(strip.Items, bar.ItemLinks, isMenu)
            bar.Strip = strip
            host.Controls.Add(strip)
            strip.BringToFront()
            If TypeOf host Is BarDockControl Then DirectCast(host, BarDockControl).FitToStrips()
            If isMenu AndAlso TypeOf Form Is Form AndAlso DirectCast(Form, Form).MainMenuStrip Is Nothing Then DirectCast(Form, Form).MainMenuStrip = DirectCast(strip, MenuStrip)
        End Sub

        ''' <summary>Adds a ToolStripItem per visible link (separators for BeginGroup; a label before a captioned editor).</summary>
        Friend Shared Sub FillItems(target As ToolStripItemCollection, links As BarItemLinkCollection, inMenu As Boolean)
            For Each t In target.Cast(Of ToolStripItem)().ToList()
                t.Dispose()
            Next
            target.Clear()
            For Each link In links
                If link.Item Is Nothing Then Continue For
                If link.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator)
                If TypeOf link.Item Is BarEditItem AndAlso Not inMenu Then
                    Dim cap = DirectCast(link.Item, BarEditItem).CaptionItem()
                    If cap IsNot Nothing Then cap.Visible = link.Item.IsVisible : target.Add(cap)
                End If
                target.Add(link.Item.MakeShown(link, inMenu))
            Next
        End Sub

        Public Sub ForceInitialize()
            Build()
        End Sub
    End Class

    ''' <summary>Edge of the form that holds bars (a plain control sized to its strips).</summary>
    Public Class BarDockControl
        Inherits Control

        Private _manager As BarManager

        Public Sub New()
            TabStop = False
        End Sub

        Public Property Manager As BarManager
            Get
                Return _manager
            End Get
            Set(value As BarManager)
                _manager = value
                If value IsNot Nothing AndAlso Not value.DockControls.Contains(Me) Then value.DockControls.Add(Me)
            End Set
        End Property

        Friend Sub FitToStrips()
            Dim strips = Controls.OfType(Of ToolStrip)().Where(Function(s) TypeOf s.Tag IsNot Bar OrElse DirectCast(s.Tag, Bar).Visible).ToList()
            If Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom Then
                Height = strips.Sum(Function(s) s.PreferredSize.Height)
            Else
                Width = If(strips.Count = 0, 0, strips.Max(Function(s) s.PreferredSize.Width))
            End If
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If Controls.Count = 0 AndAlso _manager IsNot Nothing Then _manager.Build()
        End Sub
    End Class

    ''' <summary>Pop-up menu of links; shown as a ContextMenuStrip.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements IBarLinksHolder, ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private ReadOnly _links As New BarItemLinkCollection
        Private ReadOnly _info As LinksInfo
        Private _strip As ContextMenuStrip

        Public Property Manager As BarManager
        Public Property Name As String = ""
        Public Property ShowCaption As Boolean
        Public Property MinWidth As Integer
        Public Property Ribbon As Object

        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler
        Public Event BeforePopup As CancelEventHandler

        Public Sub New()
            _info = New LinksInfo(_links)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub New(manager As BarManager)
            Me.New()
            Me.Manager = manager
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection Implements IBarLinksHolder.ItemLinks
            Get
                Return _links
            End Get
        End Property

        Public ReadOnly Property LinksPersistInfo As LinksInfo
            Get
                Return _info
            End Get
        End Property

        Public Function AddItem(item As BarItem) As BarItemLink
            Return _links.Add(item)
        End Function

        Public Sub AddItems(items As BarItem())
            For Each i In items
                _links.Add(i)
            Next
        End Sub

        Public Sub ClearLinks()
            _links.Clear()
        End Sub

        Friend Sub FillMenu(target As ToolStripItemCollection)
            BarManager.FillItems(target, _links, True)
        End Sub

        Friend Function ToContextMenuStrip() As ContextMenuStrip
            If _strip Is Nothing Then
                _strip = New ContextMenuStrip
                AddHandler _strip.Opening, Sub(s, e)
                                               Dim c As New CancelEventArgs
                                               RaiseEvent BeforePopup(Me, c)
                                               If c.Cancel Then e.Cancel = True : Return
                                               FillMenu(_strip.Items)
                                               RaiseEvent Popup(Me, EventArgs.Empty)
                                               e.Cancel = (_strip.Items.Count = 0)
                                           End Sub
                AddHandler _strip.Closed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            End If
            Return _strip
        End Function

        ''' <summary>Opens the menu at a screen point.</summary>
        Public Sub ShowPopup(screenPoint As Point)
            ToContextMenuStrip().Show(screenPoint)
        End Sub

        Public Sub ShowPopup(manager As BarManager, screenPoint As Point)
            ShowPopup(screenPoint)
        End Sub

        Public ReadOnly Property Visible As Boolean
            Get
                Return _strip IsNot Nothing AndAlso _strip.Visible
            End Get
        End Property
    End Class

End Namespace
