' Stand-in for the DevExpress controls: DevExpress.XtraEditors.Controls and .Mask (editor buttons, list items, event args, enums).
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        Flat = 3
        HotFlat = 4
        UltraFlat = 5
        Style3D = 6
        Office2003 = 7
    End Enum

    Public Enum ButtonPredefines
        Glyph = 0
        Close
        Right
        Left
        Up
        Down
        Ellipsis
        Undo
        Redo
        Plus
        Minus
        SpinUp
        SpinDown
        SpinRight
        SpinLeft
        OK
        Delete
        DropDown
        Combo
        Drop
        Clear
        Search
        Separator
    End Enum

    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor = 1
        HideTextEditor = 2
    End Enum

    Public Enum ProgressViewStyle
        [Default] = 0
        Solid = 1
        Broken = 2
    End Enum

    Public Enum PictureSizeMode
        Clip = 0
        Stretch = 1
        Zoom = 2
        StretchHorizontal = 3
        StretchVertical = 4
        Squeeze = 5
    End Enum

    Public Enum CheckBoxStyle
        [Default] = 0
        Custom
        SvgCheckBox1
        SvgToggle1
        SvgStar1
        SvgStar2
        SvgHeart1
        SvgLock1
        SvgFlag1
        SvgThumb1
        SvgRadio1
        SvgRadio2
        SvgCheckBox2
    End Enum

    Public Enum ShowDropDown
        SingleClick = 0
        DoubleClick = 1
        Never = 2
    End Enum

    Public Enum CameraMenuItemVisibility
        Auto = 0
        Always = 1
        Never = 2
    End Enum

    Public Enum PopupCloseMode
        Normal = 0
        Cancel = 1
        Immediate = 2
        ButtonClick = 3
        CloseUpKey = 4
    End Enum

    Public Enum ResizeMode
        [Default] = 0
        FrameResize = 1
        LiveResize = 2
    End Enum

    Public Class EditorButtonImageOptions
        Public Property Image As Image
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
        Public Property Location As DevExpress.XtraEditors.ImageLocation
    End Class

    ''' <summary>A button of a ButtonEdit; shown as a small push button beside the text.</summary>
    Public Class EditorButton
        Private _caption As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True

        Friend Event Changed As EventHandler

        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageOptions As EditorButtonImageOptions, shortcut As KeyShortcut,
                       appearance As AppearanceObject, appearanceHovered As AppearanceObject, appearancePressed As AppearanceObject, appearanceDisabled As AppearanceObject,
                       toolTip As String, tag As Object, superTip As SuperToolTip, toolTipAnchor As ToolTipAnchor)
            Me.Kind = kind : _caption = caption : Me.Width = width : _enabled = enabled : _visible = visible : Me.IsLeft = isLeft
            If imageOptions IsNot Nothing Then Me.ImageOptions = imageOptions
            Me.Shortcut = shortcut : Me.ToolTip = toolTip : Me.Tag = tag : Me.SuperTip = superTip
        End Sub

        Public Property Kind As ButtonPredefines
        Public Property Width As Integer = -1
        Public Property IsLeft As Boolean
        Public Property ImageOptions As New EditorButtonImageOptions
        Public Property Shortcut As KeyShortcut
        Public Property ToolTip As String = ""
        Public Property Tag As Object
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public Property Collection As EditorButtonCollection

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(value As Image)
                ImageOptions.Image = value : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(Collection Is Nothing, -1, Collection.IndexOf(Me))
            End Get
        End Property

        ''' <summary>What the push button shows: the caption, else a sign for the kind.</summary>
        Friend Function DisplayText() As String
            If Not String.IsNullOrEmpty(_caption) Then Return _caption
            Select Case Kind
                Case ButtonPredefines.Close, ButtonPredefines.Delete, ButtonPredefines.Clear : Return "x"
                Case ButtonPredefines.Plus, ButtonPredefines.SpinUp : Return "+"
                Case ButtonPredefines.Minus, ButtonPredefines.SpinDown : Return "-"
                Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down, ButtonPredefines.Drop : Return "v"
                Case ButtonPredefines.Up : Return "^"
                Case ButtonPredefines.Left, ButtonPredefines.SpinLeft : Return "<"
                Case ButtonPredefines.Right, ButtonPredefines.SpinRight : Return ">"
                Case ButtonPredefines.OK : Return "OK"
                Case ButtonPredefines.Search : Return "?"
                Case Else : Return "..."
            End Select
        End Function
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)

        Friend Event CollectionChanged As EventHandler

        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As EditorButton)
            MyBase.InsertItem(index, item)
            item.Collection = Me
            AddHandler item.Changed, AddressOf OnItemChanged
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            RemoveHandler Me(index).Changed, AddressOf OnItemChanged
            MyBase.RemoveItem(index)
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each b In Me
                RemoveHandler b.Changed, AddressOf OnItemChanged
            Next
            MyBase.ClearItems()
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub OnItemChanged(sender As Object, e As EventArgs)
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object
        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
    End Class

    Public Delegate Sub ChangingEventHandler(sender As Object, e As ChangingEventArgs)

    Public Class CloseUpEventArgs
        Inherits EventArgs
        Public Property Value As Object
        Public Property AcceptValue As Boolean = True
        Public ReadOnly Property CloseMode As PopupCloseMode
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Sub New(value As Object, accept As Boolean, closeMode As PopupCloseMode)
            Me.Value = value : AcceptValue = accept : Me.CloseMode = closeMode
        End Sub
    End Class

    Public Delegate Sub CloseUpEventHandler(sender As Object, e As CloseUpEventArgs)



    ''' <summary>Base of list items with a value and a description (shown text).</summary>
    Public Class ListBoxItem
        Public Property Value As Object
        Public Property Description As String
        Public Property Tag As Object
        Public Property Enabled As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(value As Object)
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            If Not String.IsNullOrEmpty(Description) Then Return Description
            Return If(Value Is Nothing, "", Value.ToString())
        End Function
    End Class

    Public Class CheckedListBoxItem
        Inherits ListBoxItem

        Public Property CheckState As CheckState

        Public Sub New()
        End Sub

        Public Sub New(value As Object)
            MyBase.New(value)
        End Sub

        Public Sub New(value As Object, isChecked As Boolean)
            MyBase.New(value)
            CheckState = If(isChecked, CheckState.Checked, CheckState.Unchecked)
        End Sub

        Public Sub New(value As Object, description As String)
            MyBase.New(value)
            Me.Description = description
        End Sub

        ''' <summary>Third argument: a CheckState, else kept as the item's Tag.</summary>
        Public Sub New(value As Object, description As String, stateOrTag As Object)
            Me.New(value, description)
            If TypeOf stateOrTag Is CheckState Then CheckState = CType(stateOrTag, CheckState) Else Tag = stateOrTag
        End Sub

        Public Sub New(value As Object, description As String, state As CheckState, enabled As Boolean)
            Me.New(value, description)
            CheckState = state : Me.Enabled = enabled
        End Sub

        Public Property Checked As Boolean
            Get
                Return CheckState = CheckState.Checked
            End Get
            Set(value As Boolean)
                CheckState = If(value, CheckState.Checked, CheckState.Unchecked)
            End Set
        End Property

    End Class

    Public Class RadioGroupItem
        Public Property Value As Object
        Public Property Description As String = ""
        Public Property Enabled As Boolean = True
        Public Property Tag As Object
        Public Property Visible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(value As Object, description As String)
            Me.Value = value : Me.Description = description
        End Sub

        Public Sub New(value As Object, description As String, enabled As Boolean)
            Me.New(value, description)
            Me.Enabled = enabled
        End Sub

        Public Sub New(value As Object, description As String, enabled As Boolean, tag As Object)
            Me.New(value, description, enabled)
            Me.Tag = tag
        End Sub

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    ''' <summary>A list that tells its owner when it changes (items of combo boxes, radio groups, checked lists).</summary>
    Public Class NotifyingCollection(Of T)
        Inherits Collection(Of T)

        Private _updateDepth As Integer
        Public Event CollectionChanged As EventHandler

        Public Sub AddRange(items As IEnumerable(Of T))
            BeginUpdate()
            Try
                For Each i In items
                    Add(i)
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        Public Sub BeginUpdate()
            _updateDepth += 1
        End Sub

        Public Sub EndUpdate()
            _updateDepth -= 1
            If _updateDepth <= 0 Then _updateDepth = 0 : RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub CancelUpdate()
            EndUpdate()
        End Sub

        Protected Sub Changed()
            If _updateDepth = 0 Then RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item) : Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item) : Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Changed()
        End Sub
    End Class

    Public Class ComboBoxItemCollection
        Inherits NotifyingCollection(Of Object)

        Public Overloads Sub AddRange(items As Object())
            MyBase.AddRange(items)
        End Sub

        Public Overloads Sub AddRange(items As ICollection)
            MyBase.AddRange(items.Cast(Of Object)())
        End Sub
    End Class

    Public Class RadioGroupItemCollection
        Inherits NotifyingCollection(Of RadioGroupItem)

        Public Overloads Sub AddRange(items As RadioGroupItem())
            MyBase.AddRange(items)
        End Sub

        Public Function GetItemIndexByValue(value As Object) As Integer
            For i = 0 To Count - 1
                If Object.Equals(Me(i).Value, value) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class CheckedListBoxItemCollection
        Inherits NotifyingCollection(Of CheckedListBoxItem)

        Public Overloads Sub AddRange(items As CheckedListBoxItem())
            MyBase.AddRange(items)
        End Sub

        Public Overloads Sub AddRange(values As Object())
            MyBase.AddRange(values.Select(Function(v) If(TryCast(v, CheckedListBoxItem), New CheckedListBoxItem(v))))
        End Sub

        Public Overloads Function Add(value As Object) As Integer
            MyBase.Add(If(TryCast(value, CheckedListBoxItem), New CheckedListBoxItem(value)))
            Return Count - 1
        End Function

        Public Overloads Function Add(value As Object, isChecked As Boolean) As Integer
            MyBase.Add(New CheckedListBoxItem(value, isChecked))
            Return Count - 1
        End Function

        Public Overloads Function Add(value As Object, description As String) As Integer
            MyBase.Add(New CheckedListBoxItem(value, description))
            Return Count - 1
        End Function

        Public Overloads Function Add(value As Object, description As String, state As CheckState, enabled As Boolean) As Integer
            MyBase.Add(New CheckedListBoxItem(value, description, state, enabled))
            Return Count - 1
        End Function

        Default Public Overloads Property Item(index As Integer) As CheckedListBoxItem
            Get
                Return MyBase.Item(index)
            End Get
            Set(value As CheckedListBoxItem)
                MyBase.Item(index) = value
            End Set
        End Property

        Default Public Overloads ReadOnly Property Item(itemValue As Object) As CheckedListBoxItem
            Get
                Return Me.FirstOrDefault(Function(i) Object.Equals(i.Value, itemValue) OrElse i.ToString() = Convert.ToString(itemValue))
            End Get
        End Property

    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask

    Public Enum MaskType
        None = 0
        DateTime = 1
        DateTimeAdvancingCaret = 2
        Numeric = 3
        RegEx = 4
        Regular = 5
        Simple = 6
        Custom = 7
        TimeSpan = 8
    End Enum

    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class MaskProperties
        Public Property EditMask As String = ""
        Public Property MaskType As MaskType = MaskType.None
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property BeepOnError As Boolean
        Public Property AutoComplete As Integer
        Public Property Culture As Globalization.CultureInfo
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>Mask settings kept as name/value pairs (Set("mask", "N00") …).</summary>
    Public Class MaskSettings
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub [Set](name As String, value As Object)
            _values(name) = value
        End Sub

        Public Function [Get](name As String) As Object
            Dim v As Object = Nothing
            _values.TryGetValue(name, v)
            Return v
        End Function

        Public Property MaskManagerType As Type
        Public Property UseMaskAsDisplayFormat As Boolean
    End Class

End Namespace
