' Stand-in for the DevExpress controls: forms, labels, buttons, containers and list boxes as their nearest Windows Forms controls.
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    Public Enum FormShowMode
        [Default] = 0
        AfterInitialization = 1
    End Enum

    Public Enum LabelAutoSizeMode
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
    End Enum

    Public Enum LineLocation
        [Default] = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Center = 5
    End Enum

    Public Enum ImageLocation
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
    End Enum

    Public Enum ImageAlignToText
        None = 0
        LeftTop
        LeftCenter
        LeftBottom
        RightTop
        RightCenter
        RightBottom
        TopLeft
        TopCenter
        TopRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    Public Enum SplitFixedPanel
        None = 0
        Panel1 = 1
        Panel2 = 2
    End Enum

    Public Enum TileItemContentAlignment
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
        Manual
    End Enum

    Public Enum TileItemImageScaleMode
        [Default] = 0
        NoScale
        Stretch
        StretchHorizontal
        StretchVertical
        ZoomInside
        ZoomOutside
        Squeeze
    End Enum

    ''' <summary>Image settings of a button or label: Image is shown; the rest is kept.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class BaseButtonImageOptions
        Friend Event Changed As EventHandler
        Private _image As Image

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
        Public Property Location As ImageLocation
        Public Property Alignment As ContentAlignment
    End Class

    Public Class SimpleButtonImageOptions
        Inherits BaseButtonImageOptions
    End Class

    ''' <summary>Form icon settings: Icon (and ShowIcon) go to the form.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class FormIconOptions
        Private ReadOnly _form As Form
        Private _icon As Icon

        Public Sub New(form As Form)
            _form = form
        End Sub

        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                _icon = value
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property

        Public Property ShowIcon As Boolean
            Get
                Return _form.ShowIcon
            End Get
            Set(value As Boolean)
                _form.ShowIcon = value
            End Set
        End Property

        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    ''' <summary>A Form with the kept look-and-feel settings.</summary>
    Public Class XtraForm
        Inherits Form

        Private _iconOptions As FormIconOptions

        Public ReadOnly Property IconOptions As FormIconOptions
            Get
                If _iconOptions Is Nothing Then _iconOptions = New FormIconOptions(Me)
                Return _iconOptions
            End Get
        End Property

        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject

        ''' <summary>When the form is first shown (kept; the stand-in always shows it after Load).</summary>
        Protected Overridable ReadOnly Property ShowMode As FormShowMode
            Get
                Return FormShowMode.Default
            End Get
        End Property

        ''' <summary>Font that the designer may set on Appearance; the form's own Font is what is used.</summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            If Appearance.FontSet AndAlso Appearance.Options.UseFont Then Font = Appearance.Font
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>A form drawn with DirectX in the original; here a plain XtraForm.</summary>
    Public Class DirectXForm
        Inherits XtraForm

        ''' <summary>The controls of the form (where the designer puts its container).</summary>
        Public ReadOnly Property ChildControls As Control.ControlCollection
            Get
                Return Controls
            End Get
        End Property
    End Class

    Public Class DirectXFormContainerControl
        Inherits Panel
    End Class

    Public Class XtraUserControl
        Inherits UserControl

        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New()
            AddHandler Appearance.Changed, Sub() ApplyAppearance(Appearance, Me)
        End Sub
    End Class

    ''' <summary>Label; Appearance font/colours/alignment are applied; AutoSizeMode None/Vertical keep the designer size.</summary>
    Public Class LabelControl
        Inherits Label

        Private _autoSizeMode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Private _toolTip As String = ""

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public ReadOnly Property ImageOptions As New BaseButtonImageOptions
        Public Property LineLocation As LineLocation
        Public Property LineColor As Color
        Public Property LineStyle As Drawing2D.DashStyle
        Public Property TextPattern As String
        Public Property ImageAlignToText As ImageAlignToText
        Public Property SuperTip As SuperToolTip
        Public Property ShowToolTips As Boolean = True
        Public Property UseMnemonic As Boolean = True
        Public Property ResolveOverlappingOptions As New Object

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return If(MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None, BorderStyles.NoBorder, BorderStyles.Simple)
            End Get
            Set(value As BorderStyles)
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder OrElse value = BorderStyles.Default, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Sub New()
            MyBase.AutoSize = True
            AddHandler Appearance.Changed, Sub() ApplyLook()
            AddHandler ImageOptions.Changed, Sub() Image = ImageOptions.Image
        End Sub

        Private Sub ApplyLook()
            ApplyAppearance(Appearance, Me)
            If Appearance.BackColor.IsEmpty Then BackColor = Color.Transparent
            TextAlign = ToContentAlignment(Appearance.TextOptions.HAlignment, If(Appearance.TextOptions.VAlignment = VertAlignment.Default, VertAlignment.Top, Appearance.TextOptions.VAlignment))
        End Sub

        Public Shadows Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                MyBase.AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
                FitHeight()
            End Set
        End Property

        ''' <summary>Vertical mode: the width stays, the height follows the wrapped text.</summary>
        Private Sub FitHeight()
            If _autoSizeMode <> LabelAutoSizeMode.Vertical OrElse Width <= 0 Then Return
            Dim h = TextRenderer.MeasureText(If(Text = "", " ", Text), Font, New Size(Math.Max(1, Width - Padding.Horizontal), Integer.MaxValue), TextFormatFlags.WordBreak).Height + Padding.Vertical
            If Height <> h Then Height = h
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            FitHeight()
        End Sub

        ''' <summary>
        ''' A label lower than a line of its font shows that line cut at its bottom, as the DevExpress
        ''' label does; Mono's Label leaves out a line that does not fit whole.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Text = "" OrElse ClientSize.Height >= Font.Height Then Return
            Dim lCentre = Array.IndexOf({ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter}, TextAlign) >= 0
            Dim lFar = Array.IndexOf({ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight}, TextAlign) >= 0
            Using lBrush As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText)),
                  lFormat As New StringFormat With {.FormatFlags = StringFormatFlags.NoWrap,
                                                    .Alignment = If(lCentre, StringAlignment.Center, If(lFar, StringAlignment.Far, StringAlignment.Near))}
                e.Graphics.DrawString(Text, Font, lBrush, New RectangleF(0, 0, ClientSize.Width, Font.Height), lFormat)
            End Using
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            FitHeight()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            FitHeight()
        End Sub

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
                SetToolTip(Me, _toolTip)
            End Set
        End Property
    End Class

    ''' <summary>Label whose text is a link (between &lt;href&gt; tags); a click raises HyperlinkClick.</summary>
    Public Class HyperlinkLabelControl
        Inherits LabelControl

        Public Event HyperlinkClick As HyperlinkClickEventHandler

        Public Sub New()
            ForeColor = Color.Blue
            Cursor = Cursors.Hand
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Dim t = Text
            Dim link = t
            Dim m = System.Text.RegularExpressions.Regex.Match(t, "<href\s*=?\s*([^>]*)>(.*?)</href>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then link = If(m.Groups(1).Value.Trim() <> "", m.Groups(1).Value.Trim(), m.Groups(2).Value)
            RaiseEvent HyperlinkClick(Me, New HyperlinkClickEventArgs With {.Link = link, .Text = t, .MouseArgs = New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            Dim plain = System.Text.RegularExpressions.Regex.Replace(MyBase.Text, "</?href[^>]*>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If plain <> MyBase.Text Then _shown = plain
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Private _shown As String

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _shown Is Nothing Then
                MyBase.OnPaint(e)
            Else
                TextRenderer.DrawText(e.Graphics, _shown, Font, ClientRectangle, ForeColor, TextFormatFlags.Left)
            End If
        End Sub
    End Class

    ''' <summary>Push button (Button); ImageOptions.Image is shown; ToolTip is a plain tooltip.</summary>
    Public Class SimpleButton
        Inherits Button

        Private _toolTip As String = ""

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property AllowFocus As Boolean = True
        Public Property ShowFocusRectangle As DefaultBoolean
        Public Property AllowHtmlDraw As DefaultBoolean
        Public Property SuperTip As SuperToolTip
        Public Property ButtonStyle As BorderStyles

        Public Sub New()
            AddHandler Appearance.Changed, Sub() ApplyAppearance(Appearance, Me)
            AddHandler ImageOptions.Changed, Sub()
                                                 Image = ImageOptions.Image
                                                 If Image IsNot Nothing Then TextImageRelation = TextImageRelation.ImageBeforeText
                                             End Sub
        End Sub

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, "")
                SetToolTip(Me, _toolTip)
            End Set
        End Property
    End Class

    ''' <summary>Push button that stays pressed (a CheckBox shown as a button): Checked, CheckedChanged.</summary>
    Public Class CheckButton
        Inherits CheckBox

        Public ReadOnly Property ButtonAppearance As New AppearanceObject
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public Property ButtonStyle As BorderStyles
        Public Property GroupIndex As Integer = -1
        Public Property ToolTip As String = ""

        Public Sub New()
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
        End Sub

        Public Shadows ReadOnly Property Appearance As AppearanceObject
            Get
                Return ButtonAppearance
            End Get
        End Property
    End Class

    ''' <summary>Group box with a caption (GroupBox).</summary>
    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property ShowCaption As Boolean = True
        Public Property BorderStyle As BorderStyles

        Public Sub New()
            AddHandler Appearance.Changed, Sub() ApplyAppearance(Appearance, Me)
            AddHandler AppearanceCaption.Changed, Sub() Invalidate()
        End Sub

        ''' <summary>With a caption font of its own, the frame and caption are drawn here so the children keep the group's font.</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not AppearanceCaption.FontSet OrElse Not ShowCaption Then
                MyBase.OnPaint(e)
                Return
            End If
            Dim f = AppearanceCaption.Font
            Dim sz = TextRenderer.MeasureText(Text, f)
            Dim top = sz.Height \ 2
            Using p As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawRectangle(p, 0, top, Width - 1, Height - top - 1)
            End Using
            Using b As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(b, 6, 0, sz.Width + 2, sz.Height)
            End Using
            TextRenderer.DrawText(e.Graphics, Text, f, New Point(7, 0), If(AppearanceCaption.ForeColor.IsEmpty, ForeColor, AppearanceCaption.ForeColor))
        End Sub
    End Class

    ''' <summary>Panel; BorderStyle takes the original's border kinds.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property ContentImageAlignment As ContentAlignment

        Public Sub New()
            AddHandler Appearance.Changed, Sub() ApplyAppearance(Appearance, Me)
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return If(MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None, BorderStyles.NoBorder, BorderStyles.Default)
            End Get
            Set(value As BorderStyles)
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property
    End Class

    ''' <summary>Panel that scrolls its content (AutoScroll on).</summary>
    Public Class XtraScrollableControl
        Inherits Panel

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel

        Public Sub New()
            AutoScroll = True
        End Sub
    End Class

    ''' <summary>A panel of a SplitContainerControl (Panel1/Panel2).</summary>
    Public Class SplitGroupPanel
        Inherits Panel
        Implements ISupportInitialize

        Private _minSize As Integer = 25

        ''' <summary>Smallest size of this panel (applied to the split container's panel).</summary>
        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(value As Integer)
                _minSize = value
                Dim owner = TryCast(Parent?.Parent, SplitContainerControl)
                owner?.ApplyMinSizes()
            End Set
        End Property

        Public Property ShowCaption As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceCaption As New AppearanceObject

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Two panels with a movable splitter (SplitContainer). Horizontal = panels side by side;
    ''' SplitterPosition is the size of the fixed panel (Panel1 unless FixedPanel is Panel2).</summary>
    Public Class SplitContainerControl
        Inherits SplitContainer
        Implements ISupportInitialize

        Private ReadOnly _panel1 As New SplitGroupPanel With {.Dock = DockStyle.Fill, .Name = "Panel1"}
        Private ReadOnly _panel2 As New SplitGroupPanel With {.Dock = DockStyle.Fill, .Name = "Panel2"}
        Private _horizontal As Boolean = True
        Private _fixed As SplitFixedPanel = SplitFixedPanel.Panel1
        Private _position As Integer = -1

        Public Property ShowSplitGlyph As DefaultBoolean
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject


        Public Sub New()
            MyBase.Panel1.Controls.Add(_panel1)
            MyBase.Panel2.Controls.Add(_panel2)
            Orientation = Orientation.Vertical
            FixedPanel = FixedPanel.Panel1
        End Sub

        Public Shadows ReadOnly Property Panel1 As SplitGroupPanel
            Get
                Return _panel1
            End Get
        End Property

        Public Shadows ReadOnly Property Panel2 As SplitGroupPanel
            Get
                Return _panel2
            End Get
        End Property

        Public Property Horizontal As Boolean
            Get
                Return _horizontal
            End Get
            Set(value As Boolean)
                _horizontal = value
                Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
                ApplyPosition()
            End Set
        End Property

        Public Shadows Property FixedPanel As SplitFixedPanel
            Get
                Return _fixed
            End Get
            Set(value As SplitFixedPanel)
                _fixed = value
                MyBase.FixedPanel = If(value = SplitFixedPanel.Panel1, System.Windows.Forms.FixedPanel.Panel1, If(value = SplitFixedPanel.Panel2, System.Windows.Forms.FixedPanel.Panel2, System.Windows.Forms.FixedPanel.None))
                ApplyPosition()
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                Dim total = If(Orientation = Orientation.Vertical, Width, Height)
                Return If(_fixed = SplitFixedPanel.Panel2, total - SplitterDistance - SplitterWidth, SplitterDistance)
            End Get
            Set(value As Integer)
                _position = value
                ApplyPosition()
            End Set
        End Property

        Friend Sub ApplyMinSizes()
            Try
                Dim total = If(Orientation = Orientation.Vertical, Width, Height)
                If _panel1.MinSize + _panel2.MinSize + SplitterWidth <= total Then
                    Panel1MinSize = _panel1.MinSize
                    Panel2MinSize = _panel2.MinSize
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub ApplyPosition()
            If _position < 0 Then Return
            Dim total = If(Orientation = Orientation.Vertical, Width, Height)
            Dim d = If(_fixed = SplitFixedPanel.Panel2, total - _position - SplitterWidth, _position)
            Try
                If d > Panel1MinSize AndAlso d < total - Panel2MinSize - SplitterWidth Then SplitterDistance = d
            Catch ex As Exception
            End Try
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If Not IsHandleCreated Then ApplyPosition()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ApplyMinSizes()
            ApplyPosition()
        End Sub

        Public Shadows Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Shadows Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyMinSizes()
            ApplyPosition()
        End Sub
    End Class

    ''' <summary>Thin line between controls.</summary>
    Public Class SeparatorControl
        Inherits Control

        Public Property LineColor As Color = SystemColors.ControlDark
        Public Property LineOrientation As Orientation = Orientation.Horizontal
        Public Property LineThickness As Integer = 1
        Public Property LineStyle As Drawing2D.DashStyle
        Public Property AutoSizeMode As Boolean

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(LineColor, LineThickness)
                If LineOrientation = Orientation.Horizontal Then
                    e.Graphics.DrawLine(p, 0, Height \ 2, Width, Height \ 2)
                Else
                    e.Graphics.DrawLine(p, Width \ 2, 0, Width \ 2, Height)
                End If
            End Using
        End Sub
    End Class

    ''' <summary>Box that shows an SVG picture in the original; the picture is kept, the box stays blank.</summary>
    Public Class SvgImageBox
        Inherits Control
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SizeMode As Integer
    End Class

End Namespace
