' Stand-in for the DevExpress controls: DevExpress.Utils basics (appearance, formats, tooltips) kept as plain data.
Imports System.Drawing

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum WordWrap
        [Default] = 0
        Wrap = 1
        NoWrap = 2
    End Enum

    Public Enum Trimming
        [Default] = 0
        None = 1
        Character = 2
        Word = 3
        EllipsisCharacter = 4
        EllipsisWord = 5
        EllipsisPath = 6
    End Enum

    Public Enum FormatType
        None = 0
        Numeric = 1
        DateTime = 2
        Custom = 3
    End Enum

    Public Enum EditorShowMode
        [Default] = 0
        MouseDown = 1
        MouseUp = 2
        Click = 3
        MouseDownFocused = 4
        DoubleClick = 5
    End Enum

    Public Enum ToolTipAnchor
        [Default] = 0
        Cursor = 1
        [Object] = 2
    End Enum

    ''' <summary>Display format: FormatType + FormatString, applied with String.Format.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class FormatInfo
        Public Property FormatType As FormatType = FormatType.None
        Public Property FormatString As String = ""
        Public Property Format As IFormatProvider

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If String.IsNullOrEmpty(FormatString) Then Return Convert.ToString(value)
            Try
                If FormatString.Contains("{") Then Return String.Format(Format, FormatString, value)
                Dim f = TryCast(value, IFormattable)
                If f IsNot Nothing Then Return f.ToString(FormatString, Format)
            Catch ex As FormatException
            End Try
            Return Convert.ToString(value)
        End Function

        Public Sub Assign(info As FormatInfo)
            FormatType = info.FormatType : FormatString = info.FormatString : Format = info.Format
        End Sub
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseImage As Boolean
        Public Property UseFontBold As Boolean
        Public Property HighPriority As Boolean
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
        Public Property Trimming As Trimming
    End Class

    ''' <summary>Colours, font and text options; an owning control applies the font and colours it can.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class AppearanceObject
        Private _font As Font
        Private _foreColor As Color = Color.Empty
        Private _backColor As Color = Color.Empty

        ''' <summary>Raised when font or colours change, so an owner can apply them.</summary>
        Public Event Changed As EventHandler

        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions

        Public Property Font As Font
            Get
                Return If(_font, Control.DefaultFont)
            End Get
            Set(value As Font)
                _font = value
                Options.UseFont = value IsNot Nothing
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property FontSet As Boolean
            Get
                Return _font IsNot Nothing
            End Get
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BorderColor As Color = Color.Empty
        Public Property BorderSize As Integer
        Public Property Image As Image
        Public Property FontStyleDelta As FontStyle

        Public Sub Reset()
            _font = Nothing : _foreColor = Color.Empty : _backColor = Color.Empty
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Assign(source As AppearanceObject)
            If source Is Nothing Then Return
            _font = source._font : _foreColor = source._foreColor : _backColor = source._backColor
            BorderColor = source.BorderColor : Image = source.Image
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    ''' <summary>Appearances of an element by state (Normal, Hovered, Pressed, Disabled).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class StateAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
        Public ReadOnly Property Disabled As New AppearanceObject
        Public ReadOnly Property [Default] As New AppearanceObject
        Public ReadOnly Property Focused As New AppearanceObject
        Public ReadOnly Property Selected As New AppearanceObject
    End Class

    Public Class PointFloat
        Public Property X As Single
        Public Property Y As Single

        Public Sub New()
        End Sub

        Public Sub New(x As Single, y As Single)
            Me.X = x : Me.Y = y
        End Sub

    End Class

    ' ---- tooltips: kept; the first title/text item becomes the control's plain tooltip where one is shown ----

    Public MustInherit Class BaseToolTipItem
        Public Property Text As String = ""
        Public Property Image As Image
        Public Property Appearance As New AppearanceObject
    End Class

    Public Class ToolTipTitleItem
        Inherits BaseToolTipItem
    End Class

    Public Class ToolTipItemCollection
        Inherits List(Of BaseToolTipItem)

    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New ToolTipItemCollection
        Public Property MaxWidth As Integer

        ''' <summary>All item texts, one a line (what a plain tooltip shows).</summary>
        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Items.Where(Function(i) Not String.IsNullOrEmpty(i.Text)).Select(Function(i) i.Text))
        End Function
    End Class

    ''' <summary>Keyboard shortcut (kept; a menu item shows it).</summary>
    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub

        Public Shared ReadOnly Property Empty As New KeyShortcut(Keys.None)

        Public Overrides Function ToString() As String
            Return If(Key = Keys.None, "", Key.ToString())
        End Function
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property Link As String
        Public Property Text As String
        Public Property MouseArgs As MouseEventArgs
    End Class

    Public Delegate Sub HyperlinkClickEventHandler(sender As Object, e As HyperlinkClickEventArgs)

End Namespace

Namespace DevExpress.Utils.Svg

    ''' <summary>An SVG picture kept as its text; it is not drawn.</summary>
    Public Class SvgImage
        Public Property Width As Double
        Public Property Height As Double
        Public Property Source As String = ""

        Public Sub New()
        End Sub

        Public Sub New(stream As IO.Stream)
            Using r As New IO.StreamReader(stream)
                Source = r.ReadToEnd()
            End Using
        End Sub

        Public Shared Function FromFile(path As String) As SvgImage
            Return New SvgImage With {.Source = IO.File.ReadAllText(path)}
        End Function

        Public Shared Function FromStream(stream As IO.Stream) As SvgImage
            Return New SvgImage(stream)
        End Function

        Public Shared Widening Operator CType(bytes As Byte()) As SvgImage
            Return New SvgImage With {.Source = System.Text.Encoding.UTF8.GetString(bytes)}
        End Operator
    End Class

End Namespace
