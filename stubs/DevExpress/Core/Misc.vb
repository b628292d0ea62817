' Stand-in for the DevExpress controls: alerts, docking, stack panel, layout control, drag-drop behaviours, splash screens,
' data/drawing helper types. Plain Windows Forms parts that keep what they are given.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors

Namespace DevExpress.Data

    Public Enum ColumnSortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Action As CollectionChangeAction
        Public ReadOnly Property ControllerRow As Integer
        Public Sub New()
            Me.New(CollectionChangeAction.Refresh, Integer.MinValue)
        End Sub
        Public Sub New(action As CollectionChangeAction, controllerRow As Integer)
            Me.Action = action : Me.ControllerRow = controllerRow
        End Sub
    End Class

    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedEventArgs)

End Namespace

Namespace DevExpress.Data.Mask

    Public Enum TimeSpanMaskPart
        Days = 0
        Hours = 1
        Minutes = 2
        Seconds = 3
        Milliseconds = 4
    End Enum

    Public Enum TimeSpanMaskInputMode
        TimeSpanEditor = 0
        Numeric = 1
        TimeSpan = 2
    End Enum

    Public Class NumericMaskManager
    End Class

End Namespace

Namespace DevExpress.Drawing

    <Flags>
    Public Enum DXFontStyle
        Regular = 0
        Bold = 1
        Italic = 2
        Underline = 4
        Strikeout = 8
    End Enum

    ''' <summary>Font description; converts to a System.Drawing.Font.</summary>
    Public Class DXFont
        Public ReadOnly Property Name As String
        Public ReadOnly Property Size As Single
        Public ReadOnly Property Style As DXFontStyle

        Public Sub New(name As String, size As Single)
            Me.New(name, size, DXFontStyle.Regular)
        End Sub

        Public Sub New(name As String, size As Single, style As DXFontStyle)
            Me.Name = name : Me.Size = size : Me.Style = style
        End Sub

        Public Function ToFont() As Font
            Return New Font(Name, Size, CType(CInt(Style), FontStyle))
        End Function

        Public Shared Widening Operator CType(f As DXFont) As Font
            Return If(f Is Nothing, Nothing, f.ToFont())
        End Operator

        Public Shared Widening Operator CType(f As Font) As DXFont
            Return If(f Is Nothing, Nothing, New DXFont(f.Name, f.Size, CType(CInt(f.Style), DXFontStyle)))
        End Operator
    End Class

    Public Class DXMargins
        Public Property Left As Single
        Public Property Right As Single
        Public Property Top As Single
        Public Property Bottom As Single

        Public Sub New()
        End Sub

        Public Sub New(left As Single, right As Single, top As Single, bottom As Single)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Filtering.Internal

    Public Enum CustomUIFilterType
        Equals = 0
        DoesNotEqual
        Between
        BetweenAndIncludeBounds
        IsNull
        IsNotNull
        Contains
        DoesNotContain
        StartsWith
        EndsWith
        [Like]
        NotLike
        GreaterThan
        GreaterThanOrEqual
        LessThan
        LessThanOrEqual
        IsNullOrEmpty
        IsNotNullOrEmpty
        BeginsWith = StartsWith
    End Enum

End Namespace

Namespace DevExpress.Utils.Layout

    Public Enum StackPanelLayoutDirection
        LeftToRight = 0
        RightToLeft = 1
        TopDown = 2
        BottomUp = 3
    End Enum

    ''' <summary>Panel that stacks its controls (FlowLayoutPanel without wrapping).</summary>
    Public Class StackPanel
        Inherits FlowLayoutPanel
        Implements ISupportInitialize

        Private _direction As StackPanelLayoutDirection

        Public Property ContentImageAlignment As ContentAlignment

        Public Sub New()
            WrapContents = False
        End Sub

        Public Property LayoutDirection As StackPanelLayoutDirection
            Get
                Return _direction
            End Get
            Set(value As StackPanelLayoutDirection)
                _direction = value
                Select Case value
                    Case StackPanelLayoutDirection.TopDown : FlowDirection = FlowDirection.TopDown
                    Case StackPanelLayoutDirection.BottomUp : FlowDirection = FlowDirection.BottomUp
                    Case StackPanelLayoutDirection.RightToLeft : FlowDirection = FlowDirection.RightToLeft
                    Case Else : FlowDirection = FlowDirection.LeftToRight
                End Select
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.DragDrop

    Public Enum InsertType
        None = 0
        Before = 1
        After = 2
        AsChild = 3
    End Enum

    <Flags>
    Public Enum DragDropActions
        None = 0
        Copy = 1
        Move = 2
        Link = 4
        All = 7
    End Enum

    Public Class DragDropBehaviorProperties
        Public Property AllowDrag As Boolean = True
        Public Property AllowDrop As Boolean = True
        Public Property InsertIndicatorVisible As Boolean = True
        Public Property PreviewVisible As Boolean = True
    End Class

    Public Class DragDropEventArgs
        Inherits EventArgs
        Public Property Source As Object
        Public Property Target As Object
        Public Property Data As Object
        Public Property Action As DragDropActions
        Public Property InsertType As InsertType
        Public Property Location As Point
        Public Property Handled As Boolean

        Public Function GetData(Of T)() As T
            Return If(TypeOf Data Is T, DirectCast(Data, T), Nothing)
        End Function
    End Class

    Public Class DragOverEventArgs
        Inherits DragDropEventArgs
        Public Property InsertIndicatorLocation As Object
        Public Property Cursor As Cursor = Cursors.Default
        ''' <summary>Takes the view's own drag-over result (nothing to change in the stand-in).</summary>
        Public Sub [Default]()
        End Sub
    End Class

    Public Delegate Sub DragDropEventHandler(sender As Object, e As DragDropEventArgs)
    Public Delegate Sub DragOverEventHandler(sender As Object, e As DragOverEventArgs)

    ''' <summary>Drag-and-drop settings for a control or view; the view that supports it calls RaiseDragOver/RaiseDragDrop.</summary>
    Public Class DragDropBehavior
        Inherits DevExpress.Utils.Behaviors.Behavior

        Public ReadOnly Property Properties As New DragDropBehaviorProperties

        Public Event DragDrop As DragDropEventHandler
        Public Event DragOver As DragOverEventHandler
        Public Event DragEnter As EventHandler
        Public Event DragLeave As EventHandler

        Public Sub RaiseDragOver(e As DragOverEventArgs)
            RaiseEvent DragOver(Me, e)
        End Sub

        Public Sub RaiseDragDrop(e As DragDropEventArgs)
            RaiseEvent DragDrop(Me, e)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Behaviors

    Public MustInherit Class Behavior
        Public Property Target As Object
    End Class

    ''' <summary>Keeps one behaviour of each kind per target (a control or view).</summary>
    Public Class BehaviorManager
        Inherits Component
        Implements ISupportInitialize

        Private Shared ReadOnly _all As New List(Of Behavior)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Function GetBehavior(Of T As {Behavior, New})(target As Object) As T
            Dim b = _all.OfType(Of T)().FirstOrDefault(Function(x) x.Target Is target)
            If b Is Nothing Then
                b = New T With {.Target = target}
                _all.Add(b)
            End If
            Return b
        End Function

        Public Sub Attach(Of T As {Behavior, New})(target As Object)
            GetBehavior(Of T)(target)
        End Sub

        ''' <summary>The behaviours kept for a target (for the view that raises their events).</summary>
        Public Shared Function GetBehaviors(target As Object) As List(Of Behavior)
            Return _all.Where(Function(x) x.Target Is target).ToList()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    ''' <summary>Arguments of XtraMessageBoxArgs.Showing: the buttons of the message form, by result.</summary>
    Public Class XtraMessageShowingArgs
        Inherits EventArgs
        Public ReadOnly Property Buttons As New Dictionary(Of DialogResult, Button)
        Public Property Form As Form
    End Class

End Namespace

Namespace DevExpress.XtraBars

    ''' <summary>Helper component of the form designer; nothing to do.</summary>
    Public Class FormAssistant
        Inherits Component
    End Class

End Namespace

Namespace DevExpress.XtraBars.Alerter

    Public Class AlertInfo
        Public Property Caption As String = ""
        Public Property Text As String = ""
        Public Property Image As Image
        Public Property Tag As Object

        Public Sub New(caption As String, text As String)
            Me.Caption = caption : Me.Text = text
        End Sub

        Public Sub New(caption As String, text As String, image As Image)
            Me.New(caption, text)
            Me.Image = image
        End Sub
    End Class

    ''' <summary>Shows a small notice window at the owner's lower right corner that closes by itself after AutoFormDelay ms.</summary>
    Public Class AlertControl
        Inherits Component

        Public Property AutoFormDelay As Integer = 7000
        Public Property ShowPinButton As Boolean = True
        Public Property ShowCloseButton As Boolean = True
        Public ReadOnly Property HtmlTemplate As New DevExpress.Utils.Html.HtmlTemplate
        Public ReadOnly Property AppearanceCaption As New AppearanceObject

        Public Event AlertClick As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub Show(owner As Form, info As AlertInfo)
            Show(owner, info.Caption, info.Text, info.Image)
        End Sub

        Public Sub Show(owner As Form, caption As String, text As String)
            Show(owner, caption, text, Nothing)
        End Sub

        Public Sub Show(owner As Form, caption As String, text As String, image As Image)
            Dim f As New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False, .Text = caption, .Size = New Size(340, 110),
                                    .StartPosition = FormStartPosition.Manual, .TopMost = True}
            Dim l As New Label With {.Text = text, .Dock = DockStyle.Fill, .Padding = New Padding(6)}
            AddHandler l.Click, Sub() RaiseEvent AlertClick(Me, EventArgs.Empty)
            f.Controls.Add(l)
            Dim area = If(owner IsNot Nothing AndAlso owner.Visible, owner.Bounds, Screen.PrimaryScreen.WorkingArea)
            f.Location = New Point(area.Right - f.Width - 8, area.Bottom - f.Height - 8)
            Dim t As New Timer With {.Interval = Math.Max(500, AutoFormDelay)}
            AddHandler t.Tick, Sub()
                                   t.Stop() : t.Dispose()
                                   If Not f.IsDisposed Then f.Close()
                               End Sub
            AddHandler f.FormClosed, Sub() f.Dispose()
            If owner IsNot Nothing AndAlso owner.Visible Then f.Show(owner) Else f.Show()
            t.Start()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.ToolbarForm

    ''' <summary>Bar manager of a toolbar form (same as BarManager).</summary>
    Public Class ToolbarFormManager
        Inherits BarManager

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views

    Public Enum DockingViewStyle
        Classic = 0
        Light = 1
    End Enum

End Namespace

Namespace DevExpress.XtraBars.Docking

    Public Enum DockingStyle
        Float = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Fill = 5
    End Enum

    Public Class DockPanelOptions
        Public Property AllowFloating As Boolean = True
        Public Property ShowAutoHideButton As Boolean = True
        Public Property ShowMaximizeButton As Boolean = True
        Public Property ShowCloseButton As Boolean = True
    End Class

    ''' <summary>Panel docked to a side of the form; Dock takes the original's docking style.</summary>
    Public Class DockPanel
        Inherits Panel

        Public ReadOnly Property Options As New DockPanelOptions
        Public Property FloatSize As Size
        Public Property OriginalSize As Size
        Public Property ID As Guid
        Public Property Manager As DockManager

        Public Shadows Property Dock As DockingStyle
            Get
                Select Case MyBase.Dock
                    Case DockStyle.Top : Return DockingStyle.Top
                    Case DockStyle.Bottom : Return DockingStyle.Bottom
                    Case DockStyle.Left : Return DockingStyle.Left
                    Case DockStyle.Right : Return DockingStyle.Right
                    Case DockStyle.Fill : Return DockingStyle.Fill
                    Case Else : Return DockingStyle.Float
                End Select
            End Get
            Set(value As DockingStyle)
                Select Case value
                    Case DockingStyle.Top : MyBase.Dock = DockStyle.Top
                    Case DockingStyle.Bottom : MyBase.Dock = DockStyle.Bottom
                    Case DockingStyle.Left : MyBase.Dock = DockStyle.Left
                    Case DockingStyle.Right : MyBase.Dock = DockStyle.Right
                    Case DockingStyle.Fill : MyBase.Dock = DockStyle.Fill
                    Case Else : MyBase.Dock = DockStyle.None
                End Select
            End Set
        End Property
    End Class

    Public Class DockPanelCollection
        Inherits Collection(Of DockPanel)
        Public Sub AddRange(panels As DockPanel())
            For Each p In panels
                Add(p)
            Next
        End Sub
    End Class

    Public Class DockManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Form As Control
        Public Property Style As DevExpress.XtraBars.Docking2010.Views.DockingViewStyle
        Public ReadOnly Property RootPanels As New DockPanelCollection
        Public ReadOnly Property TopZIndexControls As New List(Of String)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraLayout.Utils

    Public Enum InsertType
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
    End Enum

End Namespace

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default] = 0
        SupportHorzAlignment = 1
        Custom = 2
    End Enum

    Public MustInherit Class BaseLayoutItem
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property TextVisible As Boolean = True
        Public Property Parent As LayoutControlGroup
        Public Property Visibility As Integer

        ''' <summary>Puts this item next to another one (Bottom/Right: after it; Top/Left: before it) in that item's group.</summary>
        Public Sub Move(target As BaseLayoutItem, insertType As DevExpress.XtraLayout.Utils.InsertType)
            If target Is Nothing OrElse target.Parent Is Nothing Then Return
            Parent?.Items.Remove(Me)
            Dim items = target.Parent.Items
            Dim i = items.IndexOf(target)
            If insertType = DevExpress.XtraLayout.Utils.InsertType.Bottom OrElse insertType = DevExpress.XtraLayout.Utils.InsertType.Right Then i += 1
            items.Insert(i, Me)
            Parent = target.Parent
            target.Parent.Changed()
        End Sub
    End Class

    ''' <summary>One row of a layout: a caption and a control.</summary>
    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        ''' <summary>Height of the control before the layout stretched it.</summary>
        Friend NaturalHeight As Integer

        Public Property Control As Control
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property MaxSize As Size
        Public Property MinSize As Size

        Public Sub New()
        End Sub

        Public Sub New(parent As LayoutControlGroup, control As Control)
            Me.Control = control
            parent?.AddItem(Me)
        End Sub
    End Class

    Public Class LayoutItemCollection
        Inherits Collection(Of BaseLayoutItem)
    End Class

    ''' <summary>Group of layout items (rows top-down); shown with a caption border unless GroupBordersVisible is False.</summary>
    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New LayoutItemCollection
        Public Property GroupBordersVisible As Boolean = True
        Public Property Owner As LayoutControl

        Friend Sub Changed()
            Dim o = Owner
            Dim p = Parent
            While o Is Nothing AndAlso p IsNot Nothing
                o = p.Owner : p = p.Parent
            End While
            o?.Relayout()
        End Sub

        Public Function AddItem() As LayoutControlItem
            Return AddItem(New LayoutControlItem)
        End Function

        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Return AddItem(New LayoutControlItem With {.Text = text, .Control = control})
        End Function

        Public Function AddItem(item As LayoutControlItem) As LayoutControlItem
            Add(item)
            Return item
        End Function

        Public Sub Add(item As BaseLayoutItem)
            item.Parent = Me
            If TypeOf item Is LayoutControlGroup Then DirectCast(item, LayoutControlGroup).Owner = Owner
            Items.Add(item)
            Changed()
        End Sub

        Public Function AddGroup() As LayoutControlGroup
            Dim g As New LayoutControlGroup
            Add(g)
            Return g
        End Function
    End Class

    ''' <summary>Panel that lays out its items' controls in rows, a caption label at the left of each.</summary>
    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize

        Private _updating As Integer
        Private ReadOnly _captions As New List(Of Label)
        Private _last As LayoutControlItem

        Public Sub New()
            AutoScroll = True
            Root = New LayoutControlGroup With {.Owner = Me, .GroupBordersVisible = False}
        End Sub

        Public ReadOnly Property Root As LayoutControlGroup

        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Return Root.AddItem(text, control)
        End Function

        Public Function AddItem() As LayoutControlItem
            Return Root.AddItem()
        End Function

        Public Function AddGroup() As LayoutControlGroup
            Return Root.AddGroup()
        End Function

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            Relayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Relayout()
        End Sub

        Friend Sub Relayout()
            If _updating > 0 Then Return
            SuspendLayout()
            For Each l In _captions
                Controls.Remove(l)
                l.Dispose()
            Next
            _captions.Clear()
            Dim y = 4
            _last = Nothing
            LayoutGroup(Root, 4, ClientSize.Width - 8, y)
            ' The last row without a height limit takes the space left (as the original's layout stretches it).
            If _last IsNot Nothing AndAlso _last.MaxSize.Height = 0 AndAlso y < ClientSize.Height Then _last.Control.Height += ClientSize.Height - y
            ResumeLayout()
        End Sub

        Private Sub LayoutGroup(g As LayoutControlGroup, x As Integer, width As Integer, ByRef y As Integer)
            If g.GroupBordersVisible AndAlso g.Text <> "" AndAlso g IsNot Root Then
                Dim cap As New Label With {.Text = g.Text, .Location = New Point(x, y), .AutoSize = True, .Font = New Font(Font, FontStyle.Bold)}
                _captions.Add(cap) : Controls.Add(cap)
                y += cap.PreferredHeight + 4
            End If
            Dim captionWidth = 0
            For Each it In g.Items.OfType(Of LayoutControlItem)()
                If it.TextVisible AndAlso it.Text <> "" Then captionWidth = Math.Max(captionWidth, TextRenderer.MeasureText(it.Text, Font).Width + 6)
            Next
            For Each it In g.Items
                If TypeOf it Is LayoutControlGroup Then
                    LayoutGroup(DirectCast(it, LayoutControlGroup), x + 4, width - 8, y)
                    Continue For
                End If
                Dim li = TryCast(it, LayoutControlItem)
                If li Is Nothing OrElse li.Control Is Nothing Then Continue For
                Dim c = li.Control
                If c.Parent IsNot Me Then Controls.Add(c)
                Dim left = x
                If li.TextVisible AndAlso li.Text <> "" Then
                    Dim cap As New Label With {.Text = li.Text, .Location = New Point(x, y + 3), .AutoSize = True}
                    _captions.Add(cap) : Controls.Add(cap)
                    left += captionWidth
                End If
                If li.NaturalHeight = 0 Then li.NaturalHeight = c.Height
                Dim h = li.NaturalHeight
                If li.MaxSize.Height > 0 Then h = Math.Min(Math.Max(h, li.MaxSize.Height), li.MaxSize.Height)
                c.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                c.Dock = DockStyle.None
                c.Bounds = New Rectangle(left, y, Math.Max(20, If(li.MaxSize.Width > 0, Math.Min(li.MaxSize.Width, x + width - left), x + width - left)), h)
                y += h + 4
                _last = li
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Html

    ''' <summary>HTML/CSS template text of an alert window (kept; the stand-in shows plain text).</summary>
    Public Class HtmlTemplate
        Public Property Template As String = ""
        Public Property Styles As String = ""
    End Class

End Namespace
