' Stand-in for the DevExpress WinForms controls (not served by any registry): diagrams. The diagram control keeps
' its items (containers, shapes, connectors), draws them as boxes, dots and lines, lets the user draw a connector
' from an item that accepts a begin point to one that accepts an end point (when the connector tool is active)
' or delete a selected connector, and saves/loads its items as a small XML file. Only the members 002_TaggingApp
' and 004_PriraVan use.
Imports System.Xml.Linq
Imports DevExpress.Diagram.Core
Imports DevExpress.Utils

Namespace DevExpress.Diagram.Core

    Public Enum CanvasSizeMode
        None
        AutoSize
        Fill
    End Enum

    Public Enum DiagramScrollMode
        Content
        Page
    End Enum

    Public Enum DiagramConnectorsSeparationMode
        None
        AllConnectors
    End Enum

    Public Enum ConnectorPointRestrictions
        None
        KeepConnected
        KeepDisconnected
    End Enum

    Public Enum ContainerDragMode
        ByAnyPoint
        ByBounds
    End Enum

    Public Class ShapeDescription
        Friend Sub New(id As String)
            Me.Id = id
        End Sub
        Public ReadOnly Property Id As String
    End Class

    Public NotInheritable Class BasicShapes
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Rectangle As New ShapeDescription("Rectangle")
        Public Shared ReadOnly Property Ellipse As New ShapeDescription("Ellipse")
        Public Shared ReadOnly Property RoundedRectangle As New ShapeDescription("RoundedRectangle")
    End Class

    Public Class ArrowDescription
        Friend Sub New(id As String)
            Me.Id = id
        End Sub
        Public ReadOnly Property Id As String
    End Class

    Public NotInheritable Class ArrowDescriptions
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Filled90 As New ArrowDescription("Filled90")
        Public Shared ReadOnly Property Open90 As New ArrowDescription("Open90")
    End Class

    Public Class ConnectorType
        Private Sub New(id As String)
            Me.Id = id
        End Sub
        Public ReadOnly Property Id As String
        Public Shared ReadOnly Property Straight As New ConnectorType("Straight")
        Public Shared ReadOnly Property RightAngle As New ConnectorType("RightAngle")
        Public Shared ReadOnly Property Curved As New ConnectorType("Curved")
    End Class

    Public Class PointCollection
        Inherits List(Of PointFloat)
        Public Sub New()
        End Sub
        Public Sub New(points As IEnumerable(Of PointFloat))
            MyBase.New(points)
        End Sub
    End Class

    Public Class StencilCollection
        Inherits List(Of String)
        Public Sub New()
        End Sub
        Public Sub New(stencils As IEnumerable(Of String))
            MyBase.New(stencils)
        End Sub
    End Class

    Public Class DiagramTheme
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public NotInheritable Class ThemeRegistrator
        Private Sub New()
        End Sub
        Public Shared Function GetTheme(name As String) As DiagramTheme
            Return New DiagramTheme(name)
        End Function
    End Class

    ''' <summary>A tool of the diagram control (pointer or connector).</summary>
    Public Class DiagramTool
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
    End Class
End Namespace

Namespace DevExpress.XtraDiagram

    Public Class DiagramItemCollection
        Inherits ObjectModel.Collection(Of DiagramItem)
        Friend Owner As DiagramItem
        Friend Diagram As DiagramControl

        Protected Overrides Sub InsertItem(index As Integer, item As DiagramItem)
            MyBase.InsertItem(index, item)
            item.ParentItem = Owner
            Diagram?.ItemAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item = Me(index)
            MyBase.RemoveItem(index)
            Diagram?.ItemRemoved(item)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim items = Me.ToList()
            MyBase.ClearItems()
            For Each i In items
                Diagram?.ItemRemoved(i)
            Next
        End Sub
    End Class

    ''' <summary>Any item of a diagram: position, size, text and the connectors that end at it.</summary>
    Public Class DiagramItem
        Public Property Tag As Object
        Public Property Content As String = ""
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single = 100
        Public Property Height As Single = 75
        Public Property CanDelete As Boolean = True
        Public Property CanMove As Boolean = True
        Public Property CanResize As Boolean = True
        Public Property CanCopy As Boolean = True
        Public Property CanSelect As Boolean = True
        Public Property CanRotate As Boolean = True
        Public Property CanAttachConnectorBeginPoint As Boolean = True
        Public Property CanAttachConnectorEndPoint As Boolean = True
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property ParentItem As DiagramItem
        Public ReadOnly Property IncomingConnectors As New List(Of DiagramConnector)
        Public ReadOnly Property OutgoingConnectors As New List(Of DiagramConnector)

        Public Property Position As PointFloat
            Get
                Return New PointFloat(X, Y)
            End Get
            Set(value As PointFloat)
                X = value.X : Y = value.Y
            End Set
        End Property

        Public Property Size As SizeF
            Get
                Return New SizeF(Width, Height)
            End Get
            Set(value As SizeF)
                Width = value.Width : Height = value.Height
            End Set
        End Property

        ''' <summary>The item's bounds on the diagram (children of a container are placed relative to it).</summary>
        Friend Function DiagramBounds() As RectangleF
            Dim x0 = X, y0 = Y
            Dim p = ParentItem
            While p IsNot Nothing
                x0 += p.X : y0 += p.Y
                p = p.ParentItem
            End While
            Return New RectangleF(x0, y0, Width, Height)
        End Function
    End Class

    Public Class DiagramShape
        Inherits DiagramItem
        Public Sub New()
        End Sub
        Public Sub New(shape As ShapeDescription, x As Single, y As Single, width As Single, height As Single)
            Me.Shape = shape
            Me.X = x : Me.Y = y : Me.Width = width : Me.Height = height
        End Sub
        Public Sub New(shape As ShapeDescription)
            Me.Shape = shape
        End Sub
        Public Property Shape As ShapeDescription = BasicShapes.Rectangle
        Public Property ConnectionPoints As New PointCollection
    End Class

    Public Class DiagramContainer
        Inherits DiagramItem
        Public Sub New()
            Items = New DiagramItemCollection With {.Owner = Me}
        End Sub
        Public ReadOnly Property Items As DiagramItemCollection
        Public Property Header As String = ""
        Public Property ShowHeader As Boolean = True
        Public Property ItemsCanSelect As Boolean = True
        Public Property ItemsCanMove As Boolean = True
        Public Property DragMode As ContainerDragMode = ContainerDragMode.ByAnyPoint
    End Class

    ''' <summary>A line from one item to another; it is one of the end item's incoming connectors.</summary>
    Public Class DiagramConnector
        Inherits DiagramItem
        Private _begin As DiagramItem
        Private _end As DiagramItem

        Public Property BeginItem As DiagramItem
            Get
                Return _begin
            End Get
            Set(value As DiagramItem)
                _begin?.OutgoingConnectors.Remove(Me)
                _begin = value
                If value IsNot Nothing AndAlso Not value.OutgoingConnectors.Contains(Me) Then value.OutgoingConnectors.Add(Me)
            End Set
        End Property

        Public Property EndItem As DiagramItem
            Get
                Return _end
            End Get
            Set(value As DiagramItem)
                _end?.IncomingConnectors.Remove(Me)
                _end = value
                If value IsNot Nothing AndAlso Not value.IncomingConnectors.Contains(Me) Then value.IncomingConnectors.Add(Me)
            End Set
        End Property

        Public Property Type As ConnectorType = ConnectorType.RightAngle
        Public Property BeginArrow As ArrowDescription
        Public Property EndArrow As ArrowDescription
        Public Property BeginArrowSize As SizeF
        Public Property EndArrowSize As SizeF
        Public Property BeginPointRestrictions As ConnectorPointRestrictions
        Public Property EndPointRestrictions As ConnectorPointRestrictions
        Public Property CanDragBeginPoint As Boolean = True
        Public Property CanDragEndPoint As Boolean = True
        Public Property BeginPoint As PointFloat
        Public Property EndPoint As PointFloat
    End Class

    Public Class DiagramAddingNewItemEventArgs
        Inherits EventArgs
        Public Sub New(item As DiagramItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As DiagramItem
        Public Property Cancel As Boolean
    End Class
    Public Delegate Sub DiagramAddingNewItemEventHandler(sender As Object, e As DiagramAddingNewItemEventArgs)

    Public Class DiagramItemInitializingEventArgs
        Inherits EventArgs
        Public Sub New(item As DiagramItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As DiagramItem
    End Class
    Public Delegate Sub DiagramItemInitializingEventHandler(sender As Object, e As DiagramItemInitializingEventArgs)

    Public Class DiagramConnectionChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(connector As DiagramConnector)
            Me.Connector = connector
        End Sub
        Public ReadOnly Property Connector As DiagramConnector
    End Class
    Public Delegate Sub DiagramConnectionChangingEventHandler(sender As Object, e As DiagramConnectionChangingEventArgs)

    Public Class DiagramConnectionChangedEventArgs
        Inherits EventArgs
        Public Sub New(connector As DiagramConnector)
            Me.Connector = connector
        End Sub
        Public ReadOnly Property Connector As DiagramConnector
        ' The item the changed end was attached to before; this stand-in only draws new connectors, so none.
        Public ReadOnly Property OldItem As DiagramItem
    End Class
    Public Delegate Sub DiagramConnectionChangedEventHandler(sender As Object, e As DiagramConnectionChangedEventArgs)

    Public Class DiagramDeletingItemsEventArgs
        Inherits CancelEventArgs
        Public Sub New(items As IList(Of DiagramItem))
            Me.Items = items
        End Sub
        Public ReadOnly Property Items As IList(Of DiagramItem)
    End Class
    Public Delegate Sub DiagramDeletingItemsEventHandler(sender As Object, e As DiagramDeletingItemsEventArgs)

    Public Enum ItemsChangedAction
        Added
        Removed
    End Enum

    Public Class DiagramItemsChangedEventArgs
        Inherits EventArgs
        Public Sub New(item As DiagramItem, action As ItemsChangedAction)
            Me.Item = item
            Me.Action = action
        End Sub
        Public ReadOnly Property Item As DiagramItem
        Public ReadOnly Property Action As ItemsChangedAction
    End Class
    Public Delegate Sub DiagramItemsChangedEventHandler(sender As Object, e As DiagramItemsChangedEventArgs)

    Public Class DiagramOptionsBehavior
        Public ReadOnly Property PointerTool As New DiagramTool("Pointer")
        Public ReadOnly Property ConnectorTool As New DiagramTool("Connector")
        Public Property ActiveTool As DiagramTool
        Public Property AllowEmptySelection As Boolean = True
        Public Property ConnectorsSeparationMode As DiagramConnectorsSeparationMode
        Public Property ScrollMode As DiagramScrollMode
        Public Property SelectedStencils As New StencilCollection
    End Class

    Public Class DiagramOptionsProtection
        Public Property AllowResizeItems As Boolean = True
        Public Property AllowRotateItems As Boolean = True
        Public Property AllowDeleteItems As Boolean = True
        Public Property AllowMoveItems As Boolean = True
    End Class

    Public Class DiagramOptionsView
        Public Property AllowShapeShadows As Boolean
        Public Property CanvasSizeMode As CanvasSizeMode
        Public Property PageMargin As Padding
        Public Property PageSize As SizeF = New SizeF(850, 1100)
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.Letter
        Public Property ShowGrid As Boolean = True
        Public Property ShowPanAndZoomPanel As Boolean
        Public Property ShowRulers As Boolean = True
        Public Property ShowPageBreaks As Boolean = True
        Public Property Theme As DiagramTheme
    End Class

    ''' <summary>Draws the diagram's items; with the connector tool a drag from one item to another adds a connector.</summary>
    Public Class DiagramControl
        Inherits Control
        Implements ISupportInitialize

        Private _dragFrom As DiagramItem
        Private _dragPoint As Point
        Private _selected As DiagramConnector

        Public Sub New()
            Items = New DiagramItemCollection With {.Diagram = Me}
            DoubleBuffered = True
            BackColor = Color.White
            SetStyle(ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Items As DiagramItemCollection
        Public ReadOnly Property OptionsBehavior As New DiagramOptionsBehavior
        Public ReadOnly Property OptionsProtection As New DiagramOptionsProtection
        Public ReadOnly Property OptionsView As New DiagramOptionsView
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property PanAndZoom As DevExpress.XtraDiagram.Docking.PanAndZoomDockPanel
        Public Property ScrollPos As PointFloat = New PointFloat(0, 0)
        Public Property UseDirectXPaint As DefaultBoolean = DefaultBoolean.Default

        Public Event AddingNewItem As DiagramAddingNewItemEventHandler
        Public Event ItemInitializing As DiagramItemInitializingEventHandler
        Public Event ConnectionChanging As DiagramConnectionChangingEventHandler
        Public Event ConnectionChanged As DiagramConnectionChangedEventHandler
        Public Event DeletingItems As DiagramDeletingItemsEventHandler
        Public Event ItemsChanged As DiagramItemsChangedEventHandler

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Sub ItemAdded(item As DiagramItem)
            RaiseEvent ItemsChanged(Me, New DiagramItemsChangedEventArgs(item, ItemsChangedAction.Added))
            Invalidate()
        End Sub

        Friend Sub ItemRemoved(item As DiagramItem)
            Dim c = TryCast(item, DiagramConnector)
            If c IsNot Nothing Then
                c.BeginItem = Nothing
                c.EndItem = Nothing
            End If
            RaiseEvent ItemsChanged(Me, New DiagramItemsChangedEventArgs(item, ItemsChangedAction.Removed))
            Invalidate()
        End Sub

        ' ---- drawing ----

        Private Function ToScreen(r As RectangleF) As RectangleF
            Return New RectangleF(r.X - ScrollPos.X, r.Y - ScrollPos.Y, r.Width, r.Height)
        End Function

        Private Shared Function Center(r As RectangleF) As PointF
            Return New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For Each item In Items
                DrawItem(g, item)
            Next
            For Each c In Items.OfType(Of DiagramConnector)()
                If c.BeginItem Is Nothing OrElse c.EndItem Is Nothing Then Continue For
                Dim a = Center(ToScreen(PinBounds(c.BeginItem))), b = Center(ToScreen(PinBounds(c.EndItem)))
                Using p As New Pen(If(c Is _selected, Color.OrangeRed, Color.Black), 2)
                    p.CustomEndCap = New Drawing2D.AdjustableArrowCap(4, 4)
                    g.DrawLine(p, a, b)
                End Using
                If c.Content <> "" Then g.DrawString(c.Content, Font, Brushes.Black, (a.X + b.X) / 2 + 4, (a.Y + b.Y) / 2)
            Next
            If _dragFrom IsNot Nothing Then
                g.DrawLine(Pens.Gray, Center(ToScreen(PinBounds(_dragFrom))), _dragPoint)
            End If
        End Sub

        ''' <summary>Where a connector attaches: a tiny pin shape is drawn and hit as a small dot around it.</summary>
        Private Shared Function PinBounds(item As DiagramItem) As RectangleF
            Dim r = item.DiagramBounds()
            If r.Width < 10 OrElse r.Height < 10 Then r = New RectangleF(r.X + r.Width / 2 - 6, r.Y + r.Height / 2 - 6, 12, 12)
            Return r
        End Function

        Private Sub DrawItem(g As Graphics, item As DiagramItem)
            If TypeOf item Is DiagramConnector Then Return
            Dim r = ToScreen(PinBounds(item))
            Dim shape = TryCast(item, DiagramShape)
            Dim back = If(item.Appearance.BackColor.IsEmpty, If(shape IsNot Nothing, Color.WhiteSmoke, Color.Empty), item.Appearance.BackColor)
            If Not back.IsEmpty Then
                Using b As New SolidBrush(back)
                    If shape IsNot Nothing AndAlso shape.Shape Is BasicShapes.Ellipse Then g.FillEllipse(b, r) Else g.FillRectangle(b, r)
                End Using
            End If
            Dim border = If(item.Appearance.BorderColor.IsEmpty, Color.DimGray, item.Appearance.BorderColor)
            Using p As New Pen(border)
                If shape IsNot Nothing AndAlso shape.Shape Is BasicShapes.Ellipse Then g.DrawEllipse(p, r) Else g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
            End Using
            If item.Content <> "" AndAlso Not TypeOf item Is DiagramConnector Then
                Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(item.Content, Font, Brushes.Black, r, sf)
                End Using
            End If
            Dim container = TryCast(item, DiagramContainer)
            If container IsNot Nothing Then
                For Each child In container.Items
                    DrawItem(g, child)
                Next
            End If
        End Sub

        ' ---- connecting with the mouse ----

        ''' <summary>The deepest item at a point that can take a connector end of the given kind.</summary>
        Private Function FindAttachable(pt As Point, beginPoint As Boolean) As DiagramItem
            Dim found As DiagramItem = Nothing
            Dim visit As Action(Of IEnumerable(Of DiagramItem)) = Nothing
            visit = Sub(list)
                        For Each item In list
                            If TypeOf item Is DiagramConnector Then Continue For
                            Dim container = TryCast(item, DiagramContainer)
                            Dim inside = ToScreen(item.DiagramBounds()).Contains(pt) OrElse ToScreen(PinBounds(item)).Contains(pt)
                            If container IsNot Nothing AndAlso inside Then
                                ' A click anywhere on a container counts for its pin (the child that takes this end).
                                Dim pin = container.Items.FirstOrDefault(Function(c) If(beginPoint, c.CanAttachConnectorBeginPoint, c.CanAttachConnectorEndPoint) AndAlso Not TypeOf c Is DiagramContainer)
                                If pin IsNot Nothing Then found = pin
                                visit(container.Items)
                            ElseIf inside AndAlso If(beginPoint, item.CanAttachConnectorBeginPoint, item.CanAttachConnectorEndPoint) Then
                                found = item
                            End If
                        Next
                    End Sub
            visit(Items)
            Return found
        End Function

        Private Function ConnectorAt(pt As Point) As DiagramConnector
            For Each c In Items.OfType(Of DiagramConnector)()
                If c.BeginItem Is Nothing OrElse c.EndItem Is Nothing Then Continue For
                Dim a = Center(ToScreen(PinBounds(c.BeginItem))), b = Center(ToScreen(PinBounds(c.EndItem)))
                Dim dx = b.X - a.X, dy = b.Y - a.Y
                Dim len2 = dx * dx + dy * dy
                If len2 = 0 Then Continue For
                Dim t = Math.Max(0, Math.Min(1, ((pt.X - a.X) * dx + (pt.Y - a.Y) * dy) / len2))
                Dim px = a.X + t * dx - pt.X, py = a.Y + t * dy - pt.Y
                If px * px + py * py <= 25 Then Return c
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            ' With the connector tool a press on an item that takes a begin point starts a connector; elsewhere it selects a connector.
            If e.Button = MouseButtons.Left AndAlso OptionsBehavior.ActiveTool Is OptionsBehavior.ConnectorTool Then
                _dragFrom = FindAttachable(e.Location, True)
                _dragPoint = e.Location
            End If
            _selected = If(_dragFrom Is Nothing, ConnectorAt(e.Location), Nothing)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _dragFrom IsNot Nothing Then
                _dragPoint = e.Location
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim from = _dragFrom
            _dragFrom = Nothing
            Invalidate()
            If from Is Nothing Then Return
            Dim target = FindAttachable(e.Location, False)
            If target Is Nothing OrElse target Is from Then Return
            Dim c As New DiagramConnector
            RaiseEvent ItemInitializing(Me, New DiagramItemInitializingEventArgs(c))
            c.BeginItem = from
            c.EndItem = target
            Dim adding As New DiagramAddingNewItemEventArgs(c)
            RaiseEvent AddingNewItem(Me, adding)
            If adding.Cancel Then
                c.BeginItem = Nothing
                c.EndItem = Nothing
                Return
            End If
            RaiseEvent ConnectionChanging(Me, New DiagramConnectionChangingEventArgs(c))
            Items.Add(c)
            RaiseEvent ConnectionChanged(Me, New DiagramConnectionChangedEventArgs(c))
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Delete OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.Delete OrElse _selected Is Nothing OrElse Not _selected.CanDelete OrElse Not OptionsProtection.AllowDeleteItems Then Return
            Dim c = _selected
            Dim args As New DiagramDeletingItemsEventArgs(New List(Of DiagramItem) From {c})
            ' The handlers read the counts without the connector being deleted.
            Dim b = c.BeginItem, en = c.EndItem
            c.EndItem = Nothing
            c.BeginItem = Nothing
            RaiseEvent DeletingItems(Me, args)
            If args.Cancel Then
                c.BeginItem = b
                c.EndItem = en
                Return
            End If
            _selected = Nothing
            Items.Remove(c)
        End Sub

        ' ---- documents ----

        ''' <summary>Writes the items (with their children and connectors) as XML.</summary>
        Public Sub SaveDocument(fileName As String)
            Dim all As New List(Of DiagramItem)
            Dim collect As Action(Of IEnumerable(Of DiagramItem)) = Nothing
            collect = Sub(list)
                          For Each i In list
                              all.Add(i)
                              If TypeOf i Is DiagramContainer Then collect(CType(i, DiagramContainer).Items)
                          Next
                      End Sub
            collect(Items)
            Dim toXml As Func(Of DiagramItem, XElement) = Nothing
            toXml = Function(i)
                        Dim x As New XElement(i.GetType().Name,
                            New XAttribute("Id", all.IndexOf(i)), New XAttribute("Tag", If(i.Tag, "").ToString()), New XAttribute("Content", If(i.Content, "")),
                            New XAttribute("X", i.X), New XAttribute("Y", i.Y), New XAttribute("Width", i.Width), New XAttribute("Height", i.Height),
                            New XAttribute("CanBegin", i.CanAttachConnectorBeginPoint), New XAttribute("CanEnd", i.CanAttachConnectorEndPoint),
                            New XAttribute("CanDelete", i.CanDelete), New XAttribute("Back", i.Appearance.BackColor.ToArgb()), New XAttribute("Border", i.Appearance.BorderColor.ToArgb()))
                        Dim s = TryCast(i, DiagramShape)
                        If s IsNot Nothing Then x.Add(New XAttribute("Shape", s.Shape.Id))
                        Dim c = TryCast(i, DiagramConnector)
                        If c IsNot Nothing Then x.Add(New XAttribute("Begin", all.IndexOf(c.BeginItem)), New XAttribute("End", all.IndexOf(c.EndItem)))
                        Dim ct = TryCast(i, DiagramContainer)
                        If ct IsNot Nothing Then x.Add(New XAttribute("Header", ct.Header), ct.Items.Select(toXml))
                        Return x
                    End Function
            Dim doc As New XElement("Diagram", Items.Select(toXml))
            doc.Save(fileName)
        End Sub

        ''' <summary>Replaces the items with those of a file written by SaveDocument.</summary>
        Public Sub LoadDocument(fileName As String)
            Dim root = XElement.Load(fileName)
            Dim byId As New Dictionary(Of Integer, DiagramItem)
            Dim links As New List(Of (DiagramConnector, Integer, Integer))
            Dim fromXml As Func(Of XElement, DiagramItem) = Nothing
            fromXml = Function(x)
                          Dim i As DiagramItem
                          Select Case x.Name.LocalName
                              Case NameOf(DiagramContainer)
                                  Dim ct As New DiagramContainer With {.Header = CStr(x.Attribute("Header"))}
                                  For Each child In x.Elements()
                                      ct.Items.Add(fromXml(child))
                                  Next
                                  i = ct
                              Case NameOf(DiagramConnector)
                                  Dim c As New DiagramConnector
                                  links.Add((c, CInt(x.Attribute("Begin")), CInt(x.Attribute("End"))))
                                  i = c
                              Case Else
                                  Dim s As New DiagramShape
                                  s.Shape = If(CStr(x.Attribute("Shape")) = "Ellipse", BasicShapes.Ellipse, BasicShapes.Rectangle)
                                  i = s
                          End Select
                          Dim tag = CStr(x.Attribute("Tag"))
                          i.Tag = If(tag = "", Nothing, tag)
                          i.Content = CStr(x.Attribute("Content"))
                          i.X = CSng(x.Attribute("X")) : i.Y = CSng(x.Attribute("Y"))
                          i.Width = CSng(x.Attribute("Width")) : i.Height = CSng(x.Attribute("Height"))
                          i.CanAttachConnectorBeginPoint = CBool(x.Attribute("CanBegin"))
                          i.CanAttachConnectorEndPoint = CBool(x.Attribute("CanEnd"))
                          i.CanDelete = CBool(x.Attribute("CanDelete"))
                          i.Appearance.BackColor = Color.FromArgb(CInt(x.Attribute("Back")))
                          i.Appearance.BorderColor = Color.FromArgb(CInt(x.Attribute("Border")))
                          byId(CInt(x.Attribute("Id"))) = i
                          Return i
                      End Function
            Items.Clear()
            Dim loaded = root.Elements().Select(fromXml).ToList()
            For Each l In links
                If byId.ContainsKey(l.Item2) Then l.Item1.BeginItem = byId(l.Item2)
                If byId.ContainsKey(l.Item3) Then l.Item1.EndItem = byId(l.Item3)
            Next
            For Each i In loaded
                Items.Add(i)
            Next
        End Sub
    End Class

    ''' <summary>Creates diagram items from data (kept only; the items are added by code here).</summary>
    Public Class DiagramDataBindingController
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Property Diagram As DiagramControl
        Public Property ConnectorsSource As Object
        Public Property DataSource As Object
        Public ReadOnly Property TemplateDiagram As New DiagramControl
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraDiagram.Docking
    ''' <summary>The pan-and-zoom panel beside a diagram: a dock panel (kept empty).</summary>
    Public Class PanAndZoomDockPanel
        Inherits DevExpress.XtraBars.Docking.DockPanel
    End Class
End Namespace
