' Stand-in for the DevExpress controls: editor settings (RepositoryItem*). Each editor's Properties object is one of these;
' grid and bar cells use them to make a plain editor.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Repository

    Public Enum TimeEditStyle
        SpinButtons = 0
        TouchUI = 1
    End Enum

    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Private _readOnly As Boolean
        Private _initDepth As Integer

        ''' <summary>Raised when a setting the owning editor shows has changed.</summary>
        Public Event PropertiesChanged As EventHandler

        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Shadows Event Click As EventHandler
        Public Shadows Event DoubleClick As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event Leave As EventHandler
        Public Event Enter As EventHandler

        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public Property Tag As Object
        Public Property Enabled As Boolean = True
        Public Property AllowNullInput As DefaultBoolean = DefaultBoolean.Default
        Public Property BorderStyle As BorderStyles
        Public Property NullText As String = ""
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo

        ''' <summary>The editor that shows these settings (Nothing for a grid or bar repository item).</summary>
        Public Property OwnerEdit As BaseEdit

        Public Sub New()
            AddHandler Appearance.Changed, Sub() OnPropertiesChanged()
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return "BaseEdit"
            End Get
        End Property

        ''' <summary>True between BeginInit and EndInit.</summary>
        Public ReadOnly Property IsLoading As Boolean
            Get
                Return _initDepth > 0
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initDepth += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initDepth > 0 Then _initDepth -= 1
            OnPropertiesChanged()
        End Sub

        Public Sub BeginUpdate()
            _initDepth += 1
        End Sub

        Public Sub EndUpdate()
            EndInit()
        End Sub

        Protected Sub OnPropertiesChanged()
            RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A new editor control of the matching kind, with a copy of these settings (for grid cells and bar items).</summary>
        Public Overridable Function CreateEditor() As BaseEdit
            Return New TextEdit()
        End Function

        ''' <summary>A new editor control of the matching kind that uses this item as its Properties (shared settings and
        ''' events, sender = the editor): what a grid cell or a bar edit item shows.</summary>
        Public Function CreateInplaceEditor() As BaseEdit
            Dim ed = CreateEditor()
            ed.AttachRepositoryItem(Me)
            Return ed
        End Function

        ''' <summary>Copies the kept settings of another item of the same kind.</summary>
        Public Overridable Sub Assign(item As RepositoryItem)
            If item Is Nothing Then Return
            _readOnly = item.ReadOnly : Enabled = item.Enabled : NullText = item.NullText : AutoHeight = item.AutoHeight
            Appearance.Assign(item.Appearance)
            DisplayFormat.Assign(item.DisplayFormat) : EditFormat.Assign(item.EditFormat)
            OnPropertiesChanged()
        End Sub

        Public Overridable Function GetDisplayText(editValue As Object) As String
            Return GetDisplayText(DisplayFormat, editValue)
        End Function

        Public Overridable Function GetDisplayText(format As FormatInfo, editValue As Object) As String
            Return If(format, DisplayFormat).GetDisplayText(editValue)
        End Function

        Friend Function RaiseEditValueChanging(sender As Object, oldValue As Object, newValue As Object) As Boolean
            Dim e As New ChangingEventArgs(oldValue, newValue)
            RaiseEvent EditValueChanging(sender, e)
            Return Not e.Cancel
        End Function

        Friend Sub RaiseEditValueChanged(sender As Object)
            RaiseEvent EditValueChanged(sender, EventArgs.Empty)
        End Sub

        Friend Sub RaiseClick(sender As Object)
            RaiseEvent Click(sender, EventArgs.Empty)
        End Sub

        Friend Sub RaiseDoubleClick(sender As Object)
            RaiseEvent DoubleClick(sender, EventArgs.Empty)
        End Sub

        Friend Sub RaiseKeyDown(sender As Object, e As KeyEventArgs)
            RaiseEvent KeyDown(sender, e)
        End Sub

        Friend Sub RaiseKeyPress(sender As Object, e As KeyPressEventArgs)
            RaiseEvent KeyPress(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Private _maxLength As Integer
        Private _passwordChar As Char = ChrW(0)
        Private _characterCasing As CharacterCasing = CharacterCasing.Normal

        Public ReadOnly Property Mask As New DevExpress.XtraEditors.Mask.MaskProperties
        Public ReadOnly Property MaskSettings As New MaskSettings
        Public Property UseSystemPasswordChar As Boolean
        Public Property HideSelection As Boolean = True
        Public Property AutoComplete As Boolean = True

        Public Property MaxLength As Integer
            Get
                Return _maxLength
            End Get
            Set(value As Integer)
                _maxLength = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return _passwordChar
            End Get
            Set(value As Char)
                _passwordChar = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property CharacterCasing As CharacterCasing
            Get
                Return _characterCasing
            End Get
            Set(value As CharacterCasing)
                _characterCasing = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New TextEdit()
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            Dim t = TryCast(item, RepositoryItemTextEdit)
            If t IsNot Nothing Then
                _maxLength = t.MaxLength : _passwordChar = t.PasswordChar : _characterCasing = t.CharacterCasing
                Mask.EditMask = t.Mask.EditMask : Mask.MaskType = t.Mask.MaskType : Mask.UseMaskAsDisplayFormat = t.Mask.UseMaskAsDisplayFormat
            End If
            MyBase.Assign(item)
        End Sub
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit

        Private _wordWrap As Boolean = True
        Private _scrollBars As ScrollBars = ScrollBars.Vertical

        Public Property AcceptsReturn As Boolean = True
        Public Property AcceptsTab As Boolean

        Public Property WordWrap As Boolean
            Get
                Return _wordWrap
            End Get
            Set(value As Boolean)
                _wordWrap = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(value As ScrollBars)
                _scrollBars = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New MemoEdit()
        End Function
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Private _textEditStyle As TextEditStyles = TextEditStyles.Standard

        Public ReadOnly Property Buttons As New EditorButtonCollection

        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler

        Public Sub New()
            AddHandler Buttons.CollectionChanged, Sub() OnPropertiesChanged()
        End Sub

        Public Property TextEditStyle As TextEditStyles
            Get
                Return _textEditStyle
            End Get
            Set(value As TextEditStyles)
                _textEditStyle = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New ButtonEdit()
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            Dim b = TryCast(item, RepositoryItemButtonEdit)
            If b IsNot Nothing Then
                _textEditStyle = b.TextEditStyle
                If b.Buttons.Count > 0 Then
                    Buttons.Clear()
                    For Each eb In b.Buttons
                        Buttons.Add(New EditorButton(eb.Kind) With {.Caption = eb.Caption, .Visible = eb.Visible, .Enabled = eb.Enabled, .Tag = eb.Tag})
                    Next
                End If
            End If
            MyBase.Assign(item)
        End Sub

        Friend Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub

        Friend Sub RaiseButtonPressed(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit

        Public Property ShowDropDown As ShowDropDown = ShowDropDown.SingleClick
        Public Property CloseUpKey As KeyShortcut
        Public ReadOnly Property AppearanceDropDown As New AppearanceObject

        Public Event CloseUp As CloseUpEventHandler
        Public Event Popup As EventHandler
        Public Event QueryPopUp As CancelEventHandler
        Public Event Closed As EventHandler

        Friend Sub RaiseCloseUp(sender As Object, e As CloseUpEventArgs)
            RaiseEvent CloseUp(sender, e)
        End Sub

        Friend Sub RaisePopup(sender As Object)
            RaiseEvent Popup(sender, EventArgs.Empty)
        End Sub

        Friend Function RaiseQueryPopUp(sender As Object) As Boolean
            Dim e As New CancelEventArgs
            RaiseEvent QueryPopUp(sender, e)
            Return Not e.Cancel
        End Function
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBase

        Private _sorted As Boolean

        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Property DropDownRows As Integer = 7

        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Public Event DrawItem As EventHandler

        Public Sub New()
            AddHandler Items.CollectionChanged, Sub() OnPropertiesChanged()
        End Sub

        Public Property Sorted As Boolean
            Get
                Return _sorted
            End Get
            Set(value As Boolean)
                _sorted = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New ComboBoxEdit()
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            Dim c = TryCast(item, RepositoryItemComboBox)
            If c IsNot Nothing AndAlso c IsNot Me Then
                Items.BeginUpdate() : Items.Clear()
                For Each o In c.Items
                    Items.Add(o)
                Next
                Items.EndUpdate()
                DropDownRows = c.DropDownRows : _sorted = c.Sorted
            End If
            MyBase.Assign(item)
        End Sub

        Friend Sub RaiseSelectedIndexChanged(sender As Object)
            RaiseEvent SelectedIndexChanged(sender, EventArgs.Empty)
            RaiseEvent SelectedValueChanged(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class RepositoryItemCheckedComboBoxEdit
        Inherits RepositoryItemPopupBase

        Public ReadOnly Property Items As New CheckedListBoxItemCollection
        Public Property SelectAllItemVisible As Boolean = True
        Public Property SelectAllItemCaption As String = "(Select All)"
        Public Property SeparatorChar As Char = ","c
        Public Property DropDownRows As Integer = 7
        Public Property DataSource As Object
        Public Property DisplayMember As String = ""
        Public Property ValueMember As String = ""

        Public Event ItemCheck As ItemCheckEventHandler

        Public Sub New()
            AddHandler Items.CollectionChanged, Sub() OnPropertiesChanged()
        End Sub

        Public Function GetCheckedItems() As Object
            Return String.Join(SeparatorChar & " ", Items.Where(Function(i) i.Checked).Select(Function(i) Convert.ToString(i.Value)))
        End Function

        Public Overrides Function CreateEditor() As BaseEdit
            Return New CheckedComboBoxEdit()
        End Function

        Friend Sub RaiseItemCheck(sender As Object, e As ItemCheckEventArgs)
            RaiseEvent ItemCheck(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit

        Private _minValue As Decimal
        Private _maxValue As Decimal
        Private _increment As Decimal = 1D
        Private _isFloatValue As Boolean = True


        Public Property MinValue As Decimal
            Get
                Return _minValue
            End Get
            Set(value As Decimal)
                _minValue = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property MaxValue As Decimal
            Get
                Return _maxValue
            End Get
            Set(value As Decimal)
                _maxValue = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property Increment As Decimal
            Get
                Return _increment
            End Get
            Set(value As Decimal)
                _increment = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property IsFloatValue As Boolean
            Get
                Return _isFloatValue
            End Get
            Set(value As Boolean)
                _isFloatValue = value : OnPropertiesChanged()
            End Set
        End Property

        ''' <summary>Decimal places shown: none for whole numbers, else taken from the mask ("N2", "#0.0", "f1"), else 2.</summary>
        Friend Function DecimalPlaces() As Integer
            If Not IsFloatValue Then Return 0
            Dim m = If(String.IsNullOrEmpty(Mask.EditMask), Convert.ToString(MaskSettings.Get("mask")), Mask.EditMask)
            If String.IsNullOrEmpty(m) Then Return 2
            Dim dot = m.IndexOf("."c)
            If dot >= 0 Then Return m.Length - dot - 1
            Dim digits = New String(m.SkipWhile(Function(c) Not Char.IsDigit(c)).TakeWhile(Function(c) Char.IsDigit(c)).ToArray())
            If digits.Length > 0 AndAlso "NnFf".Contains(m(0)) Then Return Integer.Parse(digits)
            Return If(m.Contains("#") OrElse m.Contains("0"), 0, 2)
        End Function

        Public Overrides Function CreateEditor() As BaseEdit
            Return New SpinEdit()
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            Dim s = TryCast(item, RepositoryItemSpinEdit)
            If s IsNot Nothing Then
                _minValue = s.MinValue : _maxValue = s.MaxValue : _increment = s.Increment : _isFloatValue = s.IsFloatValue
            End If
            MyBase.Assign(item)
        End Sub
    End Class

    Public Class RepositoryItemTimeSpanEdit
        Inherits RepositoryItemSpinEdit

        Public Property AllowEditDays As Boolean = True
        Public Property AllowEditMilliseconds As Boolean
        Public Property MaxDays As Integer
        Public Property MaxHours As Integer
        Public Property TimeEditStyle As TimeEditStyle
        Public Property ShowDropDown As ShowDropDown

        ''' <summary>A copy with the same settings (a new item for another column).</summary>
        Public Function Clone() As RepositoryItemTimeSpanEdit
            Return DirectCast(MemberwiseClone(), RepositoryItemTimeSpanEdit)
        End Function

        Public Shadows Property MinValue As TimeSpan?
        Public Shadows Property MaxValue As TimeSpan?

        Public Overrides Function CreateEditor() As BaseEdit
            Return New TimeSpanEdit()
        End Function
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem

        Private _caption As String = ""

        Public ReadOnly Property CheckBoxOptions As New CheckBoxOptions
        Public Property GlyphAlignment As HorzAlignment
        Public Property AllowGrayed As Boolean
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public Property ValueGrayed As Object
        Public Property ImageOptions As New EditorButtonImageOptions
        Public Property AllowHtmlDraw As DefaultBoolean

        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New CheckEdit()
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            Dim c = TryCast(item, RepositoryItemCheckEdit)
            If c IsNot Nothing Then
                _caption = c.Caption : ValueChecked = c.ValueChecked : ValueUnchecked = c.ValueUnchecked : AllowGrayed = c.AllowGrayed
            End If
            MyBase.Assign(item)
        End Sub

        Friend Sub RaiseCheckedChanged(sender As Object)
            RaiseEvent CheckedChanged(sender, EventArgs.Empty)
            RaiseEvent CheckStateChanged(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class CheckBoxOptions
        Public Property Style As CheckBoxStyle
        Public Property SvgImageSize As Size
    End Class

    Public Class RepositoryItemToggleSwitch
        Inherits RepositoryItemCheckEdit

        Private _onText As String = "On"
        Private _offText As String = "Off"

        Public Property ShowText As Boolean = True

        Public Event Toggled As EventHandler

        Public Property OnText As String
            Get
                Return _onText
            End Get
            Set(value As String)
                _onText = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property OffText As String
            Get
                Return _offText
            End Get
            Set(value As String)
                _offText = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New ToggleSwitch()
        End Function

        Friend Sub RaiseToggled(sender As Object)
            RaiseEvent Toggled(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem

        Private _columns As Integer

        Public ReadOnly Property Items As New RadioGroupItemCollection
        Public Property GlyphAlignment As HorzAlignment

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            AddHandler Items.CollectionChanged, Sub() OnPropertiesChanged()
        End Sub

        Public Property Columns As Integer
            Get
                Return _columns
            End Get
            Set(value As Integer)
                _columns = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New RadioGroup()
        End Function

        Friend Sub RaiseSelectedIndexChanged(sender As Object)
            RaiseEvent SelectedIndexChanged(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Private _minimum As Integer
        Private _maximum As Integer = 100

        Public Property [Step] As Integer = 10
        Public Property ShowTitle As Boolean
        Public Property PercentView As Boolean = True
        Public Property ProgressViewStyle As ProgressViewStyle

        Public Property Minimum As Integer
            Get
                Return _minimum
            End Get
            Set(value As Integer)
                _minimum = value : OnPropertiesChanged()
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                _maximum = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New ProgressBarControl()
        End Function
    End Class

    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItem

        Public Property ShowTitle As Boolean
        Public Property MarqueeAnimationSpeed As Integer = 100
        Public Property Stopped As Boolean
        Public Property ProgressViewStyle As ProgressViewStyle

        Public Overrides Function CreateEditor() As BaseEdit
            Return New MarqueeProgressBarControl()
        End Function
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Private _sizeMode As PictureSizeMode

        Public Property ShowCameraMenuItem As CameraMenuItemVisibility
        Public Property AllowDisposeImage As Boolean = True
        Public Property PictureAlignment As ContentAlignment = ContentAlignment.MiddleCenter

        Public Property SizeMode As PictureSizeMode
            Get
                Return _sizeMode
            End Get
            Set(value As PictureSizeMode)
                _sizeMode = value : OnPropertiesChanged()
            End Set
        End Property

        Public Overrides Function CreateEditor() As BaseEdit
            Return New PictureEdit()
        End Function
    End Class

    ''' <summary>A list of repository items held by a grid or bar manager.</summary>
    Public Class RepositoryItemCollection
        Inherits Collection(Of RepositoryItem)

        Public Sub AddRange(items As RepositoryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

End Namespace
